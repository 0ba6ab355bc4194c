' Builds SQL Server command text as strings for loading controlled products, ABC curve rows and
' sales headers. Most methods escape each value with EscaparAspasSql and splice it into a quoted
' literal. The resulting batches use IF EXISTS guards so that running one twice does not add a
' second row. InsertCurvas instead returns a parameterized statement that the caller must bind. No
' method runs SQL or keeps state between calls, and GETDATE() on the server supplies every
' timestamp.
Partial Public Class CommandCnvsql

    ''' <summary>
    ''' Doubles each single quote so the value stays inside its '...' literal, so d'agua becomes
    ''' d''agua. Callers add the surrounding quotes themselves.
    ''' </summary>
    Private Shared Function EscaparAspasSql(valor As Object) As String
        Dim texto As String = CStr(valor)
        If texto Is Nothing Then Return texto
        Return texto.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Returns a batch of two nested blocks. The outer block runs only if the product exists in
    ''' TB_PRODUTO_BASICO. The inner block runs only if the store has no TB_CONTROLADO row for that
    ''' product, so repeating the batch inserts at most once per product and store. Because the
    ''' insert and the stock update share the inner block, FLAG_CONTROLE becomes 'S' only when a new
    ''' row is added.
    ''' </summary>
    Public Shared Function InsertControladoDbf(sCOD_PRODUTO As String, sCOD_MS As String, sCOD_DCB As String, sDSC_APRESENTACAO As String, sDSC_SUBSTANCIA As String, sCOD_RECEITUARIO As String, sCOD_TIPO_LIVRO As String, sDSC_LISTA As String, sFLG_BMPO As String, sFLG_MENSAL As String, sSTS_CONTROLADO As String, sQTD_PADRAO As String, sFLG_SNGPC As String, sCOD_LOJA As String)
        Dim sSQL = ""
        sSQL = "" & _
               " IF EXISTS(SELECT COD_PRODUTO FROM TB_PRODUTO_BASICO WHERE COD_PRODUTO = '" + EscaparAspasSql(sCOD_PRODUTO) + "')" + vbNewLine & _
               " BEGIN " + vbNewLine
        ' COD_RECEITUARIO and COD_TIPO_LIVRO are read back through lookups in their own tables, so
        ' an unknown code is stored as NULL unless the column rejects NULL. QTD_PADRAO is the only
        ' value sent unquoted: its comma becomes a dot and it is parsed with the invariant
        ' culture, so "1,5" is written as 1.5. A value that still fails to parse, such as
        ' "1.234,5" turning into "1.234.5", throws out of this method because it has no Try.
        sSQL += " IF NOT EXISTS(SELECT COD_PRODUTO FROM TB_CONTROLADO  " + vbNewLine & _
                "				WHERE  " + vbNewLine & _
                "				COD_LOJA = '" + EscaparAspasSql(sCOD_LOJA) + "' AND  " + vbNewLine & _
                "				COD_PRODUTO = '" + EscaparAspasSql(sCOD_PRODUTO) + "') " + vbNewLine & _
                " BEGIN " + vbNewLine & _
                "	INSERT INTO TB_CONTROLADO(COD_PRODUTO, " + vbNewLine & _
                "	COD_MS, " + vbNewLine & _
                "	COD_DCB, " + vbNewLine & _
                "	DSC_APRESENTACAO, " + vbNewLine & _
                "	DSC_SUBSTANCIA, " + vbNewLine & _
                "	COD_RECEITUARIO, " + vbNewLine & _
                "	COD_TIPO_LIVRO, " + vbNewLine & _
                "	DSC_LISTA, " + vbNewLine & _
                "	FLG_BMPO, " + vbNewLine & _
                "	FLG_MENSAL, " + vbNewLine & _
                "	STS_CONTROLADO, " + vbNewLine & _
                "	QTD_PADRAO, " + vbNewLine & _
                "	FLG_SNGPC, " + vbNewLine & _
                "	DTA_ULT_ALTERACAO, " + vbNewLine & _
                "	COD_LOJA) " + vbNewLine & _
                "	VALUES( " + vbNewLine & _
                "	'" + EscaparAspasSql(sCOD_PRODUTO) + "', " + vbNewLine & _
                "	'" + EscaparAspasSql(sCOD_MS) + "', " + vbNewLine & _
                "	'" + EscaparAspasSql(sCOD_DCB) + "', " + vbNewLine & _
                "	'" + EscaparAspasSql(sDSC_APRESENTACAO) + "', " + vbNewLine & _
                "	'" + EscaparAspasSql(sDSC_SUBSTANCIA) + "', " + vbNewLine & _
                "	(SELECT COD_RECEITUARIO FROM TB_RECEITUARIO WHERE COD_RECEITUARIO = '" + EscaparAspasSql(sCOD_RECEITUARIO) + "'), " + vbNewLine & _
                "	(SELECT COD_TIPO_LIVRO FROM TB_TIPO_LIVRO WHERE COD_TIPO_LIVRO = '" + EscaparAspasSql(sCOD_TIPO_LIVRO) + "'), " + vbNewLine & _
                "	'" + EscaparAspasSql(sDSC_LISTA) + "', " + vbNewLine & _
                "	'" + EscaparAspasSql(sFLG_BMPO) + "', " + vbNewLine & _
                "	'" + EscaparAspasSql(sFLG_MENSAL) + "', " + vbNewLine & _
                "	'" + EscaparAspasSql(sSTS_CONTROLADO) + "', " + vbNewLine & _
                "	" + Decimal.Parse(sQTD_PADRAO.Replace(",", "."), System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture).ToString(System.Globalization.CultureInfo.InvariantCulture) + ", " + vbNewLine & _
                "	'" + EscaparAspasSql(sFLG_SNGPC) + "', " + vbNewLine & _
                "	GETDATE(), " + vbNewLine & _
                "	'" + EscaparAspasSql(sCOD_LOJA) + "') " + vbNewLine & _
                " UPDATE TB_PRODUTO_ESTOQUE SET " + vbNewLine & _
                " FLAG_CONTROLE = 'S', " + vbNewLine & _
                " DTA_ULT_ALTERACAO = GETDATE() " + vbNewLine & _
                " WHERE  COD_PRODUTO = '" + EscaparAspasSql(sCOD_PRODUTO) + "' AND  COD_LOJA = '" + EscaparAspasSql(sCOD_LOJA) + "' " + vbNewLine & _
                " END " + vbNewLine
        ' Closes the outer IF EXISTS block opened by the first statement; without it the batch has
        ' an unmatched BEGIN.
        sSQL += " END " + vbNewLine

        Return sSQL
    End Function

    Public Shared Function InsertCurvas() As String
        Dim result As String
        Try

            result = " INSERT INTO TB_CURVAS( " & _
                  " IDE_ABC, " & _
                  " FLG_ABC, " & _
                  " PER_ABC, " & _
                  " COD_LOJA, " & _
                  " DTA_ULT_ALTERACAO) " & _
               " VALUES ( " & _
                  " @IDEABC, " & _
                  " @FLGABC, " & _
                  " @PERABC, " & _
                  " @CODLOJA, " & _
                  " GETDATE()) "

        Catch ex As Exception
            ' Any exception yields an empty string rather than an error, so an empty result means
            ' failure.
            result = String.Empty
        End Try
        Return result
    End Function

    ''' <summary>
    ''' The parameters are untyped, and each one is rewritten in place into a ready SQL token.
    ''' DBNull becomes the keyword NULL and any other value becomes a quoted, escaped literal. The
    ''' existence check, the insert and the update all reuse these tokens, so every conversion must
    ''' finish before any SQL is built.
    ''' </summary>
    Public Shared Function InsertDadosVda(sNRO_VENDA, sDTA_HRA_VENDA, sCOD_LOJA, sSTS_VENDA, sFLG_DADOS_VENDAS, sCOD_CLIENTE, sCOD_CONSUMIDOR, sNRO_CGCPF) As String
        Dim result As String
        Try
            If IsDBNull(sNRO_VENDA) Then
                sNRO_VENDA = "NULL"
            Else
                sNRO_VENDA = "'" & EscaparAspasSql(sNRO_VENDA) & "'"
            End If

            If IsDBNull(sDTA_HRA_VENDA) Then
                sDTA_HRA_VENDA = "NULL"
            Else
                sDTA_HRA_VENDA = "'" & EscaparAspasSql(sDTA_HRA_VENDA) & "'"
            End If

            If IsDBNull(sCOD_LOJA) Then
                sCOD_LOJA = "NULL"
            Else
                sCOD_LOJA = "'" & EscaparAspasSql(sCOD_LOJA) & "'"
            End If

            If IsDBNull(sSTS_VENDA) Then
                sSTS_VENDA = "NULL"
            Else
                sSTS_VENDA = "'" & EscaparAspasSql(sSTS_VENDA) & "'"
            End If

            If IsDBNull(sFLG_DADOS_VENDAS) Then
                sFLG_DADOS_VENDAS = "NULL"
            Else
                sFLG_DADOS_VENDAS = "'" & EscaparAspasSql(sFLG_DADOS_VENDAS) & "'"
            End If

            If IsDBNull(sCOD_CLIENTE) Then
                sCOD_CLIENTE = "NULL"
            Else
                sCOD_CLIENTE = "'" & EscaparAspasSql(sCOD_CLIENTE) & "'"
            End If

            ' An empty consumer code is also sent as NULL. For the other fields, an empty string
            ' becomes the literal ''.
            If IsDBNull(sCOD_CONSUMIDOR) OrElse sCOD_CONSUMIDOR = String.Empty Then
                sCOD_CONSUMIDOR = "NULL"
            Else
                sCOD_CONSUMIDOR = "'" & EscaparAspasSql(sCOD_CONSUMIDOR) & "'"
            End If

            If IsDBNull(sNRO_CGCPF) Then
                sNRO_CGCPF = "NULL"
            Else
                sNRO_CGCPF = "'" & EscaparAspasSql(sNRO_CGCPF) & "'"
            End If
            ' A sale counts as existing when its number, store, flag and day all match. CONVERT
            ' style 112 renders the stored date as yyyymmdd, so sDTA_HRA_VENDA must arrive in that
            ' form to match. A NULL token compared with = matches no row under standard null
            ' handling, so in that case the insert runs.
            result = " IF NOT EXISTS ( SELECT TOP 1 NRO_VENDA FROM TB_DADOS_VENDAS " & _
                     " WHERE " & _
                     " NRO_VENDA = " + sNRO_VENDA & _
                     " AND " & _
                     " CONVERT(VARCHAR,DTA_HRA_VENDA,112) = " + sDTA_HRA_VENDA & _
                     " AND " & _
                     " COD_LOJA = " + sCOD_LOJA & _
                     " AND " & _
                     " FLG_DADOS_VENDAS = " + sFLG_DADOS_VENDAS & _
                     ") " & _
                     vbNewLine & _
                     " BEGIN " & _
                     vbNewLine

            result = result & _
                     " INSERT INTO TB_DADOS_VENDAS( " & _
                     " NRO_VENDA,  " & _
                     " DTA_HRA_VENDA, " & _
                     " COD_LOJA, " & _
                     " STS_VENDA, " & _
                     " FLG_DADOS_VENDAS, " & _
                     " COD_CLIENTE, " & _
                     " COD_CONSUMIDOR, " & _
                     " NRO_CGCPF )" & _
                     " VALUES ( " & _
                     sNRO_VENDA & ", " & _
                     sDTA_HRA_VENDA & ", " & _
                     sCOD_LOJA & ", " & _
                     sSTS_VENDA & ", " & _
                     sFLG_DADOS_VENDAS & ", " & _
                     sCOD_CLIENTE & ", " & _
                     sCOD_CONSUMIDOR & ", " & _
                     sNRO_CGCPF & " ) " & vbNewLine
            result = result & " END " & vbNewLine

            ' When a matching row exists, its status is read without the FLG_DADOS_VENDAS filter,
            ' using TOP 1 with no ORDER BY. The update runs only if that status is neither 'Q' nor
            ' 'T'. A NULL status makes NOT IN unknown, so no update happens.
            result = result & _
                     " ELSE IF (SELECT TOP 1 STS_VENDA " & _
                     " FROM TB_DADOS_VENDAS " & _
                     " WHERE " & _
                     " NRO_VENDA = " + sNRO_VENDA & _
                     " AND " & _
                     " COD_LOJA = " + sCOD_LOJA & _
                     " AND " & _
                     " CONVERT(VARCHAR,DTA_HRA_VENDA,112) = " + sDTA_HRA_VENDA & _
                     " ) NOT IN ('Q','T') " & _
                     vbNewLine & _
                     " BEGIN " & _
                     vbNewLine
            ' Only the client, consumer and status columns are overwritten; the key columns in the
            ' WHERE keep their stored values.
            result = result & _
                     " UPDATE TB_DADOS_VENDAS SET " & vbNewLine & _
                     " COD_CLIENTE = " & sCOD_CLIENTE & ", " & vbNewLine & _
                     " COD_CONSUMIDOR = " & sCOD_CONSUMIDOR & ", " & vbNewLine & _
                     " STS_VENDA = " & sSTS_VENDA & "" & _
                     " WHERE " & vbNewLine & _
                     " NRO_VENDA = " + sNRO_VENDA & _
                     " AND " & _
                     " CONVERT(VARCHAR,DTA_HRA_VENDA,112) = " + sDTA_HRA_VENDA & _
                     " AND " & _
                     " COD_LOJA = " + sCOD_LOJA & _
                     " AND " & _
                     " FLG_DADOS_VENDAS = " + sFLG_DADOS_VENDAS & ""
            result = result & " END " & vbNewLine
        Catch ex As Exception
            ' On any exception the caller receives an empty string instead of a partially built
            ' batch.
            result = ""
        End Try
        Return result
    End Function


End Class
