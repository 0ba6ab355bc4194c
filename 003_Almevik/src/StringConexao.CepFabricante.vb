' Builds SQL Server command text and returns it as strings; nothing here runs a query. The
' statements cover stock curve updates, a monthly inventory batch, upkeep and lookup of CEP rows,
' manufacturer and carrier searches, and deletes of line and selection settings. Two styles are
' mixed. Some methods splice caller values into quoted literals after passing them through
' EscapaAspas; others return text with @-named placeholders that the caller must bind on its
' command before running it. Most builders catch any exception and return String.Empty, so callers
' should read an empty result as failure. The methods read and write no fields; NroInventario
' computes one above a store's highest inventory number, the kind of value InvMensal writes into
' NRO_INVENTARIO.
Partial Public Class StringConexao

    ''' <summary>
    ''' Doubles every single quote so a value can sit between the quotes of a T-SQL string literal:
    ''' D'Agua becomes D''Agua, which the server reads back as D'Agua. Other characters, including
    ''' the LIKE wildcards % and _, pass through unchanged.
    ''' </summary>
    Private Shared Function EscapaAspas(ByVal sValor As String) As String
        ' Nothing is returned as Nothing. VB concatenation turns it into an empty string, so a
        ' missing argument ends up in the SQL as ''. Calling .Trim on it, as Fabricante does,
        ' throws instead.
        If sValor Is Nothing Then
            Return sValor
        End If
        Return sValor.Replace("'", "''")
    End Function


    ''' <summary>
    ''' Returns one UPDATE that writes the four curve values into TB_PRODUTO_ESTOQUE for the given
    ''' store. It touches only rows whose STATUS_PRODUTO is 'A' and whose product belongs to line
    ''' sLinha in TB_PRODUTO_BASICO. The parameter order (ABCQ, RANKQ, ABCV, RANKV) differs from the
    ''' SET order, but each value is bound to its column by name. There is no Try here, unlike most
    ''' builders in this class.
    ''' </summary>
    Public Shared Function UpdateCurvaLinha( _
                                    ByVal sABCQ As String, _
                                    ByVal sRANKQ As String, _
                                    ByVal sABCV As String, _
                                    ByVal sRANKV As String, _
                                    ByVal sLinha As String, _
                                    ByVal sLoja As String _
                                    ) As String

        ' All six values are escaped before any of them is concatenated, because each one is
        ' placed inside a quoted literal below.
        sABCQ = EscapaAspas(sABCQ)
        sRANKQ = EscapaAspas(sRANKQ)
        sABCV = EscapaAspas(sABCV)
        sRANKV = EscapaAspas(sRANKV)
        sLinha = EscapaAspas(sLinha)
        sLoja = EscapaAspas(sLoja)

        ' Each fragment starts with a space, so the pieces never fuse into one token whatever line
        ' breaks they carry. Because of ISNULL(COD_LINHA_PRODUTO,''), passing an empty sLinha
        ' targets products that have no line at all rather than matching nothing.
        Dim SQL As String = " UPDATE TB_PRODUTO_ESTOQUE SET " & vbNewLine & _
                            " CURVA_ABCQ = '" & sABCQ & "', " & vbNewLine & _
                            " CURVA_ABCV = '" & sABCV & "', " & vbNewLine & _
                            " CURVA_RANKQ = '" & sRANKQ & "', " & vbNewLine & _
                            " CURVA_RANKV = '" & sRANKV & "' " & vbNewLine & _
                            " WHERE " & vbNewLine & _
                            " COD_LOJA = '" & sLoja & "' AND " & vbNewLine & _
                            " STATUS_PRODUTO = 'A' AND " & vbNewLine & _
                            " COD_PRODUTO IN (SELECT  " & vbNewLine & _
                            " COD_PRODUTO  " & vbNewLine & _
                            " FROM TB_PRODUTO_BASICO " & vbNewLine & _
                            " WHERE " & vbNewLine & _
                            " ISNULL(COD_LINHA_PRODUTO,'') = '" & sLinha & "') " & vbNewLine

        Return SQL
    End Function


    ''' <summary>
    ''' Returns one batch of three INSERT statements meant to run together. The first writes the
    ''' inventory header in TB_INVENTARIO. The second writes one TB_INVENTARIO_PRODUTO row per
    ''' product that has a stock row in the store. The third writes a matching TB_ITENS_MOVIMENTACAO
    ''' row for each of those products, all keyed by sNroInv. sDtaInv must be a date without a time
    ''' part, since it is also suffixed with " 00:00:00" and " 23:59:59" to form a day range.
    ''' </summary>
    Public Shared Function InvMensal( _
                                    ByVal sNroInv As String, _
                                    ByVal sDtaInv As String, _
                                    ByVal sCodLoja As String _
                                    ) As String

        ' The three inputs are escaped once here and then reused unchanged in every statement of
        ' the batch.
        sNroInv = EscapaAspas(sNroInv)
        sDtaInv = EscapaAspas(sDtaInv)
        sCodLoja = EscapaAspas(sCodLoja)

        ' Any exception yields String.Empty instead of a partial batch, so a caller that runs the
        ' result must check for empty first.
        Try
            ' Header row: the status and type columns both get the literal 'F', the user column
            ' gets a fixed literal, both value columns start at 0, and the last-change time comes
            ' from the server clock.
            Dim SQL As String = " INSERT INTO TB_INVENTARIO( " & vbNewLine & _
                                "  NRO_INVENTARIO, " & vbNewLine & _
                                "  STATUS_INVENTARIO, " & vbNewLine & _
                                "  TIP_INVENTARIO, " & vbNewLine & _
                                "  DTA_MOVIMENTACAO, " & vbNewLine & _
                                "  COD_USUARIO, " & vbNewLine & _
                                "  VLR_ESTOQUE, " & vbNewLine & _
                                "  VLR_INFORMADO, " & vbNewLine & _
                                "  COD_LOJA, " & vbNewLine & _
                                "  DTA_ULT_ALTERACAO) " & vbNewLine & _
                                "  VALUES ( " & vbNewLine & _
                                "  '" & sNroInv & "' , " & vbNewLine & _
                                "  'F', " & vbNewLine & _
                                "  'F', " & vbNewLine & _
                                "  '" & sDtaInv & "', " & vbNewLine & _
                                "  'VALNEVIK', " & vbNewLine & _
                                "  0, " & vbNewLine & _
                                "  0, " & vbNewLine & _
                                "  '" & sCodLoja & "', " & vbNewLine & _
                                "  GETDATE()) " & vbNewLine

            ' Insert-from-select with no VALUES list. The columns map by position, so a new column
            ' must be added at the same place in both lists. The WHERE tests E.COD_LOJA on the
            ' outer-joined stock table, which drops products with no stock row for this store.
            ' Each row copies the current stock and minimum quantity, starts the counted quantity
            ' and sequence at 0, gets status 'A' and page 1.
            SQL = SQL & " INSERT INTO TB_INVENTARIO_PRODUTO( " & vbNewLine & _
                        "  NRO_INVENTARIO, " & vbNewLine & _
                        "  COD_LOJA, " & vbNewLine & _
                        "  COD_PRODUTO, " & vbNewLine & _
                        "  DSC_PRODUTO, " & vbNewLine & _
                        "  QTD_ESTOQUE, " & vbNewLine & _
                        "  QTD_INFORMADO, " & vbNewLine & _
                        "  NRO_SEQ, " & vbNewLine & _
                        "  STATUS_INVENTARIO_PRODUTO, " & vbNewLine & _
                        "  QTA_ESTOQUE_MINIMO, " & vbNewLine & _
                        "  NRO_PAGINA, " & vbNewLine & _
                        "  DTA_ULT_ALTERACAO) " & vbNewLine & _
                        "  ((SELECT  " & vbNewLine & _
                        "  '" & sNroInv & "', " & vbNewLine & _
                        "  E.COD_LOJA, " & vbNewLine & _
                        "  B.COD_PRODUTO, " & vbNewLine & _
                        "  B.DSC_PRODUTO, " & vbNewLine & _
                        "  E.QTA_ESTOQUE, " & vbNewLine & _
                        "  0, " & vbNewLine & _
                        "  0, " & vbNewLine & _
                        "  'A', " & vbNewLine & _
                        "  E.QTA_ESTOQUE_MINIMO, " & vbNewLine & _
                        "  1, " & vbNewLine & _
                        "  GETDATE() " & vbNewLine & _
                        "  FROM TB_PRODUTO_BASICO B  " & vbNewLine & _
                        "  LEFT OUTER JOIN TB_PRODUTO_ESTOQUE E ON " & vbNewLine & _
                        "  E.COD_PRODUTO = B.COD_PRODUTO " & vbNewLine & _
                        "  WHERE  " & vbNewLine & _
                        "  E.COD_LOJA = '" & sCodLoja & "' " & vbNewLine & _
                        "  )) " & vbNewLine

            ' Same product set as the previous statement, mapped positionally onto 50 columns.
            ' Movement flag 'I', the inventory number as movement number, and sale price, PMU and
            ' purchase cost from stock with ISNULL turning missing values into 0. Both QTD_ESTOQUE
            ' and QTD_ESTOQUE_ANTERIOR get the current stock. Operation text is 'INVENTARIO
            ' MENSAL' and FLG_OPERACAO is 'E'. FLG_PRIMEIRO comes from an uncorrelated CASE that
            ' counts the store's movements within sDtaInv's day: zero gives 'S', any other count
            ' such as 3 gives 'N'. Every row of one run therefore gets the same flag.
            SQL = SQL & " INSERT INTO TB_ITENS_MOVIMENTACAO (  " & vbNewLine & _
                        "  NRO_MOVIMENTACAO,  " & vbNewLine & _
                        "  COD_LOJA, " & vbNewLine & _
                        "  COD_PRODUTO, " & vbNewLine & _
                        "  FLG_MOVIMENTACAO, " & vbNewLine & _
                        "  DTA_MOVIMENTACAO, " & vbNewLine & _
                        "  IDE_SEQFIS, " & vbNewLine & _
                        "  DSC_PRODUTO, " & vbNewLine & _
                        "  PER_DESC_1, " & vbNewLine & _
                        "  PER_DESC_2, " & vbNewLine & _
                        "  PER_DESC_3, " & vbNewLine & _
                        "  VLR_DESC_1, " & vbNewLine & _
                        "  VLR_DESC_2, " & vbNewLine & _
                        "  VLR_DESC_3, " & vbNewLine & _
                        "  VLR_DESC_CAIXA, " & vbNewLine & _
                        "  VLR_DESC_TOTAL, " & vbNewLine & _
                        "  COD_VENDEDOR, " & vbNewLine & _
                        "  VLR_ITEM, " & vbNewLine & _
                        "  VLR_LIQUIDO, " & vbNewLine & _
                        "  QTD_ESTOQUE, " & vbNewLine & _
                        "  QTD_ESTOQUE_ANTERIOR, " & vbNewLine & _
                        "  STS_ITEM_MOVIMENTACAO, " & vbNewLine & _
                        "  DIA_DURACAO, " & vbNewLine & _
                        "  VLR_PMU, " & vbNewLine & _
                        "  VLR_COMPRA,  " & vbNewLine & _
                        "  QTD_EMBALAGEM,  " & vbNewLine & _
                        "  DSC_CLASSIFICACAO,  " & vbNewLine & _
                        "  NRO_CFOP,  " & vbNewLine & _
                        "  VLR_IPI,  " & vbNewLine & _
                        "  COD_TRIBUTACAO, " & vbNewLine & _
                        "  COD_UNIDADE, " & vbNewLine & _
                        "  COD_SITUACAO, " & vbNewLine & _
                        "  PER_TRIBUTACAO, " & vbNewLine & _
                        "  PER_SITUACAO, " & vbNewLine & _
                        "  COD_MVA, " & vbNewLine & _
                        "  QTD_PEDIDO, " & vbNewLine & _
                        "  COD_ORIGEM, " & vbNewLine & _
                        "  DSC_OPERACAO, " & vbNewLine & _
                        "  COD_PIS, " & vbNewLine & _
                        "  COD_COFINS, " & vbNewLine & _
                        "  FLG_PIS, " & vbNewLine & _
                        "  FLG_COFINS, " & vbNewLine & _
                        "  FLG_OPERACAO, " & vbNewLine & _
                        "  VLR_BASE,  " & vbNewLine & _
                        "  FLG_CONTROLE,  " & vbNewLine & _
                        "  FLG_PRIMEIRO,  " & vbNewLine & _
                        "  DTA_ULT_ALTERACAO, " & vbNewLine & _
                        "  CURVA_ABCQ, " & vbNewLine & _
                        "  CURVA_ABCV, " & vbNewLine & _
                        "  CURVA_RANKQ, " & vbNewLine & _
                        "  CURVA_RANKV) " & vbNewLine & _
                        "  (( SELECT " & vbNewLine & _
                        "  '" & sNroInv & "',  " & vbNewLine & _
                        "  E.COD_LOJA, " & vbNewLine & _
                        "  B.COD_PRODUTO, " & vbNewLine & _
                        "  'I', " & vbNewLine & _
                        "  '" & sDtaInv & "', " & vbNewLine & _
                        "  0, " & vbNewLine & _
                        "  B.DSC_PRODUTO, " & vbNewLine & _
                        "  0, " & vbNewLine & _
                        "  0, " & vbNewLine & _
                        "  0, " & vbNewLine & _
                        "  0, " & vbNewLine & _
                        "  0, " & vbNewLine & _
                        "  0, " & vbNewLine & _
                        "  0, " & vbNewLine & _
                        "  0, " & vbNewLine & _
                        "  'XXXX', " & vbNewLine & _
                        "  ISNULL(E.VALOR_VENDA,0), " & vbNewLine & _
                        "  0, " & vbNewLine & _
                        "  ISNULL(E.QTA_ESTOQUE,0), " & vbNewLine & _
                        "  ISNULL(E.QTA_ESTOQUE,0), " & vbNewLine & _
                        "  'Q', " & vbNewLine & _
                        "  0, " & vbNewLine & _
                        "  ISNULL(E.VALOR_PMU,0), " & vbNewLine & _
                        "  ISNULL(E.VALOR_COMPRA,0), " & vbNewLine & _
                        "  NULL, " & vbNewLine & _
                        "  NULL, " & vbNewLine & _
                        "  NULL, " & vbNewLine & _
                        "  NULL, " & vbNewLine & _
                        "  NULL, " & vbNewLine & _
                        "  NULL, " & vbNewLine & _
                        "  NULL, " & vbNewLine & _
                        "  NULL, " & vbNewLine & _
                        "  NULL, " & vbNewLine & _
                        "  NULL, " & vbNewLine & _
                        "  0, " & vbNewLine & _
                        "  NULL, " & vbNewLine & _
                        "  'INVENTARIO MENSAL', " & vbNewLine & _
                        "  NULL, " & vbNewLine & _
                        "  NULL, " & vbNewLine & _
                        "  NULL, " & vbNewLine & _
                        "  NULL, " & vbNewLine & _
                        "  'E', " & vbNewLine & _
                        "  0, " & vbNewLine & _
                        "  NULL, " & vbNewLine & _
                        "  (CASE WHEN (SELECT COUNT(*) FROM TB_ITENS_MOVIMENTACAO  WHERE " & _
                        " COD_LOJA = '" & sCodLoja & "' AND " & _
                        " DTA_MOVIMENTACAO >= '" & sDtaInv & " 00:00:00' AND " & _
                        " DTA_MOVIMENTACAO <= '" & sDtaInv & " 23:59:59') = 0 THEN 'S' ELSE 'N' END), " & vbNewLine & _
                        "  GETDATE(), " & vbNewLine & _
                        "  E.CURVA_ABCQ, " & vbNewLine & _
                        "  E.CURVA_ABCV, " & vbNewLine & _
                        "  E.CURVA_RANKQ, " & vbNewLine & _
                        "  E.CURVA_RANKV " & vbNewLine & _
                        "  FROM TB_PRODUTO_BASICO B  " & vbNewLine & _
                        "  LEFT OUTER JOIN TB_PRODUTO_ESTOQUE E ON " & vbNewLine & _
                        "  E.COD_PRODUTO = B.COD_PRODUTO " & vbNewLine & _
                        "  WHERE  " & vbNewLine & _
                        "  E.COD_LOJA = '" & sCodLoja & "' )) " & vbNewLine

            ' The three statements are separated only by line breaks, which T-SQL accepts within
            ' one batch.
            Return SQL
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Returns a one-row query giving the next inventory number for a store plus the server's
    ''' current time as DATA. The aggregate has no GROUP BY, so exactly one row comes back even for
    ''' a store with no inventories, and ISNULL(...,0)+1 makes that first number 1. Casting to INT
    ''' compares numerically: existing '7' and '12' give 13, whereas a text MAX would pick '7' and
    ''' give 8. A non-numeric NRO_INVENTARIO for the store makes the server raise a conversion error
    ''' when the query runs.
    ''' </summary>
    Public Shared Function NroInventario( _
                                        ByVal sCodLoja As String _
                                        ) As String
        Try
            Dim SQL As String = " SELECT" & vbNewLine & _
                                " (ISNULL(MAX(CAST(NRO_INVENTARIO AS INT)),0)+1) AS NRO_INVENTARIO, " & vbNewLine & _
                                " GETDATE() AS DATA " & vbNewLine & _
                                " FROM TB_INVENTARIO" & vbNewLine & _
                                " WHERE" & vbNewLine & _
                                " COD_LOJA = '" & EscapaAspas(sCodLoja) & "' "

            Return SQL
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    Public Shared Function DeleteCEP() As String
        Try
            Dim SQL As String = " DELETE " & vbNewLine & _
                                " TB_CEP " & vbNewLine & _
                                " WHERE " & vbNewLine & _
                                " NRO_CEP=@NROCEP"
            Return SQL
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    Public Shared Function GravaCep() As String
        Try
            Dim SQL As String = " IF EXISTS(SELECT NRO_CEP FROM TB_CEP WHERE NRO_CEP = @NROCEP) " & vbNewLine & _
                                " BEGIN " & vbNewLine & _
                                "      UPDATE TB_CEP SET " & vbNewLine & _
                                "      DSC_ENDERECO = @DSCENDERECO , " & vbNewLine & _
                                "      DSC_MUNICIPIO = @DSCMUNICIPIO , " & vbNewLine & _
                                "      COD_MUNICIPIO = @CODMUNICIPIO , " & vbNewLine & _
                                "      DTA_ULT_ALTERACAO = GETDATE(), " & vbNewLine & _
                                "      COD_USUARIO = @CODUSUARIO, " & vbNewLine & _
                                "      UF = @UF " & vbNewLine & _
                                "      WHERE " & vbNewLine & _
                                "      NRO_CEP = @NROCEP " & vbNewLine & _
                                " END " & vbNewLine & _
                                " ELSE " & vbNewLine & _
                                " BEGIN " & vbNewLine & _
                                "      INSERT INTO TB_CEP  ( " & vbNewLine & _
                                "             NRO_CEP, " & vbNewLine & _
                                "             DSC_ENDERECO, " & vbNewLine & _
                                "             DSC_MUNICIPIO, " & vbNewLine & _
                                "             COD_MUNICIPIO, " & vbNewLine & _
                                "             UF, " & vbNewLine & _
                                "             COD_USUARIO, " & vbNewLine & _
                                "             DTA_ULT_ALTERACAO) " & vbNewLine & _
                                "               VALUES( " & vbNewLine & _
                                "             @NROCEP, " & vbNewLine & _
                                "             @DSCENDERECO, " & vbNewLine & _
                                "             @DSCMUNICIPIO, " & vbNewLine & _
                                "             @CODMUNICIPIO, " & vbNewLine & _
                                "             @UF, " & vbNewLine & _
                                "             @CODUSUARIO, " & vbNewLine & _
                                "             GETDATE()) " & vbNewLine & _
                                " END " & vbNewLine
            Return SQL
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    Public Shared Function GravaIBGE() As String
        Try
            Dim SQL As String = " UPDATE TB_CEP SET " & vbNewLine & _
                                " COD_MUNICIPIO = @CODMUNICIPIO , " & vbNewLine & _
                                " DTA_ULT_ALTERACAO = GETDATE() " & vbNewLine & _
                                " WHERE " & vbNewLine & _
                                " UF = @UF AND " & vbNewLine & _
                                " (DSC_MUNICIPIO = @DSCMUNICIPIO or DSC_MUNICIPIO = @DSCMUNICIPIO1) " & vbNewLine
            Return SQL
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    Public Shared Function PesquisaCep(ByRef bCepAll As Boolean) As String
        Try
            Dim SQL As String = " SELECT " & vbNewLine & _
                                " NRO_CEP, " & vbNewLine & _
                                " DSC_ENDERECO, " & vbNewLine & _
                                " DSC_MUNICIPIO, " & vbNewLine & _
                                " COD_MUNICIPIO, " & vbNewLine & _
                                " UF, " & vbNewLine & _
                                " COD_USUARIO, " & vbNewLine & _
                                " DTA_ULT_ALTERACAO " & vbNewLine & _
                                " FROM TB_CEP "
            If bCepAll = False Then
                SQL = SQL & " WHERE NRO_CEP=@NROCEP"
            End If
            Return SQL
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Looks up CEP rows of one state whose town matches either sCidade as given or the result of
    ''' SemAcento on it, so a town stored under either spelling is found. All three values are
    ''' escaped after any conversion. Sorting by COD_MUNICIPIO DESC puts rows that have a code ahead
    ''' of empty or NULL ones, since SQL Server sorts those lowest. The first row is therefore the
    ''' one to read a code from.
    ''' </summary>
    Public Shared Function PesquisaIbge(ByVal sUf As String, _
                                        ByVal sCidade As String) As String
        Try
            Dim SQL As String = " SELECT " & vbNewLine & _
                                " NRO_CEP, " & vbNewLine & _
                                " DSC_ENDERECO, " & vbNewLine & _
                                " DSC_MUNICIPIO, " & vbNewLine & _
                                " COD_MUNICIPIO, " & vbNewLine & _
                                " UF, " & vbNewLine & _
                                " COD_USUARIO, " & vbNewLine & _
                                " DTA_ULT_ALTERACAO " & vbNewLine & _
                                " FROM TB_CEP " & vbNewLine & _
                                " WHERE " & vbNewLine & _
                                " UF = '" & EscapaAspas(sUf) & "' AND " & vbNewLine & _
                                " (DSC_MUNICIPIO = '" & EscapaAspas(sCidade) & "' OR DSC_MUNICIPIO = '" & EscapaAspas(Auxiliares.Publicas.objSTR.SemAcento(sCidade)) & "') " & vbNewLine & _
                                " ORDER BY COD_MUNICIPIO DESC"
            Return SQL
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Reads TB_IBGE but shapes the result like a CEP row: it returns COD_IBGE under the name
    ''' COD_MUNICIPIO and fills DSC_ENDERECO and NRO_CEP with empty strings. Code that reads those
    ''' column names can use this result the same way as the CEP queries. There is no Try, so
    ''' exceptions propagate.
    ''' </summary>
    Public Shared Function SelectIbgeFiscal(ByVal sUf As String, _
                                      ByVal sMunicipio As String) As String
        Dim SQL As String = " SELECT " & vbNewLine & _
                            " UF, " & vbNewLine & _
                            " DSC_MUNICIPIO, " & vbNewLine & _
                            " '' AS DSC_ENDERECO, " & vbNewLine & _
                            " '' AS NRO_CEP, " & vbNewLine & _
                            " COD_IBGE AS COD_MUNICIPIO" & vbNewLine & _
                            " FROM TB_IBGE " & vbNewLine & _
                            " WHERE " & vbNewLine & _
                            " UF = '" & EscapaAspas(sUf) & "' AND " & vbNewLine & _
                            " DSC_MUNICIPIO = '" & EscapaAspas(sMunicipio) & "' " & vbNewLine & _
                            " ORDER BY DSC_MUNICIPIO " & vbNewLine

        Return SQL
    End Function

    ''' <summary>
    ''' Returns CEP rows for one state and town that already carry a municipality code. The ISNULL
    ''' wrappers make NULL compare as '', so an empty sUf or sMunicipio matches rows where that
    ''' column is NULL or empty. Rows whose code is NULL or empty are always excluded.
    ''' </summary>
    Public Shared Function SelectIbgeLocal(ByVal sUf As String, _
                                           ByVal sMunicipio As String) As String
        Dim SQL As String = " SELECT " & vbNewLine & _
                            " NRO_CEP, " & vbNewLine & _
                            " DSC_ENDERECO, " & vbNewLine & _
                            " DSC_MUNICIPIO, " & vbNewLine & _
                            " COD_MUNICIPIO, " & vbNewLine & _
                            " UF, " & vbNewLine & _
                            " COD_USUARIO, " & vbNewLine & _
                            " DTA_ULT_ALTERACAO " & vbNewLine & _
                            " FROM TB_CEP " & vbNewLine & _
                            " WHERE " & vbNewLine & _
                            " ISNULL(UF,'') = '" & EscapaAspas(sUf) & "' AND " & vbNewLine & _
                            " ISNULL(DSC_MUNICIPIO,'') = '" & EscapaAspas(sMunicipio) & "' AND " & vbNewLine & _
                            " ISNULL(COD_MUNICIPIO,'') <> '' " & vbNewLine & _
                            " ORDER BY DSC_MUNICIPIO " & vbNewLine
        Return SQL
    End Function

    Public Shared Function UsoCEP() As String
        Try
            Dim SQL As String = "SELECT " & vbNewLine & _
                                " (SELECT COUNT(*)" & vbNewLine & _
                                " FROM TB_CLIENTE" & vbNewLine & _
                                " WHERE NRO_CEP = TB_CEP.NRO_CEP)" & vbNewLine & _
                                " AS CLIENTE , " & vbNewLine & _
                                " (SELECT COUNT(*)" & vbNewLine & _
                                " FROM TB_FABRICANTE " & vbNewLine & _
                                " WHERE NRO_CEP = TB_CEP.NRO_CEP)" & vbNewLine & _
                                " AS FABRICANTE " & vbNewLine & _
                                " FROM TB_CEP" & vbNewLine & _
                                " WHERE" & vbNewLine & _
                                " NRO_CEP=@NROCEP"
            Return SQL
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Builds a manufacturer search whose column list and filters depend on cTipo. If sPesquisa
    ''' starts with a digit according to TestNumero, it matches codes exactly; otherwise it does a
    ''' prefix LIKE on DSC_FANTASIA. The result is assigned to the function name and returned
    ''' implicitly at End Function. A cTipo outside the listed cases leaves it as String.Empty. A
    ''' Nothing sPesquisa or cTipo throws on .Trim or .ToString, and the Catch turns that into
    ''' String.Empty.
    ''' </summary>
    Public Shared Function Fabricante(ByVal sPesquisa As String, _
                               ByVal cTipo As String, _
                               Optional ByVal sCodProduto As String = "", _
                               Optional ByVal bOutros As Boolean = True, _
                               Optional ByVal bOnlyFabFor As Boolean = False, _
                               Optional ByVal bOnlyCodFab As Boolean = False) As String

        ' Chooses code matching over name matching for every cTipo except "B", which always
        ' matches CNPJCPF.
        Dim bCodigoFab As Boolean = False
        Fabricante = String.Empty

        Try

            ' sPesquisa is escaped before its first character is tested, so the test sees the same
            ' text that goes into the SQL.
            sPesquisa = EscapaAspas(sPesquisa)
            sCodProduto = EscapaAspas(sCodProduto)

            ' The digit test reads the first character without trimming, while the queries use
            ' Trim(sPesquisa). So " 12" is treated as a name and becomes DSC_FANTASIA LIKE '12%'.
            ' An empty or all-blank search skips the test and matches every name through LIKE '%'.
            If sPesquisa.Trim <> String.Empty Then
                If Auxiliares.Publicas.objAUX.TestNumero(sPesquisa.Substring(0, 1)) = True Then
                    bCodigoFab = True
                End If
            End If

            ' Upper-casing makes "a" and "A" choose the same branch.
            Select Case cTipo.ToString.ToUpper
                ' The search starts from TB_PRODUTO_FORNECEDOR. The name filter and the final
                ' TB_FABRICANTE.COD_FABRICANTE <> ' ' test both read the joined manufacturer
                ' columns, so links without a matching manufacturer fall out despite the outer
                ' join.
                Case "A"
                    'Para Compra
                    Fabricante = " SELECT " & vbNewLine & _
                                 " TB_FABRICANTE.COD_FABRICANTE, " & vbNewLine & _
                                 " TB_FABRICANTE.DSC_FANTASIA, " & vbNewLine & _
                                 " TB_FABRICANTE.DSC_RAZAO, " & vbNewLine & _
                                 " TB_PRODUTO_FORNECEDOR.COD_PRODUTO, " & vbNewLine & _
                                 " TB_PRODUTO_FORNECEDOR.STATUS_PROFAB " & vbNewLine & _
                                 " FROM TB_PRODUTO_FORNECEDOR " & vbNewLine & _
                                 " LEFT OUTER JOIN TB_FABRICANTE ON " & vbNewLine & _
                                 " TB_FABRICANTE.COD_FABRICANTE = TB_PRODUTO_FORNECEDOR.COD_FABRICANTE "

                    If bCodigoFab = True Then
                        Fabricante = Fabricante & _
                                     " WHERE " & vbNewLine & _
                                     " TB_PRODUTO_FORNECEDOR.COD_FABRICANTE = '" & Trim(sPesquisa) & "' "

                    Else
                        Fabricante = Fabricante & _
                                     " WHERE " & vbNewLine & _
                                     " TB_FABRICANTE.DSC_FANTASIA LIKE '" & Trim(sPesquisa) & "%' "

                    End If

                    ' Narrows to one product. An empty sCodProduto matches only rows whose
                    ' COD_PRODUTO is an empty string, not all products.
                    Fabricante = Fabricante & " AND TB_PRODUTO_FORNECEDOR.COD_PRODUTO = '" & Trim(sCodProduto) & "' "
                    ' SQL Server ignores trailing spaces when comparing strings, so this excludes
                    ' both blank and empty codes; a NULL code is excluded too, since the
                    ' comparison is unknown.
                    Fabricante = Fabricante & " AND TB_FABRICANTE.COD_FABRICANTE <> ' ' "

                ' Exact CNPJCPF match on the trimmed input, whether or not it starts with a digit.
                Case "B"
                    'CNPJ
                    Fabricante = " SELECT " & vbNewLine & _
                                 " DSC_FANTASIA, " & vbNewLine & _
                                 " CNPJCPF " & vbNewLine & _
                                 " FROM TB_FABRICANTE " & vbNewLine & _
                                 " WHERE " & vbNewLine & _
                                 " CNPJCPF = '" & Trim(sPesquisa) & "' "

                    Fabricante = Fabricante & " AND TB_FABRICANTE.COD_FABRICANTE <> ' ' "

                ' "C" and "C1" build the same full record query joined to TB_UF and
                ' TB_TIPO_FABRICANTE; they differ only in the status filter added further down.
                Case "C", "C1"
                    'Tela de Cadastro
                    Fabricante = " SELECT " & vbNewLine & _
                         " TB_FABRICANTE.COD_FABRICANTE, " & vbNewLine & _
                         " TB_FABRICANTE.COD_INTERNO, " & vbNewLine & _
                         " TB_FABRICANTE.DSC_BAIRRO, " & vbNewLine & _
                         " TB_FABRICANTE.DSC_ESPECIALISTA, " & vbNewLine & _
                         " TB_FABRICANTE.DSC_ENDERECO, " & vbNewLine & _
                         " TB_FABRICANTE.DSC_FANTASIA, " & vbNewLine & _
                         " TB_FABRICANTE.DSC_MUNICIPIO, " & vbNewLine & _
                         " TB_FABRICANTE.DSC_RAZAO, " & vbNewLine & _
                         " TB_FABRICANTE.COD_ORGAO, " & vbNewLine & _
                         " TB_FABRICANTE.COD_ORGAOUF, " & vbNewLine & _
                         " TB_FABRICANTE.NRO_CEP, " & vbNewLine & _
                         " TB_FABRICANTE.CNPJCPF, " & vbNewLine & _
                         " TB_FABRICANTE.INSCRICAO_ESTADUAL, " & vbNewLine & _
                         " TB_FABRICANTE.DTA_VALIDADE, " & vbNewLine & _
                         " TB_FABRICANTE.DDD_FAX, " & vbNewLine & _
                         " TB_FABRICANTE.NRO_FAX, " & vbNewLine & _
                         " TB_FABRICANTE.DDD_TELEFONE, " & vbNewLine & _
                         " TB_FABRICANTE.NRO_TELEFONE, " & vbNewLine & _
                         " TB_FABRICANTE.STATUS_FABRICANTE, " & vbNewLine & _
                         " TB_FABRICANTE.COD_TIPO_FABRICANTE, " & vbNewLine & _
                         " TB_FABRICANTE.FLAG_PRECO, " & vbNewLine & _
                         " TB_FABRICANTE.FLAG_CADASTRO, " & vbNewLine & _
                         " TB_FABRICANTE.FLAG_PEDIDO, " & vbNewLine & _
                         " TB_FABRICANTE.FLAG_NOTA, " & vbNewLine & _
                         " TB_FABRICANTE.FLAG_SISTEMA_PRECO, " & vbNewLine & _
                         " TB_FABRICANTE.FLAG_SISTEMA_PEDIDO, " & vbNewLine & _
                         " TB_FABRICANTE.FLAG_SISTEMA_NOTA, " & vbNewLine & _
                         " TB_FABRICANTE.DSC_PRECO, " & vbNewLine & _
                         " TB_FABRICANTE.DSC_PRECO, " & vbNewLine & _
                         " TB_FABRICANTE.DSC_PEDIDO_PROGRAMA, " & vbNewLine & _
                         " TB_FABRICANTE.DSC_PEDIDO_ENVIAR, " & vbNewLine & _
                         " TB_FABRICANTE.DSC_NOTA, " & vbNewLine & _
                         " TB_FABRICANTE.DSC_PEDIDO_RECEBER, " & vbNewLine & _
                         " TB_FABRICANTE.DDD_CELULAR, " & vbNewLine & _
                         " TB_FABRICANTE.NRO_CELULAR," & vbNewLine & _
                         " TB_FABRICANTE.NRO_AGENCIA, " & vbNewLine & _
                         " TB_FABRICANTE.NRO_CONTA, " & vbNewLine & _
                         " TB_FABRICANTE.DSC_EMAIL, " & vbNewLine & _
                         " TB_FABRICANTE.DSC_SITE, " & vbNewLine & _
                         " TB_FABRICANTE.UF, " & vbNewLine & _
                         " TB_FABRICANTE.NRO_BANCO, " & vbNewLine & _
                         " TB_FABRICANTE.FLAG_CONSIGNADO, " & vbNewLine & _
                         " TB_FABRICANTE.FLAG_ESTOQUE, " & vbNewLine & _
                         " TB_TIPO_FABRICANTE.DSC_TIPO_FABRICANTE, " & vbNewLine & _
                         " TB_FABRICANTE.FLAG_PEDIDO_TXT, " & vbNewLine & _
                         " TB_FABRICANTE.DSC_PARAMETRO_ENVIAR, " & vbNewLine & _
                         " TB_FABRICANTE.DSC_PARAMETRO_RECEBER, " & vbNewLine & _
                         " TB_UF.DSC_UF " & vbNewLine & _
                         " FROM TB_FABRICANTE " & vbNewLine & _
                         " LEFT OUTER JOIN TB_UF ON " & vbNewLine & _
                         " TB_UF.UF = TB_FABRICANTE.UF " & vbNewLine & _
                         " LEFT OUTER JOIN TB_TIPO_FABRICANTE ON " & vbNewLine & _
                         " TB_FABRICANTE.COD_TIPO_FABRICANTE = " & vbNewLine & _
                         " TB_TIPO_FABRICANTE.COD_TIPO_FABRICANTE"

                    ' With bOnlyCodFab the input must equal COD_FABRICANTE. Without it, a
                    ' digit-led input also matches COD_INTERNO or CNPJCPF, so one call can return
                    ' several manufacturers.
                    If bCodigoFab = True Then
                        If bOnlyCodFab = True Then
                            Fabricante = Fabricante & " WHERE " & vbNewLine & _
                              " TB_FABRICANTE.COD_FABRICANTE = '" & Trim(sPesquisa) & "'"

                        Else
                            Fabricante = Fabricante & " WHERE " & vbNewLine & _
                               " (TB_FABRICANTE.COD_FABRICANTE = '" & Trim(sPesquisa) & "' OR " & vbNewLine & _
                               "  TB_FABRICANTE.COD_INTERNO = '" & Trim(sPesquisa) & "' OR " & vbNewLine & _
                               "  TB_FABRICANTE.CNPJCPF = '" & Trim(sPesquisa) & "' )" & vbNewLine
                        End If

                    Else
                        Fabricante = Fabricante & " WHERE " & vbNewLine & _
                                     " TB_FABRICANTE.DSC_FANTASIA LIKE '" & Trim(sPesquisa) & "%' "
                    End If

                    ' Appended after either WHERE form, so it always narrows the chosen filter
                    ' rather than starting a new one.
                    Fabricante = Fabricante & " AND TB_FABRICANTE.COD_FABRICANTE <> ' '  " & vbNewLine

                    ' Only "C" keeps active rows, treating a NULL status as 'A'; "C1" returns
                    ' manufacturers of any status.
                    If cTipo.ToString.ToUpper = "C" Then
                        Fabricante = Fabricante & " AND ISNULL(TB_FABRICANTE.STATUS_FABRICANTE,'A') = 'A' " & vbNewLine
                    End If

                ' Type filter: bOnlyFabFor takes precedence and limits COD_TIPO_FABRICANTE to 'A'
                ' and 'F'. Otherwise bOutros = False allows 'A', 'F' and 'D'. With the defaults
                ' (bOutros True, bOnlyFabFor False) no type filter is added. This case excludes
                ' blank codes but does not filter by status.
                Case "D"
                    ' Para Nota
                    Fabricante = " SELECT " & vbNewLine & _
                                 " COD_FABRICANTE, " & vbNewLine & _
                                 " DSC_FANTASIA, " & vbNewLine & _
                                 " DSC_RAZAO, " & vbNewLine & _
                                 " CNPJCPF, " & vbNewLine & _
                                 " FLAG_NOTA, " & vbNewLine & _
                                 " DSC_NOTA, " & vbNewLine & _
                                 " UF, " & vbNewLine & _
                                 " INSCRICAO_ESTADUAL " & vbNewLine & _
                                 " FROM TB_FABRICANTE "

                    If bCodigoFab = True Then
                        Fabricante = Fabricante & " WHERE " & vbNewLine & _
                                     " COD_FABRICANTE = '" & Trim(sPesquisa) & "'"

                    Else
                        Fabricante = Fabricante & " WHERE " & vbNewLine & _
                                     " DSC_FANTASIA LIKE '" & Trim(sPesquisa) & "%' "

                    End If
                    If bOnlyFabFor = True Then
                        Fabricante = Fabricante & " AND COD_TIPO_FABRICANTE IN ('A','F') "

                    ElseIf bOutros = False Then
                        Fabricante = Fabricante & " AND COD_TIPO_FABRICANTE IN ('A','F','D') "

                    End If
                    Fabricante = Fabricante & "  AND COD_FABRICANTE <> ' ' "

                ' Same columns and type filter as "D", but instead of excluding blank codes it
                ' keeps only rows whose status is 'A' or NULL.
                Case "E"
                    ' Para Nota
                    Fabricante = " SELECT " & vbNewLine & _
                                 " COD_FABRICANTE, " & vbNewLine & _
                                 " DSC_FANTASIA, " & vbNewLine & _
                                 " DSC_RAZAO, " & vbNewLine & _
                                 " CNPJCPF, " & vbNewLine & _
                                 " FLAG_NOTA, " & vbNewLine & _
                                 " DSC_NOTA, " & vbNewLine & _
                                 " UF, " & vbNewLine & _
                                 " INSCRICAO_ESTADUAL " & vbNewLine & _
                                 " FROM TB_FABRICANTE "

                    If bCodigoFab = True Then
                        Fabricante = Fabricante & " WHERE " & vbNewLine & _
                                     " COD_FABRICANTE = '" & Trim(sPesquisa) & "'"

                    Else
                        Fabricante = Fabricante & " WHERE " & vbNewLine & _
                                     " DSC_FANTASIA LIKE '" & Trim(sPesquisa) & "%' "

                    End If

                    If bOnlyFabFor = True Then
                        Fabricante = Fabricante & " AND COD_TIPO_FABRICANTE IN ('A','F') "

                    ElseIf bOutros = False Then
                        Fabricante = Fabricante & " AND COD_TIPO_FABRICANTE IN ('A','F','D') "

                    End If
                    Fabricante = Fabricante & "  AND (STATUS_FABRICANTE = 'A' or STATUS_FABRICANTE IS NULL)"

                ' Digit-led input matches either COD_FABRICANTE or CNPJCPF, and the join to TB_UF
                ' adds COD_UF for the manufacturer's state. Unlike "C" and "E", a NULL status is
                ' excluded here because the test at the end requires exactly 'A'.
                Case "S"
                    'para digitar NF
                    Fabricante = " SELECT " & vbNewLine & _
                                 " F.COD_FABRICANTE, " & vbNewLine & _
                                 " F.DSC_FANTASIA, " & vbNewLine & _
                                 " F.DSC_RAZAO, " & vbNewLine & _
                                 " F.CNPJCPF, " & vbNewLine & _
                                 " F.FLAG_NOTA, " & vbNewLine & _
                                 " F.DSC_NOTA, " & vbNewLine & _
                                 " F.UF, " & vbNewLine & _
                                 " F.INSCRICAO_ESTADUAL, " & vbNewLine & _
                                 " U.COD_UF, " & vbNewLine & _
                                 " F.FLAG_PEDIDO_TXT " & vbNewLine & _
                                 " FROM TB_FABRICANTE F " & vbNewLine & _
                                 " LEFT OUTER JOIN TB_UF U ON " & vbNewLine & _
                                 " U.UF = F.UF " & vbNewLine
                    If bCodigoFab = True Then
                        Fabricante = Fabricante & " WHERE " & vbNewLine & _
             " (F.COD_FABRICANTE = '" & Trim(sPesquisa) & "' or " & vbNewLine & _
             " F.CNPJCPF = '" & Trim(sPesquisa) & "')" & vbNewLine
                    Else
                        Fabricante = Fabricante & " WHERE " & vbNewLine & _
                                     " F.DSC_FANTASIA LIKE '" & Trim(sPesquisa) & "%' "

                    End If
                    If bOnlyFabFor = True Then
                        Fabricante = Fabricante & " AND F.COD_TIPO_FABRICANTE IN ('A','F') "

                    ElseIf bOutros = False Then
                        Fabricante = Fabricante & " AND F.COD_TIPO_FABRICANTE IN ('A','F','D') "

                    End If
                    Fabricante = Fabricante & " AND F.STATUS_FABRICANTE = 'A' AND F.COD_FABRICANTE <> ' '"

            End Select

        Catch ex As Exception
            ' Any failure while building, including a Nothing argument, yields an empty string.
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' No return type is declared and sSQL is an Object, so the caller receives the built string
    ''' typed as Object. It lists only TB_FABRICANTE rows of type 'T', ordered by DSC_FANTASIA. VB
    ''' compares Nothing as equal to String.Empty, so both Nothing and "" list every such row; any
    ''' other value narrows the list to that code.
    ''' </summary>
    Public Shared Function Transportador(ByVal sCodTrans As String)

        Dim sSQL As Object

        sSQL = " SELECT " & vbNewLine & _
               " COD_FABRICANTE, " & vbNewLine & _
               " DSC_FANTASIA, " & vbNewLine & _
               " DSC_RAZAO, " & vbNewLine & _
               " DSC_MUNICIPIO, " & vbNewLine & _
               " UF, " & vbNewLine & _
               " INSCRICAO_ESTADUAL, " & vbNewLine & _
               " CNPJCPF, " & vbNewLine & _
               " DSC_ENDERECO " & vbNewLine & _
               " FROM TB_FABRICANTE " & vbNewLine & _
               " WHERE " & vbNewLine & _
               " COD_TIPO_FABRICANTE = 'T' " & vbNewLine

        If sCodTrans <> String.Empty Then
            sSQL = sSQL & " AND COD_FABRICANTE = '" & EscapaAspas(sCodTrans) & "' " & vbNewLine
        End If
        ' ORDER BY is appended after the optional code filter because it must follow the WHERE
        ' clause.
        sSQL = sSQL & " ORDER BY DSC_FANTASIA " & vbNewLine

        Return sSQL
    End Function

    Public Shared Function StringDeleteLinhaSelecao(ByVal bCurva As Boolean) As String
        Try
            Dim SQL As String
            SQL = " DELETE TB_LINHA_PADRAO " & vbNewLine & _
                  " WHERE " & vbNewLine & _
                  " COD_LOJA = @CODLOJA AND " & vbNewLine & _
                  " COD_SELECAO = @CODSELECAO AND " & vbNewLine & _
                  " COD_LINHA_PRODUTO = @CODLINHA "
            If bCurva = True Then
                SQL = SQL & " AND CURVA_ABCQ = @CURVAABCQ "
            End If
            Return SQL
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Same statement as the placeholder overload, with the escaped values embedded as literals;
    ''' sCurvaAbcq is ignored when bCurva is False.
    ''' </summary>
    Public Shared Function StringDeleteLinhaSelecao(ByVal sCodLoja As String, _
                                                    ByVal sCodSelecao As String, _
                                                    ByVal sCodLinha As String, _
                                                    ByVal sCurvaAbcq As String, _
                                                    ByVal bCurva As Boolean) As String
        Try
            Dim SQL As String
            SQL = " DELETE TB_LINHA_PADRAO " & vbNewLine & _
                  " WHERE " & vbNewLine & _
                  " COD_LOJA = '" & EscapaAspas(sCodLoja) & "' AND " & vbNewLine & _
                  " COD_SELECAO = '" & EscapaAspas(sCodSelecao) & "' AND " & vbNewLine & _
                  " COD_LINHA_PRODUTO = '" & EscapaAspas(sCodLinha) & "' "

            If bCurva = True Then
                SQL = SQL & " AND CURVA_ABCQ = '" & EscapaAspas(sCurvaAbcq) & "' "
            End If

            Return SQL
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    Public Shared Function StringDelPadraoSel() As String
        Try
            Dim SQL As String
            SQL = " DELETE TB_PADRAO_SELECAO " & vbNewLine & _
                  " WHERE" & vbNewLine & _
                  " COD_SELECAO = @CODSELECAO AND " & vbNewLine & _
                  " DSC_SELECAO = @DSCSELECAO AND " & vbNewLine & _
                  " COD_LOJA = @CODLOJA "
            Return SQL
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Lists product lines, or a single line when sCodLinha is given. Nothing compares equal to
    ''' String.Empty in VB, so it also lists all lines.
    ''' </summary>
    Public Shared Function StringLinhaProduto(ByVal sCodLinha As String) As String
        Try
            Dim SQL As String
            SQL = " SELECT " & vbNewLine & _
                  " COD_LINHA_PRODUTO, " & vbNewLine & _
                  " DSC_LINHA_PRODUTO, " & vbNewLine & _
                  " PER_DESCONTO, " & vbNewLine & _
                  " FLAG_DESCONTO " & vbNewLine & _
                  " FROM TB_LINHA_PRODUTO "
            If sCodLinha <> String.Empty Then
                SQL = SQL & " WHERE " & vbNewLine & _
                            " COD_LINHA_PRODUTO = '" & EscapaAspas(sCodLinha) & "'"
            End If

            ' Appended last so ORDER BY follows the optional WHERE clause, which T-SQL requires.
            SQL &= " ORDER BY DSC_LINHA_PRODUTO "

            Return SQL
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

End Class
