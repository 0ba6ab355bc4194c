' Builds SQL Server command text for store configuration, NF-e numbering, promotions, terminals,
' postal codes and stock lots; none of the shared functions opens a connection or runs anything,
' so the caller must execute the returned string. Caller values are embedded directly as quoted
' literals, with apostrophes either doubled or removed depending on the field, and numbers
' formatted by hand. Several functions return multi-statement batches whose order matters:
' GravaConfig decides insert, delete or update on the server, InicializaLote runs four cleanup
' updates before its final query, and SelectCep yields two result sets.
Partial Public Class LandeZaOn
#Region "Configurações"

    ''' <summary>
    ''' Returns one T-SQL batch that upserts a configuration row identified by store, section, key,
    ''' type and terminal, or deletes it when the new value is empty. The existence check runs on
    ''' the server when the batch executes, so the caller does not need to query first.
    ''' </summary>
    Public Shared Function GravaConfig(ByVal sCodLoja As String, ByVal sDscSecao As String, ByVal sDscChave As String, ByVal sFlgTipo As String, ByVal sCodTerminal As String, ByVal sDscValor As String, ByVal sCodUsuario As String) As String

        Dim sSql As String = vbNullString

        ' When no matching row exists, the row is inserted even if sDscValor is empty. In this
        ' insert, section, key, value, user and terminal have apostrophes removed, while store and
        ' type have them doubled. For example, a key of O'Neil is stored as ONeil.
        sSql &= " IF NOT EXISTS(SELECT COD_LOJA FROM TB_CONFIGURACAO  " & vbCrLf & _
                         " 							  WHERE  " & vbCrLf & _
                         " 							  COD_LOJA = '" & Replace(sCodLoja, "'", "''") & "' AND  " & vbCrLf & _
                         " 							  DSC_SECAO = '" & Replace(sDscSecao, "'", "''") & "' AND  " & vbCrLf & _
                         " 							  DSC_CHAVE = '" & Replace(sDscChave, "'", "''") & "' AND  " & vbCrLf & _
                         " 							  FLG_TIPO = '" & Replace(sFlgTipo, "'", "''") & "' AND  " & vbCrLf & _
                         " 							  COD_TERMINAL = '" & Replace(sCodTerminal, "'", "''") & "') " & vbCrLf & _
                         " BEGIN " & vbCrLf & _
                         " 		INSERT INTO TB_CONFIGURACAO( " & vbCrLf & _
                         " 					COD_LOJA,  " & vbCrLf & _
                         " 					DSC_SECAO,  " & vbCrLf & _
                         " 					DSC_CHAVE, " & vbCrLf & _
                         " 					FLG_TIPO, " & vbCrLf & _
                         " 					DSC_VALOR, " & vbCrLf & _
                         " 					DTA_ULT_ALTERACAO, " & vbCrLf & _
                         " 					COD_USUARIO_SISTEMA, " & vbCrLf & _
                         " 					COD_TERMINAL) " & vbCrLf & _
                         " 					VALUES( " & vbCrLf & _
                         " 					'" & Replace(sCodLoja, "'", "''") & "',  " & vbCrLf & _
                         " 					'" & sDscSecao.Replace("'", "") & "',  " & vbCrLf & _
                         " 					'" & sDscChave.Replace("'", "") & "', " & vbCrLf & _
                         " 					'" & Replace(sFlgTipo, "'", "''") & "', " & vbCrLf & _
                         " 					'" & sDscValor.Replace("'", "") & "', " & vbCrLf & _
                         " 					GETDATE(), " & vbCrLf & _
                         " 					'" & sCodUsuario.Replace("'", "") & "', " & vbCrLf & _
                         " 					'" & sCodTerminal.Replace("'", "") & "') " & vbCrLf & _
                         " END " & vbCrLf

        ' For an existing row, the empty-string test on the value is done in SQL. Example: with a
        ' row present and sDscValor = "", the row is deleted and a TB_DELETADO entry with flag
        ' 'G', IDE_SEQFIS 1 and a null DTA_DOWN is added, unless a pending entry already matches.
        ' COD_DELETADO is written as terminal;type; with a trailing semicolon, for example "3;T;".
        ' DTA_DELETADO is text built from styles 112 and 108, such as "20240101 13:45:07", so the
        ' one-second WAITFOR gives later tombstones from the same connection a different
        ' timestamp. A non-empty value only updates the value, the date and the user.
        sSql &= " ELSE " & vbCrLf & _
                         " BEGIN " & vbCrLf & _
                         "     IF '" & Replace(sDscValor, "'", "''") & "' = '' " & vbCrLf & _
                         "     BEGIN " & vbCrLf & _
                         " 	      DELETE TB_CONFIGURACAO  " & vbCrLf & _
                         " 	         WHERE  " & vbCrLf & _
                         " 	         COD_LOJA = '" & Replace(sCodLoja, "'", "''") & "' AND  " & vbCrLf & _
                         " 	         DSC_SECAO = '" & sDscSecao.Replace("'", "") & "' AND  " & vbCrLf & _
                         " 	         DSC_CHAVE = '" & sDscChave.Replace("'", "") & "' AND  " & vbCrLf & _
                         " 	         FLG_TIPO = '" & Replace(sFlgTipo, "'", "''") & "' AND  " & vbCrLf & _
                         " 	         COD_TERMINAL = '" & sCodTerminal.Replace("'", "") & "' " & vbCrLf & _
                         " " & vbCrLf & _
                         " IF NOT EXISTS(SELECT COD_DELETADO FROM TB_DELETADO  " & vbCrLf & _
                         " 				 WHERE  " & vbCrLf & _
                         " 				  COD_DELETADO = '" & sCodTerminal.Replace("'", "") & ";" & sFlgTipo.Replace("'", "") & "' AND  " & vbCrLf & _
                         "             COD_AUXILIAR = '" & sDscChave.Replace("'", "") & "' AND " & vbCrLf & _
                         "             DSC_DELETADO = '" & sDscChave.Replace("'", "") & "' AND " & vbCrLf & _
                         " 				  FLG_DELETADO = 'G' AND  " & vbCrLf & _
                         " 				  IDE_SEQFIS  = '1' AND  " & vbCrLf & _
                         " 				  COD_LOJA = '" & Replace(sCodLoja, "'", "''") & "' AND  " & vbCrLf & _
                         " 				  DTA_DOWN IS NULL) " & vbCrLf & _
                         " BEGIN " & vbCrLf & _
                         "        INSERT INTO TB_DELETADO(COD_DELETADO,  " & vbCrLf & _
                         " 		                    FLG_DELETADO,  " & vbCrLf & _
                         " 		                    IDE_SEQFIS,  " & vbCrLf & _
                         " 		                    COD_LOJA,  " & vbCrLf & _
                         " 		                    DSC_DELETADO, " & vbCrLf & _
                         "                         COD_AUXILIAR, " & vbCrLf & _
                         " 		                    DTA_DELETADO) " & vbCrLf & _
                         " 		                    VALUES( " & vbCrLf & _
                         " 		                    '" & sCodTerminal.Replace("'", "") & ";" & sFlgTipo.Replace("'", "") & ";',  " & vbCrLf & _
                         " 		                    'G',  " & vbCrLf & _
                         " 		                    1,  " & vbCrLf & _
                         " 		                    '" & Replace(sCodLoja, "'", "''") & "',  " & vbCrLf & _
                         " 		                    '" & sDscSecao.Replace("'", "") & "', " & vbCrLf & _
                         "                         '" & sDscChave.Replace("'", "") & "'," & vbCrLf & _
                         " 		                     CONVERT(VARCHAR,GETDATE(),112) + ' ' + CONVERT(VARCHAR,GETDATE(),108)) " & vbCrLf & _
                         "                         WAITFOR DELAY '00:00:01'" & vbCrLf & _
                         " END " & vbCrLf & _
                         "     END " & vbCrLf & _
                         "     ELSE " & vbCrLf & _
                         "     BEGIN " & vbCrLf & _
                         " 		   UPDATE TB_CONFIGURACAO SET " & vbCrLf & _
                         " 			   	DSC_VALOR = '" & Replace(sDscValor, "'", "''") & "', " & vbCrLf & _
                         " 			   	DTA_ULT_ALTERACAO = GETDATE(), " & vbCrLf & _
                         " 			   	COD_USUARIO_SISTEMA = '" & Replace(sCodUsuario, "'", "''") & "' " & vbCrLf & _
                         " 			   	WHERE  " & vbCrLf & _
                         " 			   	COD_LOJA = '" & Replace(sCodLoja, "'", "''") & "' AND  " & vbCrLf & _
                         " 			   	DSC_SECAO = '" & sDscSecao.Replace("'", "") & "' AND  " & vbCrLf & _
                         " 			   	DSC_CHAVE = '" & sDscChave.Replace("'", "") & "' AND  " & vbCrLf & _
                         " 			   	FLG_TIPO = '" & Replace(sFlgTipo, "'", "''") & "' AND  " & vbCrLf & _
                         " 			   	COD_TERMINAL = '" & sCodTerminal.Replace("'", "") & "' " & vbCrLf & _
                         "     END " & vbCrLf & _
                         " END " & vbCrLf

        Return sSql

    End Function

    ''' <summary>
    ''' Returns a query for the highest NF-e number of a store, model and series. NRO_NFE is
    ''' converted to INT before MAX, so "41" beats "9", which a text comparison would get wrong.
    ''' When no row matches, MAX is NULL and the query returns 1. A non-numeric NRO_NFE makes the
    ''' query fail on the server.
    ''' </summary>
    Public Shared Function Nota(ByVal sCodLoja As String, ByVal sNroModelo As String, ByVal sNroSerie As String) As String
        Dim sSql As String = vbNullString

        sSql = " SELECT " & vbCrLf & _
               " ISNULL(MAX(CONVERT(INT,NRO_NFE)),1) AS NRO_NFE " & vbCrLf & _
               " FROM TB_NFE " & vbCrLf & _
               " WHERE " & vbCrLf & _
               " COD_LOJA = '" & Replace(sCodLoja, "'", "''") & "' AND " & vbCrLf & _
               " NRO_MODELO = '" & Replace(sNroModelo, "'", "''") & "' AND " & vbCrLf & _
               " NRO_SERIE = '" & Replace(sNroSerie, "'", "''") & "'" & vbCrLf

        Return sSql

    End Function

    ''' <summary>
    ''' Declared without a return type, so the result is an Object that holds the SQL string, or
    ''' String.Empty if building it throws.
    ''' </summary>
    Public Shared Function Promocao(ByVal sData As String, ByVal sLoja As String)
        Dim sSql As String = vbNullString

        Try
            ' Selects promotions with status 'A' whose validity range contains sData, inclusive at
            ' both ends, compared as whatever literal the caller passes. The store filter sits in
            ' the LEFT JOIN's ON clause, so promotions flagged 'M' come back without any
            ' TB_PROMO_LOJA row. Those flagged 'L' come back only when linked to sLoja.
            sSql = "SELECT P.COD_PROMOCAO, P.DSC_PROMOCAO  FROM TB_PROMOCAO P" & vbCrLf &
                  "  LEFT OUTER JOIN TB_PROMO_LOJA L" & vbCrLf &
                  "  ON L.COD_LOJA= '" & Replace(sLoja, "'", "''") & "' AND  L.COD_PROMOCAO= P.COD_PROMOCAO" & vbCrLf &
                  "  WHERE DTA_INIVAL<='" & Replace(sData, "'", "''") & "' AND" & vbCrLf &
                  "     DTA_FIMVAL >='" & Replace(sData, "'", "''") & "' AND" & vbCrLf &
                  "     STATUS_PROMOCAO='A' AND " & vbCrLf &
                  "     (P.FLAG_SHARE='M' OR " & vbCrLf &
                  "     (P.FLAG_SHARE='L' AND L.COD_LOJA= '" & Replace(sLoja, "'", "''") & "'))" & vbCrLf

            Return sSql
        Catch ex As Exception
            Return String.Empty
        End Try

    End Function

    ''' <summary>
    ''' Lists a store's terminals ordered numerically. Converting COD_TERMINAL to INT puts "10"
    ''' after "9" rather than before "2". Any non-numeric code makes the query fail on the server.
    ''' </summary>
    Public Shared Function Terminal(ByVal sCodloja As String) As String
        Dim sSql As String = vbNullString

        sSql = " SELECT  " & vbCrLf & _
               " COD_TERMINAL, " & vbCrLf & _
               " DSC_TERMINAL " & vbCrLf & _
               " FROM TB_TERMINAL " & vbCrLf & _
               " WHERE " & vbCrLf & _
               " COD_LOJA = '" & Replace(sCodloja, "'", "''") & "' " & vbCrLf & _
               " ORDER BY CONVERT(INT,COD_TERMINAL) " & vbCrLf

        Return sSql
    End Function
#End Region

#Region "TB_CEP"
    ''' <summary>
    ''' Returns two SELECT statements in one batch, so the caller receives two result sets: client
    ''' addresses first, then manufacturer addresses.
    ''' </summary>
    Public Shared Function SelectCep() As String
        Dim sSql As String = vbNullString

        ' Keeps only client rows whose UF, municipality and CEP are all non-null and non-empty.
        ' GROUP BY over all four columns removes duplicate address combinations, so one CEP can
        ' still appear several times with different street names.
        sSql = "SELECT" & vbCrLf &
                 "NRO_CEP, " & vbCrLf &
                 "MUNICIPIO, " & vbCrLf &
                 "NOME_LOGRADOURO," & vbCrLf &
                 "UF" & vbCrLf &
                 "FROM TB_CLIENTE" & vbCrLf &
                 "WHERE" & vbCrLf &
                 "ISNULL(UF,'') <> '' AND" & vbCrLf &
                 "ISNULL(MUNICIPIO,'') <> '' AND" & vbCrLf &
                 "ISNULL(NRO_CEP,'') <> ''" & vbCrLf &
                 "GROUP BY NRO_CEP, MUNICIPIO, UF,NOME_LOGRADOURO" & vbCrLf
        ' Repeats the same filter for TB_FABRICANTE, aliasing DSC_MUNICIPIO and DSC_ENDERECO so
        ' both result sets share column names.
        sSql &= "SELECT" & vbCrLf &
         "NRO_CEP, " & vbCrLf &
         "DSC_MUNICIPIO AS MUNICIPIO, " & vbCrLf &
         "DSC_ENDERECO AS NOME_LOGRADOURO," & vbCrLf &
         "UF" & vbCrLf &
         "FROM TB_FABRICANTE" & vbCrLf &
         "WHERE" & vbCrLf &
         "ISNULL(UF,'') <> '' AND" & vbCrLf &
         "ISNULL(DSC_MUNICIPIO,'') <> '' AND" & vbCrLf &
         "ISNULL(NRO_CEP,'') <> ''" & vbCrLf &
         "GROUP BY NRO_CEP, DSC_MUNICIPIO, UF,DSC_ENDERECO" & vbCrLf

        Return sSql
    End Function

    ''' <summary>
    ''' Returns UF, municipality name and IBGE code for every TB_IBGE row, sorted by municipality
    ''' name only, so same-named towns in different states sit next to each other.
    ''' </summary>
    Public Shared Function SelectIbge() As String
        Dim sSql As String = vbNullString

        sSql = " SELECT " & vbCrLf & _
                " UF, " & vbCrLf & _
                " DSC_MUNICIPIO, " & vbCrLf & _
                " COD_IBGE " & vbCrLf & _
                " FROM TB_IBGE " & vbCrLf & _
                " ORDER BY DSC_MUNICIPIO " & vbCrLf

        Return sSql
    End Function

    ''' <summary>
    ''' Returns a batch that inserts a CEP only when TB_CEP lacks that number. An existing CEP is
    ''' left unchanged and no error is raised. Street and municipality are upper-cased before
    ''' insertion, and sCodIbge goes into COD_MUNICIPIO.
    ''' </summary>
    Public Shared Function InsertCep(ByVal sNrocep As String, ByVal sUF As String, ByVal sMunicipio As String, ByVal sEndereco As String, ByVal sCodIbge As String, ByVal sCodUser As String) As String
        Dim sSql As String = vbNullString

        sSql = "IF NOT EXISTS(select NRO_CEP FROM TB_CEP" & vbCrLf &
                "							 WHERE" & vbCrLf &
                "							 ISNULL(NRO_CEP,'') = '" & Replace(sNrocep, "'", "''") & "')" & vbCrLf &
                "BEGIN" & vbCrLf &
                "		INSERT INTO TB_CEP(" & vbCrLf &
                "					NRO_CEP," & vbCrLf &
                "					DSC_ENDERECO," & vbCrLf &
                "					DSC_MUNICIPIO," & vbCrLf &
                "					UF," & vbCrLf &
                "					COD_MUNICIPIO," & vbCrLf &
                "					DTA_ULT_ALTERACAO," & vbCrLf &
                "					COD_USUARIO)" & vbCrLf &
                "					VALUES(" & vbCrLf &
                "					'" & Replace(sNrocep, "'", "''") & "'," & vbCrLf &
                "					'" & Replace(sEndereco.ToString.ToUpper, "'", "''") & "'," & vbCrLf &
                "					'" & Replace(sMunicipio.ToString.ToUpper, "'", "''") & "'," & vbCrLf &
                "					'" & Replace(sUF, "'", "''") & "'," & vbCrLf &
                "					'" & Replace(sCodIbge, "'", "''") & "'," & vbCrLf &
                "					GETDATE()," & vbCrLf &
                "					'" & Replace(sCodUser, "'", "''") & "')" & vbCrLf &
                "END" & vbCrLf

        Return sSql
    End Function
