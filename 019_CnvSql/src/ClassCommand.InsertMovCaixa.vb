' Builds SQL Server T-SQL text for a sale item, with its stock-change log, and for a cash-register
' movement, but never runs it. The caller receives the batch as a string. Each builder wraps its
' INSERTs in an IF NOT EXISTS guard keyed on the row's identifying columns, so running the same
' text twice still leaves one row. Text values pass through TextoSql, which doubles single quotes,
' and numbers are written with a dot as the decimal separator. Any exception while building makes
' a method return an empty string instead of partial SQL, so an empty result is the caller's only
' sign of failure.
Imports System.Data.SqlClient
Imports Conexao
Imports AlmeVik.Auxiliares

Partial Public Class ClassCommand
    ''' <summary>
    ''' Returns one batch with a guard on the item's key, and inside its BEGIN/END the item INSERT,
    ''' a TB_OCORRENCIA log row and the caller's sCommandLote text, so all three run only when the
    ''' item is not yet stored. bWeb chooses how the price and stock columns are filled.
    ''' sCodUsuario, sCommandLote and bF6 also go into the log row.
    ''' </summary>
    Public Shared Function InsertItensMov(strItem As ClassEstrutura.TB_ITENS_MOVIMENTACAO, sCodUsuario As String, sCommandLote As String, bF6 As Boolean, bWeb As Boolean) As String
        Dim retorno As String = String.Empty
        Try

            ' Each text field written below has Nothing replaced by an empty string. This does not
            ' help sDTA_MOVIMENTACAO: an empty value still fails at Substring(0, 8) further down,
            ' which ends in the Catch and an empty result.
            If strItem.sCOD_ADMINISTRADOR Is Nothing Then strItem.sCOD_ADMINISTRADOR = String.Empty
            If strItem.sCOD_COFINS Is Nothing Then strItem.sCOD_COFINS = String.Empty
            If strItem.sCOD_LOJA Is Nothing Then strItem.sCOD_LOJA = String.Empty
            If strItem.sCOD_MVA Is Nothing Then strItem.sCOD_MVA = String.Empty
            If strItem.sCOD_OCORRENCIA_ESTOQUE Is Nothing Then strItem.sCOD_OCORRENCIA_ESTOQUE = String.Empty
            If strItem.sCOD_ORIGEM Is Nothing Then strItem.sCOD_ORIGEM = String.Empty
            If strItem.sCOD_PIS Is Nothing Then strItem.sCOD_PIS = String.Empty
            If strItem.sCOD_PRODUTO Is Nothing Then strItem.sCOD_PRODUTO = String.Empty
            If strItem.sCOD_SITUACAO Is Nothing Then strItem.sCOD_SITUACAO = String.Empty
            If strItem.sCOD_TRIBUTACAO Is Nothing Then strItem.sCOD_TRIBUTACAO = String.Empty
            If strItem.sCOD_UNIDADE Is Nothing Then strItem.sCOD_UNIDADE = String.Empty
            If strItem.sCOD_VENDEDOR Is Nothing Then strItem.sCOD_VENDEDOR = String.Empty
            If strItem.sDSC_CLASSIFICACAO Is Nothing Then strItem.sDSC_CLASSIFICACAO = String.Empty
            If strItem.sDSC_OPERACAO Is Nothing Then strItem.sDSC_OPERACAO = String.Empty
            If strItem.sDSC_PRODUTO Is Nothing Then strItem.sDSC_PRODUTO = String.Empty
            If strItem.sDTA_DURACAO Is Nothing Then strItem.sDTA_DURACAO = String.Empty
            If strItem.sDTA_MOVIMENTACAO Is Nothing Then strItem.sDTA_MOVIMENTACAO = String.Empty
            If strItem.sDTA_ULT_ALTERACAO Is Nothing Then strItem.sDTA_ULT_ALTERACAO = String.Empty
            If strItem.sFLG_CGCPF Is Nothing Then strItem.sFLG_CGCPF = String.Empty
            If strItem.sFLG_COFINS Is Nothing Then strItem.sFLG_COFINS = String.Empty
            If strItem.sFLG_CONTROLE Is Nothing Then strItem.sFLG_CONTROLE = String.Empty
            If strItem.sFLG_MOVIMENTACAO Is Nothing Then strItem.sFLG_MOVIMENTACAO = String.Empty
            If strItem.sFLG_OPERACAO Is Nothing Then strItem.sFLG_OPERACAO = String.Empty
            If strItem.sFLG_PIS Is Nothing Then strItem.sFLG_PIS = String.Empty
            If strItem.sFLG_PREMIO Is Nothing Then strItem.sFLG_PREMIO = String.Empty
            If strItem.sFLG_PRIMEIRO Is Nothing Then strItem.sFLG_PRIMEIRO = String.Empty
            If strItem.sIDE_MAQUINA Is Nothing Then strItem.sIDE_MAQUINA = String.Empty
            If strItem.sNRO_CFOP Is Nothing Then strItem.sNRO_CFOP = String.Empty
            If strItem.sNRO_CGCPF Is Nothing Then strItem.sNRO_CGCPF = String.Empty
            If strItem.sNRO_CRM Is Nothing Then strItem.sNRO_CRM = String.Empty
            If strItem.sNRO_LOTE Is Nothing Then strItem.sNRO_LOTE = String.Empty
            If strItem.sNRO_MOVIMENTACAO Is Nothing Then strItem.sNRO_MOVIMENTACAO = String.Empty
            If strItem.sSTS_ITEM_MOVIMENTACAO Is Nothing Then strItem.sSTS_ITEM_MOVIMENTACAO = String.Empty
            ' FLG_KIT is the one field given a non-empty default, so a missing kit flag is stored
            ' as N rather than as an empty string.
            If strItem.sFLG_KIT Is Nothing Then strItem.sFLG_KIT = "N"

            ' The four curve fields are normalized like the others and are written as quoted text
            ' at the end of the VALUES list.
            If strItem.sCURVA_ABCQ Is Nothing Then strItem.sCURVA_ABCQ = String.Empty
            If strItem.sCURVA_ABCV Is Nothing Then strItem.sCURVA_ABCV = String.Empty
            If strItem.sCURVA_RANKQ Is Nothing Then strItem.sCURVA_RANKQ = String.Empty
            If strItem.sCURVA_RANKV Is Nothing Then strItem.sCURVA_RANKV = String.Empty

            ' A row counts as already stored when it has the same movement number, store, movement
            ' flag, fiscal sequence and calendar day. CONVERT style 112 renders the stored date as
            ' yyyymmdd and compares it with the first 8 characters of sDTA_MOVIMENTACAO, so that
            ' string must begin with the date in yyyymmdd form; the time part after it is ignored
            ' here. NOLOCK lets this check read rows that are not yet committed.
            retorno = " IF NOT EXISTS(SELECT COD_PRODUTO FROM TB_ITENS_MOVIMENTACAO (NOLOCK) " & vbCrLf &
                                     " WHERE  " & vbCrLf &
                                     " NRO_MOVIMENTACAO = '" & TextoSql(strItem.sNRO_MOVIMENTACAO) & "' AND  " & vbCrLf &
                                     " CONVERT(VARCHAR,DTA_MOVIMENTACAO,112) = '" & TextoSql(strItem.sDTA_MOVIMENTACAO.Substring(0, 8)) & "' AND  " & vbCrLf &
                                     " IDE_SEQFIS = " & strItem.iIDE_SEQFIS & " AND  " & vbCrLf &
                                     " FLG_MOVIMENTACAO = '" & TextoSql(strItem.sFLG_MOVIMENTACAO) & "' AND  " & vbCrLf &
                                     " COD_LOJA = '" & TextoSql(strItem.sCOD_LOJA) & "') " & vbCrLf &
                                     " BEGIN " & vbCrLf

            ' The column list and the VALUES list are matched only by position. A column added
            ' here needs its value at the same place in the VALUES sequence, and that includes the
            ' three columns filled by the bWeb choice below. Numbers go through ToString with
            ' commas swapped for dots, so a culture that prints 12,5 still yields the SQL literal
            ' 12.5. iIDE_SEQFIS and iDIA_DURACAO are written unquoted.
            retorno += "INSERT INTO TB_ITENS_MOVIMENTACAO( " & vbCrLf &
                        " COD_LOJA, " & vbCrLf &
                        " COD_PRODUTO, " & vbCrLf &
                        " NRO_MOVIMENTACAO, " & vbCrLf &
                        " FLG_MOVIMENTACAO, " & vbCrLf &
                        " DTA_MOVIMENTACAO, " & vbCrLf &
                        " IDE_SEQFIS, " & vbCrLf &
                        " DSC_PRODUTO, " & vbCrLf &
                        " PER_DESC_1, " & vbCrLf &
                        " PER_DESC_2, " & vbCrLf &
                        " PER_DESC_3, " & vbCrLf &
                        " VLR_DESC_1, " & vbCrLf &
                        " VLR_DESC_2, " & vbCrLf &
                        " VLR_DESC_3, " & vbCrLf &
                        " VLR_DESC_CAIXA, " & vbCrLf &
                        " VLR_DESC_TOTAL, " & vbCrLf &
                        " COD_VENDEDOR, " & vbCrLf &
                        " VLR_ITEM, " & vbCrLf &
                        " VLR_LIQUIDO, " & vbCrLf &
                        " VLR_PMU, " & vbCrLf &
                        " QTD_ESTOQUE, " & vbCrLf &
                        " QTD_ESTOQUE_ANTERIOR, " & vbCrLf &
                        " NRO_CRM, " & vbCrLf &
                        " COD_OCORRENCIA_ESTOQUE, " & vbCrLf &
                        " FLG_PREMIO, " & vbCrLf &
                        " STS_ITEM_MOVIMENTACAO, " & vbCrLf &
                        " DIA_DURACAO, " & vbCrLf &
                        " DTA_DURACAO, " & vbCrLf &
                        " IDE_MAQUINA, " & vbCrLf &
                        " VLR_COMPRA, " & vbCrLf &
                        " QTD_EMBALAGEM, " & vbCrLf &
                        " DSC_CLASSIFICACAO, " & vbCrLf &
                        " NRO_CFOP, " & vbCrLf &
                        " VLR_IPI, " & vbCrLf &
                        " COD_TRIBUTACAO, " & vbCrLf &
                        " COD_UNIDADE, " & vbCrLf &
                        " COD_SITUACAO, " & vbCrLf &
                        " PER_TRIBUTACAO, " & vbCrLf &
                        " PER_SITUACAO, " & vbCrLf &
                        " VLR_ICMS, " & vbCrLf &
                        " COD_MVA, " & vbCrLf &
                        " VLR_MVA, " & vbCrLf &
                        " NRO_CGCPF, " & vbCrLf &
                        " QTD_ATENDIDO, " & vbCrLf &
                        " QTD_PEDIDO, " & vbCrLf &
                        " QTD_RECEBIDO, " & vbCrLf &
                        " COD_ORIGEM, " & vbCrLf &
                        " FLG_CGCPF, " & vbCrLf &
                        " DSC_OPERACAO, " & vbCrLf &
                        " COD_PIS, " & vbCrLf &
                        " FLG_PIS, " & vbCrLf &
                        " COD_COFINS, " & vbCrLf &
                        " FLG_COFINS, " & vbCrLf &
                        " FLG_OPERACAO, " & vbCrLf &
                        " VLR_BASE, " & vbCrLf &
                        " VLR_SUBSTITUICAO, " & vbCrLf &
                        " FLG_PRIMEIRO, " & vbCrLf &
                        " FLG_CONTROLE, " & vbCrLf &
                        " NRO_LOTE, " & vbCrLf &
                        " DTA_ULT_ALTERACAO, " & vbCrLf &
                        " COD_ADMINISTRADOR, " & vbCrLf &
                        " VLR_TROCA, " & vbCrLf &
                        " FLG_KIT, " &
                        " CURVA_ABCQ , " & vbCrLf &
                        " CURVA_ABCV , " & vbCrLf &
                        " CURVA_RANKQ , " & vbCrLf &
                        " CURVA_RANKV) " & vbCrLf &
                        " VALUES( " & vbCrLf &
                        " '" & TextoSql(strItem.sCOD_LOJA) & "', " & vbCrLf &
                        " '" & TextoSql(strItem.sCOD_PRODUTO) & "', " & vbCrLf &
                        " '" & TextoSql(strItem.sNRO_MOVIMENTACAO) & "', " & vbCrLf &
                        " '" & TextoSql(strItem.sFLG_MOVIMENTACAO) & "', " & vbCrLf &
                        " '" & TextoSql(strItem.sDTA_MOVIMENTACAO) & "', " & vbCrLf &
                        "" & strItem.iIDE_SEQFIS & ", " & vbCrLf &
                        " '" & TextoSql(strItem.sDSC_PRODUTO) & "', " & vbCrLf &
                        "" & strItem.dPER_DESC_1.ToString.Replace(",", ".") & ", " & vbCrLf &
                        "" & strItem.dPER_DESC_2.ToString.Replace(",", ".") & ", " & vbCrLf &
                        "" & strItem.dPER_DESC_3.ToString.Replace(",", ".") & ", " & vbCrLf &
                        "" & strItem.dVLR_DESC_1.ToString.Replace(",", ".") & ", " & vbCrLf &
                        "" & strItem.dVLR_DESC_2.ToString.Replace(",", ".") & ", " & vbCrLf &
                        "" & strItem.dVLR_DESC_3.ToString.Replace(",", ".") & ", " & vbCrLf &
                        "" & strItem.dVLR_DESC_CAIXA.ToString.Replace(",", ".") & ", " & vbCrLf &
                        "" & strItem.dVLR_DESC_TOTAL.ToString.Replace(",", ".") & ", " & vbCrLf &
                        " '" & TextoSql(strItem.sCOD_VENDEDOR) & "', " & vbCrLf &
                        "" & strItem.dVLR_ITEM.ToString.Replace(",", ".") & ", " & vbCrLf &
                        "" & strItem.dVLR_LIQUIDO.ToString.Replace(",", ".") & ", " & vbCrLf

            ' This fills VLR_PMU, QTD_ESTOQUE and QTD_ESTOQUE_ANTERIOR in that order. With bWeb,
            ' VLR_PMU comes from TB_PRODUTO_ESTOQUE at execution time. A missing product row gives
            ' NULL there, because ISNULL applies only to rows the subquery finds. Stock is lowered
            ' by the ordered quantity: QTD_ESTOQUE 10 and QTD_PEDIDO 3 store 7 and previous stock
            ' 10. Without bWeb, the item's own dVLR_PMU is used and stock is raised instead, so
            ' the same numbers store 13 and previous stock 10.
            retorno += If(bWeb, "(SELECT ISNULL(VALOR_PMU,0) FROM TB_PRODUTO_ESTOQUE WHERE COD_PRODUTO = '" & TextoSql(strItem.sCOD_PRODUTO) & "' AND COD_LOJA = '" & TextoSql(strItem.sCOD_LOJA) & "' ), " & vbCrLf &
                                                 "" & ((strItem.dQTD_ESTOQUE - strItem.dQTD_PEDIDO).ToString.Replace(",", ".")) & ", " & vbCrLf &
                                                 "" & strItem.dQTD_ESTOQUE.ToString.Replace(",", ".") & ", " & vbCrLf, strItem.dVLR_PMU.ToString.Replace(",", ".") & ", " & vbCrLf &
                                                  "" & (strItem.dQTD_PEDIDO + strItem.dQTD_ESTOQUE).ToString.Replace(",", ".") & ", " & vbCrLf &
                                                  "" & strItem.dQTD_ESTOQUE.ToString.Replace(",", ".") & ", " & vbCrLf)

            ' The remaining values follow the column order above. DTA_ULT_ALTERACAO takes
            ' GETDATE() from the server clock instead of the item's sDTA_ULT_ALTERACAO, and
            ' DTA_DURACAO is written as quoted text.
            retorno += " '" & TextoSql(strItem.sNRO_CRM) & "', " & vbCrLf &
                        " '" & TextoSql(strItem.sCOD_OCORRENCIA_ESTOQUE) & "', " & vbCrLf &
                        " '" & TextoSql(strItem.sFLG_PREMIO) & "', " & vbCrLf &
                        " '" & TextoSql(strItem.sSTS_ITEM_MOVIMENTACAO) & "', " & vbCrLf &
                        "" & strItem.iDIA_DURACAO & ", " & vbCrLf &
                        " '" & TextoSql(strItem.sDTA_DURACAO) & "', " & vbCrLf &
                        " '" & TextoSql(strItem.sIDE_MAQUINA) & "', " & vbCrLf &
                        "" & strItem.dVLR_COMPRA.ToString.Replace(",", ".") & ", " & vbCrLf &
                        "" & strItem.dQTD_EMBALAGEM.ToString.Replace(",", ".") & ", " & vbCrLf &
                        " '" & TextoSql(strItem.sDSC_CLASSIFICACAO) & "', " & vbCrLf &
                        " '" & TextoSql(strItem.sNRO_CFOP) & "', " & vbCrLf &
                        "" & strItem.dVLR_IPI.ToString.Replace(",", ".") & ", " & vbCrLf &
                        " '" & TextoSql(strItem.sCOD_TRIBUTACAO) & "', " & vbCrLf &
                        " '" & TextoSql(strItem.sCOD_UNIDADE) & "', " & vbCrLf &
                        " '" & TextoSql(strItem.sCOD_SITUACAO) & "', " & vbCrLf &
                        "" & strItem.dPER_TRIBUTACAO.ToString.Replace(",", ".") & ", " & vbCrLf &
                        "" & strItem.dPER_SITUACAO.ToString.Replace(",", ".") & ", " & vbCrLf &
                        "" & strItem.dVLR_ICMS.ToString.Replace(",", ".") & ", " & vbCrLf &
                        " '" & TextoSql(strItem.sCOD_MVA) & "', " & vbCrLf &
                        "" & strItem.dVLR_MVA.ToString.Replace(",", ".") & ", " & vbCrLf &
                        " '" & TextoSql(strItem.sNRO_CGCPF) & "', " & vbCrLf &
                        "" & strItem.dQTD_ATENDIDO.ToString.Replace(",", ".") & ", " & vbCrLf &
                        "" & strItem.dQTD_PEDIDO.ToString.Replace(",", ".") & ", " & vbCrLf &
                        "" & strItem.dQTD_RECEBIDO.ToString.Replace(",", ".") & ", " & vbCrLf &
                        " '" & TextoSql(strItem.sCOD_ORIGEM) & "', " & vbCrLf &
                        " '" & TextoSql(strItem.sFLG_CGCPF) & "', " & vbCrLf &
                        " '" & TextoSql(strItem.sDSC_OPERACAO) & "', " & vbCrLf &
                        " '" & TextoSql(strItem.sCOD_PIS) & "', " & vbCrLf &
                        " '" & TextoSql(strItem.sFLG_PIS) & "', " & vbCrLf &
                        " '" & TextoSql(strItem.sCOD_COFINS) & "', " & vbCrLf &
                        " '" & TextoSql(strItem.sFLG_COFINS) & "', " & vbCrLf &
                        " '" & TextoSql(strItem.sFLG_OPERACAO) & "', " & vbCrLf &
                        "" & strItem.dVLR_BASE.ToString.Replace(",", ".") & ", " & vbCrLf &
                        "" & strItem.dVLR_SUBSTITUICAO.ToString.Replace(",", ".") & ", " & vbCrLf &
                        "'" & TextoSql(strItem.sFLG_PRIMEIRO) & "' , " & vbCrLf &
                        "'" & TextoSql(strItem.sFLG_CONTROLE) & "', " & vbCrLf &
                        " '" & TextoSql(strItem.sNRO_LOTE) & "', " & vbCrLf &
                        " GETDATE(), " & vbCrLf &
                        " '" & TextoSql(strItem.sCOD_ADMINISTRADOR) & "', " & vbCrLf &
                        "" & strItem.dVLR_TROCA.ToString.Replace(",", ".") & ", " & vbCrLf &
                        " '" & TextoSql(strItem.sFLG_KIT) & "', " & vbCrLf &
                        " '" & TextoSql(strItem.sCURVA_ABCQ) & "', " & vbCrLf &
                        " '" & TextoSql(strItem.sCURVA_ABCV) & "', " & vbCrLf &
                        " '" & TextoSql(strItem.sCURVA_RANKQ) & "', " & vbCrLf &
                        " '" & TextoSql(strItem.sCURVA_RANKV) & "') " & vbCrLf


            'Grava a Ocorrencia da Mudanca de Estoque
            retorno += " INSERT INTO TB_OCORRENCIA( " & vbCrLf &
                       " DSC_OCORRENCIA, " & vbCrLf &
                       " DTA_OCORRENCIA, " & vbCrLf &
                       " COD_LOJA, " & vbCrLf &
                       " COD_TIPO_OCORRENCIA, " & vbCrLf &
                       " COD_RELACIONADO, " & vbCrLf &
                       " DTA_ULT_ALTERACAO, " & vbCrLf &
                       " COD_USUARIO) " & vbCrLf &
                       " VALUES( " & vbCrLf &
                       " 'Alterou Estoque Do Produto de " & (strItem.dQTD_ESTOQUE.ToString.Replace(",", ".")) & " Para " & ((strItem.dQTD_ESTOQUE - strItem.dQTD_PEDIDO).ToString.Replace(",", ".")) & "  Venda: " & TextoSql(strItem.sNRO_MOVIMENTACAO) & " Status: " & TextoSql(strItem.sSTS_ITEM_MOVIMENTACAO) & " Lote: " & sCommandLote.Replace("'", "") & " F6: " & bF6 & "', " & vbCrLf &
                       " '" & TextoSql(strItem.sDTA_MOVIMENTACAO) & "', " & vbCrLf &
                       " '" & TextoSql(strItem.sCOD_LOJA) & "', " & vbCrLf &
                       " 'U', " & vbCrLf &
                       " '" & TextoSql(strItem.sCOD_PRODUTO) & "', " & vbCrLf &
                       " GETDATE(), " & vbCrLf &
                       "'" & TextoSql(sCodUsuario) & "' ) " & vbCrLf


            ' sCommandLote is appended verbatim inside BEGIN...END, so its statements run only
            ' when the item row is inserted. A copy of it, with single quotes removed so it cannot
            ' close that string literal, was placed in the log message above. A Nothing
            ' sCommandLote throws at that Replace and the method returns empty. The log text
            ' reports stock going from QTD_ESTOQUE to QTD_ESTOQUE minus QTD_PEDIDO whatever bWeb
            ' is: 10 and 3 give de 10 Para 7. bF6 is printed as True or False, and
            ' COD_TIPO_OCORRENCIA is fixed at U.
            retorno += sCommandLote & vbCrLf

            ' END closes the block opened after the guard. Without it the batch does not parse and
            ' nothing in it runs.
            retorno += " END " & vbCrLf

        Catch ex As Exception
            ' Any failure, such as the short-date Substring above, throws away the partial text,
            ' so the caller never gets a half-built batch. The exception itself is not passed on.
            retorno = String.Empty
        End Try
        Return retorno
    End Function

    ''' <summary>
    ''' Builds one guarded INSERT into TB_CAIXA for a cash movement. A row with the same store,
    ''' movement timestamp and movement type counts as already present. Unlike InsertItensMov, the
    ''' whole timestamp string is compared, not just its first eight characters.
    ''' </summary>
    Public Shared Function InsertMovCaixa(strMov As ClassEstrutura.TB_VDA_MOVCAIXA) As String

        Dim retorno As String
        Try
            ' Nothing fields become empty strings before the text is built. sCOD_MEIO_PAGAMENTO is
            ' not in this list, but TextoSql still turns a Nothing value into an empty literal for
            ' it.
            If (strMov.sCOD_CAIXA Is Nothing) Then strMov.sCOD_CAIXA = String.Empty
            If (strMov.sCOD_CLIENTE Is Nothing) Then strMov.sCOD_CLIENTE = String.Empty
            If (strMov.sCOD_LOJA Is Nothing) Then strMov.sCOD_LOJA = String.Empty
            If (strMov.sDSC_MOVCAIXA Is Nothing) Then strMov.sDSC_MOVCAIXA = String.Empty
            If (strMov.sDTA_HRA_MOVCAIXA Is Nothing) Then strMov.sDTA_HRA_MOVCAIXA = String.Empty
            If (strMov.sDTA_HRA_VENDA Is Nothing) Then strMov.sDTA_HRA_VENDA = String.Empty
            If (strMov.sNRO_MOVCAIXA Is Nothing) Then strMov.sNRO_MOVCAIXA = String.Empty
            If (strMov.sTIPO_MOVCAIXA Is Nothing) Then strMov.sTIPO_MOVCAIXA = String.Empty

            ' The guard and the INSERT form a single IF statement, and NOLOCK lets the check see
            ' uncommitted rows. VLR_MOVCAIXA is the only unquoted value; it is written with a dot
            ' decimal separator like the numbers in InsertItensMov.
            retorno = " IF NOT EXISTS(SELECT NRO_MOVCAIXA FROM TB_CAIXA (NOLOCK) " & vbCrLf &
                                   "								  WHERE " & vbCrLf &
                                   "								  COD_LOJA = '" & TextoSql(strMov.sCOD_LOJA) & "' AND  " & vbCrLf &
                                   "								  DTA_HRA_MOVCAIXA = '" & TextoSql(strMov.sDTA_HRA_MOVCAIXA) & "' AND " & vbCrLf &
                                   "								  TIPO_MOVCAIXA = '" & TextoSql(strMov.sTIPO_MOVCAIXA) & "' ) " & vbCrLf &
                                   " BEGIN " & vbCrLf &
                                   "		INSERT INTO TB_CAIXA( " & vbCrLf &
                                   "					COD_LOJA, " & vbCrLf &
                                   "					DTA_HRA_VENDA, " & vbCrLf &
                                   "					DTA_HRA_MOVCAIXA, " & vbCrLf &
                                   "					NRO_MOVCAIXA, " & vbCrLf &
                                   "					COD_CAIXA, " & vbCrLf &
                                   "					COD_CLIENTE, " & vbCrLf &
                                   "					DSC_MOVCAIXA, " & vbCrLf &
                                   "					TIPO_MOVCAIXA, " & vbCrLf &
                                   "					VLR_MOVCAIXA, " & vbCrLf &
                                   "               COD_MEIO_PAGAMENTO) " & vbCrLf &
                                   "					VALUES( " & vbCrLf &
                                   "					'" & TextoSql(strMov.sCOD_LOJA) & "', " & vbCrLf &
                                   "					'" & TextoSql(strMov.sDTA_HRA_VENDA) & "', " & vbCrLf &
                                   "					'" & TextoSql(strMov.sDTA_HRA_MOVCAIXA) & "', " & vbCrLf &
                                   "					'" & TextoSql(strMov.sNRO_MOVCAIXA) & "', " & vbCrLf &
                                   "					'" & TextoSql(strMov.sCOD_CAIXA) & "', " & vbCrLf &
                                   "					'" & TextoSql(strMov.sCOD_CLIENTE) & "', " & vbCrLf &
                                   "					'" & TextoSql(strMov.sDSC_MOVCAIXA) & "', " & vbCrLf &
                                   "					'" & TextoSql(strMov.sTIPO_MOVCAIXA) & "', " & vbCrLf &
                                   "					" & strMov.dVLR_MOVCAIXA.ToString.Replace(",", ".") & ", " & vbCrLf &
                                   "               '" & TextoSql(strMov.sCOD_MEIO_PAGAMENTO) & "' ) " & vbCrLf &
                                   " END " & vbCrLf
        Catch ex As Exception
            ' Any exception while building discards the text, so the method returns an empty
            ' string rather than partial SQL.
            retorno = String.Empty
        End Try


        Return retorno
    End Function

    ''' <summary>
    ''' Doubles every single quote so a value cannot end the SQL string literal it is placed in:
    ''' O'Neil becomes O''Neil. Nothing gives an empty string. The function does not add the
    ''' surrounding quotes; each caller writes them around the result.
    ''' </summary>
    Private Shared Function TextoSql(valor As String) As String
        If valor Is Nothing Then Return String.Empty
        Return valor.Replace("'", "''")
    End Function

End Class
