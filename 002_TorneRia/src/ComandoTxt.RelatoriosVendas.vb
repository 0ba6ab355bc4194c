' Builds SQL text for the sales and client reports. Each Shared function returns a string and
' touches no database itself. Each starts from a fixed SELECT with its joins, appends optional
' filters taken from its arguments or from the shared fields on Formrelcli, and adds any ORDER BY
' last, so filters must be appended before the ordering text. Text values are spliced in as quoted
' literals with each single quote doubled. Encomendas and RelCat006 leave @-named parameters that
' the caller has to bind before running the command. Every function catches any exception and
' returns an empty string; Relatorio_Curva also returns an empty string for an unknown report
' type.
Partial Public Class ComandoTxt


#Region "Relatório de Compras - Lojas"

    ''' <summary>
    ''' Builds the query listing clients' invoiced purchases with store, sale value and amount paid.
    ''' Both dates are optional strings, and an empty one drops that bound. The group, sector, type
    ''' and sex filters come from the shared Formrelcli fields rather than from arguments, so those
    ''' must be set before this call.
    ''' </summary>
    Public Shared Function Compras_Lojas(ByVal sDtInicio As String, ByVal sDtFinal As String) As String
        Try
            ' The joins run from client to sales-data rows flagged 'I', then to the sale with the
            ' same number, timestamp, store and status, then to payments matched on client,
            ' timestamp, consumer and store, then to payment means and client type. Because the
            ' WHERE tests TB_VENDAS and TB_MEIOS_PAGTO columns, rows without an active sale or an
            ' invoiceable payment means are dropped despite the outer joins. A sale with several
            ' payment rows yields one row per payment.
            Dim sSQL As String = " SELECT " & vbCrLf _
                  & " TB_CLIENTE.COD_CLIENTE,  " & vbCrLf _
                  & " TB_CLIENTE.NOME_FANTASIA,  " & vbCrLf _
                  & " ISNULL(TB_CLIENTE.JUROS_DIA,0) AS JUROS_DIA, " & vbCrLf _
                  & " ISNULL(TB_CLIENTE.DIAS_CARENCIA, 0) AS DIAS_CARENCIA, " & vbCrLf _
                  & " TB_CLIENTE.DTA_VENCIMENTO, " & vbCrLf _
                  & " TB_CLIENTE.STATUS_CLIENTE, " & vbCrLf _
                  & " TB_CLIENTE.ENCARGOS, " & vbCrLf _
                  & " TB_CLIENTE.NRO_FONE, " & vbCrLf _
                  & " TB_CLIENTE.NRO_DDD, " & vbCrLf _
                  & " TB_CLIENTE.COD_TIPO_CLIENTE, " & vbCrLf _
                  & " TB_VENDAs.NRO_VENDA, " & vbCrLf _
                  & " TB_VENDAs.DTA_HRA_VENDA, " & vbCrLf _
                  & " TB_VENDAS.VLR_VENDA, " & vbCrLf _
                  & " TB_VENDAS.COD_LOJA, " & vbCrLf _
                  & " ISNULL(TB_PAGAMENTOS.VLR_PAGAMENTO,0) AS VLR_PAGO, " & vbCrLf _
                  & " TB_TIPO_CLIENTE.DSC_TIPO_CLIENTE " & vbCrLf _
                  & " FROM TB_CLIENTE " & vbCrLf _
                  & " LEFT OUTER JOIN TB_DADOS_VENDAS ON " & vbCrLf _
                  & " TB_DADOS_VENDAS.COD_CLIENTE = TB_CLIENTE.COD_CLIENTE AND" & vbCrLf _
                  & " TB_DADOS_VENDAS.FLG_DADOS_VENDAS = 'I' " & vbCrLf _
                  & " LEFT OUTER JOIN TB_VENDAS ON " & vbCrLf _
                  & " TB_VENDAS.NRO_VENDA = TB_DADOS_VENDAS.NRO_VENDA AND " & vbCrLf _
                  & " TB_VENDAS.DTA_HRA_VENDA = TB_DADOS_VENDAS.DTA_HRA_VENDA AND " & vbCrLf _
                  & " TB_VENDAS.COD_LOJA = TB_DADOS_VENDAS.COD_LOJA AND " & vbCrLf _
                  & " TB_VENDAS.STS_VENDA = TB_DADOS_VENDAS.STS_VENDA " & vbCrLf _
                  & " LEFT OUTER JOIN TB_PAGAMENTOS ON " & vbCrLf _
                  & " TB_PAGAMENTOS.COD_CLIENTE = TB_DADOS_VENDAS.COD_CLIENTE AND " & vbCrLf _
                  & " TB_PAGAMENTOS.DTA_HRA_MOVIMENTACAO = TB_VENDAS.DTA_HRA_VENDA AND " & vbCrLf _
                  & " TB_PAGAMENTOS.COD_CONSUMIDOR = TB_DADOS_VENDAS.COD_CONSUMIDOR AND " & vbCrLf _
                  & " TB_PAGAMENTOS.COD_LOJA = TB_VENDAS.Cod_LOJA " & vbCrLf _
                  & " LEFT OUTER JOIN TB_MEIOS_PAGTO ON  " & vbCrLf _
                  & " TB_MEIOS_PAGTO.COD_MEIO_PAGTO = TB_PAGAMENTOS.COD_MEIO_PAGAMENTO " & vbCrLf _
                  & " LEFT OUTER JOIN TB_TIPO_CLIENTE ON " & vbCrLf _
                  & " TB_TIPO_CLIENTE.COD_TIPO_CLIENTE = TB_CLIENTE.COD_TIPO_CLIENTE " & vbCrLf _
                  & " WHERE " & vbCrLf _
                  & " TB_VENDAS.STS_VENDA = 'A' AND " & vbCrLf _
                  & " TB_MEIOS_PAGTO.FLAG_FATURAVEL = 'S' "

            ' Every Formrelcli filter here follows one rule. An empty value adds nothing; Nothing
            ' counts as empty, since VB string comparison treats them alike. The text NULL, in any
            ' letter case, matches a missing or blank code. Anything else is matched exactly, so a
            ' group O'X is written as COD_GRUPO = 'O''X'.
            If Formrelcli.sGrupo <> String.Empty Then
                If Formrelcli.sGrupo.ToUpper = "NULL" Then
                    sSQL &= " AND (TB_CLIENTE.COD_GRUPO IS NULL OR TB_CLIENTE.COD_GRUPO = '' )" & vbCrLf
                Else
                    sSQL &= " AND TB_CLIENTE.COD_GRUPO = '" & Formrelcli.sGrupo.Replace("'", "''") & "'" & vbCrLf
                End If
            End If

            If Formrelcli.sSetor <> String.Empty Then
                If Formrelcli.sSetor.ToUpper = "NULL" Then
                    sSQL &= " AND (TB_CLIENTE.COD_SETOR IS NULL OR TB_CLIENTE.COD_SETOR = '')" & vbCrLf
                Else
                    sSQL &= " AND TB_CLIENTE.COD_SETOR = '" & Formrelcli.sSetor.Replace("'", "''") & "'" & vbCrLf
                End If
            End If

            If Formrelcli.sTipo <> String.Empty Then
                If Formrelcli.sTipo.ToUpper = "NULL" Then
                    sSQL &= " AND (TB_CLIENTE.COD_TIPO_CLIENTE IS NULL OR TB_CLIENTE.COD_TIPO_CLIENTE = '')" & vbCrLf
                Else
                    sSQL &= " AND TB_CLIENTE.COD_TIPO_CLIENTE = '" & Formrelcli.sTipo.Replace("'", "''") & "'" & vbCrLf
                End If
            End If

            ' Sex accepts only NULL, MASCULINO or FEMININO, in any letter case, mapped to a blank
            ' flag, 'M' or 'F'. Any other non-empty value adds no condition at all.
            If Formrelcli.sSexo <> String.Empty Then
                If Formrelcli.sSexo.ToUpper = "NULL" Then
                    sSQL &= " AND (TB_CLIENTE.FLAG_SEXO IS NULL OR TB_CLIENTE.FLAG_SEXO = '')" & vbCrLf
                ElseIf Formrelcli.sSexo.ToUpper = "MASCULINO" Then
                    sSQL &= " AND TB_CLIENTE.FLAG_SEXO = 'M'" & vbCrLf
                ElseIf Formrelcli.sSexo.ToUpper = "FEMININO" Then
                    sSQL &= " AND TB_CLIENTE.FLAG_SEXO = 'F'" & vbCrLf
                End If
            End If

            ' Dates are inserted exactly as given, with no time appended, unlike RelCat006, so the
            ' caller's string alone sets the precision of each inclusive bound.
            If sDtInicio <> String.Empty Then
                sSQL &= " AND TB_VENDAs.DTA_HRA_VENDA >= '" & sDtInicio.Replace("'", "''") & "' "
            End If
            If sDtFinal <> String.Empty Then
                sSQL &= " AND TB_VENDAs.DTA_HRA_VENDA <= '" & sDtFinal.Replace("'", "''") & "' "
            End If

            ' ORDER BY is appended last so that every optional filter above lands inside the WHERE
            ' clause. Rows come out sorted by client trade name, then by store.
            sSQL &= " ORDER BY " & vbCrLf _
                  & " TB_CLIENTE.NOME_FANTASIA, " & vbCrLf _
                  & " TB_VENDAS.COD_LOJA"
            Return sSQL
        Catch ex As Exception
            ' Any exception yields an empty string instead of propagating, so callers must test
            ' for empty before executing the text.
            Return String.Empty
        End Try
    End Function