#End Region

#Region "TB_LOTE"
    ''' <summary>
    ''' Returns an UPDATE that sets one lot's quantity and stamps the change date. The lot is
    ''' matched by lot number, product, expiry date, manufacture date and store, so a change in any
    ''' of these matches no row.
    ''' </summary>
    Public Shared Function AtualizaLote(ByVal sCodProd As String, ByVal sCodLoja As String, ByVal sNroLote As String, ByVal sDtVenc As String, ByVal sDtFab As String, ByVal dQtdLote As Decimal, ByVal sStatus As String) As String
        Dim sSql As String = vbNullString

        ' ToString uses the current culture; replacing the comma gives SQL a valid numeric
        ' literal. For example, 12,5 under pt-BR becomes 12.5.
        sSql = " UPDATE TB_LOTE SET " & vbCrLf & _
               " QTA_LOTE = " & dQtdLote.ToString.Replace(",", ".") & ", " & vbCrLf & _
               " DTA_ULT_ALTERACAO = GETDATE() " & vbCrLf
        ' STATUS_LOTE is changed only when a status is given; the leading comma continues the SET
        ' list after the date.
        If sStatus <> String.Empty Then
            sSql &= " ,STATUS_LOTE = '" & Replace(sStatus, "'", "''") & "' " & vbCrLf

        End If
        sSql &= " WHERE " & vbCrLf & _
                " NRO_LOTE = '" & Replace(sNroLote, "'", "''") & "' AND " & vbCrLf & _
                " COD_PRODUTO = '" & Replace(sCodProd, "'", "''") & "' AND " & vbCrLf & _
                " DTA_VENCIMENTO = '" & Replace(sDtVenc, "'", "''") & "' AND " & vbCrLf & _
                " DTA_FABRICACAO = '" & Replace(sDtFab, "'", "''") & "' AND " & vbCrLf & _
                " COD_LOJA = '" & Replace(sCodLoja, "'", "''") & "'  " & vbCrLf

        Return sSql
    End Function

    ''' <summary>
    ''' Returns a batch that normalizes lot rows for a store, optionally for one product, then lists
    ''' active products with positive stock. The statements run in order and each depends on the
    ''' state the previous ones leave behind.
    ''' </summary>
    Public Shared Function InicializaLote(ByVal sLoja As String, ByVal sCodProd As String) As String
        Dim sSql As String = vbNullString

        ' Step 1: zeroes and marks 'E' every lot of products whose stock status is 'E' in this
        ' store.
        sSql = " UPDATE TB_LOTE SET " & vbCrLf &
               " QTA_LOTE = 0, " & vbCrLf &
               " STATUS_LOTE = 'E' " & vbCrLf &
               " WHERE " & vbCrLf &
               " COD_LOJA = '" & Replace(sLoja, "'", "''") & "' AND  " & vbCrLf
        sSql &= " COD_PRODUTO IN  " & vbCrLf &
          " (SELECT " & vbCrLf &
          "  COD_PRODUTO " & vbCrLf &
          "  FROM TB_PRODUTO_ESTOQUE " & vbCrLf &
          "  WHERE " & vbCrLf &
          "  STATUS_PRODUTO = 'E' AND " & vbCrLf
        If sCodProd <> String.Empty Then
            sSql &= " COD_PRODUTO = '" & Replace(sCodProd, "'", "''") & "' AND " & vbCrLf
        End If
        sSql &= "  COD_LOJA = '" & Replace(sLoja, "'", "''") & "') " & vbCrLf

        ' Step 2: does the same for lots of active products whose stock quantity is zero or
        ' negative.
        sSql &= " UPDATE TB_LOTE SET " & vbCrLf &
               " QTA_LOTE = 0, " & vbCrLf &
               " STATUS_LOTE = 'E' " & vbCrLf &
               " WHERE " & vbCrLf &
               " COD_LOJA = '" & Replace(sLoja, "'", "''") & "' AND  " & vbCrLf
        sSql &= " COD_PRODUTO IN  " & vbCrLf &
          " (SELECT " & vbCrLf &
          "  COD_PRODUTO " & vbCrLf &
          "  FROM TB_PRODUTO_ESTOQUE " & vbCrLf &
          "  WHERE " & vbCrLf &
          "  STATUS_PRODUTO = 'A' AND " & vbCrLf
        If sCodProd <> String.Empty Then
            sSql &= " COD_PRODUTO = '" & Replace(sCodProd, "'", "''") & "' AND " & vbCrLf
        End If
        sSql &= "  COD_LOJA = '" & Replace(sLoja, "'", "''") & "' AND " & vbCrLf &
          "  QTA_ESTOQUE <= 0) " & vbCrLf

        ' Step 3: forces quantity 0 on lots already marked 'E', even when their product status
        ' would not have matched steps 1 and 2. The optional product filter is appended without a
        ' line break; the next statement's leading space keeps the tokens apart.
        sSql &= " UPDATE TB_LOTE SET  " & vbCrLf &
              " QTA_LOTE = 0  " & vbCrLf &
              " WHERE " & vbCrLf &
              " STATUS_LOTE = 'E' AND " & vbCrLf &
              " COD_LOJA = '" & Replace(sLoja, "'", "''") & "' " & vbCrLf
        If sCodProd <> String.Empty Then
            sSql &= " AND COD_PRODUTO = '" & Replace(sCodProd, "'", "''") & "'"
        End If

        ' Step 4: closes active lots whose own quantity is zero or negative, so after this step
        ' every 'A' lot counted below has a positive quantity.
        sSql &= " UPDATE TB_LOTE SET  " & vbCrLf &
              " QTA_LOTE = 0,  " & vbCrLf &
              " STATUS_LOTE = 'E' " & vbCrLf &
              " WHERE " & vbCrLf &
              " STATUS_LOTE = 'A' AND " & vbCrLf &
              " COD_LOJA = '" & Replace(sLoja, "'", "''") & "' AND " & vbCrLf &
              " QTA_LOTE <= 0 " & vbCrLf
        If sCodProd <> String.Empty Then
            sSql &= " AND COD_PRODUTO = '" & Replace(sCodProd, "'", "''") & "'"
        End If

        ' Final query: active products with stock above zero, each with the sum of its remaining
        ' 'A' lots, which is 0 when none remain. FLAG_CONTROLE reads 'N' when null or empty.
        ' Example: stock 10 with active lots of 4 and 6 yields QTA_ESTOQUE 10 and QTA_LOTE 10.
        sSql &= " SELECT " & vbCrLf &
         " PE.COD_LOJA, " & vbCrLf &
         " PE.COD_PRODUTO, " & vbCrLf &
         " PB.DSC_PRODUTO, " & vbCrLf &
         " CASE WHEN ISNULL(PE.FLAG_CONTROLE,'N') = '' THEN 'N' ELSE ISNULL(PE.FLAG_CONTROLE,'N') END AS FLAG_CONTROLE, " & vbCrLf &
         " PE.QTA_ESTOQUE, " & vbCrLf &
         " ISNULL((SELECT SUM(QTA_LOTE) FROM TB_LOTE  " & vbCrLf &
         " 					  WHERE  " & vbCrLf &
         " 					  COD_PRODUTO = PE.COD_PRODUTO AND  " & vbCrLf &
         " 					  COD_LOJA = PE.COD_LOJA AND " & vbCrLf &
         " 					  STATUS_LOTE = 'A'),0) AS QTA_LOTE " & vbCrLf &
         " FROM TB_PRODUTO_ESTOQUE PE " & vbCrLf &
         " LEFT OUTER JOIN TB_PRODUTO_BASICO PB ON " & vbCrLf &
         " PB.COD_PRODUTO = PE.COD_PRODUTO " & vbCrLf &
         " WHERE " & vbCrLf &
         " PE.COD_LOJA = '" & Replace(sLoja, "'", "''") & "' AND " & vbCrLf &
         " PE.STATUS_PRODUTO = 'A' AND " & vbCrLf &
         " PE.QTA_ESTOQUE > 0 " & vbCrLf
        ' The product filter is appended before ORDER BY, so the statement stays valid whether or
        ' not a product is given.
        If sCodProd <> String.Empty Then
            sSql &= " AND PE.COD_PRODUTO = '" & Replace(sCodProd, "'", "''") & "'"
        End If
        sSql &= " ORDER BY PB.DSC_PRODUTO " & vbCrLf

        Return sSql
    End Function

    ''' <summary>
    ''' Returns an UPDATE that clears DTA_PRDVENC on every TB_DOWN row of the store.
    ''' </summary>
    Public Shared Function ForcaLote(ByVal sCodLoja As String) As String
        Dim sSql As String = vbNullString

        sSql = " UPDATE TB_DOWN SET " & vbCrLf & _
               " DTA_PRDVENC = NULL " & vbCrLf & _
               " WHERE " & vbCrLf & _
               " COD_LOJA = '" & Replace(sCodLoja, "'", "''") & "' " & vbCrLf

        Return sSql
    End Function

    ''' <summary>
    ''' Lists a product's active lots in one store with the earliest expiry first; a null quantity
    ''' is reported as 0.
    ''' </summary>
    Public Shared Function VerificaLote(ByVal sLoja As String, ByVal sCodProd As String) As String
        Dim sSql As String = vbNullString

        sSql = " SELECT " & vbCrLf & _
               " COD_PRODUTO, " & vbCrLf & _
               " NRO_LOTE, " & vbCrLf & _
               " DTA_FABRICACAO, " & vbCrLf & _
               " DTA_VENCIMENTO, " & vbCrLf & _
               " ISNULL(QTA_LOTE,0) AS QTA_LOTE " & vbCrLf & _
               " FROM TB_LOTE " & vbCrLf & _
               " WHERE " & vbCrLf & _
               " COD_LOJA = '" & Replace(sLoja, "'", "''") & "' AND " & vbCrLf & _
               " COD_PRODUTO = '" & Replace(sCodProd, "'", "''") & "' AND " & vbCrLf & _
               " STATUS_LOTE = 'A' " & vbCrLf & _
               " ORDER BY DTA_VENCIMENTO "

        Return sSql
    End Function

    ''' <summary>
    ''' Returns an UPDATE that zeroes every active lot of one product in one store, marks each lot
    ''' 'E' and stamps the change date. Lots already 'E' are left untouched.
    ''' </summary>
    Public Shared Function ZeraLoteProd(ByVal sLoja As String, ByVal sCodProd As String) As String
        Dim sSql As String = vbNullString

        sSql = " UPDATE TB_LOTE SET  " & vbCrLf & _
               " QTA_LOTE = 0, " & vbCrLf & _
               " STATUS_LOTE = 'E', " & vbCrLf & _
               " DTA_ULT_ALTERACAO = GETDATE() " & vbCrLf & _
               " WHERE " & vbCrLf & _
               " COD_PRODUTO = '" & Replace(sCodProd, "'", "''") & "' AND " & vbCrLf & _
               " COD_LOJA = '" & Replace(sLoja, "'", "''") & "' AND " & vbCrLf & _
               " STATUS_LOTE = 'A' " & vbCrLf

        Return sSql
    End Function
#End Region

End Class
