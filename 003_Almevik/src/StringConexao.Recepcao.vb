' Builds SQL command text for goods receiving: a product lookup, stock, lot, order and
' alternative-code updates, and a per-store lock on running a method; callers run the returned
' strings against SQL Server. RecepcaoProduto puts its values straight into the text, quoted
' through TextoSql. The update methods return fixed statements with @-named parameters that the
' caller must bind. The two execution-control scripts work as a pair: one claims or renews control
' of a method for a store in tb_controlar_execucao, and the other releases it only for the caller
' that holds it. Methods wrapped in Try return an empty string when building fails.
Partial Public Class StringConexao


   ''' <summary>
   ''' Returns the product search query for one store. Search values are quoted into the text, so
   ''' nothing needs binding except what the caller adds. The search mode comes from bCodAlter
   ''' first, then sTipo, then the look of sPesquisa. sStatus adds a status filter, and iDias scales
   ''' the demand columns. An empty result means building the text threw.
   ''' </summary>
   Public Shared Function RecepcaoProduto(ByVal sCodLoja As String, ByVal sPesquisa As String, ByVal bCodAlter As Boolean, ByVal sCodFab As String, ByVal sTipo As String, ByVal sStatus As String, ByVal sTipoOper As String, ByVal sEstado As String, ByVal sCnpj As String, ByVal sOper As String, Optional ByVal iDias As Integer = 1, Optional ByVal bEspecial As Boolean = False) As String
      Try

         ' sSql is built in three stages: the select and join block, a WHERE chosen by search
         ' mode, and then the status filter and ORDER BY. Every search branch below appends a
         ' WHERE, and the later " AND ..." fragments rely on it.
         Dim sSql As String
         ' The store code sits in the stock join, so the store filter added later is what drops
         ' products with no stock row there. Decimal columns are cast with ProPublicas.iCasasVlr
         ' and iCasasQtd; for example, iCasasVlr = 2 gives DECIMAL(12,2). With iDias = 30 and a
         ' demand of 2.5, the _DIA column is 75, and a null demand gives 0 because ISNULL wraps
         ' the product. Tax columns take TB_DADOS_OPERACAO when it has a value and fall back to
         ' TB_OPERACAO_FISCAL. That join keys on the fiscal row, so it can only match after the
         ' fiscal row matched.
         sSql = " SELECT " & vbCrLf &
             " TB_PRODUTO_BASICO.COD_PRODUTO, " & vbCrLf &
             " TB_PRODUTO_BASICO.COD_LINHA_PRODUTO, " & vbCrLf &
             " TB_PRODUTO_BASICO.COD_ATRIBUTO_1, " & vbCrLf &
             " TB_PRODUTO_BASICO.COD_ATRIBUTO_2, " & vbCrLf &
             " TB_PRODUTO_BASICO.COD_FABRICANTE, " & vbCrLf &
             " TB_PRODUTO_BASICO.COD_UNIDADE, " & vbCrLf &
             " TB_PRODUTO_BASICO.DSC_PRODUTO, " & vbCrLf &
             " TB_PRODUTO_BASICO.DSC_OBSERVACAO, " & vbCrLf &
             " ISNULL(TB_PRODUTO_BASICO.DSC_TECNICO, TB_PRODUTO_BASICO.DSC_PRODUTO) AS DSC_TECNICO, " & vbCrLf & " TB_PRODUTO_BASICO.COD_GRUPO_PRODUTO, " & vbCrLf &
             " TB_PRODUTO_BASICO.COD_TIPO_PRODUTO, " & vbCrLf &
             " ISNULL(TB_PRODUTO_BASICO.QTA_INFO, 0) AS QTA_INFO, " & vbCrLf &
             " TB_PRODUTO_BASICO.DTA_ULT_ALTERACAO, " & vbCrLf &
             " TB_PRODUTO_BASICO.COD_CLASSIFICACAO, " & vbCrLf &
             " TB_PRODUTO_BASICO.FLAG_ARREDONDAMENTO, " & vbCrLf &
             " ISNULL(TB_PRODUTO_BASICO.NRO_ALTURA, 0) As NRO_ALTURA, " & vbCrLf &
             " ISNULL(TB_PRODUTO_BASICO.NRO_LARGURA, 0) As NRO_LARGURA, " & vbCrLf &
             " ISNULL(TB_PRODUTO_BASICO.NRO_COMPRIMENTO, 0) As NRO_COMPRIMENTO, " & vbCrLf &
             " TB_PRODUTO_BASICO.COD_LARGURA, " & vbCrLf &
             " TB_PRODUTO_BASICO.COD_ALTURA, " & vbCrLf &
             " TB_PRODUTO_BASICO.COD_COMPRIMENTO, " & vbCrLf &
             " TB_PRODUTO_BASICO.FLAG_PROPRIO, " & vbCrLf &
             " (Case When ISNULL(TB_PRODUTO_BASICO.FLAG_ARREDONDAMENTO,'N') = 'S' THEN 'A' ELSE 'T' END) AS FLG_ARREDONDAMENTO, " & vbCrLf &
             " (CASE WHEN ISNULL(TB_PRODUTO_BASICO.FLAG_PROPRIO,'N') = 'S' THEN 'P' ELSE 'T' END) AS FLG_PROPRIO, " & vbCrLf &
             " TB_PRODUTO_BASICO.FLG_REDUCAO, " & vbCrLf &
             " TB_PRODUTO_BASICO.DSC_CEST, " & vbCrLf &
             " TB_PRODUTO_BASICO.COD_UNIDADE_MEDIDA, " & vbCrLf &
             " TB_PRODUTO_ESTOQUE.COD_PRODUTO, " & vbCrLf &
             " TB_PRODUTO_ESTOQUE.COD_LOJA, " & vbCrLf &
             " TB_PRODUTO_ESTOQUE.DTA_COMPRA, " & vbCrLf &
             " TB_PRODUTO_ESTOQUE.DTA_ATUAL, " & vbCrLf &
             " TB_PRODUTO_ESTOQUE.DTA_VALIDADE, " & vbCrLf &
             " TB_PRODUTO_ESTOQUE.FLAG_MAXIMO, " & vbCrLf &
             " TB_PRODUTO_ESTOQUE.FLG_MARGEM, " & vbCrLf &
             " ISNULL(TB_PRODUTO_ESTOQUE.FLAG_KIT,'N') AS FLG_KIT, " & vbCrLf &
             " ISNULL(TB_PRODUTO_ESTOQUE.FLAG_KIT,'N') AS FLAG_KIT, " & vbCrLf &
             " ISNULL(TB_PRODUTO_ESTOQUE.PORCENTO_DESCONTO, 0) AS PORCENTO_DESCONTO, " & vbCrLf &
             " ISNULL(TB_PRODUTO_ESTOQUE.DESCONTO_MAXIMO,0) AS DESCONTO_MAXIMO, " & vbCrLf &
             " ISNULL(TB_PRODUTO_ESTOQUE.VALOR_PRECO_ANTERIOR,0) AS VALOR_PRECO_ANTERIOR, " & vbCrLf &
             " CONVERT(DECIMAL(12," & ProPublicas.iCasasVlr & "),ISNULL(TB_PRODUTO_ESTOQUE.VALOR_VENDA, 0)) AS VALOR_VENDA, " & vbCrLf &
             " ISNULL(TB_PRODUTO_ESTOQUE.VALOR_DESCONTO_1, 0) AS VALOR_DESCONTO_1, " & vbCrLf &
             " CONVERT(DECIMAL(12," & ProPublicas.iCasasVlr & "),ISNULL(TB_PRODUTO_ESTOQUE.VALOR_COMPRA, 0)) AS VALOR_COMPRA, " & vbCrLf &
             " TB_PRODUTO_ESTOQUE.CURVA_ABCQ, " & vbCrLf &
             " TB_PRODUTO_ESTOQUE.CURVA_ABCV, " & vbCrLf &
             " TB_PRODUTO_ESTOQUE.CURVA_RANKQ, " & vbCrLf &
             " TB_PRODUTO_ESTOQUE.CURVA_RANKV, " & vbCrLf &
             " TB_PRODUTO_ESTOQUE.DTA_ESTOQUE_ZERADO, " & vbCrLf &
             " TB_PRODUTO_ESTOQUE.DTA_ULTIMA_COMPRA, " & vbCrLf &
             " TB_PRODUTO_ESTOQUE.DTA_ULTIMA_ENTRADA, " & vbCrLf &
             " TB_PRODUTO_ESTOQUE.DTA_ULTIMA_VENDA, " & vbCrLf &
             " TB_PRODUTO_ESTOQUE.FLAG_ENDERECO, " & vbCrLf &
             " ISNULL(TB_PRODUTO_ESTOQUE.QTA_DEMANDA_CALCULADA * " & iDias & ",0) AS QTA_DEMANDA_CALCULADA_DIA, " & vbCrLf &
             " ISNULL(TB_PRODUTO_ESTOQUE.QTA_DEMANDA_INFORMADA * " & iDias & ",0) AS QTA_DEMANDA_INFORMADA_DIA,  " & vbCrLf &
             " ISNULL(TB_PRODUTO_ESTOQUE.QTA_DEMANDA_CALCULADA, 0) AS QTA_DEMANDA_CALCULADA, " & vbCrLf &
             " ISNULL(TB_PRODUTO_ESTOQUE.QTA_DEMANDA_INFORMADA, 0) AS QTA_DEMANDA_INFORMADA, " & vbCrLf &
             " ISNULL(TB_PRODUTO_ESTOQUE.QTA_EMPE, 0) AS QTA_EMPE, " & vbCrLf &
             " ISNULL(TB_PRODUTO_ESTOQUE.QTA_FALTA, 0) AS QTA_FALTA, " & vbCrLf &
             " CONVERT(DECIMAL(11," & ProPublicas.iCasasQtd & "),ISNULL(TB_PRODUTO_ESTOQUE.QTA_ESTOQUE, 0)) AS QTA_ESTOQUE, " & vbCrLf &
             " ISNULL(TB_PRODUTO_ESTOQUE.QTA_ESTOQUE_MINIMO, 0) AS QTA_ESTOQUE_MINIMO, " & vbCrLf &
             " ISNULL(TB_PRODUTO_ESTOQUE.QTA_PENDENTE, 0) AS QTA_PENDENTE, " & vbCrLf &
             " ISNULL(TB_PRODUTO_ESTOQUE.VALOR_PMU, 0) AS VALOR_PMU, " & vbCrLf &
             " TB_PRODUTO_ESTOQUE.COD_LOTE, " & vbCrLf &
             " TB_PRODUTO_ESTOQUE.FLAG_ETIQUETA, " & vbCrLf &
             " TB_PRODUTO_ESTOQUE.FLAG_CONTROLE, " & vbCrLf &
             " TB_PRODUTO_ESTOQUE.DTA_ALTERACAO_VALOR, " & vbCrLf &
             " TB_PRODUTO_ESTOQUE.DTA_ULT_ALTERACAO, " & vbCrLf &
             " ISNULL(TB_PRODUTO_ESTOQUE.QTA_EMBALAGEM,1) AS QTA_EMBALAGEM, " & vbCrLf &
             " ISNULL(TB_PRODUTO_ESTOQUE.PER_MARGEM,1) AS PER_MARGEM, " & vbCrLf &
             " ISNULL(TB_PRODUTO_ESTOQUE.PER_CONVERSOR, 1) AS PER_CONVERSOR, " & vbCrLf &
             " TB_PRODUTO_ESTOQUE.STATUS_PRODUTO, " & vbCrLf &
             " TB_PRODUTO_DETALHE.DSC_DETALHE, " & vbCrLf &
             " TB_PRODUTO_DETALHE.DSC_OBS1, " & vbCrLf &
             " TB_PRODUTO_DETALHE.COD_DETALHE, " & vbCrLf &
             " TB_EMPRESAS.DSC_LOJA, " & vbCrLf &
             " ISNULL(TB_PRODUTO_RELACIONA.QTA_DETALHE,0) AS QTA_DETALHE, " & vbCrLf &
             " @CODALTERNATIVO, " & vbCrLf &
             " TB_PRODUTO_ESTOQUE.COD_ENDERECO_PRODUTO, " & vbCrLf &
             " ISNULL(TB_MVA.PER_ESTADUAL, 0 ) AS PER_ESTADUAL, " & vbCrLf &
             " ISNULL(TB_MVA.PER_INTER_ESTADUAL, 0) AS PER_INTER_ESTADUAL, " & vbCrLf &
             " TB_FABRICANTE.DSC_FANTASIA, " & vbCrLf &
             " TB_ATRIBUTO_1.DSC_ATRIBUTO_1, " & vbCrLf &
             " TB_ATRIBUTO_2.DSC_ATRIBUTO_2, " & vbCrLf &
             " TB_TIPO_PRODUTO.DSC_TIPO_PRODUTO, " & vbCrLf &
             " TB_ENDERECO_PRODUTO.DSC_ENDERECO_PRODUTO, " & vbCrLf &
             " (CASE WHEN TB_DADOS_OPERACAO.COD_SITUACAO IS NOT NULL THEN TB_DADOS_OPERACAO.COD_SITUACAO ELSE TB_OPERACAO_FISCAL.COD_SITUACAO END) AS COD_SITUACAO,  " & vbCrLf &
             " ISNULL((CASE WHEN TB_DADOS_OPERACAO.PER_TRIBUTACAO IS NOT NULL THEN TB_DADOS_OPERACAO.PER_TRIBUTACAO ELSE TB_OPERACAO_FISCAL.PER_TRIBUTACAO END),0) AS PER_TRIBUTACAO,  " & vbCrLf &
             " (CASE WHEN TB_DADOS_OPERACAO.COD_TRIBUTACAO IS NOT NULL THEN TB_DADOS_OPERACAO.COD_TRIBUTACAO ELSE TB_OPERACAO_FISCAL.COD_TRIBUTACAO END) AS COD_TRIBUTACAO,  " & vbCrLf &
             " ISNULL((CASE WHEN TB_DADOS_OPERACAO.PER_TRIBUTACAO IS NOT NULL THEN TB_DADOS_OPERACAO.PER_TRIBUTACAO ELSE TB_OPERACAO_FISCAL.PER_TRIBUTACAO END),0) AS TRIBUTACAO,  " & vbCrLf & " ISNULL(TB_OPERACAO_FISCAL.VLR_IPI,0) AS VALOR_IPI, " & vbCrLf & " TB_OPERACAO_FISCAL.COD_SITUACAO, " & vbCrLf &
             " TB_CLASSIFICACAO.DSC_CLASSIFICACAO, " & vbCrLf &
             " TB_LINHA_PRODUTO.DSC_LINHA_PRODUTO " & vbCrLf &
             " FROM TB_PRODUTO_BASICO (NOLOCK) " & vbCrLf &
             " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE (NOLOCK) ON " & vbCrLf &
             " TB_PRODUTO_BASICO.COD_PRODUTO=TB_PRODUTO_ESTOQUE.COD_PRODUTO AND " & vbCrLf &
             " TB_PRODUTO_ESTOQUE.COD_LOJA = '" & TextoSql(Trim(sCodLoja)) & "' " & vbCrLf &
             " LEFT OUTER JOIN TB_FABRICANTE (NOLOCK) ON " & vbCrLf &
             " TB_FABRICANTE.COD_FABRICANTE=TB_PRODUTO_BASICO.COD_FABRICANTE " & vbCrLf &
             " LEFT OUTER JOIN TB_PRODUTO_RELACIONA (NOLOCK) ON " & vbCrLf &
             " TB_PRODUTO_BASICO.COD_PRODUTO = TB_PRODUTO_RELACIONA.COD_PRODUTO " & vbCrLf &
             " LEFT OUTER JOIN TB_PRODUTO_DETALHE (NOLOCK) ON " & vbCrLf &
             " TB_PRODUTO_RELACIONA.COD_DETALHE = TB_PRODUTO_DETALHE.COD_DETALHE " & vbCrLf &
             " LEFT OUTER JOIN TB_EMPRESAS (NOLOCK) ON " & vbCrLf &
             " TB_PRODUTO_ESTOQUE.COD_LOJA=TB_EMPRESAS.COD_LOJA " & vbCrLf &
             " LEFT OUTER JOIN TB_OPERACAO_FISCAL (NOLOCK) ON " & vbCrLf &
             " TB_OPERACAO_FISCAL.COD_CLASSIFICACAO = TB_PRODUTO_BASICO.COD_CLASSIFICACAO AND " & vbCrLf &
             " TB_OPERACAO_FISCAL.COD_LOJA = TB_PRODUTO_ESTOQUE.COD_LOJA AND " & vbCrLf &
             " TB_OPERACAO_FISCAL.FLG_ESTADO = '" & TextoSql(sEstado) & "' AND " & vbCrLf &
             " TB_OPERACAO_FISCAL.FLG_OPERACAO = '" & TextoSql(sOper) & "' AND " & vbCrLf &
             " TB_OPERACAO_FISCAL.FLG_TIPO_OPERACAO = '" & TextoSql(sTipoOper) & "' AND " & vbCrLf &
             " TB_OPERACAO_FISCAL.FLG_CNPJ = '" & TextoSql(sCnpj) & "' " & vbCrLf &
             " LEFT OUTER JOIN TB_DADOS_OPERACAO (NOLOCK) ON " & vbCrLf &
             " TB_DADOS_OPERACAO.COD_CLASSIFICACAO = TB_PRODUTO_BASICO.COD_CLASSIFICACAO AND " & vbCrLf &
             " TB_DADOS_OPERACAO.FLG_TIPO_OPERACAO = TB_OPERACAO_FISCAL.FLG_TIPO_OPERACAO AND " & vbCrLf &
             " TB_DADOS_OPERACAO.FLG_OPERACAO = TB_OPERACAO_FISCAL.FLG_OPERACAO AND " & vbCrLf &
             " TB_DADOS_OPERACAO.FLG_CGCPF = TB_OPERACAO_FISCAL.FLG_CGCPF AND " & vbCrLf &
             " TB_DADOS_OPERACAO.FLG_ESTADO = TB_OPERACAO_FISCAL.FLG_ESTADO AND " & vbCrLf &
             " TB_DADOS_OPERACAO.COD_LOJA = TB_OPERACAO_FISCAL.COD_LOJA AND " & vbCrLf &
             " TB_DADOS_OPERACAO.COD_PRODUTO = TB_PRODUTO_BASICO.COD_PRODUTO " & vbCrLf &
             " LEFT OUTER JOIN TB_CLASSIFICACAO (NOLOCK) ON " & vbCrLf &
             " TB_CLASSIFICACAO.COD_CLASSIFICACAO = TB_PRODUTO_BASICO.COD_CLASSIFICACAO " & vbCrLf &
             " LEFT OUTER JOIN TB_MVA (NOLOCK) ON " & vbCrLf &
             " TB_MVA.COD_MVA = TB_OPERACAO_FISCAL.COD_MVA  AND " & vbCrLf &
             " TB_MVA.COD_LOJA = TB_OPERACAO_FISCAL.COD_LOJA " & vbCrLf &
             " LEFT OUTER JOIN TB_ATRIBUTO_1 (NOLOCK) ON " & vbCrLf &
             " TB_ATRIBUTO_1.COD_ATRIBUTO_1 = TB_PRODUTO_BASICO.COD_ATRIBUTO_1 " & vbCrLf &
             " LEFT OUTER JOIN TB_ATRIBUTO_2 (NOLOCK) ON " & vbCrLf &
             " TB_ATRIBUTO_2.COD_ATRIBUTO_2 = TB_PRODUTO_BASICO.COD_ATRIBUTO_2 " & vbCrLf &
             " LEFT OUTER JOIN TB_TIPO_PRODUTO (NOLOCK) ON " & vbCrLf &
             " TB_TIPO_PRODUTO.COD_TIPO_PRODUTO = TB_PRODUTO_BASICO.COD_TIPO_PRODUTO " & vbCrLf &
             " LEFT OUTER JOIN TB_ENDERECO_PRODUTO (NOLOCK) ON " & vbCrLf &
             " TB_ENDERECO_PRODUTO.COD_ENDERECO_PRODUTO = TB_PRODUTO_ESTOQUE.COD_ENDERECO_PRODUTO " & vbCrLf &
             " LEFT OUTER JOIN TB_LINHA_PRODUTO (NOLOCK) ON " & vbCrLf &
             " TB_LINHA_PRODUTO.COD_LINHA_PRODUTO = TB_PRODUTO_BASICO.COD_LINHA_PRODUTO " & vbCrLf

         ' Search by alternative code. sPesquisa is the alternative code and sCodFab the
         ' manufacturer it belongs to. sCodFab.Trim throws when sCodFab is Nothing, which lands in
         ' the Catch and yields an empty string.
         If bCodAlter Then
            ' @CODALTERNATIVO in the select list is a text marker, not a bound parameter. Both
            ' branches replace it, so the returned SQL never contains it.
            sSql = sSql.Replace("@CODALTERNATIVO", "TB_CODIGO_ALTERNATIVO.COD_ALTERNATIVO")
            sSql = sSql & " LEFT OUTER JOIN TB_CODIGO_ALTERNATIVO (NOLOCK) ON " & vbCrLf &
            " TB_PRODUTO_ESTOQUE.COD_PRODUTO = TB_CODIGO_ALTERNATIVO.COD_PRODUTO AND " & vbCrLf &
            " TB_PRODUTO_ESTOQUE.COD_LOJA = TB_CODIGO_ALTERNATIVO.COD_LOJA AND " & vbCrLf &
            " TB_CODIGO_ALTERNATIVO.COD_FABRICANTE = '" & TextoSql(sCodFab.Trim) & "' " & vbCrLf

            ' Filtering on a column of the left-joined TB_CODIGO_ALTERNATIVO drops every product
            ' with no matching alternative code. The result is only products carrying exactly that
            ' code for this store and manufacturer.
            sSql = sSql & " WHERE " & vbCrLf &
            " TB_CODIGO_ALTERNATIVO.COD_ALTERNATIVO = '" & TextoSql(Trim(sPesquisa)) & "' AND" & vbCrLf &
            " TB_PRODUTO_ESTOQUE.COD_LOJA = '" & TextoSql(Trim(sCodLoja)) & "' "
         Else
            ' Without the join, the alternative code comes from a correlated TOP 1 subquery. Each
            ' product then yields at most one code and the row count is not multiplied by the
            ' number of codes.
            sSql = sSql.Replace("@CODALTERNATIVO", "(SELECT TOP 1 COD_ALTERNATIVO FROM TB_CODIGO_ALTERNATIVO (NOLOCK) " & vbCrLf &
            " WHERE  " & vbCrLf &
            " COD_PRODUTO = TB_PRODUTO_ESTOQUE.COD_PRODUTO AND " & vbCrLf &
            " COD_LOJA = TB_PRODUTO_ESTOQUE.COD_LOJA AND " & vbCrLf &
            " TB_CODIGO_ALTERNATIVO.COD_FABRICANTE = '" & TextoSql(sCodFab) & "') AS COD_ALTERNATIVO")

            ' VB treats Nothing as equal to "", so a Nothing sTipo or sPesquisa also takes these
            ' paths.
            If sTipo = "" Then
               If sPesquisa <> "" Then
                  ' When TestNumero accepts the first character, the search is an exact product
                  ' code. For example, "123" becomes COD_PRODUTO = '123', while "PARAF" falls
                  ' through to a description search.
                  If sPesquisa.Trim <> String.Empty AndAlso Auxiliares.Publicas.objAUX.TestNumero(sPesquisa.Substring(0, 1)) Then
                     sSql = sSql & " WHERE TB_PRODUTO_BASICO.COD_PRODUTO = '" & TextoSql(Trim(sPesquisa)) & "' "
                  Else
                     ' bEspecial widens the description search from a prefix match ('PARAF%') to a
                     ' contains match ('%PARAF%').
                     If bEspecial Then
                        sSql = sSql & " WHERE DSC_PRODUTO like '%" & TextoSql(Trim(sPesquisa)) & "%' "
                     Else
                        sSql = sSql & " WHERE DSC_PRODUTO like '" & TextoSql(Trim(sPesquisa)) & "%' "
                     End If
                  End If
                  ' Whichever WHERE was chosen above, the result is limited to products with a
                  ' stock row in this store.
                  sSql = sSql & " AND TB_PRODUTO_ESTOQUE.COD_LOJA = '" & TextoSql(Trim(sCodLoja)) & "' "
               Else
                  ' With no search text, the query returns every product stocked in the store.
                  sSql = sSql & " WHERE TB_PRODUTO_ESTOQUE.COD_LOJA = '" & TextoSql(Trim(sCodLoja)) & "'"
               End If
            Else
               ' sTipo is compared upper-cased, so "c" and "C" both search by exact code and "d"
               ' and "D" by exact description. Any other value uses WHERE 1 = 1, so the store
               ' filter that follows can start with AND.
               Select Case sTipo.ToUpper
                  Case "C"
                     sSql = sSql & " WHERE " & vbCrLf &
                        " TB_PRODUTO_BASICO.COD_PRODUTO = '" & TextoSql(Trim(sPesquisa)) & "' "
                  Case "D"
                     sSql = sSql & " WHERE " & vbCrLf &
                        " TB_PRODUTO_BASICO.DSC_PRODUTO = '" & TextoSql(Trim(sPesquisa)) & "' "
                  Case Else
                     sSql = sSql & " WHERE 1 = 1 "
               End Select

               ' A WHERE has been appended in each case above, so the store filter is added here
               ' for every sTipo.
               If sSql.IndexOf("WHERE") >= 0 Then
                  sSql = sSql & " AND TB_PRODUTO_ESTOQUE.COD_LOJA = '" & TextoSql(Trim(sCodLoja)) & "' "
               End If
            End If
         End If

         ' The status filter is appended for "A" or "E", or whenever StatusPedido() returns an
         ' empty string. In that last case the filter compares STATUS_PRODUTO with whatever
         ' sStatus holds, including an empty value.
         If sStatus = "A" OrElse sStatus = "E" OrElse StatusPedido() = String.Empty Then
            sSql = sSql & " AND STATUS_PRODUTO = '" & TextoSql(Trim(sStatus)) & "' " & vbCrLf
         End If

         ' ORDER BY must stay last, after every WHERE and AND fragment.
         sSql = sSql & "ORDER BY DSC_PRODUTO "

         Return sSql

      Catch ex As Exception
         ' Callers get an empty string instead of an exception, so they must check for it before
         ' executing.
         Return String.Empty
      End Try

   End Function

   Public Shared Function RecUpdateAlternativo() As String
      Try

         Dim sSql As String
         sSql = " UPDATE TB_CODIGO_ALTERNATIVO SET" & vbCrLf &
         " STATUS_ALTERNATIVO = 'A'," & vbCrLf &
         " DTA_ULT_ALTERACAO = GETDATE()" & vbCrLf &
         " WHERE " & vbCrLf &
         " COD_ALTERNATIVO = @CODALTERNATIVO AND" & vbCrLf &
         " COD_PRODUTO = @CODPRODUTO AND " & vbCrLf &
         " COD_LOJA = @CODLOJA AND " & vbCrLf &
         " COD_FABRICANTE = @CODFABRICANTE "

         Return sSql

      Catch ex As Exception
         Return String.Empty
      End Try

   End Function

   ''' <summary>
   ''' Returns a parameterised UPDATE for one product's stock row in one store. It adds the received
   ''' quantity, sets the last purchase date and the unit cost, and stamps the change time.
   ''' </summary>
   Public Shared Function UpdateEstoque() As String

      Try

         Dim sSql As String

         ' @ENTRADA is added to the current stock, and a null stock counts as 0. With stock 10 and
         ' @ENTRADA 5 the new value is 15; with a null stock it is 5. A negative @ENTRADA lowers
         ' the stock. VALOR_PMU is overwritten with @VALORPMU as given, not computed here.
         sSql = " UPDATE " & vbCrLf &
         " TB_PRODUTO_ESTOQUE SET " & vbCrLf &
         " QTA_ESTOQUE = ISNULL(QTA_ESTOQUE,0) + @ENTRADA, " & vbCrLf &
         " DTA_ULTIMA_COMPRA = @DTAULTIMACOMPRA, " & vbCrLf &
         " DTA_ULT_ALTERACAO = GETDATE(), " & vbCrLf &
         " VALOR_PMU = @VALORPMU " & vbCrLf &
         " WHERE " & vbCrLf &
         " COD_LOJA = @CODLOJA AND " & vbCrLf &
         " COD_PRODUTO = @CODPRODUTO "

         Return sSql

      Catch ex As Exception
         Return String.Empty
      End Try

   End Function

   ''' <summary>
   ''' Returns a parameterised UPDATE that rewrites one lot row.
   ''' </summary>
   Public Shared Function UpdateLoteN() As String

      Try

         Dim sSql As String

         ' The row is found by its previous lot number and expiry date (@NROLOTEANT,
         ' @DTAVENCIMENTOANT), so both can be changed. @CODPRODUTO and @CODLOJA appear in both SET
         ' and WHERE, so a matched row keeps its product and store.
         sSql = " UPDATE TB_LOTE SET " & vbCrLf &
         " NRO_LOTE = @NROLOTE, " & vbCrLf &
         " COD_PRODUTO = @CODPRODUTO, " & vbCrLf &
         " STATUS_LOTE = @STATUSLOTE, " & vbCrLf &
         " QTA_LOTE = @QTALOTE, " & vbCrLf &
         " DTA_VENCIMENTO = @DTAVENCIMENTO, " & vbCrLf &
         " DTA_FABRICACAO = @DTAFABRICACAO, " & vbCrLf &
         " COD_LOJA =@CODLOJA, " & vbCrLf &
         " DTA_ULT_ALTERACAO = GETDATE() " & vbCrLf &
         " WHERE " & vbCrLf &
         " COD_PRODUTO = @CODPRODUTO AND" & vbCrLf &
         " COD_LOJA = @CODLOJA AND " & vbCrLf &
         " DTA_VENCIMENTO = @DTAVENCIMENTOANT AND " & vbCrLf &
         " NRO_LOTE = @NROLOTEANT "

         Return sSql

      Catch ex As Exception
         Return String.Empty
      End Try

   End Function

   ''' <summary>
   ''' Returns a parameterised UPDATE of an order's header: dates, status, discount percentages and
   ''' values, freight, taxes and totals. The row is keyed by store, order number, COD_RELACIONA and
   ''' IDE_PEDIDO. All twenty-two SET parameters plus the four keys must be bound, because every
   ''' listed column is overwritten.
   ''' </summary>
   Public Shared Function UpdatePedido() As String

      Try

         Dim sSql As String

         sSql = " UPDATE TB_PEDIDO SET " & vbCrLf &
         " COD_USER = @CODUSER, " & vbCrLf &
         " DTA_EMISSAO = @DTAEMISSAO, " & vbCrLf &
         " DTA_ENTREGA = @DTAENTREGA, " & vbCrLf &
         " FLAG_TAB = @FLAGTAB, " & vbCrLf &
         " STATUS_PEDIDO = @STATUSPEDIDO, " & vbCrLf &
         " PER_DESF = @PERDESF, " & vbCrLf &
         " PER_DES1 = @PERDES1, " & vbCrLf &
         " PER_DES2 = @PERDES2, " & vbCrLf &
         " PER_DES3 = @PERDES3, " & vbCrLf &
         " VLR_FRETE = @VLRFRETE, " & vbCrLf &
         " VLR_RETIDO = @VLRRETIDO, " & vbCrLf &
         " VLR_OUTROS = @VLROUTROS, " & vbCrLf &
         " VLR_SUBSTITUICAO = @VLRSUBSTITUICAO, " & vbCrLf &
         " VLR_BRUTO = @VLRBRUTO, " & vbCrLf &
         " VLR_LIQUIDO = @VLRLIQUIDO, " & vbCrLf &
         " VLR_IPI = @VLRIPI, " & vbCrLf &
         " VLR_REPASSE = @VLRREPASSE, " & vbCrLf &
         " VLR_DESF = @VLRDESF, " & vbCrLf &
         " VLR_DES1 = @VLRDES1, " & vbCrLf &
         " VLR_DES2 = @VLRDES2, " & vbCrLf &
         " VLR_DES3 = @VLRDES3, " & vbCrLf &
         " FLAG_PEDIDO = @FLAGPEDIDO " & vbCrLf &
         " WHERE " & vbCrLf &
         " COD_LOJA  = @CODLOJA AND " & vbCrLf &
         " NRO_PEDIDO = @NROPEDIDO AND " & vbCrLf &
         " COD_RELACIONA = @CODRELACIONA AND " & vbCrLf &
         " IDE_PEDIDO = @IDEPEDIDO "

         Return sSql

      Catch ex As Exception
         Return String.Empty
      End Try

   End Function

   ''' <summary>
   ''' Returns an UPDATE that adds a received quantity to one active lot, with values quoted into
   ''' the text rather than bound. nMovimenta is optional and is written only when non-empty.
   ''' </summary>
   Public Shared Function UpdateQtdLote(ByVal dQtd As Decimal, ByVal sCodProd As String, ByVal sCodLote As String, ByVal scodloja As String, ByVal dtVencimento As Date, ByVal dtFabricacao As Date,
                                        Optional ByVal nMovimenta As String = "") As String

      ' oData formats the dates through DToST. It is created before the Try, so a failure here is
      ' not turned into an empty string.
      Dim oData As New Auxiliares.Data

      Try

         Dim sSql As String

         ' The added amount is dQtd times the product's QTA_EMBALAGEM in this store, taken as 1
         ' when null. With dQtd 2.5 and QTA_EMBALAGEM 12, the lot grows by 30. Replacing "," with
         ' "." keeps the literal in SQL decimal form when the current culture writes 2,5. If the
         ' store has no stock row for the product, the subquery gives NULL and so does the sum.
         sSql = " UPDATE TB_LOTE SET " & vbCrLf &
       " QTA_LOTE = QTA_LOTE + ( SELECT ISNULL(QTA_EMBALAGEM,1) * " & dQtd.ToString().Replace(",", ".") & " FROM TB_PRODUTO_ESTOQUE " & vbCrLf &
       " WHERE " & vbCrLf &
       " COD_LOJA = '" & TextoSql(scodloja) & "' AND " & vbCrLf &
       " COD_PRODUTO = '" & TextoSql(sCodProd) & "'), " & vbCrLf &
       " DTA_VENCIMENTO = '" & oData.DToST(dtVencimento, False) & "'," & vbCrLf &
       " DTA_FABRICACAO = '" & oData.DToST(dtFabricacao, False) & "',"

         ' Each SET fragment ends with a comma, and DTA_ULT_ALTERACAO comes last without one. Any
         ' optional column must therefore be added before it.
         If nMovimenta <> "" Then
            sSql = sSql & " NRO_MOVIMENTACAO = '" & TextoSql(nMovimenta) & "',"
         End If
         ' Only lots whose status is 'A' match; a null status is read as 'E' and is skipped. The
         ' vencimento and fabricacao dates are set to the same values the WHERE requires, so they
         ' stay unchanged on the matched row.
         sSql = sSql & " DTA_ULT_ALTERACAO = GETDATE() " & vbCrLf &
       " WHERE " & vbCrLf &
       " COD_PRODUTO = '" & TextoSql(sCodProd) & "' AND" & vbCrLf &
       " COD_LOJA = '" & TextoSql(scodloja) & "' AND " & vbCrLf &
       " NRO_LOTE = '" & TextoSql(sCodLote) & "' AND " & vbCrLf &
       " ISNULL(STATUS_LOTE,'E') = 'A' AND " & vbCrLf &
       " DTA_FABRICACAO = '" & oData.DToST(dtFabricacao, False) & "' AND " & vbCrLf &
       " DTA_VENCIMENTO = '" & oData.DToST(dtVencimento, False) & "'" & vbCrLf

         Return sSql

      Catch ex As Exception
         Return String.Empty
      End Try

   End Function

   Public Shared Function ScriptControlaExecucaoMetodoAutorizar()

      ' First use inserts the row with the caller's flag and the current time. After that, the row
      ' is read under XLOCK so concurrent callers wait. A different non-empty holder keeps control
      ' while the elapsed minutes stay within its num_timeout. For example, holder 'X' starts at
      ' 10:00 with timeout 5; caller 'Y' at 10:04 gets 'X' back, while at 10:07 'Y' takes over
      ' with a new start time. A null start date counts as timeout+1 minutes ago, so it is already
      ' expired. A renewal by the same holder keeps the original start. The empty catch lets the
      ' final select and commit run anyway.
      Return "" &
         " begin transaction " & vbCrLf &
         " " & vbCrLf &
         " -- variaveis de controle do script " & vbCrLf &
         " declare @flgcontroletabela varchar(250) = '' " & vbCrLf &
         " declare @numtimeouttabela int " & vbCrLf &
         " declare @datebd datetime = getdate() " & vbCrLf &
         " declare @dtainiciocontrole datetime " & vbCrLf &
         " " & vbCrLf &
         " begin try " & vbCrLf &
         "    if not exists( " & vbCrLf &
         "          select top 1 " & vbCrLf &
         "                cod_metodo " & vbCrLf &
         "             from " & vbCrLf &
         "                tb_controlar_execucao " & vbCrLf &
         "             where " & vbCrLf &
         "                cod_loja = @codloja " & vbCrLf &
         "                and cod_metodo = @codmetodo) " & vbCrLf &
         "    begin " & vbCrLf &
         "       set @dtainiciocontrole = @datebd " & vbCrLf &
         "       insert into tb_controlar_execucao " & vbCrLf &
         "       ( " & vbCrLf &
         "          cod_loja, " & vbCrLf &
         "          cod_metodo, " & vbCrLf &
         "          dsc_metodo, " & vbCrLf &
         "          flg_controle, " & vbCrLf &
         "          num_timeout, " & vbCrLf &
         "          dta_inicio_controle " & vbCrLf &
         "       ) " & vbCrLf &
         "       values " & vbCrLf &
         "       ( " & vbCrLf &
         "          @codloja, " & vbCrLf &
         "          @codmetodo, " & vbCrLf &
         "          @dscmetodo, " & vbCrLf &
         "          @flgcontrole, " & vbCrLf &
         "          @numtimeout, " & vbCrLf &
         "          @dtainiciocontrole " & vbCrLf &
         "       ) " & vbCrLf &
         " " & vbCrLf &
         "    end " & vbCrLf &
         "    else " & vbCrLf &
         "    begin " & vbCrLf &
         "       select top 1 " & vbCrLf &
         "             @flgcontroletabela = isnull(flg_controle, ''), " & vbCrLf &
         "             @numtimeouttabela = num_timeout, " & vbCrLf &
         "             @dtainiciocontrole = " & vbCrLf &
         "             isnull(dta_inicio_controle, dateadd(minute, (num_timeout + 1) * -1, getdate())) " & vbCrLf &
         "          from " & vbCrLf &
         "             tb_controlar_execucao with (XLOCK, ROWLOCK) " & vbCrLf &
         "          where " & vbCrLf &
         "             cod_loja = @codloja " & vbCrLf &
         "             and cod_metodo = @codmetodo " & vbCrLf &
         "       -- se controles diferentes, verificar timeout (controle vazio pode executar) " & vbCrLf &
         "       if (@flgcontroletabela <> '' and @flgcontroletabela <> @flgcontrole) " & vbCrLf &
         "       begin " & vbCrLf &
         "          set @numtimeout = datediff(MINUTE, @dtainiciocontrole, @datebd) " & vbCrLf &
         "          -- se nao deu ainda timeout, continua com os dados da tabela " & vbCrLf &
         "          if (@numtimeout <= @numtimeouttabela) " & vbCrLf &
         "          begin " & vbCrLf &
         "             set @flgcontrole = @flgcontroletabela " & vbCrLf &
         " " & vbCrLf &
         "          end " & vbCrLf &
         "        else " & vbCrLf &
         "        begin " & vbCrLf &
         "           set @dtainiciocontrole = @datebd -- inicia nova data/hora " & vbCrLf &
         " " & vbCrLf &
         "        end " & vbCrLf &
         " " & vbCrLf &
         "      end " & vbCrLf &
         "      else " & vbCrLf &
         "      begin " & vbCrLf &
         "         -- ta pegando agora o controle da execucao " & vbCrLf &
         "         if (@flgcontroletabela = '') " & vbCrLf &
         "         begin " & vbCrLf &
         "            set @dtainiciocontrole = @datebd -- inicia nova data/hora " & vbCrLf &
         " " & vbCrLf &
         "         end " & vbCrLf &
         " " & vbCrLf &
         "      end " & vbCrLf &
         "      update " & vbCrLf &
         "            tb_controlar_execucao " & vbCrLf &
         "         set " & vbCrLf &
         "            flg_controle = @flgcontrole, " & vbCrLf &
         "            dta_inicio_controle = @dtainiciocontrole " & vbCrLf &
         "         where " & vbCrLf &
         "            cod_loja = @codloja " & vbCrLf &
         "            and cod_metodo = @codmetodo " & vbCrLf &
         " " & vbCrLf &
         "    end " & vbCrLf &
         " " & vbCrLf &
         " end try " & vbCrLf &
         " begin catch " & vbCrLf &
         "    --print ERROR_NUMBER() " & vbCrLf &
         "    --print ERROR_MESSAGE() " & vbCrLf &
         " " & vbCrLf &
         " end catch " & vbCrLf &
         " select " & vbCrLf &
         "    isnull(dsc_metodo, '') as dsc_metodo, " & vbCrLf &
         "    isnull(flg_controle, '') as flg_controle, " & vbCrLf &
         "    num_timeout, " & vbCrLf &
         "    isnull(dta_inicio_controle, @datebd) as dta_inicio_controle " & vbCrLf &
         " from " & vbCrLf &
         "    tb_controlar_execucao " & vbCrLf &
         " where " & vbCrLf &
         "    cod_loja = @codloja " & vbCrLf &
         "    and cod_metodo = @codmetodo " & vbCrLf &
         " " & vbCrLf &
         " commit transaction " & vbCrLf &
         " " & vbCrLf
   End Function


   ''' <summary>
   ''' Returns an UPDATE that releases the control taken by ScriptControlaExecucaoMetodoAutorizar.
   ''' </summary>
   Public Shared Function UpdateControlaExecucaoMetodoLiberado()

      ' The flg_controle = @flgcontrole condition makes the release apply only to the current
      ' holder. A caller whose control was taken over after a timeout leaves the new holder alone.
      ' The cleared flag and null date let the next authorize call take control with a fresh start
      ' time.
      Return "" &
         " update " & vbCrLf &
         "       tb_controlar_execucao " & vbCrLf &
         "    set " & vbCrLf &
         "       flg_controle = '', " & vbCrLf &
         "       dta_inicio_controle = null " & vbCrLf &
         "    where " & vbCrLf &
         "       cod_loja = @codloja " & vbCrLf &
         "       and cod_metodo = @codmetodo " & vbCrLf &
         "       and flg_controle = @flgcontrole " & vbCrLf &
         " " & vbCrLf

   End Function

   ''' <summary>
   ''' Quotes text for a SQL literal by doubling single quotes, so D'AGUA becomes D''AGUA. Nothing
   ''' becomes an empty string, and callers that also Trim rely on that.
   ''' </summary>
   Private Shared Function TextoSql(ByVal sValor As String) As String
      If sValor Is Nothing Then Return String.Empty
      Return sValor.Replace("'", "''")
   End Function

End Class