#End Region

#Region "Dados do Cliente"

    ''' <summary>
    ''' Returns the client column list as a fixed string that takes no arguments. Nullable numeric
    ''' columns are wrapped in ISNULL, so a missing value reads as 0 instead of DBNull.
    ''' FLAG_VALOR_CORRIGIDO comes back under the alias VALOR_CORRIGIDO, so readers of the result
    ''' must use that name.
    ''' </summary>
    Public Shared Function Dados_Cliente() As String
        Try
            Dim sSQL As String = " SELECT " & vbCrLf _
                  & " TB_CLIENTE.COD_CLIENTE, " & vbCrLf _
                  & " TB_CLIENTE.RAZAO_SOCIAL, " & vbCrLf _
                  & " TB_CLIENTE.CNPJ_CPF, " & vbCrLf _
                  & " TB_CLIENTE.NOME_FANTASIA, " & vbCrLf _
                  & " TB_CLIENTE.NRO_CEP, " & vbCrLf _
                  & " TB_CLIENTE.NOME_LOGRADOURO, " & vbCrLf _
                  & " TB_CLIENTE.NRO_IMOVEL, " & vbCrLf _
                  & " TB_CLIENTE.COMPLEMENTO, " & vbCrLf _
                  & " TB_CLIENTE.BAIRRO, " & vbCrLf _
                  & " TB_CLIENTE.MUNICIPIO, " & vbCrLf _
                  & " TB_CLIENTE.UF, " & vbCrLf _
                  & " TB_CLIENTE.PAIS, " & vbCrLf _
                  & " TB_CLIENTE.DTA_INCLUSAO, " & vbCrLf _
                  & " TB_CLIENTE.INSC_ESTADUAL, " & vbCrLf _
                  & " TB_CLIENTE.COD_TIPO_DOCUMENTO, " & vbCrLf _
                  & " TB_CLIENTE.NRO_DOCUMENTO, " & vbCrLf _
                  & " TB_CLIENTE.COD_GRUPO, " & vbCrLf _
                  & " TB_CLIENTE.COD_SETOR, " & vbCrLf _
                  & " TB_CLIENTE.COD_TIPO_CLIENTE, " & vbCrLf _
                  & " TB_CLIENTE.STATUS_CLIENTE, " & vbCrLf _
                  & " TB_CLIENTE.DTA_VENCIMENTO, " & vbCrLf _
                  & " ISNULL(TB_CLIENTE.DIAS_CARENCIA,0) AS DIAS_CARENCIA, " & vbCrLf _
                  & " ISNULL(TB_CLIENTE.PERCT_FATURA,0) AS PERCT_FATURA, " & vbCrLf _
                  & " TB_CLIENTE.DESCONTO, " & vbCrLf _
                  & " TB_CLIENTE.COD_TIPO_DESCONTO, " & vbCrLf _
                  & " TB_CLIENTE.COD_LIMITADOR_DESCONTO, " & vbCrLf _
                  & " TB_CLIENTE.COD_PROMOCAO, " & vbCrLf _
                  & " TB_CLIENTE.COD_SOBREPOSICAO_DESCONTO, " & vbCrLf _
                  & " ISNULL(TB_CLIENTE.JUROS_DIA,0) AS JUROS_DIA , " & vbCrLf _
                  & " TB_CLIENTE.ENCARGOS, " & vbCrLf _
                  & " TB_CLIENTE.FLAG_LIMITE_CREDITO, " & vbCrLf _
                  & " ISNULL(TB_CLIENTE.VLR_LIMITE_CREDITO,0) AS VLR_LIMITE_CREDITO, " & vbCrLf _
                  & " ISNULL(TB_CLIENTE.FLAG_VALOR_CORRIGIDO,0) AS VALOR_CORRIGIDO, " & vbCrLf _
                  & " TB_CLIENTE.FLAG_DEBITO_CUPOM, " & vbCrLf _
                  & " ISNULL(TB_CLIENTE.DIAS_BACKUP, 0) AS DIAS_BACKUP, " & vbCrLf _
                  & " TB_CLIENTE.COD_RESPONSAVEL, " & vbCrLf _
                  & " TB_CLIENTE.COMISSAO_VENDA, " & vbCrLf _
                  & " TB_CLIENTE.COMISSAO_ENTREGA, " & vbCrLf _
                  & " TB_CLIENTE.FLAG_TICKET_SIMPLIFICADO, " & vbCrLf _
                  & " TB_CLIENTE.SENHA, " & vbCrLf _
                  & " TB_CLIENTE.NRO_FONE, " & vbCrLf _
                  & " TB_CLIENTE.NRO_FAX, " & vbCrLf _
                  & " TB_CLIENTE.NRO_CELULAR, " & vbCrLf _
                  & " TB_CLIENTE.NRO_DDD, " & vbCrLf _
                  & " TB_CLIENTE.DTA_NASCIMENTO, " & vbCrLf _
                  & " TB_CLIENTE.COD_FABRICANTE " & vbCrLf
            ' The text is returned as built, ending with a line break after the last column.
            Return sSQL
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

