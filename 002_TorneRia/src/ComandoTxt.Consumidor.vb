' Builds SQL text for consumer and dependent records, their limits, balances, client terms and
' moved products; no method here opens a connection or runs a statement. Each shared function
' returns a command string that the caller executes. Most pick a variant from a one-letter or word
' code and return String.Empty when the code is unknown or an exception occurs. Values are either
' inlined as quoted literals through Literal_Sql or left as @-named placeholders, and the caller
' must bind every placeholder the chosen text contains before running it.
Imports Auxiliares
Partial Public Class ComandoTxt
    ''' <summary>
    ''' sTipo "A" returns a one-column query for the next dependent number of a client, while "B"
    ''' returns the current highest consumer codes in two columns, CODIGOSEC and CODIGOPRI. Any
    ''' other sTipo returns an empty string, and "B" does not use sCodCliente at all.
    ''' </summary>
    Public Shared Function Codigo_MaxDep(sTipo As String, sCodCliente As String) As String

        Try
            ' Preset so an unmatched sTipo leaves the result empty instead of Nothing.
            Codigo_MaxDep = String.Empty
            ' A Nothing sTipo makes ToUpper throw, and the Catch below turns that into an empty
            ' result, so lowercase "a" and "b" are accepted but a missing code is not.
            Select Case sTipo.ToUpper
                ' Takes the first ten characters of each numeric COD_DEPENDENTE, casts them to
                ' BIGINT, and adds one to the highest value. ISNULL(...,0) makes the first
                ' dependent of a client get 1. With codes 7 and 12 already present, CODIGO is 13.
                ' The NOT LIKE filters drop values with a comma, dot or space, which ISNUMERIC can
                ' accept but a BIGINT cast rejects. Only rows whose COD_CONSUMIDOR equals
                ' COD_CONSUMIDOR_RELAC are counted.
                Case "A"
                    Codigo_MaxDep = " SELECT " & vbCrLf &
                                    " (ISNULL(MAX(CAST(SUBSTRING(COD_DEPENDENTE,1,10) AS BIGINT)),0) + 1) AS CODIGO " & vbCrLf &
                                    " FROM TB_CONSUMIDOR_SEC " & vbCrLf &
                                    " WHERE " & vbCrLf &
                                    " ISNUMERIC(COD_DEPENDENTE) > 0 AND " & vbCrLf &
                                    " COD_CONSUMIDOR = COD_CONSUMIDOR_RELAC AND " & vbCrLf &
                                    " COD_CLIENTE = '" & Literal_Sql(sCodCliente) & "' AND " & vbCrLf &
                                    " COD_DEPENDENTE NOT LIKE'%,%' AND " & vbCrLf &
                                    " COD_DEPENDENTE NOT LIKE'%.%' AND " & vbCrLf &
                                    " COD_DEPENDENTE NOT LIKE'% %' " & vbCrLf
                ' Returns CODIGOSEC, the highest integer COD_CONSUMIDOR in TB_CONSUMIDOR_SEC, and
                ' CODIGOPRI, the same value from TB_CONSUMIDOR_PRINC, both over every client.
                ' Codes starting with CA, CH, DN, IN or TK are skipped, and so are codes
                ' containing a comma, dot or space. The result is left to the caller, which must
                ' compare the two values itself.
                Case "B"
                    Codigo_MaxDep = " SELECT " & vbCrLf &
                                    " MAX(CAST(COD_CONSUMIDOR AS INT)) AS CODIGOSEC, " & vbCrLf &
                                    " (SELECT MAX(CAST(COD_CONSUMIDOR AS INT)) AS CODIGO " & vbCrLf &
                                    " FROM TB_CONSUMIDOR_PRINC " & vbCrLf &
                                    " WHERE " & vbCrLf &
                                    " SUBSTRING(COD_CONSUMIDOR,1,2) <> 'CA' AND " & vbCrLf &
                                    " SUBSTRING(COD_CONSUMIDOR,1,2) <> 'CH' AND " & vbCrLf &
                                    " SUBSTRING(COD_CONSUMIDOR,1,2) <> 'DN' AND " & vbCrLf &
                                    " SUBSTRING(COD_CONSUMIDOR,1,2) <> 'IN' AND " & vbCrLf &
                                    " SUBSTRING(COD_CONSUMIDOR,1,2) <> 'TK' AND " & vbCrLf &
                                    " COD_CONSUMIDOR NOT LIKE'%,%' AND " & vbCrLf &
                                    " COD_CONSUMIDOR NOT LIKE'%.%' AND " & vbCrLf &
                                    " COD_CONSUMIDOR NOT LIKE'% %' ) AS CODIGOPRI " & vbCrLf &
                                    " FROM TB_CONSUMIDOR_SEC " & vbCrLf &
                                    " WHERE " & vbCrLf &
                                    " SUBSTRING(COD_CONSUMIDOR,1,2) <> 'CA' AND " & vbCrLf &
                                    " SUBSTRING(COD_CONSUMIDOR,1,2) <> 'CH' AND " & vbCrLf &
                                    " SUBSTRING(COD_CONSUMIDOR,1,2) <> 'DN' AND " & vbCrLf &
                                    " SUBSTRING(COD_CONSUMIDOR,1,2) <> 'IN' AND " & vbCrLf &
                                    " SUBSTRING(COD_CONSUMIDOR,1,2) <> 'TK' AND " & vbCrLf &
                                    " COD_CONSUMIDOR NOT LIKE'%,%' AND " & vbCrLf &
                                    " COD_CONSUMIDOR NOT LIKE'%.%' AND " & vbCrLf &
                                    " COD_CONSUMIDOR NOT LIKE'% %'"

            End Select
        Catch ex As Exception
            ' Failure and unknown sTipo both give an empty string, so callers cannot distinguish
            ' them by the result alone.
            Codigo_MaxDep = String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Lists every dependent row of one client, ordered by name, whose FLAG_BLOQUEIO is anything
    ''' but 'E'. A NULL flag is read as '' through ISNULL, so rows with no flag are kept. The left
    ''' join to TB_CONSUMIDOR_PRINC contributes no columns, because only TB_CONSUMIDOR_SEC.* is
    ''' selected.
    ''' </summary>
    Public Shared Function Dep001(sCodCliente As String) As String
        Try
            '*** Busca todos dependentes que nao estao excluidos
            Dep001 = " SELECT " & vbCrLf &
                     " TB_CONSUMIDOR_SEC.* " & vbCrLf &
                     " FROM TB_CONSUMIDOR_SEC " & vbCrLf &
                     " LEFT OUTER JOIN TB_CONSUMIDOR_PRINC ON " & vbCrLf &
                     " TB_CONSUMIDOR_SEC.COD_CLIENTE = TB_CONSUMIDOR_PRINC.COD_CLIENTE AND " & vbCrLf &
                     " TB_CONSUMIDOR_SEC.COD_CONSUMIDOR = TB_CONSUMIDOR_PRINC.COD_CONSUMIDOR " & vbCrLf &
                     " WHERE " & vbCrLf &
                     " TB_CONSUMIDOR_SEC.COD_CONSUMIDOR = TB_CONSUMIDOR_SEC.COD_CONSUMIDOR_RELAC AND " & vbCrLf &
                     " ISNULL(TB_CONSUMIDOR_SEC.FLAG_BLOQUEIO,'') <> 'E' AND " & vbCrLf &
                     " TB_CONSUMIDOR_SEC.COD_CLIENTE = '" & Literal_Sql(sCodCliente) & "' " & vbCrLf &
                     " ORDER BY NOME_CONSUMIDOR "
        Catch ex As Exception
            ' Returns empty when string building fails, matching the other builders except
            ' Limite_Dependente.
            Dep001 = String.Empty
        End Try
    End Function
    Public Shared Function Dep002(sAux As String) As String
        Try
            ' For each row where COD_CONSUMIDOR equals COD_CONSUMIDOR_RELAC, the two subqueries
            ' gather the sales of every consumer whose COD_CONSUMIDOR_RELAC points to that row.
            ' DTA_ULT_COMPRA is their latest sale time and stays NULL when there are no sales.
            ' VLR_COMPRA is their summed value and becomes 0 through ISNULL. Rows come out grouped
            ' by FLAG_BLOQUEIO first and then by name.
            Dep002 = " SELECT " & vbCrLf &
                     " COD_CONSUMIDOR, " & vbCrLf &
                     " COD_DEPENDENTE, " & vbCrLf &
                     " NOME_CONSUMIDOR, " & vbCrLf &
                     " FLAG_BLOQUEIO, " & vbCrLf &
                     " (SELECT MAX(DTA_HRA_VENDA) " & vbCrLf &
                     " FROM TB_VENDA " & vbCrLf &
                     " WHERE " & vbCrLf &
                     " COD_CLIENTE = @CODCLIENTE AND " & vbCrLf &
                     " COD_CONSUMIDOR IN( SELECT COD_CONSUMIDOR " & vbCrLf &
                                         " FROM TB_CONSUMIDOR_SEC AS SEC " & vbCrLf &
                                         " WHERE " & vbCrLf &
                                         " COD_CONSUMIDOR_RELAC = TB_CONSUMIDOR_SEC.COD_CONSUMIDOR AND " & vbCrLf &
                                         " COD_CLIENTE = TB_CONSUMIDOR_SEC.COD_CLIENTE)  " &
                                         sAux & " ) AS DTA_ULT_COMPRA, " & vbCrLf &
                     " ISNULL((SELECT SUM(VLR_VENDA)  " & vbCrLf &
                     " FROM TB_VENDA " & vbCrLf &
                     " WHERE " & vbCrLf &
                     " COD_CLIENTE = @CODCLIENTE AND " & vbCrLf &
                     "COD_CONSUMIDOR IN( SELECT COD_CONSUMIDOR " & vbCrLf &
                                         " FROM TB_CONSUMIDOR_SEC AS SEC " & vbCrLf &
                                         " WHERE " & vbCrLf &
                                         " COD_CONSUMIDOR_RELAC = TB_CONSUMIDOR_SEC.COD_CONSUMIDOR AND " & vbCrLf &
                                         " COD_CLIENTE = TB_CONSUMIDOR_SEC.COD_CLIENTE) " & sAux & " ),0) AS VLR_COMPRA " & vbCrLf &
                     " FROM TB_CONSUMIDOR_SEC " & vbCrLf &
                     " WHERE  " & vbCrLf &
                     " COD_CLIENTE = @CODCLIENTE AND " & vbCrLf &
                     " COD_CONSUMIDOR = COD_CONSUMIDOR_RELAC " & vbCrLf &
                     " ORDER BY FLAG_BLOQUEIO, NOME_CONSUMIDOR "
        Catch ex As Exception
            ' Any exception while building yields an empty command instead of propagating.
            Dep002 = String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Returns a parameterised INSERT. "A" targets TB_CONSUMIDOR_PRINC, "B" targets
    ''' TB_CONSUMIDOR_SEC, and any other code returns an empty string. Nothing is inlined here, so
    ''' the caller supplies every value through the named parameters.
    ''' </summary>
    Public Shared Function Inserir_Consumidor(sTipo As String) As String
        Try
            ' Preset so an unknown sTipo yields an empty string rather than Nothing.
            Inserir_Consumidor = String.Empty
            Select Case sTipo.ToUpper
                Case "A"
                    ' Columns and parameters pair by position, not by name. For example,
                    ' NOME_LOGRADOURO receives @ENDERECO, UF receives @ESTADO and TIPO_DATA
                    ' receives @TIPO, so adding a column means adding its parameter at the same
                    ' place in the VALUES list.
                    Inserir_Consumidor = "INSERT INTO TB_CONSUMIDOR_PRINC ( " & vbCrLf &
                                         " COD_CLIENTE," & vbCrLf &
                                         " COD_CONSUMIDOR," & vbCrLf &
                                         " DTA_CADASTRO," & vbCrLf &
                                         " DTA_ADMISSAO," & vbCrLf &
                                         " NOME_LOGRADOURO," & vbCrLf &
                                         " NRO_IMOVEL," & vbCrLf &
                                         " COMPL_LOGR," & vbCrLf &
                                         " BAIRRO," & vbCrLf &
                                         " UF," & vbCrLf &
                                         " MUNICIPIO," & vbCrLf &
                                         " NRO_CEP," & vbCrLf &
                                         " NRO_FONE," & vbCrLf &
                                         " CPF," & vbCrLf &
                                         " COD_GRUPO," & vbCrLf &
                                         " COD_SETOR," & vbCrLf &
                                         " DTA_GENERICA," & vbCrLf &
                                         " FLAG_MILHAGEM," & vbCrLf &
                                         " TIPO_DATA) " & vbCrLf &
                                         " VALUES (" & vbCrLf &
                                         " @CODCLI ," & vbCrLf &
                                         " @CODCONS ," & vbCrLf &
                                         " @DTACAD ," & vbCrLf &
                                         " @DTAADM ," & vbCrLf &
                                         " @ENDERECO ," & vbCrLf &
                                         " @NUMERO ," & vbCrLf &
                                         " @COMPL ," & vbCrLf &
                                         " @BAIR ," & vbCrLf &
                                         " @ESTADO ," & vbCrLf &
                                         " @MUN ," & vbCrLf &
                                         " @CEP ," & vbCrLf &
                                         " @FONE ," & vbCrLf &
                                         " @CPF ," & vbCrLf &
                                         " @GRUPO ," & vbCrLf &
                                         " @SETOR ," & vbCrLf &
                                         " @DTAGEN ," & vbCrLf &
                                         " @MILHAGEM ," & vbCrLf &
                                         " @TIPO )"
                ' Writes the secondary record with DTA_ULT_ALTERACAO stamped by the server's
                ' GETDATE() instead of a parameter. COD_CONSUMIDOR and COD_CONSUMIDOR_RELAC come
                ' from separate parameters, @CODCONS and @CODCONSREL.
                Case "B"
                    Inserir_Consumidor = " INSERT INTO TB_CONSUMIDOR_SEC ( " & vbCrLf &
                                         " COD_CLIENTE, " & vbCrLf &
                                         " COD_CONSUMIDOR, " & vbCrLf &
                                         " COD_CONSUMIDOR_RELAC, " & vbCrLf &
                                         " NOME_CONSUMIDOR, " & vbCrLf &
                                         " COD_TIPO_CONSUMIDOR, " & vbCrLf &
                                         " VLR_LIMITE, " & vbCrLf &
                                         " OBSERVACAO, " & vbCrLf &
                                         " FLAG_BLOQUEIO, " & vbCrLf &
                                         " FLAG_SEXO, " & vbCrLf &
                                         " COD_DEPENDENTE, DTA_ULT_ALTERACAO)" & vbCrLf &
                                         " VALUES (" & vbCrLf &
                                         " @CODCLI ," & vbCrLf &
                                         " @CODCONS, " & vbCrLf &
                                         " @CODCONSREL, " & vbCrLf &
                                         " @CONSUMIDOR, " & vbCrLf &
                                         " @TIPOCONSUMIDOR, " & vbCrLf &
                                         " @VLRLIMITE ," & vbCrLf &
                                         " @OBSERVACAO, " & vbCrLf &
                                         " @BLOQUEIO, " & vbCrLf &
                                         " @SEXO, " & vbCrLf &
                                         " @DEPE , GETDATE())"
            End Select
        Catch ex As Exception
            Inserir_Consumidor = String.Empty
        End Try
    End Function
    Public Shared Function Limite_Dependente(bConsumidor As Boolean) As String
        Try
            ' Example: limits 100 ('A'), 50 ('B') and 30 ('E') give VLR_LIMITE_TOTAL 150. The 'E'
            ' row is left out because of the IN list.
            Limite_Dependente = " SELECT " & vbCrLf &
                                " ISNULL(SUM(VLR_LIMITE),0.0) AS 'VLR_LIMITE_TOTAL' " & vbCrLf &
                                " FROM TB_CONSUMIDOR_SEC " & vbCrLf &
                                " WHERE " & vbCrLf &
                                " COD_CLIENTE = @CODCLI AND " & vbCrLf &
                                " COD_CONSUMIDOR = COD_CONSUMIDOR_RELAC AND " & vbCrLf &
                                " FLAG_BLOQUEIO IN ('A','B') "
            ' Appended after the IN list so it joins the WHERE with AND. In the example above, if
            ' @CODCON is the consumer with the 100 limit, the total drops to 50, which leaves that
            ' consumer's own limit out of the sum.
            If bConsumidor Then
                Limite_Dependente = Limite_Dependente & " AND COD_CONSUMIDOR <> @CODCON "
            End If
        Catch ex As Exception
            ' Unlike the other builders, this one rethrows with the method name prefixed to the
            ' message instead of returning an empty string.
            Throw New Exception("Limite_Depedente" & vbCrLf & ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Inlines client and consumer codes as quoted literals. "A" totals discount columns from
    ''' movement items and "B" totals sale values; any other code returns an empty string. Each SUM
    ''' has no ISNULL, so a consumer with no matching rows gets NULL instead of 0.
    ''' </summary>
    Public Shared Function Saldo_Dependente(sTipo As String, sCodCliente As String, sCodConsumidor As String) As String
        Try
            Saldo_Dependente = String.Empty
            Select Case sTipo.ToUpper
                Case "A"
                    ' Counts only items with STS_ITEM_MOVIMENTACAO 'A' and FLG_MOVIMENTACAO 'V'.
                    ' The sales-data join matches on sale number, timestamp and store, and only
                    ' against TB_DADOS_VENDAS rows flagged 'I'. That flag test sits in the ON
                    ' clause, so it limits which rows join, not which items are returned.
                    Saldo_Dependente = " SELECT " & vbCrLf &
                                       " SUM(VLR_DESC_CAIXA) AS CAIXA , " & vbCrLf &
                                       " SUM(VLR_DESC_1) AS DESC1 ," & vbCrLf &
                                       " SUM (VLR_DESC_2) AS DESC2, " & vbCrLf &
                                       " SUM (VLR_DESC_3) AS DESC3 " & vbCrLf &
                                       " FROM TB_ITENS_MOVIMENTACAO " & vbCrLf &
                                       " LEFT OUTER JOIN TB_DADOS_VENDAS ON " & vbCrLf &
                                       " TB_DADOS_VENDAS.NRO_VENDA = TB_ITENS_MOVIMENTACAO.NRO_MOVIMENTACAO AND " & vbCrLf &
                                       " TB_DADOS_VENDAS.DTA_HRA_VENDA = TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO AND " & vbCrLf &
                                       " TB_DADOS_VENDAS.COD_LOJA = TB_ITENS_MOVIMENTACAO.COD_LOJA AND " & vbCrLf &
                                       " TB_DADOS_VENDAS.FLG_DADOS_VENDAS = 'I' " & vbCrLf &
                                       " WHERE " & vbCrLf &
                                       " COD_CLIENTE = '" & Literal_Sql(sCodCliente) & "' AND " & vbCrLf &
                                       " COD_CONSUMIDOR = '" & Literal_Sql(sCodConsumidor) & "' AND " & vbCrLf &
                                       " STS_ITEM_MOVIMENTACAO = 'A' AND " & vbCrLf &
                                       " FLG_MOVIMENTACAO = 'V' "
                ' Same join shape as "A", but over TB_VENDAS with STS_VENDA 'A', and it returns
                ' one column, VALOR.
                Case "B"
                    '*** Busca somente vendas do ultimo inventario
                    Saldo_Dependente = " SELECT " & vbCrLf &
                                       " SUM(VLR_VENDA) AS VALOR  " & vbCrLf &
                                       " FROM TB_VENDAS " & vbCrLf &
                                       " LEFT OUTER JOIN TB_DADOS_VENDAS ON " & vbCrLf &
                                       " TB_DADOS_VENDAS.NRO_VENDA = TB_VENDAS.NRO_VENDA AND " & vbCrLf &
                                       " TB_DADOS_VENDAS.DTA_HRA_VENDA = TB_VENDAS.DTA_HRA_VENDA AND " & vbCrLf &
                                       " TB_DADOS_VENDAS.COD_LOJA = TB_VENDAS.COD_LOJA AND " & vbCrLf &
                                       " TB_DADOS_VENDAS.FLG_DADOS_VENDAS = 'I' " & vbCrLf &
                                       " WHERE " & vbCrLf &
                                       " COD_CLIENTE = '" & Literal_Sql(sCodCliente) & "' AND " & vbCrLf &
                                       " COD_CONSUMIDOR = '" & Literal_Sql(sCodConsumidor) & "' AND " & vbCrLf &
                                       " TB_VENDAS.STS_VENDA = 'A'"
            End Select
        Catch ex As Exception
            ' Build errors are swallowed and reported as an empty string.
            Saldo_Dependente = String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Reads a client's due date, charges and daily interest.
    ''' </summary>
    Public Shared Function Seleciona_Cliente(sTipo As String, sCodCliente As String) As String
        Try
            Seleciona_Cliente = String.Empty
            Select Case sTipo.ToUpper
                Case "A"
                    ' COD_CLIENTE is inlined through Literal_Sql, so quotes in the code are
                    ' doubled rather than ending the literal.
                    Seleciona_Cliente = " SELECT " & vbCrLf &
                                        " DTA_VENCIMENTO, " & vbCrLf &
                                        " ENCARGOS, " & vbCrLf &
                                        " JUROS_DIA " & vbCrLf &
                                        " FROM TB_CLIENTE " & vbCrLf &
                                        " WHERE " & vbCrLf &
                                        " COD_CLIENTE = '" & Literal_Sql(sCodCliente) & "'"
                ' Builds exactly the same statement as "A".
                Case "B"
                    Seleciona_Cliente = " SELECT " & vbCrLf &
                                        " DTA_VENCIMENTO, " & vbCrLf &
                                        " ENCARGOS, " & vbCrLf &
                                        " JUROS_DIA " & vbCrLf &
                                        " FROM TB_CLIENTE " & vbCrLf &
                                        " WHERE " & vbCrLf &
                                        " COD_CLIENTE = '" & Literal_Sql(sCodCliente) & "'"
            End Select
        Catch ex As Exception
            Seleciona_Cliente = String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Looks up consumer records by code, dependent code or name, depending on sTipo.
    ''' </summary>
    Public Shared Function Selecionar_Consumidor(sTipo As String, sCodCliente As String, sCodConsumidor As String) As String
        Try
            ' Preset so unknown codes produce an empty string.
            Selecionar_Consumidor = String.Empty
            Select Case sTipo.ToUpper
                Case "A"
                    Selecionar_Consumidor = " SELECT " & vbCrLf &
                                            " COD_CLIENTE, " & vbCrLf &
                                            " COD_CONSUMIDOR " & vbCrLf &
                                            " FROM TB_CONSUMIDOR_PRINC " & vbCrLf &
                                            " WHERE " & vbCrLf &
                                            " COD_CONSUMIDOR = '" & Literal_Sql(sCodConsumidor) & "' "
                    ' The client filter is optional. In Visual Basic a Nothing string compares
                    ' equal to String.Empty, so both Nothing and "" leave the search across all
                    ' clients.
                    If sCodCliente <> String.Empty Then
                        Selecionar_Consumidor = Selecionar_Consumidor & " AND COD_CLIENTE = '" & Literal_Sql(sCodCliente) & "'  "
                    End If
                ' Mirrors "A" on TB_CONSUMIDOR_SEC, but only for rows whose COD_CONSUMIDOR differs
                ' from COD_CONSUMIDOR_RELAC, which is the opposite set from the one most queries
                ' here use.
                Case "B"
                    Selecionar_Consumidor = " SELECT " & vbCrLf &
                                            " COD_CLIENTE, " & vbCrLf &
                                            " COD_CONSUMIDOR " & vbCrLf &
                                            " FROM TB_CONSUMIDOR_SEC " & vbCrLf &
                                            " WHERE " & vbCrLf &
                                            " COD_CONSUMIDOR <> COD_CONSUMIDOR_RELAC AND " & vbCrLf &
                                            " COD_CONSUMIDOR = '" & Literal_Sql(sCodConsumidor) & "'"
                    If sCodCliente <> String.Empty Then
                        Selecionar_Consumidor = Selecionar_Consumidor & " AND COD_CLIENTE = '" & Literal_Sql(sCodCliente) & "'  "
                    End If
                ' The WHERE test on TB_CONSUMIDOR_SEC.COD_CONSUMIDOR_RELAC cannot be true for a
                ' principal without a matching secondary row, because NULL never equals a value.
                ' As a result, those principals drop out despite the LEFT OUTER JOIN.
                Case "C"
                    '*** Busca relação de consumidores principais
                    Selecionar_Consumidor = " SELECT " & vbCrLf &
                                            " TB_CONSUMIDOR_PRINC.*, " & vbCrLf &
                                            " TB_UF.DSC_UF, " & vbCrLf &
                                            " TB_GRUPO.DSC_GRUPO, " & vbCrLf &
                                            " TB_SETOR.DSC_SETOR, " & vbCrLf &
                                            " TB_CONSUMIDOR_SEC.* , " & vbCrLf &
                                            " TB_CLIENTE.FLAG_LIMITE_CREDITO " & vbCrLf &
                                            " FROM TB_CONSUMIDOR_PRINC " & vbCrLf &
                                            " LEFT OUTER JOIN TB_CONSUMIDOR_SEC ON " & vbCrLf &
                                            " TB_CONSUMIDOR_PRINC.COD_CLIENTE = TB_CONSUMIDOR_SEC.COD_CLIENTE AND " & vbCrLf &
                                            " TB_CONSUMIDOR_PRINC.COD_CONSUMIDOR = TB_CONSUMIDOR_SEC.COD_CONSUMIDOR " & vbCrLf &
                                            " LEFT OUTER JOIN TB_UF ON " & vbCrLf &
                                            " TB_CONSUMIDOR_PRINC.UF = TB_UF.UF " & vbCrLf &
                                            " LEFT OUTER JOIN TB_GRUPO ON " & vbCrLf &
                                            " TB_CONSUMIDOR_PRINC.COD_GRUPO = TB_GRUPO.COD_GRUPO " & vbCrLf &
                                            " LEFT OUTER JOIN TB_SETOR ON " & vbCrLf &
                                            " TB_CONSUMIDOR_PRINC.COD_SETOR = TB_SETOR.COD_SETOR " & vbCrLf &
                                            " LEFT OUTER JOIN TB_CLIENTE ON " & vbCrLf &
                                            " TB_CONSUMIDOR_PRINC.COD_CLIENTE = TB_CLIENTE.COD_CLIENTE " & vbCrLf &
                                            " WHERE " & vbCrLf &
                                            " TB_CONSUMIDOR_PRINC.COD_CLIENTE='" & Literal_Sql(sCodCliente) & "' AND " & vbCrLf &
                                            " TB_CONSUMIDOR_PRINC.COD_CONSUMIDOR=TB_CONSUMIDOR_SEC.COD_CONSUMIDOR_RELAC "

                    ' The first character of sCodConsumidor decides the search column. If
                    ' TestNumero accepts it, "12" matches COD_DEPENDENTE = '12'; otherwise the
                    ' whole text must equal NOME_CONSUMIDOR exactly. An empty or Nothing
                    ' sCodConsumidor makes Substring throw, and the Catch then returns an empty
                    ' string.
                    If Auxiliares.Publicas.objAUX.TestNumero(sCodConsumidor.Substring(0, 1)) Then
                        Selecionar_Consumidor = Selecionar_Consumidor & "  AND TB_CONSUMIDOR_SEC.COD_DEPENDENTE= '" & Literal_Sql(sCodConsumidor) & "' "
                    Else
                        Selecionar_Consumidor = Selecionar_Consumidor & "  AND TB_CONSUMIDOR_SEC.NOME_CONSUMIDOR= '" & Literal_Sql(sCodConsumidor) & "' "
                    End If
                    ' The ORDER BY is appended after whichever filter was chosen, so it always
                    ' ends the statement.
                    Selecionar_Consumidor = Selecionar_Consumidor & "  ORDER BY TB_CONSUMIDOR_SEC.NOME_CONSUMIDOR "
                ' Selects only rows where COD_CONSUMIDOR equals COD_CONSUMIDOR_RELAC, matching the
                ' dependent code exactly inside one client.
                Case "D"
                    '*** Busca relação de consumidores principais
                    Selecionar_Consumidor = " SELECT " & vbCrLf &
                                            " COD_CLIENTE, " & vbCrLf &
                                            " COD_CONSUMIDOR, " & vbCrLf &
                                            " COD_CONSUMIDOR_RELAC, " & vbCrLf &
                                            " NOME_CONSUMIDOR, " & vbCrLf &
                                            " COD_TIPO_CONSUMIDOR, " & vbCrLf &
                                            " VLR_LIMITE, " & vbCrLf &
                                            " OBSERVACAO, " & vbCrLf &
                                            " FLAG_BLOQUEIO " & vbCrLf &
                                            " FROM TB_CONSUMIDOR_SEC " & vbCrLf &
                                            " WHERE " & vbCrLf &
                                            " COD_CLIENTE = '" & Literal_Sql(sCodCliente) & "' AND " & vbCrLf &
                                            " COD_DEPENDENTE = '" & Literal_Sql(sCodConsumidor) & "'  AND " & vbCrLf &
                                            " COD_CONSUMIDOR = COD_CONSUMIDOR_RELAC "
            End Select
        Catch ex As Exception
            Selecionar_Consumidor = String.Empty
        End Try
    End Function
    Public Shared Function Status_Dependente() As String
        ' Parameterised UPDATE that sets FLAG_BLOQUEIO to @BLOQUEIO and stamps DTA_ULT_ALTERACAO
        ' with GETDATE(). The row is matched on client, dependent code and consumer code together,
        ' so all three must be bound.
        Try
            '*** Utilizado para EXCLUIR ***
            '*** Altera status do dependente ***
            Status_Dependente = " UPDATE TB_CONSUMIDOR_SEC SET " & vbCrLf &
                                " FLAG_BLOQUEIO = @BLOQUEIO, DTA_ULT_ALTERACAO=GETDATE() " & vbCrLf &
                                " WHERE " & vbCrLf &
                                " COD_CLIENTE = @CODCLIENTE AND " & vbCrLf &
                                " COD_DEPENDENTE = @CODDEPENDENTE AND " & vbCrLf &
                                " COD_CONSUMIDOR =@CODCON"
        Catch ex As Exception
            Status_Dependente = String.Empty
        End Try
    End Function
    ''' <summary>
    ''' The base SELECT with its joins is built first, and sTipo then adds a WHERE clause. sTipo is
    ''' compared as given, without ToUpper, so only the exact strings "ATIVO", "INATIVO" and "MALA"
    ''' match. Any other value returns the base query with no WHERE, which lists every principal of
    ''' every client.
    ''' </summary>
    Public Shared Function Pesquisa_Sl001(sTipo As String, sCodCliente As String, sPesquisa As String) As String
        Try
            'Query base
            Pesquisa_Sl001 = " SELECT " & vbCrLf &
                             " TB_CONSUMIDOR_PRINC.COD_CLIENTE, " & vbCrLf &
                             " TB_CONSUMIDOR_PRINC.COD_CONSUMIDOR, " & vbCrLf &
                             " TB_CONSUMIDOR_PRINC.FLAG_MILHAGEM, " & vbCrLf &
                             " TB_CONSUMIDOR_PRINC.DTA_CADASTRO, " & vbCrLf &
                             " TB_CONSUMIDOR_PRINC.NOME_LOGRADOURO, " & vbCrLf &
                             " TB_CONSUMIDOR_PRINC.NRO_IMOVEL, " & vbCrLf &
                             " TB_CONSUMIDOR_PRINC.COMPL_LOGR, " & vbCrLf &
                             " TB_CONSUMIDOR_PRINC.DTA_ADMISSAO, " & vbCrLf &
                             " TB_CONSUMIDOR_PRINC.BAIRRO, " & vbCrLf &
                             " TB_CONSUMIDOR_PRINC.MUNICIPIO, " & vbCrLf &
                             " TB_CONSUMIDOR_PRINC.UF, " & vbCrLf &
                             " TB_UF.DSC_UF, " & vbCrLf &
                             " TB_CONSUMIDOR_PRINC.NRO_CEP, " & vbCrLf &
                             " TB_CONSUMIDOR_PRINC.NRO_FONE, " & vbCrLf &
                             " TB_CONSUMIDOR_PRINC.CPF, " & vbCrLf &
                             " TB_CONSUMIDOR_PRINC.COD_GRUPO, " & vbCrLf &
                             " TB_GRUPO.DSC_GRUPO, " & vbCrLf &
                             " TB_CONSUMIDOR_PRINC.COD_SETOR, " & vbCrLf &
                             " TB_SETOR.DSC_SETOR, " & vbCrLf &
                             " TB_CONSUMIDOR_PRINC.DTA_GENERICA, " & vbCrLf &
                             " TB_CONSUMIDOR_PRINC.TIPO_DATA, " & vbCrLf &
                             " TB_CONSUMIDOR_SEC.COD_CONSUMIDOR_RELAC, " & vbCrLf &
                             " TB_CONSUMIDOR_SEC.NOME_CONSUMIDOR, " & vbCrLf &
                             " TB_CONSUMIDOR_SEC.COD_TIPO_CONSUMIDOR, " & vbCrLf &
                             " TB_CONSUMIDOR_SEC.VLR_LIMITE, " & vbCrLf &
                             " TB_CONSUMIDOR_SEC.OBSERVACAO, " & vbCrLf &
                             " TB_CONSUMIDOR_SEC.FLAG_BLOQUEIO, " & vbCrLf &
                             " TB_CONSUMIDOR_SEC.FLAG_SEXO, " & vbCrLf &
                             " TB_CONSUMIDOR_SEC.COD_DEPENDENTE " & vbCrLf &
                             " FROM TB_CONSUMIDOR_PRINC " & vbCrLf &
                             " LEFT OUTER JOIN TB_CONSUMIDOR_SEC ON " & vbCrLf &
                             " TB_CONSUMIDOR_PRINC.COD_CLIENTE = TB_CONSUMIDOR_SEC.COD_CLIENTE AND " & vbCrLf &
                             " TB_CONSUMIDOR_PRINC.COD_CONSUMIDOR = TB_CONSUMIDOR_SEC.COD_CONSUMIDOR " & vbCrLf &
                             " LEFT OUTER JOIN TB_UF ON " & vbCrLf &
                             " TB_CONSUMIDOR_PRINC.UF = TB_UF.UF " & vbCrLf &
                             " LEFT OUTER JOIN TB_GRUPO ON " & vbCrLf &
                             " TB_CONSUMIDOR_PRINC.COD_GRUPO = TB_GRUPO.COD_GRUPO " & vbCrLf &
                             " LEFT OUTER JOIN TB_SETOR ON " & vbCrLf &
                             " TB_CONSUMIDOR_PRINC.COD_SETOR = TB_SETOR.COD_SETOR "
            ' "MALA" ignores the base text and replaces the whole statement. The other two cases
            ' extend it.
            Select Case sTipo
                ' Keeps rows whose secondary FLAG_BLOQUEIO is 'A' or 'B'. Because that test is in
                ' WHERE, principals without a secondary row are excluded.
                Case "ATIVO"
                    Pesquisa_Sl001 = Pesquisa_Sl001 & " WHERE " & vbCrLf &
                                                      " (TB_CONSUMIDOR_SEC.FLAG_BLOQUEIO = 'A' or " & vbCrLf &
                                                      " TB_CONSUMIDOR_SEC.FLAG_BLOQUEIO = 'B') AND " & vbCrLf &
                                                      " TB_CONSUMIDOR_PRINC.COD_CLIENTE='" & Literal_Sql(sCodCliente) & "'"

                    ' AndAlso checks for empty text before Substring runs, so "" or Nothing never
                    ' reaches Substring. For example, "3" searches COD_DEPENDENTE = '3', while
                    ' "JO" falls to the name branch.
                    If sPesquisa <> String.Empty AndAlso Auxiliares.Publicas.objAUX.TestNumero(sPesquisa.Substring(0, 1)) Then
                        Pesquisa_Sl001 = Pesquisa_Sl001 & " AND TB_CONSUMIDOR_SEC.COD_DEPENDENTE = '" & Literal_Sql(sPesquisa) & "'" & vbCrLf &
                                                          " ORDER BY TB_CONSUMIDOR_SEC.NOME_CONSUMIDOR"
                    Else
                        ' The trailing % makes this a prefix match, so "JO" finds names starting
                        ' with JO. An empty or Nothing sPesquisa becomes LIKE '%', which returns
                        ' every non-null name of the client.
                        Pesquisa_Sl001 = Pesquisa_Sl001 & " AND TB_CONSUMIDOR_SEC.NOME_CONSUMIDOR like '" & Literal_Sql(sPesquisa) & "%'" & vbCrLf &
                                                          " ORDER BY TB_CONSUMIDOR_SEC.NOME_CONSUMIDOR"
                    End If

                ' Same search rules as "ATIVO", restricted to rows flagged 'E'.
                Case "INATIVO"
                    Pesquisa_Sl001 = Pesquisa_Sl001 & " WHERE " & vbCrLf &
                                                      " TB_CONSUMIDOR_SEC.FLAG_BLOQUEIO = 'E' AND " & vbCrLf &
                                                      " TB_CONSUMIDOR_PRINC.COD_CLIENTE='" & Literal_Sql(sCodCliente) & "' "
                    If sPesquisa <> String.Empty AndAlso Auxiliares.Publicas.objAUX.TestNumero(sPesquisa.Substring(0, 1)) Then
                        Pesquisa_Sl001 = Pesquisa_Sl001 & " AND TB_CONSUMIDOR_SEC.COD_DEPENDENTE = '" & Literal_Sql(sPesquisa) & "'" & vbCrLf &
                                                          " ORDER BY TB_CONSUMIDOR_SEC.NOME_CONSUMIDOR"
                    Else
                        Pesquisa_Sl001 = Pesquisa_Sl001 & " AND TB_CONSUMIDOR_SEC.NOME_CONSUMIDOR like '" & Literal_Sql(sPesquisa) & "%'" & vbCrLf &
                                                          " ORDER BY TB_CONSUMIDOR_SEC.NOME_CONSUMIDOR"
                    End If
                ' Drops FLAG_MILHAGEM from the column list and has no ORDER BY. The LIKE pattern
                ' starts with %, so it matches names ending in sPesquisa; an empty value matches
                ' every non-null name. Only rows where COD_CONSUMIDOR equals COD_CONSUMIDOR_RELAC
                ' are kept.
                Case "MALA"
                    Pesquisa_Sl001 = "SELECT " & vbCrLf &
                                   " TB_CONSUMIDOR_PRINC.COD_CLIENTE, " & vbCrLf &
                                   " TB_CONSUMIDOR_PRINC.COD_CONSUMIDOR, " & vbCrLf &
                                   " TB_CONSUMIDOR_PRINC.DTA_CADASTRO, " & vbCrLf &
                                   " TB_CONSUMIDOR_PRINC.NOME_LOGRADOURO, " & vbCrLf &
                                   " TB_CONSUMIDOR_PRINC.NRO_IMOVEL, " & vbCrLf &
                                   " TB_CONSUMIDOR_PRINC.COMPL_LOGR, " & vbCrLf &
                                   " TB_CONSUMIDOR_PRINC.DTA_ADMISSAO, " & vbCrLf &
                                   " TB_CONSUMIDOR_PRINC.BAIRRO, " & vbCrLf &
                                   " TB_CONSUMIDOR_PRINC.MUNICIPIO, " & vbCrLf &
                                   " TB_CONSUMIDOR_PRINC.UF, " & vbCrLf &
                                   " TB_UF.DSC_UF, " & vbCrLf &
                                   " TB_CONSUMIDOR_PRINC.NRO_CEP, " & vbCrLf &
                                   " TB_CONSUMIDOR_PRINC.NRO_FONE, " & vbCrLf &
                                   " TB_CONSUMIDOR_PRINC.CPF, " & vbCrLf &
                                   " TB_CONSUMIDOR_PRINC.COD_GRUPO, " & vbCrLf &
                                   " TB_GRUPO.DSC_GRUPO, " & vbCrLf &
                                   " TB_CONSUMIDOR_PRINC.COD_SETOR, " & vbCrLf &
                                   " TB_SETOR.DSC_SETOR, " & vbCrLf &
                                   " TB_CONSUMIDOR_PRINC.DTA_GENERICA, " & vbCrLf &
                                   " TB_CONSUMIDOR_PRINC.TIPO_DATA, " & vbCrLf &
                                   " TB_CONSUMIDOR_SEC.COD_CONSUMIDOR_RELAC, " & vbCrLf &
                                   " TB_CONSUMIDOR_SEC.NOME_CONSUMIDOR, " & vbCrLf &
                                   " TB_CONSUMIDOR_SEC.COD_TIPO_CONSUMIDOR, " & vbCrLf &
                                   " TB_CONSUMIDOR_SEC.VLR_LIMITE, " & vbCrLf &
                                   " TB_CONSUMIDOR_SEC.OBSERVACAO, " & vbCrLf &
                                   " TB_CONSUMIDOR_SEC.FLAG_BLOQUEIO, " & vbCrLf &
                                   " TB_CONSUMIDOR_SEC.FLAG_SEXO, " & vbCrLf &
                                   " TB_CONSUMIDOR_SEC.COD_DEPENDENTE " & vbCrLf &
                                   " FROM TB_CONSUMIDOR_PRINC " & vbCrLf &
                                   " LEFT OUTER JOIN TB_CONSUMIDOR_SEC ON " & vbCrLf &
                                   " TB_CONSUMIDOR_PRINC.COD_CLIENTE = TB_CONSUMIDOR_SEC.COD_CLIENTE AND " & vbCrLf &
                                   " TB_CONSUMIDOR_PRINC.COD_CONSUMIDOR = TB_CONSUMIDOR_SEC.COD_CONSUMIDOR " & vbCrLf &
                                   " LEFT OUTER JOIN TB_UF ON " & vbCrLf &
                                   " TB_CONSUMIDOR_PRINC.UF = TB_UF.UF " & vbCrLf &
                                   " LEFT OUTER JOIN TB_GRUPO ON " & vbCrLf &
                                   " TB_CONSUMIDOR_PRINC.COD_GRUPO = TB_GRUPO.COD_GRUPO " & vbCrLf &
                                   " LEFT OUTER JOIN TB_SETOR ON " & vbCrLf &
                                   " TB_CONSUMIDOR_PRINC.COD_SETOR = TB_SETOR.COD_SETOR " & vbCrLf &
                                   " WHERE " & vbCrLf &
                                   " TB_CONSUMIDOR_SEC.NOME_CONSUMIDOR LIKE '%" & Literal_Sql(sPesquisa) & "' AND " & vbCrLf &
                                   " TB_CONSUMIDOR_PRINC.COD_CLIENTE = '" & Literal_Sql(sCodCliente) & "' AND " & vbCrLf &
                                   " TB_CONSUMIDOR_SEC.COD_CONSUMIDOR=TB_CONSUMIDOR_SEC.COD_CONSUMIDOR_RELAC"

            End Select
        Catch ex As Exception
            ' Any failure returns empty instead of the partially built query.
            Pesquisa_Sl001 = String.Empty
        End Try
    End Function
    '*** Produto movimentado pela empresa
    Public Shared Function Produto_Movimentado(sTipo As String, sPesquisa As String) As String
        ' Starts empty so an unknown sTipo, after ToUpper, returns an empty string.
        Try
            Produto_Movimentado = String.Empty
            Select Case sTipo.ToUpper
                ' Lists every distinct product code and description from the movement items, and
                ' does not use sPesquisa.
                Case "A"
                    Produto_Movimentado = " SELECT " & vbCrLf &
                                          " DISTINCT COD_PRODUTO,  " & vbCrLf &
                                          " DSC_PRODUTO " & vbCrLf &
                                          " FROM TB_ITENS_MOVIMENTACAO " & vbCrLf &
                                          " ORDER BY DSC_PRODUTO"
                ' Exact product code lookup. The description falls back to TB_PRODUTO_BASICO
                ' through ISNULL, and rows whose item description is blank are filtered out by the
                ' <> ' ' test.
                Case "B"
                    Produto_Movimentado = " SELECT " & vbCrLf &
                                          " DISTINCT I.COD_PRODUTO, " & vbCrLf &
                                          " ISNULL(I.DSC_PRODUTO,PB.DSC_PRODUTO) AS DSC_PRODUTO  " & vbCrLf &
                                          " FROM TB_ITENS_MOVIMENTACAO I " & vbCrLf &
                                          " LEFT OUTER JOIN TB_PRODUTO_BASICO PB ON" & vbCrLf &
                                          " PB.COD_PRODUTO = I.COD_PRODUTO" & vbCrLf &
                                          " WHERE " & vbCrLf &
                                          " I.COD_PRODUTO = '" & Literal_Sql(sPesquisa) & "' AND " & vbCrLf &
                                          " I.DSC_PRODUTO <> ' ' " & vbCrLf &
                                          " ORDER BY ISNULL(I.DSC_PRODUTO,PB.DSC_PRODUTO)"
                ' Prefix search on the item description, so "CAF" matches descriptions starting
                ' with CAF, and an empty search matches every non-null description.
                Case "C"
                    Produto_Movimentado = " SELECT " & vbCrLf &
                                          " DISTINCT COD_PRODUTO, " & vbCrLf &
                                          " DSC_PRODUTO " & vbCrLf &
                                          " FROM TB_ITENS_MOVIMENTACAO " & vbCrLf &
                                          " WHERE " & vbCrLf &
                                          " DSC_PRODUTO LIKE '" & Literal_Sql(sPesquisa) & "%' " & vbCrLf &
                                          " ORDER BY DSC_PRODUTO"
            End Select
        Catch ex As Exception
            Produto_Movimentado = String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Escapes text for embedding inside a single-quoted SQL literal. Every call site here wraps
    ''' the result in quotes itself.
    ''' </summary>
    Private Shared Function Literal_Sql(sValor As String) As String
        ' Nothing becomes an empty literal, so callers can pass unset strings without a null
        ' check.
        If sValor Is Nothing Then Return String.Empty
        ' Doubles each apostrophe so it stays inside the literal; for example, A'B becomes A''B.
        Return sValor.Replace("'", "''")
    End Function
End Class
