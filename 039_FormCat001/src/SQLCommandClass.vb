' Builds the SQL Server command text for an inventory count: numbering and creating the inventory
' header, loading products into pages, listing pages and items, posting counted quantities to
' stock and to the movement table, closing the header, and managing the lots tied to an inventory.
' Each method returns only a string; the caller executes it and binds the named parameters it
' contains (@CODLOJA, @NROINVENTARIO, @CODUSUARIO, @DTAMOVIMENTACAO and others). Caller text is
' placed straight into the SQL through three shared helpers, which double quotes or normalise
' decimals. Item status drives the flow: UpDateEstoque moves an item from 'A' to 'F',
' UpDateInventario moves it back to 'A', and FechaInventario closes the header only once no 'A'
' item is left. Most builders return an empty string when building throws, so callers must check
' for it before executing.
Imports System.Globalization
Imports Conexao.Conexao
Imports Almevik

''' <summary>
''' Holds only Shared functions and keeps no state, so the builders can be called in any order; the
''' order that matters is the order in which the caller executes the returned batches.
''' </summary>
Public Class SQLCommandClass
    ''' <summary>
    ''' Doubles every single quote so a value can sit inside a quoted SQL literal, for example it's
    ''' becomes it''s. Nothing is passed through as Nothing, and VB concatenation then turns it into
    ''' an empty literal ''.
    ''' </summary>
    Private Shared Function SqlTexto(ByVal sValor As String) As String
        If sValor Is Nothing Then Return sValor
        Return sValor.Replace("'", "''")
    End Function
    ''' <summary>
    ''' Handles a list already joined by the three-character separator quote-comma-quote. It splits
    ''' on that separator, doubles quotes in each piece and rejoins with the same separator. For
    ''' example 01','02 stays 01','02, and inside IN ('...') it yields IN ('01','02'). A quote
    ''' inside one item is doubled without breaking the list.
    ''' </summary>
    Private Shared Function SqlLista(ByVal sValor As String) As String
        If sValor Is Nothing Then Return sValor
        Return String.Join("','", Array.ConvertAll(Of String, String)(sValor.Split(New String() {"','"}, StringSplitOptions.None), AddressOf SqlTexto))
    End Function
    ''' <summary>
    ''' Accepts a comma or a dot as the decimal mark by turning commas into dots before parsing with
    ''' the invariant culture, so "2,5" and "2.5" both give 2.5. Text with a thousands separator,
    ''' such as "1.234,5", becomes "1.234.5" and fails to parse, and Nothing throws. Either
    ''' exception reaches the caller's Catch, which returns an empty string.
    ''' </summary>
    Private Shared Function SqlNumero(ByVal sValor As String) As String
        Return Decimal.Parse(sValor.Replace(",", "."), NumberStyles.Float, CultureInfo.InvariantCulture).ToString(CultureInfo.InvariantCulture)
    End Function
    ''' <summary>
    ''' Deletes one page of an inventory's items, or all its items when sPagina is blank. In the
    ''' same batch, if no item rows are left for that inventory and store, it sets the header status
    ''' to 'E'. Example: with pages 1 and 2, deleting page 1 leaves the header alone, and deleting
    ''' page 2 afterwards flips it to 'E'.
    ''' </summary>
    Public Shared Function DeleteInventario(ByVal sInventario As String, ByVal sPagina As String, ByVal sLoja As String) As String
        Dim sSql As String
        Try
            sSql = " DELETE TB_INVENTARIO_PRODUTO " & vbCrLf &
                  " WHERE " & vbCrLf &
                  " COD_LOJA= '" & SqlTexto(sLoja) & "' AND " & vbCrLf &
                  " NRO_INVENTARIO = '" & SqlTexto(sInventario) & "'" & vbCrLf
            ' sPagina must not be Nothing, because Trim would throw. The exception is caught and
            ' the method returns an empty string instead of SQL.
            If sPagina.Trim <> String.Empty Then
                sSql &= " AND NRO_PAGINA = '" & SqlTexto(sPagina) & "'" & vbCrLf
            End If
            ' The existence check runs after the DELETE in the same batch and ignores the page, so
            ' the header changes only when the last remaining page has been removed.
            sSql &= "  IF NOT EXISTS(SELECT DISTINCT NRO_PAGINA FROM TB_INVENTARIO_PRODUTO " & vbCrLf &
                    " WHERE " & vbCrLf &
                    " COD_LOJA= '" & SqlTexto(sLoja) & "' AND " & vbCrLf &
                    " NRO_INVENTARIO= '" & SqlTexto(sInventario) & "')  " & vbCrLf &
                    " BEGIN " & vbCrLf &
                    "       UPDATE TB_INVENTARIO SET " & vbCrLf &
                    "       STATUS_INVENTARIO='E', " & vbCrLf &
                    "       DTA_ULT_ALTERACAO=GETDATE() " & vbCrLf &
                    "       WHERE " & vbCrLf &
                    "       COD_LOJA = '" & SqlTexto(sLoja) & "' AND " & vbCrLf &
                    "       NRO_INVENTARIO = '" & SqlTexto(sInventario) & "'" & vbCrLf &
                    " END " & vbCrLf
        Catch ex As Exception
            sSql = String.Empty
        End Try
        Return sSql
    End Function
    ''' <summary>
    ''' Writes an audit row describing a deletion. It takes the same inventory, page and store
    ''' arguments as DeleteInventario, uses occurrence type 'X', and stores the inventory number as
    ''' the related code.
    ''' </summary>
    Public Shared Function InsertOcorrencia(ByVal sInventario As String, ByVal sPagina As String, ByVal sLoja As String, sUser As String) As String
        Dim sSql As String
        Dim sDesc As String = String.Empty
        Try
            ' Example text: user 7 deleting inventory 12, page 3, gives "Usuário 7 Excluiu
            ' Inventário 12 Página 3". The page part is added only when sPagina is not blank, and
            ' a Nothing page throws into the Catch.
            sDesc = "Usuário " & sUser & " Excluiu Inventário " & sInventario
            If sPagina.Trim <> String.Empty Then
                sDesc &= " Página " & sPagina
            End If
            sSql = " INSERT INTO TB_OCORRENCIA( " & vbCrLf &
                   " COD_LOJA,  " & vbCrLf &
                   " DSC_OCORRENCIA, " & vbCrLf &
                   " DTA_OCORRENCIA, " & vbCrLf &
                   " COD_TIPO_OCORRENCIA, " & vbCrLf &
                   " COD_RELACIONADO," & vbCrLf &
                   " DTA_ULT_ALTERACAO, " & vbCrLf &
                   " COD_USUARIO) " & vbCrLf &
                   " VALUES( " & vbCrLf &
                   " '" & SqlTexto(sLoja) & "', " & vbCrLf &
                   " '" & SqlTexto(sDesc) & "' , " & vbCrLf &
                   " GETDATE(), " & vbCrLf &
                   " 'X'," & vbCrLf &
                   " '" & SqlTexto(sInventario) & "', " & vbCrLf &
                   " GETDATE(), " & vbCrLf &
                   "'" & SqlTexto(sUser) & "')" & vbCrLf
        Catch ex As Exception
            sSql = String.Empty
        End Try
        Return sSql
    End Function
    ''' <summary>
    ''' Inserts one product line into an inventory page. Inventory number, store, item status and
    ''' informed quantity stay as parameters the caller binds, while product, quantities, sequence
    ''' and page are written into the text.
    ''' </summary>
    Public Shared Function InsertProdInventario(ByVal sCodProd As String, ByVal sDscProd As String, ByVal dQtdEst As Decimal, ByVal iNroSeq As Integer, ByVal dQtdEstMin As Decimal, ByVal iPage As Integer) As String
        Dim sSql As String
        Try
            sSql = "INSERT INTO TB_INVENTARIO_PRODUTO(" & vbCrLf &
                   " NRO_INVENTARIO," & vbCrLf &
                   " COD_LOJA," & vbCrLf &
                   " STATUS_INVENTARIO_PRODUTO," & vbCrLf &
                   " QTD_INFORMADO," & vbCrLf &
                   " COD_PRODUTO," & vbCrLf &
                   " DSC_PRODUTO," & vbCrLf &
                   " QTD_ESTOQUE," & vbCrLf &
                   " NRO_SEQ," & vbCrLf &
                   " QTA_ESTOQUE_MINIMO," & vbCrLf &
                   " NRO_PAGINA," & vbCrLf &
                   " DTA_ULT_ALTERACAO)" & vbCrLf &
                   " VALUES (" & vbCrLf &
                   " @NROINVENTARIO," & vbCrLf &
                   " @CODLOJA," & vbCrLf &
                   " @STATUSINVENTARIOPRODUTO," & vbCrLf &
                   " @QTDINFORMADO," & vbCrLf &
                   " '" & SqlTexto(sCodProd) & "'," & vbCrLf &
                   " '" & SqlTexto(sDscProd) & "'," & vbCrLf &
                   " " & dQtdEst.ToString.Replace(",", ".") & "," & vbCrLf &
                   " " & iNroSeq & "," & vbCrLf &
                   " " & dQtdEstMin.ToString.Replace(",", ".") & "," & vbCrLf &
                   " " & iPage & ", GETDATE())" & vbCrLf
        Catch ex As Exception
            sSql = String.Empty
        End Try
        Return sSql
    End Function
    ''' <summary>
    ''' Returns the next inventory number for a store: the numeric maximum plus one, or 1 when the
    ''' store has none. CAST makes the comparison numeric, so existing "7" and "12" give 13 rather
    ''' than 8. A non-numeric number in the table makes the query fail.
    ''' </summary>
    Public Shared Function NroInventario() As String
        Dim sSql As String
        Try
            sSql = " SELECT" & vbCrLf &
                   " (ISNULL(MAX(CAST(NRO_INVENTARIO AS INT)),0)+1)" & vbCrLf &
                   " AS NRO_INVENTARIO" & vbCrLf &
                   " FROM TB_INVENTARIO" & vbCrLf &
                   " WHERE" & vbCrLf &
                   " COD_LOJA = @CODLOJA "
        Catch ex As Exception
            sSql = String.Empty
        End Try
        Return sSql
    End Function
    ''' <summary>
    ''' Upserts the inventory header keyed on number and store. The IF NOT EXISTS branch inserts
    ''' with every bound value, and the ELSE branch overwrites the same columns. Both stamp
    ''' DTA_ULT_ALTERACAO with the server time.
    ''' </summary>
    Public Shared Function UpdateCabInventario() As String
        Dim sSql As String
        Try
            sSql = "IF NOT EXISTS (SELECT NRO_INVENTARIO FROM TB_INVENTARIO  WHERE NRO_INVENTARIO = @NROINVENTARIO AND  COD_LOJA = @CODLOJA) " & vbCrLf &
                   "BEGIN " & vbCrLf
            sSql &= "INSERT INTO TB_INVENTARIO(" & vbCrLf &
                   " NRO_INVENTARIO," & vbCrLf &
                   " STATUS_INVENTARIO," & vbCrLf &
                   " TIP_INVENTARIO," & vbCrLf &
                   " DTA_MOVIMENTACAO," & vbCrLf &
                   " COD_USUARIO," & vbCrLf &
                   " VLR_ESTOQUE," & vbCrLf &
                   " VLR_INFORMADO," & vbCrLf &
                   " COD_LOJA," & vbCrLf &
                   " COD_TIPO_DIGITACAO," & vbCrLf &
                   " DTA_ULT_ALTERACAO)" & vbCrLf &
                   " VALUES (" & vbCrLf &
                   " @NROINVENTARIO," & vbCrLf &
                   " @STATUSINVENTARIO," & vbCrLf &
                   " @TIPINVENTARIO," & vbCrLf &
                   " @DTAMOVIMENTACAO," & vbCrLf &
                   " @CODUSUARIO," & vbCrLf &
                   " @VLRESTOQUE," & vbCrLf &
                   " @VLRINFORMADO," & vbCrLf &
                   " @CODLOJA," & vbCrLf &
                   " @CODTIPODIGITACAO," & vbCrLf &
                   " GETDATE())" & vbCrLf &
                   " END " & vbCrLf
            ' The ELSE pairs with the IF NOT EXISTS opened in the first fragment, so the three
            ' fragments must stay concatenated in this order.
            sSql &= " ELSE" & vbCrLf &
                   " BEGIN " & vbCrLf &
                   "   UPDATE TB_INVENTARIO SET " & vbCrLf &
                   "      STATUS_INVENTARIO = @STATUSINVENTARIO, " & vbCrLf &
                   "      TIP_INVENTARIO = @TIPINVENTARIO, " & vbCrLf &
                   "      DTA_MOVIMENTACAO = @DTAMOVIMENTACAO, " & vbCrLf &
                   "      COD_USUARIO = @CODUSUARIO, " & vbCrLf &
                   "      VLR_ESTOQUE = @VLRESTOQUE, " & vbCrLf &
                   "      VLR_INFORMADO = @VLRINFORMADO, " & vbCrLf &
                   "      COD_TIPO_DIGITACAO= @CODTIPODIGITACAO, " & vbCrLf &
                   "      DTA_ULT_ALTERACAO = GETDATE() " & vbCrLf &
                   "   WHERE " & vbCrLf &
                   "      NRO_INVENTARIO = @NROINVENTARIO AND " & vbCrLf &
                   "      COD_LOJA = @CODLOJA" & vbCrLf &
                   " END " & vbCrLf
        Catch ex As Exception
            sSql = String.Empty
        End Try
        Return sSql
    End Function
    Public Shared Function SelectEmpresa(ByVal sCodloja As String)
        Dim sSql
        Try
            sSql = "SELECT  COD_LOJA, " &
                   "DSC_LOJA, " &
                   "DSC_RAZAO_SOCIAL, " &
                   " NRO_CNPJ, " &
                   " DSC_ENDERECO, " &
                   " DSC_MUNICIPIO, " &
                   " DSC_BAIRRO, " &
                   " NRO_IMOVEL, " &
                   " UF, " &
                   " DSC_INSCRICAO_ESTADUAL, " &
                   " COD_RAMO FROM TB_EMPRESAS " &
                   "WHERE COD_LOJA='" & SqlTexto(sCodloja) & "'"
        Catch ex As Exception
            sSql = String.Empty
        End Try
        Return sSql
    End Function
    Public Shared Function DadosLoja() As String
        Dim sSql As String
        Try
            sSql = " SELECT DSC_FANTASIA, " & vbCrLf &
                   " DSC_INSCRICAO_ESTADUAL," & vbCrLf &
                   " NRO_CNPJ, DSC_MUNICIPIO," & vbCrLf &
                   " UF, DSC_ENDERECO," & vbCrLf &
                   " DTA_FATURAMENTO  " & vbCrLf &
                   " FROM TB_EMPRESAS " & vbCrLf &
                   " WHERE COD_LOJA=@CODLOJA"
        Catch ex As Exception
            sSql = String.Empty
        End Try
        Return sSql
    End Function
    Public Shared Function InventarioPrd(Optional ByVal sSts As String = "") As String
        Dim sSql As String
        Try
            sSql = "SELECT " & vbCrLf &
                " ISNULL(TB_INVENTARIO.COD_TIPO_DIGITACAO,1) AS COD_TIPO_DIGITACAO," & vbCrLf &
                " (TB_INVENTARIO_PRODUTO.FLG_FECHAMENTO) AS FLG_FECHAMENTO_PRODUTO," & vbCrLf &
                " TB_INVENTARIO.TIP_INVENTARIO," & vbCrLf &
                " TB_ATRIBUTO_1.DSC_ATRIBUTO_1," & vbCrLf &
                " TB_ATRIBUTO_2.DSC_ATRIBUTO_2," & vbCrLf &
                " TB_CLASSIFICACAO.DSC_CLASSIFICACAO," & vbCrLf &
                " TB_ENDERECO_PRODUTO.DSC_ENDERECO_PRODUTO," & vbCrLf &
                " TB_INVENTARIO_PRODUTO.NRO_INVENTARIO," & vbCrLf &
                " TB_INVENTARIO_PRODUTO.COD_PRODUTO," & vbCrLf &
                " TB_INVENTARIO_PRODUTO.DSC_PRODUTO," & vbCrLf &
                " ISNULL(TB_PRODUTO_BASICO.DSC_TECNICO,TB_INVENTARIO_PRODUTO.DSC_PRODUTO) AS DSC_TECNICO," & vbCrLf &
                " ISNULL(TB_INVENTARIO_PRODUTO.NRO_PAGINA,0) AS NRO_PAGINA," & vbCrLf &
                " ISNULL(TB_INVENTARIO_PRODUTO.QTD_INFORMADO,0) AS QTD_INFORMADO, " & vbCrLf &
                " ISNULL(TB_INVENTARIO_PRODUTO.QTD_ESTOQUE,0) AS QTD_ESTOQUE, " & vbCrLf &
                " TB_INVENTARIO_PRODUTO.NRO_SEQ," & vbCrLf &
                " TB_INVENTARIO_PRODUTO.STATUS_INVENTARIO_PRODUTO," & vbCrLf &
                " ISNULL(TB_INVENTARIO_PRODUTO.QTA_ESTOQUE_MINIMO,0) AS MINIMO, " & vbCrLf &
                " TB_INVENTARIO_PRODUTO.DTA_ULT_ALTERACAO," & vbCrLf &
                " TB_PRODUTO_BASICO.COD_UNIDADE," & vbCrLf &
                " ISNULL(TB_PRODUTO_ESTOQUE.QTA_ESTOQUE,0) AS QTA_ESTOQUE, " & vbCrLf &
                " ISNULL(TB_PRODUTO_ESTOQUE.QTA_ESTOQUE_MINIMO,0) AS QTA_ESTOQUE_MINIMO, " & vbCrLf &
                " ISNULL(TB_PRODUTO_ESTOQUE.QTA_DEMANDA_INFORMADA,0) AS QTA_DEMANDA_INFORMADA, " & vbCrLf
            ' VALOR_VENDA1 is the unit sale price, and VALOR_VENDA is that price times current
            ' stock. For example, price 4 with stock 5 gives 20.
            sSql &= " ISNULL(TB_PRODUTO_ESTOQUE.VALOR_VENDA,0) AS VALOR_VENDA1, " & vbCrLf
            sSql &= " (ISNULL(TB_PRODUTO_ESTOQUE.VALOR_VENDA,0) * ISNULL(TB_PRODUTO_ESTOQUE.QTA_ESTOQUE, 0) ) as VALOR_VENDA, " & vbCrLf
            ' Purchase value is the purchase price divided by pack quantity, with 0 or NULL packs
            ' treated as 1, then multiplied by stock. Example: 24 / 12 × 5 = 10. With pack 0 it is
            ' 24 × 5 = 120.
            sSql &= " ISNULL(((TB_PRODUTO_ESTOQUE.VALOR_COMPRA / " & vbCrLf &
                    "        ((CASE WHEN ISNULL(TB_PRODUTO_ESTOQUE.QTA_EMBALAGEM,0 ) = 0 THEN 1 ELSE " & vbCrLf &
                    "           ISNULL(TB_PRODUTO_ESTOQUE.QTA_EMBALAGEM,0) END))) * ISNULL(TB_PRODUTO_ESTOQUE.QTA_ESTOQUE, 0)),0) AS VALOR_COMPRA, " & vbCrLf &
                    "  ISNULL(TB_PRODUTO_ESTOQUE.VALOR_PMU,0) AS VALOR_PMU, " & vbCrLf &
                    "  ISNULL(TB_PRODUTO_ESTOQUE.QTA_EMBALAGEM,0) AS QTA_EMBALAGEM, " & vbCrLf &
                    "  TB_PRODUTO_ESTOQUE.FLAG_CONTROLE, " & vbCrLf &
                    "  TB_OPERACAO_FISCAL.IDE_CFOP," & vbCrLf &
                    "  ISNULL(TB_OPERACAO_FISCAL.VLR_IPI,0) AS VLR_IPI, " & vbCrLf &
                    "  TB_OPERACAO_FISCAL.COD_TRIBUTACAO, " & vbCrLf &
                    "  TB_OPERACAO_FISCAL.COD_SITUACAO, " & vbCrLf &
                    "  ISNULL(TB_OPERACAO_FISCAL.PER_TRIBUTACAO,0) AS PER_TRIBUTACAO, " & vbCrLf &
                    "  ISNULL(TB_OPERACAO_FISCAL.PER_SITUACAO,0) AS PER_SITUACAO, " & vbCrLf &
                    "  TB_OPERACAO_FISCAL.COD_MVA," & vbCrLf &
                    "  TB_OPERACAO_FISCAL.COD_ORIGEM, " & vbCrLf &
                    "  TB_OPERACAO_FISCAL.COD_COFINS, " & vbCrLf &
                    "  TB_OPERACAO_FISCAL.FLG_COFINS, " & vbCrLf &
                    "  TB_OPERACAO_FISCAL.COD_PIS, " & vbCrLf &
                    "  TB_OPERACAO_FISCAL.FLG_PIS, " & vbCrLf &
                    "  TB_FABRICANTE.DSC_FANTASIA, " & vbCrLf &
                    "  TB_CODIGO_ALTERNATIVO.COD_ALTERNATIVO " & vbCrLf &
                    " FROM TB_INVENTARIO_PRODUTO " & vbCrLf &
                    " LEFT OUTER JOIN TB_PRODUTO_BASICO ON" & vbCrLf &
                    "     TB_PRODUTO_BASICO.COD_PRODUTO = TB_INVENTARIO_PRODUTO.COD_PRODUTO" & vbCrLf &
                    " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE ON" & vbCrLf &
                    "     TB_PRODUTO_ESTOQUE.COD_PRODUTO = TB_PRODUTO_BASICO.COD_PRODUTO AND " & vbCrLf &
                    "     TB_PRODUTO_ESTOQUE.COD_LOJA = TB_INVENTARIO_PRODUTO.COD_LOJA " & vbCrLf &
                    " LEFT OUTER JOIN TB_CODIGO_ALTERNATIVO (NOLOCK) ON " & vbCrLf &
                    " TB_CODIGO_ALTERNATIVO.COD_PRODUTO = TB_PRODUTO_ESTOQUE.COD_PRODUTO AND " & vbCrLf &
                    " TB_CODIGO_ALTERNATIVO.COD_FABRICANTE = (Select TOP 1 COD_FABRICANTE FROM TB_CODIGO_ALTERNATIVO WHERE COD_PRODUTO = TB_PRODUTO_ESTOQUE.COD_PRODUTO AND COD_LOJA = TB_PRODUTO_ESTOQUE.COD_LOJA ORDER BY COD_FABRICANTE) AND " & vbCrLf &
                    " TB_CODIGO_ALTERNATIVO.COD_LOJA = TB_PRODUTO_ESTOQUE.COD_LOJA AND " & vbCrLf &
                    " TB_CODIGO_ALTERNATIVO.COD_ALTERNATIVO = (SELECT TOP 1 COD_ALTERNATIVO FROM TB_CODIGO_ALTERNATIVO  WHERE  COD_LOJA = TB_PRODUTO_ESTOQUE.COD_LOJA AND " & vbCrLf &
                    " COD_PRODUTO = TB_PRODUTO_ESTOQUE.COD_PRODUTO AND " & vbCrLf &
                    " COD_FABRICANTE = (Select TOP 1 COD_FABRICANTE FROM TB_CODIGO_ALTERNATIVO  WHERE  COD_PRODUTO = TB_PRODUTO_ESTOQUE.COD_PRODUTO AND  COD_LOJA = TB_PRODUTO_ESTOQUE.COD_LOJA ORDER BY COD_FABRICANTE)) " & vbCrLf &
                    " LEFT OUTER JOIN TB_ATRIBUTO_1 On" & vbCrLf &
                    "     TB_ATRIBUTO_1.COD_ATRIBUTO_1 = TB_PRODUTO_BASICO.COD_ATRIBUTO_1" & vbCrLf &
                    " LEFT OUTER JOIN TB_ATRIBUTO_2 On" & vbCrLf &
                    "     TB_ATRIBUTO_2.COD_ATRIBUTO_2 = TB_PRODUTO_BASICO.COD_ATRIBUTO_2" & vbCrLf &
                    " LEFT OUTER JOIN TB_CLASSIFICACAO On" & vbCrLf &
                    "     TB_CLASSIFICACAO.COD_CLASSIFICACAO = TB_PRODUTO_BASICO.COD_CLASSIFICACAO" & vbCrLf &
                    " LEFT OUTER JOIN TB_OPERACAO_FISCAL On" & vbCrLf &
                    "     TB_OPERACAO_FISCAL.COD_CLASSIFICACAO = TB_CLASSIFICACAO.COD_CLASSIFICACAO And" & vbCrLf &
                    "     TB_OPERACAO_FISCAL.COD_LOJA= TB_PRODUTO_ESTOQUE.COD_LOJA And " & vbCrLf &
                    "     TB_OPERACAO_FISCAL.FLG_PRINCIPAL = 'S' " & vbCrLf &
                    " LEFT OUTER JOIN TB_ENDERECO_PRODUTO ON" & vbCrLf &
                    "     TB_ENDERECO_PRODUTO.COD_ENDERECO_PRODUTO = TB_PRODUTO_ESTOQUE.COD_ENDERECO_PRODUTO" & vbCrLf &
                    " LEFT OUTER JOIN TB_FABRICANTE ON" & vbCrLf &
                    "     TB_FABRICANTE.COD_FABRICANTE = TB_PRODUTO_BASICO.COD_FABRICANTE" & vbCrLf &
                    " LEFT OUTER JOIN TB_INVENTARIO ON" & vbCrLf &
                    "     TB_INVENTARIO.NRO_INVENTARIO = TB_INVENTARIO_PRODUTO.NRO_INVENTARIO AND" & vbCrLf &
                    "     TB_INVENTARIO.COD_LOJA = TB_INVENTARIO_PRODUTO.COD_LOJA" & vbCrLf &
                    " WHERE" & vbCrLf &
                    " TB_INVENTARIO_PRODUTO.NRO_INVENTARIO=@NROINVENTARIO AND " & vbCrLf &
                    " TB_INVENTARIO_PRODUTO.COD_LOJA = @CODLOJA  " & vbCrLf &
                    " AND TB_INVENTARIO_PRODUTO.NRO_PAGINA=@NROPAGINA " & vbCrLf
            ' An empty sSts lists every status. Any other value keeps only items whose status
            ' equals it.
            If sSts <> String.Empty Then
                sSql &= " AND TB_INVENTARIO_PRODUTO.STATUS_INVENTARIO_PRODUTO ='" & SqlTexto(sSts) & "' "
            End If
            ' Items sort by status first, then by inventory number converted to BIGINT so "10"
            ' sorts after "9", then by sequence.
            sSql &= " ORDER BY TB_INVENTARIO_PRODUTO.STATUS_INVENTARIO_PRODUTO, " &
                " CONVERT(BIGINT,TB_INVENTARIO_PRODUTO.NRO_INVENTARIO), " &
                " TB_INVENTARIO_PRODUTO.NRO_SEQ" & vbCrLf
            ' The totals are converted to DECIMAL(12,2). Example: summing stock 1.255 and 2 gives
            ' 3.26 after rounding.
            sSql &= " SELECT " & vbCrLf &
                    " COUNT(*) as QTD_ITEM, " & vbCrLf &
                    " CONVERT(DECIMAL(12,2),sum(ISNULL(TB_INVENTARIO_PRODUTO.QTD_ESTOQUE,0))) AS QTD_ESTOQUE, " & vbCrLf &
                    " CONVERT(DECIMAL(12,2),sum(ISNULL(TB_PRODUTO_ESTOQUE.QTA_ESTOQUE,0))) AS QTA_ESTOQUE, " & vbCrLf &
                    " CONVERT(DECIMAL(12,2),sum(ISNULL(TB_PRODUTO_ESTOQUE.VALOR_VENDA,0))) AS VALOR_VENDA1, " & vbCrLf &
                    " CONVERT(DECIMAL(12,2),sum((ISNULL(TB_PRODUTO_ESTOQUE.VALOR_VENDA,0) * ISNULL(TB_PRODUTO_ESTOQUE.QTA_ESTOQUE, 0)))) as VALOR_VENDA, " & vbCrLf &
                    " CONVERT(DECIMAL(12,2),sum(ISNULL(((TB_PRODUTO_ESTOQUE.VALOR_COMPRA / " & vbCrLf &
                    "        ((CASE WHEN ISNULL(TB_PRODUTO_ESTOQUE.QTA_EMBALAGEM,0 ) = 0 THEN 1 ELSE " & vbCrLf &
                    "           ISNULL(TB_PRODUTO_ESTOQUE.QTA_EMBALAGEM,0) END))) * ISNULL(TB_PRODUTO_ESTOQUE.QTA_ESTOQUE, 0)),0))) AS VALOR_COMPRA, " & vbCrLf &
                    " CONVERT(DECIMAL(12,2),sum(ISNULL(TB_PRODUTO_ESTOQUE.VALOR_PMU,0))) AS VALOR_PMU" & vbCrLf &
                    " FROM TB_INVENTARIO_PRODUTO (NOLOCK)" & vbCrLf &
                    " LEFT OUTER JOIN TB_PRODUTO_BASICO (NOLOCK) ON" & vbCrLf &
                    "     TB_PRODUTO_BASICO.COD_PRODUTO = TB_INVENTARIO_PRODUTO.COD_PRODUTO" & vbCrLf &
                    " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE (NOLOCK) ON" & vbCrLf &
                    "     TB_PRODUTO_ESTOQUE.COD_PRODUTO = TB_PRODUTO_BASICO.COD_PRODUTO AND " & vbCrLf &
                    "     TB_PRODUTO_ESTOQUE.COD_LOJA = TB_INVENTARIO_PRODUTO.COD_LOJA " & vbCrLf &
                    " LEFT OUTER JOIN TB_INVENTARIO (NOLOCK) ON" & vbCrLf &
                    "     TB_INVENTARIO.NRO_INVENTARIO = TB_INVENTARIO_PRODUTO.NRO_INVENTARIO AND" & vbCrLf &
                    "     TB_INVENTARIO.COD_LOJA = TB_INVENTARIO_PRODUTO.COD_LOJA" & vbCrLf &
                    " WHERE" & vbCrLf &
                    " TB_INVENTARIO_PRODUTO.NRO_INVENTARIO=@NROINVENTARIO AND " & vbCrLf &
                    " TB_INVENTARIO_PRODUTO.COD_LOJA = @CODLOJA   " & vbCrLf
        Catch ex As Exception
            sSql = String.Empty
        End Try
        Return sSql
    End Function
    ''' <summary>
    ''' With bPagina True, lists each inventory and page pair that still has at least one item in
    ''' status 'A'; a NULL page shows as -1. With bPagina False, lists headers in status 'A'.
    ''' Returns Object holding the SQL string.
    ''' </summary>
    Public Shared Function SelectInventario(ByVal bPagina As Boolean, ByVal bFechaInv As Boolean, Optional ByVal iInv As String = "", Optional ByVal sOrder As String = "ASC")
        Dim sSql
        Try
            If bPagina = True Then
                ' Only "DESC" (any case, surrounding spaces ignored) keeps descending order. Every
                ' other value, including Nothing, becomes "ASC", so sOrder can only ever add one
                ' of these two words to the ORDER BY.
                If sOrder IsNot Nothing AndAlso sOrder.Trim.ToUpper = "DESC" Then
                    sOrder = "DESC"
                Else
                    sOrder = "ASC"
                End If
                sSql = "SELECT " & vbCrLf &
                   "  TB_INVENTARIO_PRODUTO.NRO_INVENTARIO," & vbCrLf &
                   "  ISNULL(TB_INVENTARIO_PRODUTO.NRO_PAGINA,-1) AS NRO_PAGINA," & vbCrLf &
                   "  TB_INVENTARIO.TIP_INVENTARIO," & vbCrLf &
                   "  ISNULL(TB_INVENTARIO.COD_TIPO_DIGITACAO,1) AS COD_TIPO_DIGITACAO," & vbCrLf &
                   "  TB_INVENTARIO.DTA_MOVIMENTACAO" & vbCrLf &
                   " FROM TB_INVENTARIO_PRODUTO" & vbCrLf &
                   "  LEFT OUTER JOIN TB_INVENTARIO ON" & vbCrLf &
                   "     TB_INVENTARIO.NRO_INVENTARIO = TB_INVENTARIO_PRODUTO.NRO_INVENTARIO AND" & vbCrLf &
                   "     TB_INVENTARIO.COD_LOJA = TB_INVENTARIO_PRODUTO.COD_LOJA" & vbCrLf &
                   " WHERE" & vbCrLf &
                   "  TB_INVENTARIO_PRODUTO.COD_LOJA = @CODLOJA AND " & vbCrLf &
                   "  TB_INVENTARIO_PRODUTO.STATUS_INVENTARIO_PRODUTO = 'A' " & vbCrLf
                ' The filter is on the left-joined header column, so items whose header row is
                ' missing are dropped whenever an inventory number is given.
                If iInv <> String.Empty Then
                    sSql &= "AND TB_INVENTARIO.NRO_INVENTARIO='" & SqlTexto(iInv) & "'"
                End If
                ' GROUP BY collapses the items to one row per inventory, page and header data.
                ' Inventory numbers sort numerically and pages ascending within each inventory.
                sSql &= " GROUP BY TB_INVENTARIO_PRODUTO.NRO_INVENTARIO, " & vbCrLf &
                    " TB_INVENTARIO_PRODUTO.NRO_PAGINA, " & vbCrLf &
                    " TB_INVENTARIO.TIP_INVENTARIO, " & vbCrLf &
                    " TB_INVENTARIO.DTA_MOVIMENTACAO, " & vbCrLf &
                    " TB_INVENTARIO.COD_TIPO_DIGITACAo" & vbCrLf &
                    " ORDER BY CAST(TB_INVENTARIO_PRODUTO.NRO_INVENTARIO AS INT) " & sOrder & ", " & vbCrLf &
                    " TB_INVENTARIO_PRODUTO.NRO_PAGINA ASC" & vbCrLf
            Else
                ' Header listing for the store in @CODLOJA, ordered numerically by inventory
                ' number, for example 2 before 10.
                sSql = " SELECT " &
                   " NRO_INVENTARIO," & vbCrLf &
                   " STATUS_INVENTARIO," & vbCrLf &
                   " TIP_INVENTARIO," & vbCrLf &
                   " DTA_MOVIMENTACAO," & vbCrLf &
                   " COD_USUARIO," & vbCrLf &
                   " VLR_ESTOQUE," & vbCrLf &
                   " VLR_INFORMADO," & vbCrLf &
                   " DTA_ULT_ALTERACAO " &
                   " FROM TB_INVENTARIO " &
                   " WHERE " & vbCrLf &
                   " COD_LOJA = @CODLOJA And " & vbCrLf &
                   " STATUS_INVENTARIO = 'A' " & vbCrLf
                sSql &= " ORDER BY CAST(NRO_INVENTARIO AS INT)"
            End If
        Catch ex As Exception
            sSql = String.Empty
        End Try
        Return sSql
    End Function
    ''' <summary>
    ''' Lists the store's lots of one product in status 'A', earliest due date first, with the lot
    ''' number breaking ties.
    ''' </summary>
    Public Shared Function SelectLote() As String
        Dim sSql As String
        Try
            sSql = "SELECT NRO_LOTE, " & vbCrLf &
                    " QTA_LOTE, " & vbCrLf &
                    " DTA_VENCIMENTO," & vbCrLf &
                    " DTA_FABRICACAO" & vbCrLf &
                    " FROM TB_LOTE" & vbCrLf &
                    " WHERE COD_PRODUTO=@CODPRODUTO AND COD_LOJA=@CODLOJA AND STATUS_LOTE='A' ORDER BY DTA_VENCIMENTO, NRO_LOTE"
        Catch ex As Exception
            sSql = String.Empty
        End Try
        Return sSql
    End Function
    ''' <summary>
    ''' Returns each page number once for an inventory whose items are in status 'A' or 'F'. Pages
    ''' sort as integers, so page 10 follows page 9.
    ''' </summary>
    Public Shared Function SelectPageInventario() As String
        Dim sSql As String
        Try
            sSql = " SELECT" & vbCrLf &
                   " NRO_PAGINA" & vbCrLf &
                   " FROM TB_INVENTARIO_PRODUTO" & vbCrLf &
                   " WHERE  NRO_INVENTARIO=@NROINVENTARIO AND" & vbCrLf &
                   " COD_LOJA=@CODLOJA AND " & vbCrLf &
                   " STATUS_INVENTARIO_PRODUTO IN ('A','F') " & vbCrLf &
                   " GROUP BY NRO_PAGINA" & vbCrLf &
                   " ORDER BY CAST(NRO_PAGINA AS INT)" & vbCrLf
        Catch ex As Exception
            sSql = String.Empty
        End Try
        Return sSql
    End Function
    Public Shared Function SelectProdInventario(ByVal strSelecao As ProPublicas.PadraoSelecao) As String
        Dim sSql As String
        Dim sWhere As String = String.Empty
        Try
            sSql = "SELECT " & vbCrLf &
                   " TB_PRODUTO_BASICO.COD_PRODUTO, " & vbCrLf &
                   " TB_PRODUTO_BASICO.DSC_PRODUTO, " & vbCrLf &
                   " TB_PRODUTO_BASICO.COD_FABRICANTE, " & vbCrLf &
                   " TB_FABRICANTE.DSC_FANTASIA, " & vbCrLf &
                   " TB_ENDERECO_PRODUTO.DSC_ENDERECO_PRODUTO, " & vbCrLf &
                   " ISNULL(TB_PRODUTO_ESTOQUE.QTA_ESTOQUE,0) AS QTA_ESTOQUE, " & vbCrLf &
                   " ISNULL(TB_PRODUTO_ESTOQUE.QTA_ESTOQUE_MINIMO,0) AS QTA_ESTOQUE_MINIMO, " & vbCrLf &
                   " ISNULL(TB_PRODUTO_ESTOQUE.VALOR_COMPRA,0) AS VALOR_COMPRA, " & vbCrLf &
                   " ISNULL(TB_PRODUTO_ESTOQUE.VALOR_VENDA,0) AS VALOR_VENDA, " & vbCrLf &
                   " TB_PRODUTO_ESTOQUE.STATUS_PRODUTO, " & vbCrLf &
                   " TB_PRODUTO_ESTOQUE.CURVA_ABCQ, " & vbCrLf &
                   " TB_PRODUTO_ESTOQUE.CURVA_ABCV, " & vbCrLf &
                   " TB_PRODUTO_ESTOQUE.CURVA_RANKQ, " & vbCrLf &
                   " TB_PRODUTO_ESTOQUE.CURVA_RANKV, " & vbCrLf &
                   " TB_PRODUTO_ESTOQUE.COD_ENDERECO_PRODUTO, " & vbCrLf &
                   " TB_OPERACAO_FISCAL.COD_TRIBUTACAO, " & vbCrLf &
                   " TB_OPERACAO_FISCAL.COD_SITUACAO, " & vbCrLf &
                   " ISNULL(TB_OPERACAO_FISCAL.PER_TRIBUTACAO,0) AS PER_TRIBUTACAO " & vbCrLf &
                   " FROM TB_PRODUTO_BASICO " & vbCrLf &
                   " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE ON " & vbCrLf &
                   " TB_PRODUTO_ESTOQUE.COD_PRODUTO = TB_PRODUTO_BASICO.COD_PRODUTO " & vbCrLf &
                   " LEFT OUTER JOIN TB_OPERACAO_FISCAL ON " & vbCrLf &
                   " TB_OPERACAO_FISCAL.COD_CLASSIFICACAO = TB_PRODUTO_BASICO.COD_CLASSIFICACAO AND " & vbCrLf &
                   " TB_OPERACAO_FISCAL.FLG_PRINCIPAL = 'S' AND " & vbCrLf &
                   " TB_OPERACAO_FISCAL.COD_LOJA = TB_PRODUTO_ESTOQUE.COD_LOJA " & vbCrLf &
                   " LEFT OUTER JOIN TB_FABRICANTE ON " & vbCrLf &
                   " TB_FABRICANTE.COD_FABRICANTE = TB_PRODUTO_BASICO.COD_FABRICANTE " & vbCrLf &
                   " LEFT OUTER JOIN TB_ENDERECO_PRODUTO ON " & vbCrLf &
                   " TB_ENDERECO_PRODUTO.COD_ENDERECO_PRODUTO = TB_PRODUTO_ESTOQUE.COD_ENDERECO_PRODUTO " & vbCrLf
            ' With a promotion code, the INNER JOIN on TB_PROMO_PRODUTO limits rows to products in
            ' that promotion. The store must be listed in TB_PROMO_LOJA unless the promotion's
            ' FLAG_SHARE is 'M'. This branch opens the WHERE clause itself.
            If strSelecao.sCodPromo <> String.Empty Then
                sSql &= " LEFT OUTER JOIN TB_PROMOCAO ON " & vbCrLf &
                        " TB_PROMOCAO.COD_PROMOCAO = '" & SqlTexto(strSelecao.sCodPromo) & "' " & vbCrLf &
                        " LEFT OUTER JOIN TB_PROMO_LOJA ON " & vbCrLf &
                        " TB_PROMO_LOJA.COD_PROMOCAO = TB_PROMOCAO.COD_PROMOCAO " &
                        " INNER JOIN TB_PROMO_PRODUTO ON " & vbCrLf &
                        " TB_PROMO_PRODUTO.COD_PRODUTO = TB_PRODUTO_ESTOQUE.COD_PRODUTO AND " & vbCrLf &
                        " TB_PROMO_PRODUTO.COD_PROMOCAO = TB_PROMOCAO.COD_PROMOCAO " & vbCrLf &
                        " WHERE " & vbCrLf &
                        " TB_PROMOCAO.COD_PROMOCAO = '" & SqlTexto(strSelecao.sCodPromo) & "' AND " & vbCrLf &
                        " (TB_PROMOCAO.FLAG_SHARE = 'M' OR TB_PROMO_LOJA.COD_LOJA = @CODLOJA) AND " & vbCrLf &
                        " TB_PRODUTO_ESTOQUE.COD_LOJA = @CODLOJA " & vbCrLf
            End If
            ' Whatever text sWhere holds after this call is appended as is, before the final store
            ' and status conditions.
            StringConexao.RetornaSelecao(sWhere, strSelecao, False)
            sSql &= sWhere
            ' The check looks for uppercase "WHERE" anywhere in the text built so far, from the
            ' promotion branch or the appended selection. If found, the closing conditions join
            ' with AND; if not, they open a new WHERE.
            If sSql.IndexOf("WHERE") >= 0 Then
                sSql &= " AND " & vbCrLf
            Else
                sSql &= " WHERE " & vbCrLf
            End If
            sSql &= " TB_PRODUTO_ESTOQUE.COD_LOJA = @CODLOJA AND " & vbCrLf &
                    " TB_PRODUTO_ESTOQUE.STATUS_PRODUTO = @STATUSPRODUTO " & vbCrLf &
                    " ORDER BY DSC_PRODUTO "
        Catch ex As Exception
            sSql = ""
        End Try
        Return sSql
    End Function
    ''' <summary>
    ''' Counts the inventory's items still in status 'A'. Because of GROUP BY, zero matches return
    ''' no row at all rather than a row with 0. There is no Try, so any exception reaches the
    ''' caller.
    ''' </summary>
    Public Shared Function SelectVerPage(ByVal sCodloja As String, ByVal snroInv As String) As String
        Dim sSql As String = "SELECT" & vbCrLf &
                              "COUNT(STATUS_INVENTARIO_PRODUTO) AS STATUS_A" & vbCrLf &
                              "FROM TB_INVENTARIO_PRODUTO" & vbCrLf &
                              "WHERE NRO_INVENTARIO='" & SqlTexto(snroInv) & "'" & vbCrLf &
                              "AND" & vbCrLf &
                              "COD_LOJA='" & SqlTexto(sCodloja) & "'" & vbCrLf &
                              "AND STATUS_INVENTARIO_PRODUTO='A'" & vbCrLf &
                              "GROUP BY STATUS_INVENTARIO_PRODUTO" & vbCrLf
        Return sSql
    End Function
    ''' <summary>
    ''' For one inventory whose header status is 'F', returns one row per page. A header without
    ''' items still gives one row with a NULL page, because of the left join.
    ''' </summary>
    Public Shared Function InventarioFinalizado() As String
        Dim sSql As String
        Try
            sSql = "SELECT  TB_INVENTARIO.NRO_INVENTARIO," & vbCrLf &
            " TB_INVENTARIO.TIP_INVENTARIO, " & vbCrLf &
            " TB_INVENTARIO_PRODUTO.NRO_PAGINA " & vbCrLf &
            " FROM TB_INVENTARIO  LEFT OUTER JOIN TB_INVENTARIO_PRODUTO" & vbCrLf &
            " ON TB_INVENTARIO_PRODUTO.COD_LOJA=TB_INVENTARIO.COD_LOJA" & vbCrLf &
            " AND TB_INVENTARIO_PRODUTO.NRO_INVENTARIO=TB_INVENTARIO.NRO_INVENTARIO" & vbCrLf &
            " WHERE " & vbCrLf &
            " TB_INVENTARIO.COD_LOJA = @CODLOJA AND " & vbCrLf &
            " TB_INVENTARIO.STATUS_INVENTARIO = 'F' AND " & vbCrLf &
            " TB_INVENTARIO.NRO_INVENTARIO=@NROINVENTARIO" & vbCrLf &
            " GROUP BY TB_INVENTARIO.NRO_INVENTARIO,TB_INVENTARIO_PRODUTO.NRO_PAGINA,TB_INVENTARIO.TIP_INVENTARIO"
        Catch ex As Exception
            sSql = String.Empty
        End Try
        Return sSql
    End Function
    Public Shared Function VerPrimeiro(ByVal sCodProd As String) As String
        Dim sSql As String
        Try
            sSql = " SELECT " & vbCrLf &
                   " TOP 1 COD_PRODUTO" & vbCrLf &
                   " FROM TB_ITENS_MOVIMENTACAO " & vbCrLf &
                   " WHERE " & vbCrLf &
                   " DTA_ULT_ALTERACAO >= @DTAULTALTERACAO + ' 00:00:00'" & vbCrLf &
                   " AND DTA_ULT_ALTERACAO <= @DTAULTALTERACAO + ' 23:59:59'" & vbCrLf &
                   " AND COD_PRODUTO= '" & SqlTexto(sCodProd) & "'" & vbCrLf &
                   "  AND COD_LOJA=@CODLOJA" & vbCrLf
        Catch ex As Exception
            sSql = String.Empty
        End Try
        Return sSql
    End Function
    ''' <summary>
    ''' For each active product of the stores in sCodLoja, gives the stock at its last movement
    ''' within sDtIni 00:00:00 to sDtFim 23:59:59 (ESTOQUE) and the stock at the end of the period
    ''' (ESTOQUE_APOS). It also gives unit cost, unit average value and pack size. sCodLoja is a
    ''' list joined by quote-comma-quote, as SqlLista expects. There is no Try.
    ''' </summary>
    Public Shared Function SelectProdData(ByVal sCodLoja As String, ByVal sDtIni As String, ByVal sDtFim As String) As String
        Dim sSql As String = " SELECT  " & vbCrLf &
                             " PB.DSC_PRODUTO, " & vbCrLf &
                             " PB.DSC_TECNICO, " & vbCrLf &
                             " PB.COD_PRODUTO,  " & vbCrLf &
                             " PE.COD_LOJA,  " & vbCrLf &
                             " IM.QTD_ESTOQUE AS ESTOQUE,  " & vbCrLf &
                             " ISNULL(I.QTD_ESTOQUE_ANTERIOR,PE.QTA_ESTOQUE) AS ESTOQUE_APOS,  " & vbCrLf &
                             " CONVERT(DECIMAL(12,2),ISNULL((PE.VALOR_COMPRA / (CASE WHEN ISNULL(PE.QTA_EMBALAGEM,0 ) = 0 THEN 1 ELSE ISNULL( PE.QTA_EMBALAGEM,0) END)),0)) AS VLR_ITEM,  " & vbCrLf &
                             " (ISNULL(PE.VALOR_PMU,0) / CASE WHEN ISNULL(PE.QTA_EMBALAGEM,1) = 0 THEN 1 ELSE ISNULL(PE.QTA_EMBALAGEM,1) END ) AS VLR_PMU,  " & vbCrLf &
                             " CASE WHEN ISNULL(PE.QTA_EMBALAGEM,1) = 0 THEN 1 ELSE ISNULL(PE.QTA_EMBALAGEM,1) END AS QTD_EMBALAGEM " & vbCrLf &
                             " FROM TB_PRODUTO_BASICO (NOLOCK) PB   " & vbCrLf &
                             " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE (NOLOCK) PE ON   " & vbCrLf &
                             " PE.COD_PRODUTO = PB.COD_PRODUTO   " & vbCrLf &
                             " LEFT OUTER JOIN TB_LINHA_PRODUTO (NOLOCK) LP ON   " & vbCrLf &
                             " LP.COD_LINHA_PRODUTO = ISNULL(PB.COD_LINHA_PRODUTO,'')   " & vbCrLf &
                             " LEFT OUTER JOIN TB_EMPRESAS (NOLOCK) E ON   " & vbCrLf &
                             " E.COD_LOJA = PE.COD_LOJA   " & vbCrLf &
                             " LEFT OUTER JOIN TB_ITENS_MOVIMENTACAO (NOLOCK) IM ON   " & vbCrLf &
                             " IM.COD_PRODUTO = PB.COD_PRODUTO AND   " & vbCrLf &
                             " IM.COD_LOJA = PE.COD_LOJA  AND " & vbCrLf &
                             " IM.DTA_MOVIMENTACAO  =  (SELECT TOP 1 TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO  " & vbCrLf &
                             " 										FROM TB_ITENS_MOVIMENTACAO  (NOLOCK)  " & vbCrLf &
                             " 										WHERE   " & vbCrLf &
                             " 										TB_ITENS_MOVIMENTACAO.COD_PRODUTO =PB.COD_PRODUTO AND  " & vbCrLf &
                             " 										TB_ITENS_MOVIMENTACAO.COD_LOJA=PE.COD_LOJA AND   " & vbCrLf &
                             " 										TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO  >= '" & SqlTexto(sDtIni) & " 00:00:00' AND  " & vbCrLf &
                             " 										TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO  <= '" & SqlTexto(sDtFim) & " 23:59:59'  " & vbCrLf &
                             " 										ORDER BY DTA_MOVIMENTACAO DESC) AND  " & vbCrLf &
                             " IM.IDE_SEQFIS  =  (SELECT TOP 1 TB_ITENS_MOVIMENTACAO.IDE_SEQFIS  " & vbCrLf &
                             " 										FROM TB_ITENS_MOVIMENTACAO  (NOLOCK)  " & vbCrLf &
                             " 										WHERE   " & vbCrLf &
                             " 										TB_ITENS_MOVIMENTACAO.COD_PRODUTO =PB.COD_PRODUTO AND  " & vbCrLf &
                             " 										TB_ITENS_MOVIMENTACAO.COD_LOJA=PE.COD_LOJA AND   " & vbCrLf &
                             " 										TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO  >= '" & SqlTexto(sDtIni) & " 00:00:00' AND  " & vbCrLf &
                             " 										TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO  <= '" & SqlTexto(sDtFim) & " 23:59:59'  " & vbCrLf &
                             " 										ORDER BY DTA_MOVIMENTACAO DESC, IDE_SEQFIS DESC)  " & vbCrLf &
                             " LEFT OUTER JOIN TB_ITENS_MOVIMENTACAO (NOLOCK) I ON   " & vbCrLf &
                             " I.COD_PRODUTO = PB.COD_PRODUTO AND   " & vbCrLf &
                             " I.COD_LOJA = PE.COD_LOJA  AND " & vbCrLf &
                             " I.DTA_MOVIMENTACAO  =  (SELECT TOP 1 TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO  " & vbCrLf &
                             " 										FROM TB_ITENS_MOVIMENTACAO  (NOLOCK)  " & vbCrLf &
                             " 										WHERE   " & vbCrLf &
                             " 										TB_ITENS_MOVIMENTACAO.COD_PRODUTO =PB.COD_PRODUTO AND  " & vbCrLf &
                             " 										TB_ITENS_MOVIMENTACAO.COD_LOJA=PE.COD_LOJA AND   " & vbCrLf &
                             " 										TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO  >= '" & SqlTexto(sDtFim) & " 23:59:59'  " & vbCrLf &
                             " 										ORDER BY DTA_MOVIMENTACAO ASC) AND  " & vbCrLf &
                             " I.IDE_SEQFIS  =  (SELECT TOP 1 TB_ITENS_MOVIMENTACAO.IDE_SEQFIS  " & vbCrLf &
                             " 										FROM TB_ITENS_MOVIMENTACAO  (NOLOCK)  " & vbCrLf &
                             " 										WHERE   " & vbCrLf &
                             " 										TB_ITENS_MOVIMENTACAO.COD_PRODUTO =PB.COD_PRODUTO AND  " & vbCrLf &
                             " 										TB_ITENS_MOVIMENTACAO.COD_LOJA=PE.COD_LOJA AND   " & vbCrLf &
                             " 										TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO  >= '" & SqlTexto(sDtFim) & " 23:59:59'  " & vbCrLf &
                             " 										ORDER BY DTA_MOVIMENTACAO ASC, IDE_SEQFIS ASC)  " & vbCrLf &
                             " LEFT OUTER JOIN TB_ATRIBUTO_1 (NOLOCK) A1 ON  " & vbCrLf &
                             " A1.COD_ATRIBUTO_1 = ISNULL (PB.COD_ATRIBUTO_1,'')  " & vbCrLf &
                             " LEFT OUTER JOIN TB_FABRICANTE (NOLOCK) FA ON  " & vbCrLf &
                             " FA.COD_FABRICANTE = ISNULL (PB.COD_FABRICANTE,'') " & vbCrLf &
                             " WHERE" & vbCrLf &
                             " PE.COD_LOJA in ('" & SqlLista(sCodLoja) & "') AND" & vbCrLf &
                             " PE.STATUS_PRODUTO = 'A'  " & vbCrLf &
                             " ORDER BY E.DSC_LOJA,  PB.DSC_PRODUTO " & vbCrLf
        Return sSql
    End Function
    ''' <summary>
    ''' Returns the earliest movement number and date on or after sData that has flag 'I',
    ''' IDE_SEQFIS 0 and an operation other than 'CADASTRO COM ESTOQUE'. Rows written by
    ''' UpDateEstoque carry flag 'I' and match whenever their sequence was 0. GROUP BY gives one row
    ''' per number and date pair before TOP 1 picks the oldest.
    ''' </summary>
    Public Shared Function PegaInvMensal(ByVal sCodLoja As String, sData As String)
        Dim sSql = " SELECT" & vbCrLf &
                   " TOP 1" & vbCrLf &
                   " NRO_MOVIMENTACAO," & vbCrLf &
                   " DTA_MOVIMENTACAO" & vbCrLf &
                   " FROM TB_ITENS_MOVIMENTACAO" & vbCrLf &
                   " WHERE" & vbCrLf &
                   " COD_LOJA = '" & SqlTexto(sCodLoja) & "' AND" & vbCrLf &
                   " FLG_MOVIMENTACAO = 'I' AND" & vbCrLf &
                   " IDE_SEQFIS = 0 AND " & vbCrLf &
                   " DSC_OPERACAO <> 'CADASTRO COM ESTOQUE' AND " & vbCrLf &
                   " DTA_MOVIMENTACAO >= '" & SqlTexto(sData) & "'" & vbCrLf &
                   " GROUP BY NRO_MOVIMENTACAO, DTA_MOVIMENTACAO" & vbCrLf &
                   " ORDER BY DTA_MOVIMENTACAO" & vbCrLf
        Return sSql
    End Function
    Public Shared Function SelectProdMes(ByVal iMes As String, iAno As String)
        Dim sSql
        Try
            sSql = " SELECT TOP 1 TB_ITENS_MOVIMENTACAO.COD_PRODUTO," & vbCrLf &
                   " TB_PRODUTO_BASICO.DSC_PRODUTO," & vbCrLf &
                   " ISNULL(TB_ITENS_MOVIMENTACAO.QTD_ESTOQUE,0) AS QTD_ESTOQUE, " & vbCrLf &
                   " ISNULL(TB_PRODUTO_ESTOQUE.VALOR_VENDA,0) AS VALOR_VENDA, " & vbCrLf &
                   " TB_PRODUTO_BASICO.COD_CLASSIFICACAO, " & vbCrLf &
                   " TB_CLASSIFICACAO.DSC_CLASSIFICACAO, " & vbCrLf &
                   " TB_PRODUTO_BASICO.COD_UNIDADE, " & vbCrLf &
                   " TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO, " & vbCrLf &
                   " TB_OPERACAO_FISCAL.COD_COFINS, " & vbCrLf &
                   " TB_OPERACAO_FISCAL.COD_PIS, " & vbCrLf &
                   " TB_OPERACAO_FISCAL.COD_SITUACAO," & vbCrLf &
                   " TB_OPERACAO_FISCAL.FLG_OPERACAO" & vbCrLf &
                   " FROM TB_ITENS_MOVIMENTACAO " & vbCrLf &
                   " LEFT OUTER JOIN TB_PRODUTO_BASICO " & vbCrLf &
                   " ON TB_PRODUTO_BASICO.COD_PRODUTO=TB_ITENS_MOVIMENTACAO.COD_PRODUTO " & vbCrLf &
                   " LEFT OUTER JOIN TB_OPERACAO_FISCAL " & vbCrLf &
                   " ON TB_OPERACAO_FISCAL.COD_CLASSIFICACAO=TB_PRODUTO_BASICO.COD_CLASSIFICACAO" & vbCrLf &
                   " AND TB_OPERACAO_FISCAL.COD_LOJA=TB_ITENS_MOVIMENTACAO.COD_LOJA" & vbCrLf &
                   " AND TB_OPERACAO_FISCAL.FLG_OPERACAO ='E'" & vbCrLf &
                   " LEFT OUTER JOIN  TB_CLASSIFICACAO" & vbCrLf &
                   " ON TB_CLASSIFICACAO.COD_CLASSIFICACAO=TB_PRODUTO_BASICO.COD_CLASSIFICACAO" & vbCrLf &
                   " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE" & vbCrLf &
                   " ON TB_PRODUTO_ESTOQUE.COD_PRODUTO=TB_ITENS_MOVIMENTACAO.COD_PRODUTO " & vbCrLf &
                   " AND TB_PRODUTO_ESTOQUE.COD_LOJA=TB_ITENS_MOVIMENTACAO.COD_LOJA " & vbCrLf &
                   " WHERE MONTH(DTA_MOVIMENTACAO)='" & SqlTexto(iMes) & "'  " & vbCrLf &
                   " AND YEAR(DTA_MOVIMENTACAO)='" & SqlTexto(iAno) & "'  " & vbCrLf &
                   " AND TB_ITENS_MOVIMENTACAO.COD_LOJA=@CODLOJA" & vbCrLf &
                   " AND TB_ITENS_MOVIMENTACAO.COD_PRODUTO=@CODPRODUTO " & vbCrLf &
                   " ORDER BY DTA_MOVIMENTACAO DESC "
        Catch ex As Exception
            sSql = String.Empty
        End Try
        Return sSql
    End Function
    ''' <summary>
    ''' Lists the items of one inventory movement, selected by store, flag 'I', exact movement date
    ''' and movement number. The date must match the stored value including its time. Unit value is
    ''' VLR_ITEM, falling back to VLR_COMPRA and then 0, divided by pack, with 0 or NULL counted as
    ''' 1. Example: NULL item value, purchase 12, pack 6 gives 2.
    ''' </summary>
    Public Shared Function SelectProdMensal(ByVal scodloja As String, ByVal sDtaInv As String, ByVal sNroInv As String)
        Dim sSql = " SELECT" & vbCrLf &
                   " COD_PRODUTO," & vbCrLf &
                   " DSC_PRODUTO," & vbCrLf &
                   " ISNULL(QTD_ESTOQUE,0) AS QTD_ESTOQUE," & vbCrLf &
                   " ISNULL(VLR_ITEM,ISNULL(VLR_COMPRA,0)) / ISNULL(NULLIF(QTD_EMBALAGEM,0),1) AS VLR_ITEM, " & vbCrLf &
                   " ISNULL(VLR_PMU,0) AS VLR_PMU, " & vbCrLf &
                   " ISNULL(QTD_EMBALAGEM,0) AS QTD_EMBALAGEM " & vbCrLf &
                   " FROM TB_ITENS_MOVIMENTACAO" & vbCrLf &
                   " WHERE" & vbCrLf &
                   " COD_LOJA = '" & SqlTexto(scodloja) & "' AND" & vbCrLf &
                   " FLG_MOVIMENTACAO = 'I' AND" & vbCrLf &
                   " DTA_MOVIMENTACAO = '" & SqlTexto(sDtaInv) & "' AND" & vbCrLf &
                   " NRO_MOVIMENTACAO = '" & SqlTexto(sNroInv) & "'" & vbCrLf &
                   " ORDER BY DSC_PRODUTO" & vbCrLf
        Return sSql
    End Function
    Public Shared Function SelectPisCofins(ByVal sFlgOper As String, ByVal bCompra As Boolean, bPrincipal As Boolean)
        Dim sSql
        Try
            sSql = " SELECT TOP 1 TB_OPERACAO_FISCAL.COD_CLASSIFICACAO, TB_OPERACAO_FISCAL.COD_PIS," & vbCrLf &
                   " ISNULL(TB_PIS.PER_PIS,0) AS PER_PIS," & vbCrLf &
                   " TB_OPERACAO_FISCAL.COD_COFINS," & vbCrLf &
                   " ISNULL(TB_COFINS.PER_COFINS,0) AS PER_COFINS" & vbCrLf &
                   " FROM TB_OPERACAO_FISCAL" & vbCrLf &
                   " LEFT OUTER JOIN TB_COFINS" & vbCrLf &
                   " ON TB_COFINS.COD_COFINS=TB_OPERACAO_FISCAL.COD_COFINS " & vbCrLf &
                   " AND TB_COFINS.FLAG_COFINS=TB_OPERACAO_FISCAL.FLG_OPERACAO " & vbCrLf &
                   " LEFT OUTER JOIN TB_PIS" & vbCrLf &
                   " ON TB_PIS.COD_PIS=TB_OPERACAO_FISCAL.COD_PIS" & vbCrLf &
                   " AND TB_PIS.FLAG_PIS=TB_OPERACAO_FISCAL.FLG_OPERACAO" & vbCrLf &
                   " WHERE TB_OPERACAO_FISCAL.COD_CLASSIFICACAO=@CODCLASSIFICACAO" & vbCrLf &
                   " AND TB_OPERACAO_FISCAL.FLG_OPERACAO='" & SqlTexto(sFlgOper) & "'" & vbCrLf &
                   " AND COD_LOJA=@CODLOJA " & vbCrLf
            ' Each Boolean adds one filter: bCompra keeps operations of type 'B', and bPrincipal
            ' keeps only the row marked principal 'S'.
            If bCompra = True Then
                sSql &= " AND TB_OPERACAO_FISCAL.FLG_TIPO_OPERACAO='B'"
            End If
            If bPrincipal = True Then
                sSql &= " AND TB_OPERACAO_FISCAL.FLG_PRINCIPAL='S'"
            End If
        Catch ex As Exception
            sSql = String.Empty
        End Try
        Return sSql
    End Function
    ''' <summary>
    ''' Closes an inventory only when none of its items remain in status 'A'. Otherwise the batch
    ''' does nothing and raises no error. The header totals are recomputed from items in status 'F'
    ''' at the current sale price.
    ''' </summary>
    Public Shared Function FechaInventario() As String
        Dim sSql As String
        Try
            ' @VLRESTOQUE and @VLRINFORMADO are declared inside the batch, so the caller must not
            ' bind parameters with those names or the DECLARE fails. Example: items (price 5,
            ' stock 2, informed 3) and (price 10, stock 1, informed 1) give VLR_ESTOQUE 20 and
            ' VLR_INFORMADO 25. Items with no stock row add nothing, and an empty sum becomes 0.
            sSql = " IF ((SELECT COUNT(*) AS ITENS FROM TB_INVENTARIO_PRODUTO WHERE NRO_INVENTARIO=@NROINVENTARIO AND STATUS_INVENTARIO_PRODUTO='A' AND COD_LOJA = @CODLOJA)=0)" & vbCrLf &
                    " BEGIN" & vbCrLf &
                    "     DECLARE @VLRESTOQUE AS DECIMAL(13,3), @VLRINFORMADO AS DECIMAL(13,3) " & vbCrLf &
                    "       SELECT @VLRESTOQUE=(SELECT ISNULL(SUM(TB_PRODUTO_ESTOQUE.VALOR_VENDA*TB_INVENTARIO_PRODUTO.QTD_ESTOQUE),0) AS TOTAL_VLR_ESTOQUE  " & vbCrLf &
                    "                                FROM TB_INVENTARIO_PRODUTO " & vbCrLf &
                    "                                   LEFT OUTER JOIN TB_PRODUTO_ESTOQUE ON " & vbCrLf &
                    "                                   TB_PRODUTO_ESTOQUE.COD_PRODUTO = TB_INVENTARIO_PRODUTO.COD_PRODUTO " & vbCrLf &
                    "                                   AND TB_PRODUTO_ESTOQUE.COD_LOJA = TB_INVENTARIO_PRODUTO.COD_LOJA " & vbCrLf &
                    "                                WHERE " & vbCrLf &
                    "                                   TB_INVENTARIO_PRODUTO.COD_LOJA =  @CODLOJA AND  " & vbCrLf &
                    "                                   TB_INVENTARIO_PRODUTO.NRO_INVENTARIO= @NROINVENTARIO AND " & vbCrLf &
                    "                                   TB_INVENTARIO_PRODUTO.STATUS_INVENTARIO_PRODUTO='F') " & vbCrLf &
                    "       SELECT @VLRINFORMADO=(SELECT ISNULL(SUM(TB_PRODUTO_ESTOQUE.VALOR_VENDA*TB_INVENTARIO_PRODUTO.QTD_INFORMADO),0) AS TOTAL_VLR_INFORMADO  " & vbCrLf &
                    "                             FROM TB_INVENTARIO_PRODUTO " & vbCrLf &
                    "                                LEFT OUTER JOIN TB_PRODUTO_ESTOQUE ON " & vbCrLf &
                    "                                   TB_PRODUTO_ESTOQUE.COD_PRODUTO = TB_INVENTARIO_PRODUTO.COD_PRODUTO " & vbCrLf &
                    "                                   AND TB_PRODUTO_ESTOQUE.COD_LOJA = TB_INVENTARIO_PRODUTO.COD_LOJA " & vbCrLf &
                    "                                WHERE " & vbCrLf &
                    "                                   TB_INVENTARIO_PRODUTO.COD_LOJA =  @CODLOJA AND  " & vbCrLf &
                    "                                   TB_INVENTARIO_PRODUTO.NRO_INVENTARIO= @NROINVENTARIO AND " & vbCrLf &
                    "                                   TB_INVENTARIO_PRODUTO.STATUS_INVENTARIO_PRODUTO='F') " & vbCrLf &
                    "  UPDATE TB_INVENTARIO SET " & vbCrLf &
                    "    STATUS_INVENTARIO = 'F'," & vbCrLf &
                    "    DTA_MOVIMENTACAO = @DTAMOVIMENTACAO," & vbCrLf &
                    "    COD_USUARIO = @CODUSUARIO," & vbCrLf &
                    "    VLR_INFORMADO = @VLRINFORMADO," & vbCrLf &
                    "    VLR_ESTOQUE = @VLRESTOQUE," & vbCrLf &
                    "    DTA_ULT_ALTERACAO = GETDATE()" & vbCrLf &
                    "   WHERE " & vbCrLf &
                    "    COD_LOJA = @CODLOJA AND" & vbCrLf &
                    "    NRO_INVENTARIO=@NROINVENTARIO" & vbCrLf &
                    "END" & vbCrLf

        Catch ex As Exception
            sSql = String.Empty
        End Try
        Return sSql
    End Function
    Public Shared Function UpdateUsuarioInvCab() As String
        Dim sSql As String
        Try
            sSql = "UPDATE TB_INVENTARIO SET " & vbCrLf &
                   "    COD_USUARIO = @CODUSUARIO," & vbCrLf &
                   "    DTA_ULT_ALTERACAO = GETDATE()" & vbCrLf &
                   " WHERE " & vbCrLf &
                   "    COD_LOJA = @CODLOJA AND" & vbCrLf &
                   "    NRO_INVENTARIO=@NROINVENTARIO" & vbCrLf
        Catch ex As Exception
            sSql = String.Empty
        End Try
        Return sSql
    End Function
    ''' <summary>
    ''' Posts one counted product as a three-statement batch. It sets the store stock and
    ''' reconciliation quantity to the counted value, marks the page item 'F', and writes an 'I'
    ''' movement row named 'INVENTARIO' under the inventory number. Decimals are written with dots,
    ''' and sIdeSeq goes through SqlNumero, so text it cannot parse makes the method return an empty
    ''' string.
    ''' </summary>
    Public Shared Function UpDateEstoque(ByVal sCodProd As String, ByVal sDscProd As String, ByVal dDemInf As Decimal, ByVal dEstMin As Decimal, ByVal sIdeSeq As String,
                                         ByVal dEsqInf As Decimal, ByVal dEsqAnt As Decimal, ByVal dVlrItem As Decimal, ByVal dVlrPmu As Decimal, ByVal dVlrCmp As Decimal,
                                         ByVal dQtdEmb As Decimal, ByVal sClasFis As String, ByVal sNroCfop As String, ByVal dVlrIpi As Decimal, ByVal sCodTri As String,
                                         ByVal sCodUni As String, ByVal sCodSit As String, ByVal dPerTri As Decimal, ByVal dPerSit As Decimal, ByVal sCodMva As String,
                                         ByVal dQtaPed As Decimal, ByVal sCodOrigem As String, ByVal sCodPis As String, ByVal sCodCfs As String, ByVal sFlgPis As String, ByVal sFlgCfs As String,
                                         ByVal sFlgOpe As String, ByVal iPage As Decimal, ByVal sFlgCtrl As String, ByVal dEsqQtd As Decimal, ByVal dVlrLiq As Decimal) As String
        Dim sSql As String = String.Empty
        Dim sFlgPrime As String
        Try
            sFlgPrime = "@FLGPRIMEIRO" & sIdeSeq
            ' Everything runs only while the item is still in status 'A' on that page. The UPDATE
            ' below turns it to 'F', so executing the same batch twice posts the stock and the
            ' movement row once. iPage is written with plain ToString and no comma replacement, so
            ' it is expected to be a whole number.
            sSql = "  IF EXISTS (SELECT TOP 1 COD_PRODUTO AS ITENS FROM TB_INVENTARIO_PRODUTO WITH (NOLOCK)" & vbCrLf &
                   "                                         WHERE " &
                   "                                         NRO_INVENTARIO=@NROINVENTARIO And " &
                   "                                         STATUS_INVENTARIO_PRODUTO='A' AND " &
                   "                                         COD_LOJA = @CODLOJA AND " & vbCrLf &
                   "                                         COD_PRODUTO = '" & SqlTexto(sCodProd) & "' AND " &
                   "                                         NRO_PAGINA = " & iPage & " )" & vbCrLf &
                   " BEGIN" & vbCrLf
            ' Stock and reconciliation quantity both take the counted quantity dEsqInf, so after
            ' posting they match the count.
            sSql &= " UPDATE TB_PRODUTO_ESTOQUE SET " & vbCrLf &
                    "    DTA_ULT_ALTERACAO = GETDATE(), " & vbCrLf &
                    "    QTA_DEMANDA_INFORMADA = " & dDemInf.ToString.Replace(",", ".") & ", " & vbCrLf &
                    "    QTA_ESTOQUE_MINIMO = " & dEstMin.ToString.Replace(",", ".") & ", " & vbCrLf &
                    "    QTA_ESTOQUE = " & dEsqInf.ToString.Replace(",", ".") & "," & vbCrLf &
                    "    QTD_CONCILIACAO = " & dEsqInf.ToString.Replace(",", ".") & "," & vbCrLf &
                    "    FLG_CONCILIACAO='S'" & vbCrLf &
                    " WHERE " & vbCrLf &
                    "    COD_PRODUTO = '" & SqlTexto(sCodProd) & "' AND " & vbCrLf &
                    "    COD_LOJA=@CODLOJA " & vbCrLf
            ' QTD_INFORMADO receives the counted value and QTD_ESTOQUE receives dEsqQtd, a
            ' separate argument. FLG_FECHAMENTO 'S' is reset to 'N' by UpDateInventario.
            sSql &= " UPDATE TB_INVENTARIO_PRODUTO SET " & vbCrLf &
                    "    QTD_INFORMADO = " & dEsqInf.ToString.Replace(",", ".") & "," & vbCrLf &
                    "    STATUS_INVENTARIO_PRODUTO = 'F'," & vbCrLf &
                    "    QTA_ESTOQUE_MINIMO = " & dEstMin.ToString.Replace(",", ".") & ", " & vbCrLf &
                    "    COD_USUARIO=@CODUSUARIO," & vbCrLf &
                    "    QTD_ESTOQUE=" & dEsqQtd.ToString.Replace(",", ".") & "," & vbCrLf &
                    "    FLG_FECHAMENTO = 'S', " & vbCrLf &
                    "    DTA_ULT_ALTERACAO = GETDATE()" & vbCrLf &
                    " WHERE " & vbCrLf &
                    "    NRO_INVENTARIO = @NROINVENTARIO AND " & vbCrLf &
                    "    COD_PRODUTO = '" & SqlTexto(sCodProd) & "' AND " & vbCrLf &
                    "    COD_LOJA = @CODLOJA" & vbCrLf &
                    "    AND NRO_PAGINA = " & iPage & " " & vbCrLf
            ' The movement row keeps the count as QTD_ESTOQUE and the stock before the count,
            ' dEsqAnt, as QTD_ESTOQUE_ANTERIOR. SelectProdData reads that column back as
            ' end-of-period stock. All discount columns are 0, and VLR_BASE repeats dVlrItem.
            sSql &= " INSERT INTO TB_ITENS_MOVIMENTACAO ( " & vbCrLf &
                    " NRO_MOVIMENTACAO, " & vbCrLf &
                    " COD_LOJA," & vbCrLf &
                    " COD_PRODUTO," & vbCrLf &
                    " FLG_MOVIMENTACAO," & vbCrLf &
                    " DTA_MOVIMENTACAO," & vbCrLf &
                    " IDE_SEQFIS," & vbCrLf &
                    " DSC_PRODUTO," & vbCrLf &
                    " PER_DESC_1," & vbCrLf &
                    " PER_DESC_2," & vbCrLf &
                    " PER_DESC_3," & vbCrLf &
                    " VLR_DESC_1," & vbCrLf &
                    " VLR_DESC_2," & vbCrLf &
                    " VLR_DESC_3," & vbCrLf &
                    " VLR_DESC_CAIXA," & vbCrLf &
                    " VLR_DESC_TOTAL," & vbCrLf &
                    " COD_VENDEDOR," & vbCrLf &
                    " VLR_ITEM," & vbCrLf &
                    " VLR_LIQUIDO," & vbCrLf &
                    " QTD_ESTOQUE," & vbCrLf &
                    " QTD_ESTOQUE_ANTERIOR," & vbCrLf &
                    " STS_ITEM_MOVIMENTACAO," & vbCrLf &
                    " DIA_DURACAO," & vbCrLf &
                    " VLR_PMU," & vbCrLf &
                    " VLR_COMPRA, " & vbCrLf &
                    " QTD_EMBALAGEM, " & vbCrLf &
                    " DSC_CLASSIFICACAO, " & vbCrLf &
                    " NRO_CFOP, " & vbCrLf &
                    " VLR_IPI, " & vbCrLf &
                    " COD_TRIBUTACAO," & vbCrLf &
                    " COD_UNIDADE," & vbCrLf &
                    " COD_SITUACAO," & vbCrLf &
                    " PER_TRIBUTACAO," & vbCrLf &
                    " PER_SITUACAO," & vbCrLf &
                    " COD_MVA," & vbCrLf &
                    " QTD_PEDIDO," & vbCrLf &
                    " COD_ORIGEM," & vbCrLf &
                    " DSC_OPERACAO," & vbCrLf &
                    " COD_PIS," & vbCrLf &
                    " COD_COFINS," & vbCrLf &
                    " FLG_PIS," & vbCrLf &
                    " FLG_COFINS," & vbCrLf &
                    " FLG_OPERACAO," & vbCrLf &
                    " VLR_BASE, " & vbCrLf &
                    " FLG_CONTROLE, " & vbCrLf &
                    " FLG_PRIMEIRO, " & vbCrLf &
                    " DTA_ULT_ALTERACAO)" & vbCrLf &
                    " VALUES ( " & vbCrLf &
                    " @NROINVENTARIO, " & vbCrLf &
                    " @CODLOJA," & vbCrLf &
                    " '" & SqlTexto(sCodProd) & "'," & vbCrLf &
                    " 'I'," & vbCrLf &
                    " @DTAMOVIMENTACAO," & vbCrLf &
                    " " & SqlNumero(sIdeSeq) & "," & vbCrLf &
                    " '" & SqlTexto(sDscProd) & "'," & vbCrLf &
                    " 0," & vbCrLf &
                    " 0," & vbCrLf &
                    " 0," & vbCrLf &
                    " 0," & vbCrLf &
                    " 0," & vbCrLf &
                    " 0," & vbCrLf &
                    " 0," & vbCrLf &
                    " 0," & vbCrLf &
                    " @CODUSUARIO," & vbCrLf &
                    " " & dVlrItem.ToString.Replace(",", ".") & "," & vbCrLf &
                    " " & dVlrLiq.ToString.Replace(",", ".") & "," & vbCrLf &
                    " " & dEsqInf.ToString.Replace(",", ".") & "," & vbCrLf &
                    " " & dEsqAnt.ToString.Replace(",", ".") & " ," & vbCrLf &
                    " 'Q'," & vbCrLf &
                    " 0," & vbCrLf &
                    " " & dVlrPmu.ToString.Replace(",", ".") & "," & vbCrLf &
                    " " & dVlrCmp.ToString.Replace(",", ".") & "," & vbCrLf &
                    " " & dQtdEmb.ToString.Replace(",", ".") & "," & vbCrLf &
                    " '" & SqlTexto(sClasFis) & "'," & vbCrLf &
                    " '" & SqlTexto(sNroCfop) & "'," & vbCrLf &
                    " " & dVlrIpi.ToString.Replace(",", ".") & "," & vbCrLf &
                    " '" & SqlTexto(sCodTri) & "'," & vbCrLf &
                    " '" & SqlTexto(sCodUni) & "'," & vbCrLf &
                    " '" & SqlTexto(sCodSit) & "'," & vbCrLf &
                    " " & dPerTri.ToString.Replace(",", ".") & "," & vbCrLf &
                    " " & dPerSit.ToString.Replace(",", ".") & "," & vbCrLf &
                    " '" & SqlTexto(sCodMva) & "'," & vbCrLf &
                    " " & dQtaPed.ToString.Replace(",", ".") & "," & vbCrLf &
                    " '" & SqlTexto(sCodOrigem) & "'," & vbCrLf &
                    " 'INVENTARIO'," & vbCrLf &
                    " '" & SqlTexto(sCodPis) & "'," & vbCrLf &
                    " '" & SqlTexto(sCodCfs) & "'," & vbCrLf &
                    " '" & SqlTexto(sFlgPis) & "'," & vbCrLf &
                    " '" & SqlTexto(sFlgCfs) & "'," & vbCrLf &
                    " '" & SqlTexto(sFlgOpe) & "'," & vbCrLf &
                    " " & dVlrItem.ToString.Replace(",", ".") & "," & vbCrLf &
                    " '" & SqlTexto(sFlgCtrl) & "'," & vbCrLf &
                    "  (SELECT CASE  WHEN COUNT(*) =  0 THEN 'S'  " & vbCrLf &
                    "                            ELSE 'N' END AS PRIMEIRO " & vbCrLf &
                    "                            FROM TB_ITENS_MOVIMENTACAO (NOLOCK) " & vbCrLf &
                    "                            WHERE " &
                    "                            COD_LOJA = @CODLOJA AND " &
                    "                            CONVERT(date,DTA_MOVIMENTACAO) = CONVERT(date, GETDATE()) AND " & vbCrLf &
                    "                            COD_PRODUTO = '" & SqlTexto(sCodProd) & "' AND " & vbCrLf &
                    "                            IDE_SEQFIS > 0 AND " &
                    "                            QTD_PEDIDO > 0)," & vbCrLf &
                    " GETDATE())" & vbCrLf
            sSql &= " END"
        Catch ex As Exception
            sSql = String.Empty
        End Try
        Return sSql
    End Function
    ''' <summary>
    ''' Reopens a counted item: status back to 'A', closing flag 'N', and the new informed, minimum
    ''' and stock quantities. The stock table and movement rows written by UpDateEstoque are not
    ''' touched.
    ''' </summary>
    Public Shared Function UpDateInventario(ByVal sCodProd As String, ByVal dEstMin As Decimal, ByVal sIdeSeq As String,
                                            ByVal dEsqInf As Decimal, ByVal iPage As Decimal, ByVal dQtdEst As Decimal) As String
        Dim sSql As String
        Try
            sSql = " UPDATE TB_INVENTARIO_PRODUTO SET " & vbCrLf &
                    " QTD_INFORMADO = " & dEsqInf.ToString.Replace(",", ".") & "," & vbCrLf &
                    " STATUS_INVENTARIO_PRODUTO = 'A'," & vbCrLf &
                    " COD_USUARIO=@CODUSUARIO," & vbCrLf &
                    " QTA_ESTOQUE_MINIMO = " & dEstMin.ToString.Replace(",", ".") & ", " & vbCrLf
            sSql &= " QTD_ESTOQUE = " & dQtdEst.ToString.Replace(",", ".") & ", " & vbCrLf &
                    " FLG_FECHAMENTO = 'N', " & vbCrLf
            sSql &= " DTA_ULT_ALTERACAO = GETDATE()" & vbCrLf &
                      " WHERE " & vbCrLf &
                      " NRO_INVENTARIO = @NROINVENTARIO AND " & vbCrLf &
                      " COD_PRODUTO = '" & SqlTexto(sCodProd) & "' AND " & vbCrLf &
                      " COD_LOJA = @CODLOJA" & vbCrLf
            ' A page of -1, the value SelectInventario shows for a NULL page, drops the page
            ' condition, so the product is reopened on every page of the inventory.
            If iPage <> -1 Then
                sSql &= " AND NRO_PAGINA = " & iPage & " " & vbCrLf
            End If
        Catch ex As Exception
            sSql = String.Empty
        End Try
        Return sSql
    End Function
    ''' <summary>
    ''' Upserts a lot keyed on lot number, product, inventory number and store. Both branches set
    ''' QTA_LOTE and QTA_ENTRADA to the same quantity. The insert takes its status from sStsLote,
    ''' and the update also overwrites the dates and status. Dates are placed as quoted text, so
    ''' their format must be one the server accepts.
    ''' </summary>
    Public Shared Function AtualizaLote(ByVal sCodProd As String, ByVal sDtaFab As String, ByVal sDtaVen As String, ByVal dQtaLote As Decimal, ByVal sNroLote As String, ByVal sStsLote As String) As String
        Dim sSql As String
        Try
            sSql = " IF NOT EXISTS( SELECT " & vbCrLf &
                   " DTA_VENCIMENTO," & vbCrLf &
                   " DTA_FABRICACAO," & vbCrLf &
                   " DTA_ULT_ALTERACAO," & vbCrLf &
                   " STATUS_LOTE," & vbCrLf &
                   " QTA_LOTE" & vbCrLf &
                   " FROM TB_LOTE" & vbCrLf &
                   " WHERE " & vbCrLf &
                   " NRO_LOTE ='" & SqlTexto(sNroLote) & "' AND " & vbCrLf &
                   " COD_PRODUTO = '" & SqlTexto(sCodProd) & "' AND " & vbCrLf &
                   " NRO_MOVIMENTACAO = @NROINVENTARIO AND  " & vbCrLf &
                   " COD_LOJA=@CODLOJA)" & vbCrLf
            sSql &= " BEGIN" & vbCrLf &
                    " INSERT INTO TB_LOTE (" & vbCrLf &
                    " NRO_LOTE, COD_PRODUTO, STATUS_LOTE, QTA_LOTE, DTA_VENCIMENTO, DTA_FABRICACAO, COD_LOJA, NRO_MOVIMENTACAO, DTA_MOVIMENTACAO, QTA_ENTRADA, DTA_ULT_ALTERACAO" & vbCrLf &
                    ") VALUES (" & vbCrLf &
                    " '" & SqlTexto(sNroLote) & "', '" & SqlTexto(sCodProd) & "', '" & SqlTexto(sStsLote) & "', " & dQtaLote.ToString.Replace(",", ".") & ", '" & SqlTexto(sDtaVen) & "', '" & SqlTexto(sDtaFab) & "', @CODLOJA, @NROINVENTARIO, @DTAMOVIMENTACAO, " & dQtaLote.ToString.Replace(",", ".") & ", GETDATE())" & vbCrLf &
                    " END" & vbCrLf
            ' The ELSE pairs with the IF NOT EXISTS of the first fragment, so the fragments must
            ' stay in this order.
            sSql &= "ELSE" & vbCrLf
            sSql &= " BEGIN" & vbCrLf &
                    " UPDATE TB_LOTE SET " & vbCrLf &
                    " DTA_FABRICACAO = '" & SqlTexto(sDtaFab) & "', " & vbCrLf &
                    " DTA_ULT_ALTERACAO = GETDATE(), " & vbCrLf &
                    " STATUS_LOTE = '" & SqlTexto(sStsLote) & "', " & vbCrLf &
                    " QTA_LOTE = " & dQtaLote.ToString.Replace(",", ".") & ", " & vbCrLf &
                    " QTA_ENTRADA = " & dQtaLote.ToString.Replace(",", ".") & ", " & vbCrLf &
                    " DTA_VENCIMENTO = '" & SqlTexto(sDtaVen) & "', " & vbCrLf &
                    " DTA_MOVIMENTACAO = @DTAMOVIMENTACAO " & vbCrLf &
                    " WHERE " & vbCrLf &
                    " NRO_LOTE ='" & SqlTexto(sNroLote) & "' AND " & vbCrLf &
                    " COD_PRODUTO = '" & SqlTexto(sCodProd) & "' AND " & vbCrLf &
                    " NRO_MOVIMENTACAO = @NROINVENTARIO AND  " & vbCrLf &
                    " COD_LOJA=@CODLOJA " & vbCrLf &
                    " END" & vbCrLf
        Catch ex As Exception
            sSql = String.Empty
        End Try
        Return sSql
    End Function
    ''' <summary>
    ''' Deletes the product's lots in status 'I' belonging to the current inventory and store. Lots
    ''' already in status 'A' are kept.
    ''' </summary>
    Public Shared Function DeleteLotePrd(ByVal sCodPrd As String)
        Dim sSql
        Try
            sSql = " DELETE TB_LOTE " & vbCrLf &
                   " WHERE" & vbCrLf &
                   "    COD_LOJA=@CODLOJA " & vbCrLf &
                   "    AND NRO_MOVIMENTACAO=@NROINVENTARIO" & vbCrLf &
                   "    AND STATUS_LOTE='I' " & vbCrLf &
                   "    AND COD_PRODUTO='" & SqlTexto(sCodPrd) & "' "
        Catch ex As Exception
            sSql = String.Empty
        End Try
        Return sSql
    End Function
    ''' <summary>
    ''' Zeroes every 'A' lot of the product in the given store and marks it 'E'. This covers all
    ''' inventories, since no inventory number is checked.
    ''' </summary>
    Public Shared Function ExcluiLote(ByVal sCodProd As String, ByVal sCodloja As String) As String
        Dim sSql As String
        Try
            sSql = "UPDATE TB_LOTE SET " & vbCrLf &
                    " DTA_ULT_ALTERACAO = GETDATE(), " & vbCrLf &
                    " QTA_LOTE = 0," & vbCrLf &
                    " STATUS_LOTE = 'E' " & vbCrLf &
                    " WHERE " & vbCrLf &
                    " COD_PRODUTO = '" & SqlTexto(sCodProd) & "' AND " & vbCrLf &
                    " STATUS_LOTE = 'A' AND " & vbCrLf &
                    " COD_LOJA='" & SqlTexto(sCodloja) & "'"
        Catch ex As Exception
            sSql = String.Empty
        End Try
        Return sSql
    End Function
    ''' <summary>
    ''' Lists the product's status 'I' lots for the current inventory, earliest due date first. With
    ''' bSoma, every row also carries SOMA, the total quantity of those same lots. Example: lots of
    ''' 3 and 2 give SOMA 5 on both rows.
    ''' </summary>
    Public Shared Function SelectLotePrd(ByVal sCodPrd As String, ByVal bSoma As Boolean)
        Dim sSql
        Try
            sSql = " SELECT" & vbCrLf &
                   "    COD_PRODUTO," & vbCrLf &
                   "    NRO_LOTE AS LOTE," & vbCrLf &
                   "    NRO_MOVIMENTACAO," & vbCrLf &
                   "    DTA_VENCIMENTO AS VENCIMENTO," & vbCrLf &
                   "    DTA_FABRICACAO AS FABRICACAO, DTA_ULT_ALTERACAO," & vbCrLf &
                   "    STATUS_LOTE, COD_LOJA," & vbCrLf &
                   "    ISNULL(QTA_LOTE,0) AS QTD  " & vbCrLf
            If bSoma = True Then
                sSql &= " , (SELECT SUM(QTA_LOTE) " &
                        " FROM TB_LOTE WITH(NOLOCK) " & vbCrLf &
                        "      WHERE " &
                        " COD_LOJA=@CODLOJA " & vbCrLf &
                        "         AND NRO_MOVIMENTACAO=@NROINVENTARIO" & vbCrLf &
                        "         AND STATUS_LOTE='I' " & vbCrLf &
                        "         AND COD_PRODUTO='" & SqlTexto(sCodPrd) & "' " & vbCrLf &
                        "      GROUP BY COD_LOJA, NRO_MOVIMENTACAO, STATUS_LOTE, COD_PRODUTO ) AS SOMA" & vbCrLf
            End If
            sSql &= " FROM TB_LOTE with(nolock) " & vbCrLf &
                    "   WHERE" & vbCrLf &
                    "    COD_LOJA=@CODLOJA " & vbCrLf &
                    "    AND NRO_MOVIMENTACAO=@NROINVENTARIO" & vbCrLf &
                    "    AND STATUS_LOTE='I' " & vbCrLf &
                    "    AND COD_PRODUTO='" & SqlTexto(sCodPrd) & "' " & vbCrLf &
                    "ORDER BY DTA_VENCIMENTO " & vbCrLf
        Catch ex As Exception
            sSql = String.Empty
        End Try
        Return sSql
    End Function
    Public Shared Function UpdateLotePrd(ByVal sCodPrd As String)
        Dim sSql
        Try
            sSql = " UPDATE TB_LOTE SET " & vbCrLf &
                   " DTA_ULT_ALTERACAO = GETDATE(), " & vbCrLf &
                   " STATUS_LOTE = 'A', " & vbCrLf &
                   " DTA_MOVIMENTACAO = @DTAMOVIMENTACAO " & vbCrLf &
                   "WHERE" & vbCrLf &
                   "    COD_LOJA=@CODLOJA " & vbCrLf &
                   "    AND NRO_MOVIMENTACAO=@NROINVENTARIO" & vbCrLf &
                   "    AND STATUS_LOTE='I' " & vbCrLf &
                   "    AND COD_PRODUTO='" & SqlTexto(sCodPrd) & "' "
        Catch ex As Exception
            sSql = String.Empty
        End Try
        Return sSql
    End Function
    ''' <summary>
    ''' Same change as UpdateLotePrd but for a single lot, also replacing its quantity. sQtd passes
    ''' through SqlNumero, so "2,5" is written as 2.5, and unparsable text makes the method return
    ''' an empty string.
    ''' </summary>
    Public Shared Function UpdateLoteQtdPrd(ByVal sCodPrd As String, ByVal sQtd As String, ByVal sLote As String)
        Dim sSql
        Try
            sSql = " UPDATE TB_LOTE SET " & vbCrLf &
                   " DTA_ULT_ALTERACAO = GETDATE(), " & vbCrLf &
                   " QTA_LOTE=" & SqlNumero(sQtd) & ", " & vbCrLf &
                   " STATUS_LOTE = 'A', " & vbCrLf &
                   " DTA_MOVIMENTACAO = @DTAMOVIMENTACAO " & vbCrLf &
                   "WHERE" & vbCrLf &
                   "    COD_LOJA=@CODLOJA " & vbCrLf &
                   "    AND NRO_MOVIMENTACAO=@NROINVENTARIO" & vbCrLf &
                   "    AND STATUS_LOTE='I' " & vbCrLf &
                   "    AND COD_PRODUTO='" & SqlTexto(sCodPrd) & "' " & vbCrLf &
                   "    AND NRO_LOTE='" & SqlTexto(sLote) & "'"
        Catch ex As Exception
            sSql = String.Empty
        End Try
        Return sSql
    End Function
End Class