#End Region

#Region "Encomendas"

    Public Shared Function Encomendas(ByVal bCliente As Boolean) As String
        Try
            ' Stock comes from TB_PRODUTO_ESTOQUE matched on both product and the order's store,
            ' so the quantity shown is that store's stock. A product with no stock row there shows
            ' 0 through ISNULL, as do missing order quantities and value. The outer joins keep
            ' orders whose product or client row is absent, with a null description or name.
            Dim sSQL As String = " SELECT  " & vbCrLf _
                  & " TB_ENCOMENDAS.COD_PRODUTO, " & vbCrLf _
                  & " TB_ENCOMENDAS.COD_CLIENTE, " & vbCrLf _
                  & " TB_ENCOMENDAS.DTA_ENCOMENDA, " & vbCrLf _
                  & " TB_ENCOMENDAS.NRO_PEDIDO, " & vbCrLf _
                  & " TB_ENCOMENDAS.DSC_OBSERVACAO, " & vbCrLf _
                  & " TB_ENCOMENDAS.COD_USUARIO, " & vbCrLf _
                  & " TB_ENCOMENDAS.NRO_VENDA, " & vbCrLf _
                  & " TB_ENCOMENDAS.DTA_PREVISTO, " & vbCrLf _
                  & " TB_ENCOMENDAS.DTA_EMISSAO, " & vbCrLf _
                  & " TB_ENCOMENDAS.DTA_ENTREGA, " & vbCrLf _
                  & " TB_ENCOMENDAS.DTA_ULT_ALTERACAO, " & vbCrLf _
                  & " TB_ENCOMENDAS.COD_LOJA, " & vbCrLf _
                  & " ISNULL(TB_ENCOMENDAS.QTD_ENCOMENDA,0) AS QTD_ENCOMENDA, " & vbCrLf _
                  & " TB_ENCOMENDAS.STS_ENCOMENDA, " & vbCrLf _
                  & " ISNULL(TB_ENCOMENDAS.QTD_ATENDIDO,0) AS QTD_ATENDIDO, " & vbCrLf _
                  & " ISNULL(TB_ENCOMENDAS.QTD_ENTREGA,0) AS QTD_ENTREGA, " & vbCrLf _
                  & " ISNULL(TB_ENCOMENDAS.VLR_VENDA,0) AS VLR_VENDA, " & vbCrLf _
                  & " TB_ENCOMENDAS.COD_CONSUMIDOR, " & vbCrLf _
                  & " TB_PRODUTO_BASICO.DSC_PRODUTO, " & vbCrLf _
                  & " ISNULL(TB_PRODUTO_ESTOQUE.QTA_ESTOQUE,0) AS QTA_ESTOQUE, " & vbCrLf _
                  & " TB_CLIENTE.NOME_FANTASIA " & vbCrLf _
                  & " FROM TB_ENCOMENDAS " & vbCrLf _
                  & " LEFT OUTER JOIN TB_PRODUTO_BASICO ON " & vbCrLf _
                  & " TB_PRODUTO_BASICO.COD_PRODUTO = TB_ENCOMENDAS.COD_PRODUTO " & vbCrLf _
                  & " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE ON " & vbCrLf _
                  & " TB_PRODUTO_ESTOQUE.COD_PRODUTO = TB_ENCOMENDAS.COD_PRODUTO AND " & vbCrLf _
                  & " TB_PRODUTO_ESTOQUE.COD_LOJA = TB_ENCOMENDAS.COD_LOJA " & vbCrLf _
                  & " LEFT OUTER JOIN TB_CLIENTE ON " & vbCrLf _
                  & " TB_CLIENTE.COD_CLIENTE = TB_ENCOMENDAS.COD_CLIENTE " & vbCrLf _
                  & " WHERE  " & vbCrLf _
                  & " TB_ENCOMENDAS.COD_LOJA = @CODLOJA AND " & vbCrLf _
                  & " TB_ENCOMENDAS.STS_ENCOMENDA = @STSENCOMENDA " & vbCrLf

            ' When bCliente is True the client condition is appended after the status test. When
            ' it is False, every client's orders for that store and status are listed.
            If bCliente Then
                sSQL &= " AND TB_ENCOMENDAS.COD_CLIENTE = @CODCLIENTE "
            End If

            Return sSQL
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

#End Region

#Region "Lojas com Vendas"

    ''' <summary>
    ''' Returns each store code found in TB_VENDAS once, in ascending order. The parentheses only
    ''' enclose the column; DISTINCT still applies to the whole row. No filters are applied, so
    ''' stores with sales of any status or date appear.
    ''' </summary>
    Public Shared Function Lojas_Vendas() As String
        Try
            Dim sSQL As String = " SELECT " & vbCrLf _
                  & " DISTINCT(COD_LOJA) " & vbCrLf _
                  & " FROM TB_VENDAS " & vbCrLf _
                  & " ORDER BY COD_LOJA"
            Return sSQL
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

#End Region

#Region "Relatório de Curva"

    ''' <summary>
    ''' Builds a single-total query for the curve report. sTipo V sums sale values and Q sums item
    ''' quantities, in either letter case. Any other code returns an empty string. Dates, group,
    ''' sector and client type come in as arguments here rather than from Formrelcli. A Nothing
    ''' sTipo throws on ToUpper, which is caught and also gives an empty string.
    ''' </summary>
    Public Shared Function Relatorio_Curva(ByVal sTipo As String, ByVal sDtInicio As String, ByVal sDtFinal As String,
                                           ByVal sGrupo As String, ByVal sSetor As String, ByVal sTipoCli As String) As String

        Try
            Dim sSQL As String = ""

            Select Case sTipo.ToUpper
                ' The V base text holds no WHERE, so each filter below checks whether one was
                ' already written. The first filter present opens the WHERE clause and later ones
                ' use AND. For example, with only a start date S and a group G, the text gains
                ' WHERE DTA_HRA_VENDA >= 'S' and then AND COD_GRUPO = 'G'.
                Case "V"
                    'Soma de valores
                    sSQL = " SELECT " & vbCrLf _
                           & " SUM(TB_VENDAS.VLR_VENDA) AS TOTAL " & vbCrLf _
                           & " FROM TB_CLIENTE " & vbCrLf _
                           & " LEFT OUTER JOIN TB_DADOS_VENDAS ON " & vbCrLf _
                           & " TB_CLIENTE.COD_CLIENTE = TB_DADOS_VENDAS.COD_CLIENTE AND " & vbCrLf _
                           & " TB_DADOS_VENDAS.FLG_DADOS_VENDAS = 'I' " & vbCrLf _
                           & " LEFT OUTER JOIN TB_VENDAS ON " & vbCrLf _
                           & " TB_DADOS_VENDAS.NRO_VENDA = TB_VENDAS.NRO_VENDA AND " & vbCrLf _
                           & " TB_DADOS_VENDAS.DTA_HRA_VENDA = TB_VENDAS.DTA_HRA_VENDA AND " & vbCrLf _
                           & " TB_DADOS_VENDAS.COD_LOJA = TB_VENDAS.COD_LOJA AND " & vbCrLf _
                           & " TB_DADOS_VENDAS.STS_VENDA = TB_VENDAS.STS_VENDA "

                    If sDtInicio <> String.Empty Then
                        If sSQL.IndexOf("WHERE") < 0 Then
                            sSQL &= " WHERE " & vbCrLf _
                                & " TB_VENDAS.DTA_HRA_VENDA >= '" & sDtInicio.Replace("'", "''") & "' "
                        Else
                            sSQL &= " AND " & vbCrLf _
                               & " TB_VENDAS.DTA_HRA_VENDA >= '" & sDtInicio.Replace("'", "''") & "' "
                        End If
                    End If

                    ' Both date bounds are inclusive. When both are given, the end bound always
                    ' takes the AND branch, because the start bound has already written the WHERE.
                    If sDtFinal <> String.Empty Then
                        If sSQL.IndexOf("WHERE") < 0 Then
                            sSQL &= " WHERE " & vbCrLf _
                                & " TB_VENDAS.DTA_HRA_VENDA <= '" & sDtFinal.Replace("'", "''") & "'"
                        Else
                            sSQL &= " AND " & vbCrLf _
                               & " TB_VENDAS.DTA_HRA_VENDA <= '" & sDtFinal.Replace("'", "''") & "'"
                        End If
                    End If


                    ' For group and sector, NULL in any letter case matches a missing or blank
                    ' code, and other text is matched exactly with quotes doubled. These checks
                    ' search the uppercased text for WHERE, which finds the same keyword because
                    ' the clauses written here are already uppercase.
                    If sGrupo <> String.Empty Then
                        If sGrupo.ToUpper <> "NULL" Then
                            If sSQL.ToUpper.IndexOf("WHERE") >= 0 Then
                                sSQL &= "AND TB_CLIENTE.COD_GRUPO = '" & sGrupo.Replace("'", "''") & "' "
                            Else
                                sSQL &= "WHERE TB_CLIENTE.COD_GRUPO = '" & sGrupo.Replace("'", "''") & "' "
                            End If
                        Else
                            If sSQL.ToUpper.IndexOf("WHERE") >= 0 Then
                                sSQL &= "AND (TB_CLIENTE.COD_GRUPO IS NULL OR TB_CLIENTE.COD_GRUPO = '') "
                            Else
                                sSQL &= "WHERE (TB_CLIENTE.COD_GRUPO IS NULL OR TB_CLIENTE.COD_GRUPO = '') "
                            End If
                        End If
                    End If


                    If sSetor <> String.Empty Then
                        If sSetor.ToUpper <> "NULL" Then
                            If sSQL.ToUpper.IndexOf("WHERE") >= 0 Then
                                sSQL &= "AND TB_CLIENTE.COD_SETOR = '" & sSetor.Replace("'", "''") & "' "
                            Else
                                sSQL &= "WHERE TB_CLIENTE.COD_SETOR = '" & sSetor.Replace("'", "''") & "' "
                            End If
                        Else
                            If sSQL.ToUpper.IndexOf("WHERE") >= 0 Then
                                sSQL &= "AND (TB_CLIENTE.COD_SETOR IS NULL OR TB_CLIENTE.COD_SETOR = '') "
                            Else
                                sSQL &= "WHERE (TB_CLIENTE.COD_SETOR IS NULL OR TB_CLIENTE.COD_SETOR = '') "
                            End If
                        End If
                    End If

                    ' Client type has no NULL case, so the text NULL is compared as a literal code
                    ' value.
                    If sTipoCli <> String.Empty Then
                        If sSQL.IndexOf("WHERE") < 0 Then
                            sSQL &= " WHERE " & vbCrLf _
                                & " TB_CLIENTE.COD_TIPO_CLIENTE = '" & sTipoCli.Replace("'", "''") & "'"
                        Else
                            sSQL &= " AND " & vbCrLf _
                               & " TB_CLIENTE.COD_TIPO_CLIENTE = '" & sTipoCli.Replace("'", "''") & "'"
                        End If
                    End If

                    ' With no GROUP BY, the query yields a single total row, sorted by the summed
                    ' value in descending order.
                    sSQL &= "ORDER BY SUM(TB_VENDAS.VLR_VENDA) DESC "

                ' Q extends the same client-to-sale chain to sale item rows flagged 'V', matched
                ' on number, timestamp and store, and sums QTD_PEDIDO. Its filters repeat the V
                ' rules line for line, so a change to one branch's filters has to be copied to the
                ' other.
                Case "Q"
                    'Soma de quantidades
                    sSQL = " SELECT " & vbCrLf _
                           & " SUM(TB_ITENS_MOVIMENTACAO.QTD_PEDIDO) AS QTD " & vbCrLf _
                           & " FROM TB_CLIENTE " & vbCrLf _
                           & " LEFT OUTER JOIN TB_DADOS_VENDAS ON " & vbCrLf _
                           & " TB_CLIENTE.COD_CLIENTE = TB_DADOS_VENDAS.COD_CLIENTE AND " & vbCrLf _
                           & " TB_DADOS_VENDAS.FLG_DADOS_VENDAS = 'I' " & vbCrLf _
                           & " LEFT OUTER JOIN TB_VENDAS ON " & vbCrLf _
                           & " TB_DADOS_VENDAS.NRO_VENDA = TB_VENDAS.NRO_VENDA AND " & vbCrLf _
                           & " TB_DADOS_VENDAS.DTA_HRA_VENDA = TB_VENDAS.DTA_HRA_VENDA AND " & vbCrLf _
                           & " TB_DADOS_VENDAS.COD_LOJA = TB_VENDAS.COD_LOJA AND " & vbCrLf _
                           & " TB_DADOS_VENDAS.STS_VENDA = TB_VENDAS.STS_VENDA " & vbCrLf _
                           & " LEFT OUTER JOIN TB_ITENS_MOVIMENTACAO ON " & vbCrLf _
                           & " TB_ITENS_MOVIMENTACAO.NRO_MOVIMENTACAO = TB_VENDAS.NRO_VENDA AND " & vbCrLf _
                           & " TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO = TB_VENDAS.DTA_HRA_VENDA AND " & vbCrLf _
                           & " TB_ITENS_MOVIMENTACAO.FLG_MOVIMENTACAO = 'V' AND " & vbCrLf _
                           & " TB_ITENS_MOVIMENTACAO.COD_LOJA = TB_VENDAS.COD_LOJA "

                    If sDtInicio <> String.Empty Then
                        If sSQL.IndexOf("WHERE") < 0 Then
                            sSQL &= " WHERE " & vbCrLf _
                                & " TB_VENDAS.DTA_HRA_VENDA >= '" & sDtInicio.Replace("'", "''") & "' "
                        Else
                            sSQL &= " AND " & vbCrLf _
                               & " TB_VENDAS.DTA_HRA_VENDA >= '" & sDtInicio.Replace("'", "''") & "' "
                        End If
                    End If

                    If sDtFinal <> String.Empty Then
                        If sSQL.IndexOf("WHERE") < 0 Then
                            sSQL &= " WHERE " & vbCrLf _
                                & " TB_VENDAS.DTA_HRA_VENDA <= '" & sDtFinal.Replace("'", "''") & "'"
                        Else
                            sSQL &= " AND " & vbCrLf _
                               & " TB_VENDAS.DTA_HRA_VENDA <= '" & sDtFinal.Replace("'", "''") & "'"
                        End If
                    End If


                    If sGrupo <> String.Empty Then
                        If sGrupo.ToUpper <> "NULL" Then
                            If sSQL.ToUpper.IndexOf("WHERE") >= 0 Then
                                sSQL &= "AND TB_CLIENTE.COD_GRUPO = '" & sGrupo.Replace("'", "''") & "' "
                            Else
                                sSQL &= "WHERE TB_CLIENTE.COD_GRUPO = '" & sGrupo.Replace("'", "''") & "' "
                            End If
                        Else
                            If sSQL.ToUpper.IndexOf("WHERE") >= 0 Then
                                sSQL &= "AND (TB_CLIENTE.COD_GRUPO IS NULL OR TB_CLIENTE.COD_GRUPO = '') "
                            Else
                                sSQL &= "WHERE (TB_CLIENTE.COD_GRUPO IS NULL OR TB_CLIENTE.COD_GRUPO = '') "
                            End If
                        End If
                    End If


                    If sSetor <> String.Empty Then
                        If sSetor.ToUpper <> "NULL" Then
                            If sSQL.ToUpper.IndexOf("WHERE") >= 0 Then
                                sSQL &= "AND TB_CLIENTE.COD_SETOR = '" & sSetor.Replace("'", "''") & "' "
                            Else
                                sSQL &= "WHERE TB_CLIENTE.COD_SETOR = '" & sSetor.Replace("'", "''") & "' "
                            End If
                        Else
                            If sSQL.ToUpper.IndexOf("WHERE") >= 0 Then
                                sSQL &= "AND (TB_CLIENTE.COD_SETOR IS NULL OR TB_CLIENTE.COD_SETOR = '') "
                            Else
                                sSQL &= "WHERE (TB_CLIENTE.COD_SETOR IS NULL OR TB_CLIENTE.COD_SETOR = '') "
                            End If
                        End If
                    End If

                    If sTipoCli <> String.Empty Then
                        If sSQL.IndexOf("WHERE") < 0 Then
                            sSQL &= " WHERE " & vbCrLf _
                                & " TB_CLIENTE.COD_TIPO_CLIENTE = '" & sTipoCli.Replace("'", "''") & "'"
                        Else
                            sSQL &= " AND " & vbCrLf _
                               & " TB_CLIENTE.COD_TIPO_CLIENTE = '" & sTipoCli.Replace("'", "''") & "'"
                        End If
                    End If

                    ' Sorted by the summed quantity in descending order; as in V, a single total
                    ' row results.
                    sSQL &= " ORDER BY SUM(TB_ITENS_MOVIMENTACAO.QTD_PEDIDO) DESC"
                ' Unknown report codes, including an empty sTipo, return empty, which is the same
                ' value a caught exception produces.
                Case Else
                    sSQL = String.Empty
            End Select

            Return sSQL
        Catch ex As Exception
            Return String.Empty
        End Try

    End Function

#End Region

#Region "Relatório Vendas - Fornecedor - Produto - Funcionário"

    ''' <summary>
    ''' Sums the quantities of sale items flagged 'V' across all stores, optionally for one product
    ''' and a date range. ISNULL turns the sum into 0 when no row matches. The base text already
    ''' contains WHERE, so each optional filter below takes its AND branch.
    ''' </summary>
    Public Shared Function Relatorio_Produto_Funcionario(ByVal sDtInicio As String, ByVal sDtFinal As String,
                                                         ByVal sCodProd As String) As String
        Try
            Dim sSQL As String = ""
            sSQL = " SELECT " & vbCrLf _
                  & " ISNULL(SUM(QTD_PEDIDO),0) AS TOTAL " & vbCrLf _
                  & " FROM TB_ITENS_MOVIMENTACAO " & vbCrLf _
                  & " LEFT OUTER JOIN TB_VENDAS ON " & vbCrLf _
                  & " TB_ITENS_MOVIMENTACAO.NRO_MOVIMENTACAO = TB_VENDAS.NRO_VENDA AND " & vbCrLf _
                  & " TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO = TB_VENDAS.DTA_HRA_VENDA AND " & vbCrLf _
                  & " TB_ITENS_MOVIMENTACAO.COD_LOJA = TB_VENDAS.COD_LOJA " & vbCrLf _
                  & " LEFT OUTER JOIN TB_DADOS_VENDAS ON " & vbCrLf _
                  & " TB_DADOS_VENDAS.NRO_VENDA = TB_VENDAS.NRO_VENDA AND " & vbCrLf _
                  & " TB_DADOS_VENDAS.DTA_HRA_VENDA = TB_VENDAS.DTA_HRA_VENDA AND " & vbCrLf _
                  & " TB_DADOS_VENDAS.COD_LOJA = TB_VENDAS.COD_LOJA AND " & vbCrLf _
                  & " TB_DADOS_VENDAS.STS_VENDA = TB_VENDAS.STS_VENDA AND " & vbCrLf _
                  & " TB_DADOS_VENDAS.FLG_DADOS_VENDAS = 'I' " & vbCrLf _
                  & " WHERE " & vbCrLf _
                  & " TB_ITENS_MOVIMENTACAO.FLG_MOVIMENTACAO = 'V' "

            ' The product code is compared with quotes doubled, so a code A'B is written as
            ' COD_PRODUTO = 'A''B'.
            If sCodProd <> String.Empty Then
                If sSQL.IndexOf("WHERE") < 0 Then
                    sSQL &= " WHERE " & vbCrLf _
                        & " COD_PRODUTO = '" & sCodProd.Replace("'", "''") & "' "
                Else
                    sSQL &= " AND " & vbCrLf _
                       & " COD_PRODUTO = '" & sCodProd.Replace("'", "''") & "' "
                End If
            End If

            ' The date bounds test the sale timestamp. Items with no matching sale row have a null
            ' date, so once either bound is given those items fail the test and drop out.
            If sDtInicio <> String.Empty Then
                If sSQL.IndexOf("WHERE") < 0 Then
                    sSQL &= " WHERE " & vbCrLf _
                        & " TB_VENDAS.DTA_HRA_VENDA >= '" & sDtInicio.Replace("'", "''") & "' "
                Else
                    sSQL &= " AND " & vbCrLf _
                       & " TB_VENDAS.DTA_HRA_VENDA >= '" & sDtInicio.Replace("'", "''") & "' "
                End If
            End If

            If sDtFinal <> String.Empty Then
                If sSQL.IndexOf("WHERE") < 0 Then
                    sSQL &= " WHERE " & vbCrLf _
                        & " TB_VENDAS.DTA_HRA_VENDA <= '" & sDtFinal.Replace("'", "''") & "' "
                Else
                    sSQL &= " AND " & vbCrLf _
                       & " TB_VENDAS.DTA_HRA_VENDA <= '" & sDtFinal.Replace("'", "''") & "' "
                End If
            End If

            Return sSQL
        Catch ex As Exception
            Return String.Empty
        End Try

    End Function

#End Region

#Region "Relatório de Cliente (CAT006)"

    'Lista de contas futuras de um cliente, totais...
    Public Shared Function RelCat006(ByVal sDtInicio As String, ByVal sDtFinal As String) As String
        ' Lists financial titles flagged 'C' whose status equals @STATUS, which the caller must
        ' bind, joined to the client through COD_RELACIONADO. The client columns come back null
        ' for titles without a matching client.
        Try
            Dim sSQL As String = " SELECT " & vbCrLf _
                  & " TB_TITULO_FINANCEIRO.DTA_VENCIMENTO, " & vbCrLf _
                  & " TB_TITULO_FINANCEIRO.COD_RELACIONADO, " & vbCrLf _
                  & " COD_CLIENTE, " & vbCrLf _
                  & " NOME_FANTASIA, " & vbCrLf _
                  & " NRO_TITULO_FINANCEIRO, " & vbCrLf _
                  & " ISNULL(VLR_TITULO,0) AS VALOR_TOTAL, " & vbCrLf _
                  & " COD_TIPO_CLIENTE" & vbCrLf _
                  & " FROM TB_TITULO_FINANCEIRO " & vbCrLf _
                  & " LEFT OUTER JOIN TB_CLIENTE ON " & vbCrLf _
                  & " TB_CLIENTE.COD_CLIENTE = TB_TITULO_FINANCEIRO.COD_RELACIONADO " & vbCrLf _
                  & " WHERE " & vbCrLf _
                  & " TB_TITULO_FINANCEIRO.FLG_TITULO_FINANCEIRO = 'C' AND " & vbCrLf _
                  & " STS_TITULO_FINANCEIRO = @STATUS "

            ' These filters read the same shared Formrelcli values and follow the same rules as
            ' Compras_Lojas: empty skips, NULL matches a missing or blank code, other text matches
            ' exactly. There is no sex filter here.
            If Formrelcli.sGrupo <> String.Empty Then
                If Formrelcli.sGrupo.ToUpper = "NULL" Then
                    sSQL &= " AND (TB_CLIENTE.COD_GRUPO IS NULL OR TB_CLIENTE.COD_GRUPO = '' )" & vbCrLf
                Else
                    sSQL &= " AND TB_CLIENTE.COD_GRUPO = '" & Formrelcli.sGrupo.Replace("'", "''") & "'" & vbCrLf
                End If
            End If

            If Formrelcli.sSetor <> String.Empty Then
                If Formrelcli.sSetor.ToUpper = "NULL" Then
                    sSQL &= " AND (TB_CLIENTE.COD_SETOR IS NULL OR TB_CLIENTE.COD_SETOR = '')" & vbCrLf
                Else
                    sSQL &= " AND TB_CLIENTE.COD_SETOR = '" & Formrelcli.sSetor.Replace("'", "''") & "'" & vbCrLf
                End If
            End If

            If Formrelcli.sTipo <> String.Empty Then
                If Formrelcli.sTipo.ToUpper = "NULL" Then
                    sSQL &= " AND (TB_CLIENTE.COD_TIPO_CLIENTE IS NULL OR TB_CLIENTE.COD_TIPO_CLIENTE = '')" & vbCrLf
                Else
                    sSQL &= " AND TB_CLIENTE.COD_TIPO_CLIENTE = '" & Formrelcli.sTipo.Replace("'", "''") & "'" & vbCrLf
                End If
            End If

            ' Dates are treated as whole days: the start bound gets 00:00:00 appended and the end
            ' bound gets 23:59:59. Passing a day D for both bounds therefore covers every due time
            ' on D. The strings must carry no time of their own, because the time is appended
            ' after them inside the same literal.
            If sDtInicio <> "" Then
                sSQL &= "  AND TB_TITULO_FINANCEIRO.DTA_VENCIMENTO >='" & sDtInicio.Replace("'", "''") & " 00:00:00' "
            End If
            If sDtFinal <> "" Then
                sSQL &= "  AND TB_TITULO_FINANCEIRO.DTA_VENCIMENTO <= '" & sDtFinal.Replace("'", "''") & " 23:59:59 ' "
            End If

            ' Rows come out by due date alone, so titles that share a due date have no defined
            ' order among themselves.
            sSQL &= " ORDER BY TB_TITULO_FINANCEIRO.DTA_VENCIMENTO "
            Return sSQL
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

#End Region

End Class
