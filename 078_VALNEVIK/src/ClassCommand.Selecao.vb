' Builds SQL Server command text as plain strings: stock, budget, prescription, invoice, financial
' title, bank/card, consumer and user reads, plus two stock-table updates. Nothing here opens a
' connection or runs a command; each Public method only returns text for a caller to execute.
' Every string argument that reaches the text is passed through the private TextoSql helper and
' placed between single quotes, while the decimal quantity in Troca_Estoque is written as a
' number. Most reads use NOLOCK and wrap nullable columns in ISNULL, so readers get 0, 1 or a flag
' letter instead of NULL. Failure handling differs by method: some return String.Empty, some
' rethrow with the method name prefixed, and some have no handler. The methods share no state and
' can be called in any order.
Partial Public Class ClassCommand

    ''' <summary>
    ''' Returns one row for the product in the store given by strItem, or no row if
    ''' TB_PRODUTO_ESTOQUE has no match. QTA_EMBALAGEM defaults to 1, stock and PMU default to 0,
    ''' and FLAG_CONTROLE defaults to 'N' and is renamed FLG_CONTROLE. FLG_PRIMEIRO is 'S' when no
    ''' TB_ITENS_MOVIMENTACAO row for the same product and store has QTD_PEDIDO &gt; 0 on that
    ''' calendar day, and 'N' when at least one does.
    ''' </summary>
    Public Shared Function SelecionaProduto(ByVal strItem As ClassEstrutura.TB_ITENS_MOVIMENTACAO) As String
        Try
            ' The day comes from the first eight characters of sDTA_MOVIMENTACAO. It gets "
            ' 00:00:00" appended for the lower bound and " 23:59:59" for the upper bound, so the
            ' whole day is counted whatever time the original value carried. Those eight
            ' characters must therefore form a date that SQL Server can parse on its own.
            Return " SELECT " & vbCrLf & _
                   " ISNULL(QTA_EMBALAGEM,1) AS QTA_EMBALAGEM, " & vbCrLf & _
                   " ISNULL(QTA_ESTOQUE,0) AS QTA_ESTOQUE, " & vbCrLf & _
                   " ISNULL(VALOR_PMU,0) AS VALOR_PMU, " & vbCrLf & _
                   " ISNULL(FLAG_CONTROLE,'N') AS FLG_CONTROLE, " & vbCrLf & _
                   " (SELECT (CASE WHEN  " & vbCrLf & _
                   " (SELECT COUNT(*) FROM TB_ITENS_MOVIMENTACAO (NOLOCK) " & vbCrLf & _
                   "  WHERE  " & vbCrLf & _
                   "  COD_PRODUTO = '" & TextoSql(strItem.sCOD_PRODUTO) & "' AND  " & vbCrLf & _
                   " COD_LOJA = '" & TextoSql(strItem.sCOD_LOJA) & "' AND  " & vbCrLf & _
                   " QTD_PEDIDO > 0 AND  " & vbCrLf & _
                   " DTA_MOVIMENTACAO >= '" & TextoSql(strItem.sDTA_MOVIMENTACAO.Substring(0, 8)) & " 00:00:00' AND  " & vbCrLf & _
                   " DTA_MOVIMENTACAO <= '" & TextoSql(strItem.sDTA_MOVIMENTACAO.Substring(0, 8)) & " 23:59:59') > 0" & _
                   " THEN 'N' ELSE 'S' END) ) AS FLG_PRIMEIRO " & vbCrLf & _
                   " FROM TB_PRODUTO_ESTOQUE (NOLOCK) " & vbCrLf & _
                   " WHERE  " & vbCrLf & _
                   " COD_LOJA = '" & TextoSql(strItem.sCOD_LOJA) & "' AND  " & vbCrLf & _
                   " COD_PRODUTO = '" & TextoSql(strItem.sCOD_PRODUTO) & "' " & vbCrLf
        Catch ex As Exception
            ' This path is reached when sDTA_MOVIMENTACAO is Nothing or shorter than eight
            ' characters, because Substring then throws. Callers must treat an empty result as "no
            ' command" and not run it.
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Looks up a financial title by its number, its FLG_TITULO_FINANCEIRO value and
    ''' COD_RELACIONADO, and returns only the number and date columns. A row coming back shows that
    ''' a title with that key exists. All three filters are always applied, so a Nothing argument
    ''' becomes '' in the text and matches only empty columns.
    ''' </summary>
    Public Shared Function SelecionaQuitacao(ByVal sNroTitulo As String, ByVal sFlgTitulo As String, ByVal sCodRelacionado As String) As String
        Try
            Return " SELECT " & _
                    " NRO_TITULO_FINANCEIRO, " & _
                    " DTA_TITULO_FINANCEIRO " & _
                    " FROM TB_TITULO_FINANCEIRO (NOLOCK) " & vbCrLf & _
                    " WHERE " & vbCrLf & _
                    " NRO_TITULO_FINANCEIRO = '" & TextoSql(sNroTitulo) & "' AND " & vbCrLf & _
                    " FLG_TITULO_FINANCEIRO = '" & TextoSql(sFlgTitulo) & "' AND " & vbCrLf & _
                    " COD_RELACIONADO = '" & TextoSql(sCodRelacionado) & "' " & vbCrLf
        Catch ex As Exception
            ' Wraps the failure so the message starts with the method name. The original exception
            ' is not attached as InnerException, so only its message text travels up.
            Throw New Exception("SelecionaQuitacao - " & vbCrLf & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Builds one of three bank queries, chosen by sTipo without regard to case. An unknown letter
    ''' leaves sQuery empty and returns String.Empty. A Nothing sTipo throws on ToUpper, and the
    ''' handler below rethrows that with the method name prefixed.
    ''' </summary>
    Public Shared Function SelectCartao(ByVal sCartao As String, ByVal sTipo As String) As String
        Try
            Dim sQuery As String = String.Empty

            Select Case sTipo.ToUpper
                ' Looks up a type-'A' bank by its description. TOP 1 returns at most one row even
                ' when several rows share the description.
                Case "A"
                    sQuery = " SELECT " & _
                                " TOP 1 COD_BANCO, " & _
                                " DSC_BANCO, " & _
                                " NRO_CGCPF " & vbCrLf & _
                                " FROM TB_BANCO (NOLOCK) " & _
                                " WHERE " & _
                                " FLG_TIPO = 'A' AND " & _
                                " DSC_BANCO = '" & TextoSql(sCartao) & "' " & vbCrLf
                ' Same as "A", but matches on COD_BANCO instead of the description and also
                ' returns NRO_DIAS, which defaults to 0.
                Case "B"
                    sQuery = " SELECT " & _
                                " TOP 1 COD_BANCO, " & _
                                " DSC_BANCO, " & _
                                " NRO_CGCPF, " & vbCrLf & _
                                " ISNULL(NRO_DIAS,0) AS NRO_DIAS " & _
                                " FROM TB_BANCO (NOLOCK) " & _
                                " WHERE " & _
                                " FLG_TIPO = 'A' AND " & _
                                " COD_BANCO = '" & TextoSql(sCartao) & "' " & vbCrLf
                ' Computes the next numeric bank code and ignores sCartao. Only rows whose
                ' COD_BANCO passes ISNUMERIC are considered, and unlike "A" and "B" no FLG_TIPO
                ' filter applies. Example: codes '7', '12' and 'X' give MAX 12, so NOVO is 13. An
                ' empty table gives ISNULL(NULL,0) + 1 = 1.
                Case "C"
                    sQuery = " SELECT " & _
                                " (ISNULL(MAX(CONVERT(BIGINT,COD_BANCO)),0) + 1) AS NOVO " & _
                                " FROM TB_BANCO (NOLOCK) " & _
                                " WHERE " & _
                                " ISNUMERIC(COD_BANCO) = 1"
            End Select

            ' For "C" the text has no trailing vbCrLf, unlike the other two cases. A caller that
            ' appends more clauses must add its own separator.
            Return sQuery
        Catch ex As Exception
            Throw New Exception("SelectCartao - " & vbCrLf & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Returns at most one TB_CONSUMIDOR_SEC row for the client, with milhagem flags read from
    ''' TB_CONSUMIDOR_PRINC and TB_CLIENTE. COD_TIPO_CLIENTE defaults to 1 when the client row is
    ''' missing. The WHERE clause is built in pieces: the client filter and the optional dependent
    ''' filter each end with "AND", and the bDepDep clause always closes the expression.
    ''' </summary>
    Public Shared Function SelectConsumidor(ByVal bDepDep As Boolean, ByVal sCodCli As String, ByVal sCodDep As String) As String
        Try
            Dim strCommand As String = " SELECT " & _
                                        " TOP 1  SEC.COD_CONSUMIDOR, " & _
                                        " SEC.COD_CONSUMIDOR_RELAC, " & _
                                        " (SELECT FLAG_MILHAGEM FROM TB_CONSUMIDOR_PRINC (NOLOCK) WHERE COD_CLIENTE = SEC.COD_CLIENTE AND COD_CONSUMIDOR = SEC.COD_CONSUMIDOR_RELAC) AS FLAG_MILHAGEM, " & _
                                        " ISNULL((SELECT TOP 1 COD_TIPO_CLIENTE FROM TB_CLIENTE (NOLOCK) WHERE COD_CLIENTE = SEC.COD_CLIENTE),1) AS COD_TIPO_CLIENTE, " & _
                                        " (SELECT FLAG_MILHAGEM FROM TB_CLIENTE (NOLOCK) WHERE COD_CLIENTE = SEC.COD_CLIENTE) AS FLAG_CLIENTE " & _
                                        " FROM TB_CONSUMIDOR_SEC SEC (NOLOCK) " & vbCrLf & _
                                        " WHERE " & vbCrLf & _
                                        " SEC.COD_CLIENTE = '" & TextoSql(sCodCli) & "' AND " & vbCrLf

            ' An empty sCodDep skips the dependent filter. VB's string <> treats Nothing as equal
            ' to String.Empty, so Nothing skips it too.
            If sCodDep <> String.Empty Then
                strCommand += " SEC.COD_DEPENDENTE = '" & TextoSql(sCodDep) & "' AND " & vbCrLf
            End If

            ' True keeps rows whose consumer differs from its related consumer. False keeps rows
            ' where the two are the same. One of the two branches always runs, which is what
            ' consumes the trailing "AND" left by the lines above.
            If bDepDep = True Then
                strCommand = strCommand & " SEC.COD_CONSUMIDOR <> SEC.COD_CONSUMIDOR_RELAC " + vbCrLf
            Else
                strCommand = strCommand & " SEC.COD_CONSUMIDOR = SEC.COD_CONSUMIDOR_RELAC " + vbCrLf
            End If


            Return strCommand
        Catch ex As Exception
            ' Callers receive String.Empty instead of an exception and must check for it before
            ' executing.
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Returns every item of one budget, identified by store, date and number, ordered by
    ''' IDE_SEQFIS so items come back in their sequence. Discount, value, quantity and limit columns
    ''' default to 0. There is no handler here: TextoSql does not throw, so the method returns text
    ''' for any input.
    ''' </summary>
    Public Shared Function SelectItensOrc(ByVal sCodLoja As String, ByVal sNroOrc As String, sDtaOrc As String) As String
        Dim strCommand As String = " SELECT" & vbCrLf & _
                                    " COD_LOJA," & vbCrLf & _
                                    " COD_PRODUTO," & vbCrLf & _
                                    " NRO_ORCAMENTO," & vbCrLf & _
                                    " DTA_ORCAMENTO," & vbCrLf & _
                                    " IDE_SEQFIS," & vbCrLf & _
                                    " DSC_PRODUTO," & vbCrLf & _
                                    " ISNULL(PER_DESC_1,0) AS PER_DESC_1," & vbCrLf & _
                                    " ISNULL(PER_DESC_2,0) AS PER_DESC_2," & vbCrLf & _
                                    " ISNULL(PER_DESC_3,0) AS PER_DESC_3," & vbCrLf & _
                                    " ISNULL(VLR_DESC_1,0) AS VLR_DESC_1," & vbCrLf & _
                                    " ISNULL(VLR_DESC_2,0) AS VLR_DESC_2," & vbCrLf & _
                                    " ISNULL(VLR_DESC_3,0) AS VLR_DESC_3," & vbCrLf & _
                                    " COD_VENDEDOR," & vbCrLf & _
                                    " ISNULL(VLR_ITEM,0) AS VLR_ITEM," & vbCrLf & _
                                    " ISNULL(VLR_LIQUIDO,0) AS VLR_LIQUIDO," & vbCrLf & _
                                    " ISNULL(VLR_REEMBOLSO,0) AS VLR_REEMBOLSO," & vbCrLf & _
                                    " STS_ITEM_ORCAMENTO," & vbCrLf & _
                                    " DIA_DURACAO," & vbCrLf & _
                                    " DTA_DURACAO," & vbCrLf & _
                                    " ISNULL(QTD_ATENDIDO,0) AS QTD_ATENDIDO," & vbCrLf & _
                                    " ISNULL(QTD_PEDIDO,0) AS QTD_PEDIDO," & vbCrLf & _
                                    " NRO_LOTE," & vbCrLf & _
                                    " DTA_ULT_ALTERACAO," & vbCrLf & _
                                    " COD_ADMINISTRADOR," & vbCrLf & _
                                    " COD_PROMOCAO," & vbCrLf & _
                                    " COD_CPG," & vbCrLf & _
                                    " NRO_TROCA," & vbCrLf & _
                                    " DTA_VENCIMENTO," & vbCrLf & _
                                    " DTA_FABRICACAO," & vbCrLf & _
                                    " STS_PBM," & vbCrLf & _
                                    " DTA_TRANSACAO," & vbCrLf & _
                                    " DSC_OPERADORA," & vbCrLf & _
                                    " DSC_ADMINISTRACAO," & vbCrLf & _
                                    " FLG_OPERACAO," & vbCrLf & _
                                    " NRO_CARTAO," & vbCrLf & _
                                    " NRO_NSU," & vbCrLf & _
                                    " NRO_AUTORIZACAO," & vbCrLf & _
                                    " ISNULL(VLR_LIMITE,0) AS VLR_LIMITE," & vbCrLf & _
                                    " COD_LOJA_TROCA," & vbCrLf & _
                                    " DTA_TROCA" & vbCrLf & _
                                    " FROM TB_ITENS_ORCAMENTO (NOLOCK) " & vbCrLf & _
                                    " WHERE" & vbCrLf & _
                                    " COD_LOJA = '" & TextoSql(sCodLoja) & "' AND" & vbCrLf & _
                                    " DTA_ORCAMENTO = '" & TextoSql(sDtaOrc) & "' AND" & vbCrLf & _
                                    " NRO_ORCAMENTO = '" & TextoSql(sNroOrc) & "'" & vbCrLf & _
                                    " ORDER BY IDE_SEQFIS " & vbCrLf

        Return strCommand
    End Function

    ''' <summary>
    ''' Produces the same column list, filters and ordering as SelectItensOrc, but reads
    ''' TB_ITENS_ORCAMENTO_REMOTO. Both readers can therefore share one column mapping, and a column
    ''' change must be made in both methods.
    ''' </summary>
    Public Shared Function SelectItensOrcRemoto(ByVal sCodLoja As String, ByVal sNroOrc As String, sDtaOrc As String) As String
        Dim strCommand As String = " SELECT" & vbCrLf & _
                                    " COD_LOJA," & vbCrLf & _
                                    " COD_PRODUTO," & vbCrLf & _
                                    " NRO_ORCAMENTO," & vbCrLf & _
                                    " DTA_ORCAMENTO," & vbCrLf & _
                                    " IDE_SEQFIS," & vbCrLf & _
                                    " DSC_PRODUTO," & vbCrLf & _
                                    " ISNULL(PER_DESC_1,0) AS PER_DESC_1," & vbCrLf & _
                                    " ISNULL(PER_DESC_2,0) AS PER_DESC_2," & vbCrLf & _
                                    " ISNULL(PER_DESC_3,0) AS PER_DESC_3," & vbCrLf & _
                                    " ISNULL(VLR_DESC_1,0) AS VLR_DESC_1," & vbCrLf & _
                                    " ISNULL(VLR_DESC_2,0) AS VLR_DESC_2," & vbCrLf & _
                                    " ISNULL(VLR_DESC_3,0) AS VLR_DESC_3," & vbCrLf & _
                                    " COD_VENDEDOR," & vbCrLf & _
                                    " ISNULL(VLR_ITEM,0) AS VLR_ITEM," & vbCrLf & _
                                    " ISNULL(VLR_LIQUIDO,0) AS VLR_LIQUIDO," & vbCrLf & _
                                    " ISNULL(VLR_REEMBOLSO,0) AS VLR_REEMBOLSO," & vbCrLf & _
                                    " STS_ITEM_ORCAMENTO," & vbCrLf & _
                                    " DIA_DURACAO," & vbCrLf & _
                                    " DTA_DURACAO," & vbCrLf & _
                                    " ISNULL(QTD_ATENDIDO,0) AS QTD_ATENDIDO," & vbCrLf & _
                                    " ISNULL(QTD_PEDIDO,0) AS QTD_PEDIDO," & vbCrLf & _
                                    " NRO_LOTE," & vbCrLf & _
                                    " DTA_ULT_ALTERACAO," & vbCrLf & _
                                    " COD_ADMINISTRADOR," & vbCrLf & _
                                    " COD_PROMOCAO," & vbCrLf & _
                                    " COD_CPG," & vbCrLf & _
                                    " NRO_TROCA," & vbCrLf & _
                                    " DTA_VENCIMENTO," & vbCrLf & _
                                    " DTA_FABRICACAO," & vbCrLf & _
                                    " STS_PBM," & vbCrLf & _
                                    " DTA_TRANSACAO," & vbCrLf & _
                                    " DSC_OPERADORA," & vbCrLf & _
                                    " DSC_ADMINISTRACAO," & vbCrLf & _
                                    " FLG_OPERACAO," & vbCrLf & _
                                    " NRO_CARTAO," & vbCrLf & _
                                    " NRO_NSU," & vbCrLf & _
                                    " NRO_AUTORIZACAO," & vbCrLf & _
                                    " ISNULL(VLR_LIMITE,0) AS VLR_LIMITE," & vbCrLf & _
                                    " COD_LOJA_TROCA," & vbCrLf & _
                                    " DTA_TROCA" & vbCrLf & _
                                    " FROM TB_ITENS_ORCAMENTO_REMOTO (NOLOCK) " & vbCrLf & _
                                    " WHERE" & vbCrLf & _
                                    " COD_LOJA = '" & TextoSql(sCodLoja) & "' AND" & vbCrLf & _
                                    " DTA_ORCAMENTO = '" & TextoSql(sDtaOrc) & "' AND" & vbCrLf & _
                                    " NRO_ORCAMENTO = '" & TextoSql(sNroOrc) & "'" & vbCrLf & _
                                    " ORDER BY IDE_SEQFIS " & vbCrLf

        Return strCommand
    End Function

    ''' <summary>
    ''' Returns all prescription rows tied to one budget, identified by store, number and date, with
    ''' no ORDER BY, so row order is up to the server. The function has no As clause, so callers
    ''' receive the text typed as Object.
    ''' </summary>
    Public Shared Function SelectItensReceita(ByVal sCodloja As String,
                                              ByVal sNroOrc As String,
                                              ByVal sDtaOrc As String)


        Dim strCommand = " SELECT" & vbCrLf & _
                        " COD_LOJA," & vbCrLf & _
                        " COD_PRODUTO," & vbCrLf & _
                        " NRO_ORCAMENTO," & vbCrLf & _
                        " DTA_ORCAMENTO," & vbCrLf & _
                        " DTA_RECEITA," & vbCrLf & _
                        " IDE_SEQFIS," & vbCrLf & _
                        " NRO_CRM," & vbCrLf & _
                        " DSC_NOTIFICACAO," & vbCrLf & _
                        " DSC_COMPRADOR," & vbCrLf & _
                        " NRO_DOCUMENTO," & vbCrLf & _
                        " FLG_SEXO," & vbCrLf & _
                        " DSC_PACIENTE," & vbCrLf & _
                        " COD_CID," & vbCrLf & _
                        " FLG_PROLONGADO," & vbCrLf & _
                        " NRO_IDADE," & vbCrLf & _
                        " COD_UF," & vbCrLf & _
                        " COD_ORGAO," & vbCrLf & _
                        " COD_TIPO_DOCUMENTO," & vbCrLf & _
                        " QTD_RECEITA," & vbCrLf & _
                        " COD_CLIENTE," & vbCrLf & _
                        " COD_DEPENDENTE," & vbCrLf & _
                        " NRO_CEP," & vbCrLf & _
                        " NOME_LOGRADOURO," & vbCrLf & _
                        " NRO_IMOVEL," & vbCrLf & _
                        " BAIRRO," & vbCrLf & _
                        " MUNICIPIO," & vbCrLf & _
                        " NRO_FONE," & vbCrLf & _
                        " DSC_OBSERVACAO," & vbCrLf & _
                        " IDE_RECEITA" & vbCrLf & _
                        " FROM TB_ITENS_RECEITA (NOLOCK) " & vbCrLf & _
                        " WHERE" & vbCrLf & _
                        " COD_LOJA = '" & TextoSql(sCodloja) & "' AND" & vbCrLf & _
                        " NRO_ORCAMENTO = '" & TextoSql(sNroOrc) & "' AND" & vbCrLf & _
                        " DTA_ORCAMENTO = '" & TextoSql(sDtaOrc) & "'" & vbCrLf

        Return strCommand
    End Function

    ''' <summary>
    ''' Returns two SELECT statements in one batch, which yields two result sets: first the notes of
    ''' the store with FLAG_RELACIONA = 'F' and a non-empty number, then the type-'R' movement items
    ''' of the same store. The same optional date bounds are applied to both, so the items stay
    ''' within the period of the notes. Empty date strings leave that side of the range open.
    ''' </summary>
    Public Shared Function SelectNota(ByVal sCodLoja As String, ByVal sDtaIni As String, ByVal sDtaFinal As String) As String
        ' When KEY_VALIDACAO is null or empty, a 44-character key is assembled from fixed-width
        ' parts: '00', four characters of the note date, the CNPJ padded to 14, '55', the series
        ' padded to 3, the trimmed note number padded to 9, '1', eight zeros and '0'. That is
        ' 2+4+14+2+3+9+1+8+1 = 44. CONVERT style 112 gives yyyymmdd, so SUBSTRING from position 3
        ' for 4 yields the two-digit year followed by the month.
        Dim sCommand As String = "SELECT" & vbCrLf & _
                                 " CASE WHEN ISNULL(N.KEY_VALIDACAO,'') = '' THEN " & vbCrLf & _
                                 " '00' + " & vbCrLf & _
                                 " SUBSTRING(REPLACE(CONVERT(VARCHAR,N.DTA_HRA_NOTA,112), '-', ''),3, 4) + " & vbCrLf & _
                                 " RIGHT('00000000000000' + ISNULL(N.NRO_CNPJ,''), 14) + " & vbCrLf & _
                                 " '55' + " & vbCrLf & _
                                 " RIGHT('000' + ISNULL(N.NRO_SERIE,''), 3) + " & vbCrLf & _
                                 " RIGHT('000000000' + RTRIM(LTRIM(N.NRO_NOTA)), 9) + " & vbCrLf & _
                                 " '1' + " & vbCrLf & _
                                 " '00000000' + " & vbCrLf & _
                                 " '0' ELSE ISNULL(N.KEY_VALIDACAO,'') END KEY_VALIDACAO, " & vbCrLf & _
                                 " N.KEY_ELETRONICA," & vbCrLf & _
                                 " F.CNPJCPF," & vbCrLf & _
                                 " E.NRO_CNPJ," & vbCrLf & _
                                 " N.DTA_HRA_NOTA," & vbCrLf & _
                                 " N.NRO_NOTA," & vbCrLf & _
                                 " N.NRO_SERIE," & vbCrLf & _
                                 " ISNULL(N.VLR_IPI,0) AS VLR_IPI, " & vbCrLf & _
                                 " ISNULL(N.VLR_DESPESAS,0) AS VLR_DESPESAS," & vbCrLf & _
                                 " ISNULL(N.VLR_DESCONTO,0) AS VLR_DESCONTO," & vbCrLf & _
                                 " ISNULL(N.VLR_FRETE,0) AS VLR_FRETE," & vbCrLf & _
                                 " ISNULL(N.VLR_ICMS,0) AS VLR_ICMS," & vbCrLf & _
                                 " ISNULL(N.VLR_OUTROS,0) AS VLR_OUTROS," & vbCrLf & _
                                 " ISNULL(N.VLR_BASE,0) AS VLR_BASE, " & vbCrLf & _
                                 " ISNULL(N.VLR_NOTA,0) AS VLR_NOTA, " & vbCrLf & _
                                 " ISNULL(N.VLR_BRUTO,0) AS VLR_BRUTO " & vbCrLf & _
                                 " FROM TB_NOTA N (NOLOCK) " & vbCrLf & _
                                 " LEFT OUTER JOIN TB_FABRICANTE F (NOLOCK) ON" & vbCrLf & _
                                 " F.COD_FABRICANTE = N.COD_RELACIONA" & vbCrLf & _
                                 " LEFT OUTER JOIN TB_EMPRESAS E (NOLOCK) ON" & vbCrLf & _
                                 " E.COD_LOJA = N.COD_LOJA" & vbCrLf & _
                                 " WHERE" & vbCrLf & _
                                 " N.NRO_NOTA <> '' AND " & vbCrLf & _
                                 " N.FLAG_RELACIONA = 'F' AND" & vbCrLf & _
                                 " N.COD_LOJA = '" & TextoSql(sCodLoja) & "' " & vbCrLf

        ' The bound is compared as text against DTA_HRA_NOTA, so sDtaIni must be in a format SQL
        ' Server converts to datetime. The column name is left unqualified here because, of the
        ' joined tables, only TB_NOTA carries it.
        If sDtaIni <> String.Empty Then
            sCommand += " AND DTA_HRA_NOTA >= '" & TextoSql(sDtaIni) & "' " & vbCrLf
        End If

        If sDtaFinal <> String.Empty Then
            sCommand += " AND DTA_HRA_NOTA <= '" & TextoSql(sDtaFinal) & "' " & vbCrLf
        End If

        ' The second statement follows directly after the first in the same string. It selects
        ' items, not notes, so its own date filters below use I.DTA_MOVIMENTACAO.
        sCommand += " SELECT" & vbCrLf & _
                    " I.NRO_MOVIMENTACAO," & vbCrLf & _
                    " I.DTA_MOVIMENTACAO," & vbCrLf & _
                    " I.COD_LOJA," & vbCrLf & _
                    " I.COD_PRODUTO," & vbCrLf & _
                    " CASE WHEN ISNULL(I.DSC_PRODUTO,'') = '' THEN PB.DSC_PRODUTO ELSE ISNULL(I.DSC_PRODUTO,'') END AS DSC_PRODUTO," & vbCrLf & _
                    " PB.DSC_TECNICO, " & vbCrLf & _
                    " ISNULL(I.VLR_DESC_1,0) AS VLR_DESC_1," & vbCrLf & _
                    " ISNULL(I.VLR_DESC_2,0) AS VLR_DESC_2," & vbCrLf & _
                    " ISNULL(I.VLR_DESC_3,0) AS VLR_DESC_3," & vbCrLf & _
                    " ISNULL(I.VLR_DESC_CAIXA,0) AS VLR_DESC_CAIXA," & vbCrLf & _
                    " ISNULL(I.VLR_DESC_TOTAL,0) AS VLR_DESC_TOTAL," & vbCrLf & _
                    " ISNULL(I.VLR_IPI,0) AS VLR_IPI, " & vbCrLf & _
                    " ISNULL(I.VLR_FCP,0) AS VLR_FCP, " & vbCrLf & _
                    " ISNULL(I.PER_SITUACAO,0) AS PER_SITUACAO, " & vbCrLf & _
                    " CONVERT(DECIMAL(10,2),(ISNULL(I.VLR_DESC_TOTAL,0) / I.QTD_PEDIDO)) AS VLR_DESC," & vbCrLf & _
                    " ISNULL(I.VLR_ICMS,0) AS VLR_ICMS," & vbCrLf & _
                    " ISNULL(I.QTD_PEDIDO,0) AS QTD_PEDIDO," & vbCrLf & _
                    " ISNULL(I.VLR_LIQUIDO,0) AS VLR_LIQUIDO," & vbCrLf & _
                    " ISNULL(I.VLR_ITEM,0) AS VLR_ITEM," & vbCrLf & _
                    " (CASE WHEN STS_ITEM_MOVIMENTACAO = 'C' THEN 'S' ELSE 'N' END) AS STS_ITEM," & vbCrLf & _
                    " ISNULL(I.NRO_CFOP,'') AS NRO_CFOP," & vbCrLf & _
                    " ISNULL(P.PER_PIS,0) AS PER_PIS," & vbCrLf & _
                    " ISNULL(C.PER_COFINS,0) AS PER_COFINS," & vbCrLf & _
                    " ISNULL(PB.COD_UNIDADE,'UN') AS COD_UNIDADE, " & vbCrLf & _
                    " ISNULL(U.DSC_UNIDADE,'UNIDADE') AS DSC_UNIDADE " & vbCrLf & _
                    " FROM TB_ITENS_MOVIMENTACAO I (NOLOCK) " & vbCrLf & _
                    " LEFT OUTER JOIN TB_PRODUTO_BASICO PB (NOLOCK) ON " & vbCrLf & _
                    " PB.COD_PRODUTO = I.COD_PRODUTO" & vbCrLf & _
                    " LEFT OUTER JOIN TB_UNIDADE U (NOLOCK) ON " & vbCrLf & _
                    " U.COD_UNIDADE = PB.COD_UNIDADE " & vbCrLf & _
                    " LEFT OUTER JOIN TB_NOTA N (NOLOCK) ON" & vbCrLf & _
                    " N.COD_LOJA = I.COD_LOJA AND" & vbCrLf & _
                    " N.NRO_NOTA = I.NRO_MOVIMENTACAO AND" & vbCrLf & _
                    " N.DTA_HRA_NOTA = I.DTA_MOVIMENTACAO" & vbCrLf & _
                    " LEFT OUTER JOIN TB_FABRICANTE F (NOLOCK) ON" & vbCrLf & _
                    " F.COD_FABRICANTE = N.COD_RELACIONA" & vbCrLf & _
                    " LEFT OUTER JOIN TB_EMPRESAS E (NOLOCK) ON" & vbCrLf & _
                    " E.COD_LOJA = I.COD_LOJA" & vbCrLf & _
                    " LEFT OUTER JOIN TB_OPERACAO_FISCAL O (NOLOCK) ON" & vbCrLf & _
                    " O.COD_CLASSIFICACAO = PB.COD_CLASSIFICACAO AND" & vbCrLf & _
                    " O.COD_LOJA = I.COD_LOJA AND" & vbCrLf & _
                    " O.FLG_TIPO_OPERACAO = 'B' AND" & vbCrLf & _
                    " O.FLG_CGCPF = (SELECT CASE WHEN LEN(ISNULL(F.CNPJCPF,'')) <= 11 THEN 'N' ELSE 'S' END) AND" & vbCrLf & _
                    " O.FLG_ESTADO = (SELECT CASE WHEN ISNULL(E.UF,'') <> ISNULL(N.UF_NOTA,'') THEN 'F' ELSE 'D' END) AND" & vbCrLf & _
                    " O.FLG_OPERACAO = 'E'" & vbCrLf & _
                    " LEFT OUTER JOIN TB_PIS P (NOLOCK) ON" & vbCrLf & _
                    " P.COD_PIS = O.COD_PIS AND" & vbCrLf & _
                    " P.FLAG_PIS = O.FLG_PIS" & vbCrLf & _
                    " LEFT OUTER JOIN TB_COFINS C (NOLOCK) ON" & vbCrLf & _
                    " C.COD_COFINS = O.COD_COFINS AND" & vbCrLf & _
                    " C.FLAG_COFINS = O.FLG_COFINS" & vbCrLf & _
                    " WHERE" & vbCrLf & _
                    " I.NRO_MOVIMENTACAO <> '' AND " & vbCrLf & _
                    " I.FLG_MOVIMENTACAO = 'R' AND " & vbCrLf & _
                    " I.COD_LOJA = '" & TextoSql(sCodLoja) & "' AND" & vbCrLf & _
                    " ISNULL(I.QTD_PEDIDO,0) > 0 " & vbCrLf

        ' These bounds mirror the note filter above, using the same sDtaIni and sDtaFinal, so both
        ' result sets cover the same period.
        If sDtaIni <> String.Empty Then
            sCommand += " AND I.DTA_MOVIMENTACAO >= '" & TextoSql(sDtaIni) & "' " & vbCrLf
        End If

        If sDtaFinal <> String.Empty Then
            sCommand += " AND I.DTA_MOVIMENTACAO <= '" & TextoSql(sDtaFinal) & "'" & vbCrLf
        End If

        Return sCommand
    End Function

    ''' <summary>
    ''' Returns the store's budgets ordered by DTA_ORCAMENTO. Money and count columns default to 0.
    ''' </summary>
    Public Shared Function SelectOrcamento(ByVal sCodLoja As String,
                                           ByVal sDtaIni As String,
                                           ByVal sDtaFinal As String,
                                           ByVal sFlgExp As String) As String
        Dim strCommand As String = " SELECT" & vbCrLf & _
                                   " NRO_ORCAMENTO," & vbCrLf & _
                                    " DTA_ORCAMENTO," & vbCrLf & _
                                    " COD_LOJA," & vbCrLf & _
                                    " STS_ORCAMENTO," & vbCrLf & _
                                    " COD_ATENDENTE," & vbCrLf & _
                                    " ISNULL(VLR_ORCAMENTO,0) AS VLR_ORCAMENTO," & vbCrLf & _
                                    " ISNULL(VLR_TROCA,0) AS VLR_TROCA," & vbCrLf & _
                                    " ISNULL(PER_DESCONTO,0) AS PER_DESCONTO," & vbCrLf & _
                                    " ISNULL(PER_SERVICO,0) AS PER_SERVICO," & vbCrLf & _
                                    " ISNULL(VLR_SERVICO,0) AS VLR_SERVICO," & vbCrLf & _
                                    " DTA_ULT_ALTERACAO," & vbCrLf & _
                                    " ISNULL(VLR_TROCO,0) AS VLR_TROCO," & vbCrLf & _
                                    " COD_ENTREGADOR," & vbCrLf & _
                                    " COD_TERMINAL," & vbCrLf & _
                                    " TIP_PAGAMENTO," & vbCrLf & _
                                    " COD_CLIENTE," & vbCrLf & _
                                    " COD_DEPENDENTE," & vbCrLf & _
                                    " DTA_DOWN," & vbCrLf & _
                                    " COD_TIPO_DESCONTO," & vbCrLf & _
                                    " DSC_REFERENCIA," & vbCrLf & _
                                    " DSC_OBSERVACAO," & vbCrLf & _
                                    " DSC_ARQUIVO," & vbCrLf & _
                                    " NRO_PEDIDO," & vbCrLf & _
                                    " COD_PBM," & vbCrLf & _
                                    " NRO_AUTORIZACAO," & vbCrLf & _
                                    " NRO_GERADO," & vbCrLf & _
                                    " DSC_COMPROVANTE," & vbCrLf & _
                                    " DSC_MAQUINA," & vbCrLf & _
                                    " NRO_DAV," & vbCrLf & _
                                    " ISNULL(COO,0) AS COO," & vbCrLf & _
                                    " ISNULL(CCF,0) AS CCF," & vbCrLf & _
                                    " FLG_IMPRESSAO," & vbCrLf & _
                                    " NRO_CARTAO," & vbCrLf & _
                                    " PBM_AUX1," & vbCrLf & _
                                    " PBM_AUX2," & vbCrLf & _
                                    " FLG_EXPEDICAO," & vbCrLf & _
                                    " DSC_VEICULO," & vbCrLf & _
                                    " ISNULL(NRO_DIAS_PRAZO,0) AS NRO_DIAS_PRAZO," & vbCrLf & _
                                    " ISNULL(NRO_DIAS_ENTREGA,0) AS NRO_DIAS_ENTREGA" & vbCrLf & _
                                    " FROM TB_ORCAMENTOS (NOLOCK) " & vbCrLf & _
                                    " WHERE" & vbCrLf & _
                                    " COD_LOJA = '" & TextoSql(sCodLoja) & "' " & vbCrLf

        ' Any non-empty sFlgExp adds the fixed filter FLG_EXPEDICAO = 'V'. The argument's own
        ' value is never placed in the text.
        If sFlgExp <> String.Empty Then
            strCommand += " AND FLG_EXPEDICAO = 'V' " & vbCrLf
        End If

        ' The period filters on DTA_ULT_ALTERACAO, not DTA_ORCAMENTO. A budget created earlier but
        ' changed inside the range is returned, and the rows are still sorted by creation date.
        If sDtaIni <> String.Empty Then
            strCommand = strCommand + " AND DTA_ULT_ALTERACAO >= '" & TextoSql(sDtaIni) & "'" & vbCrLf
        End If

        If sDtaFinal <> String.Empty Then
            strCommand = strCommand + " AND DTA_ULT_ALTERACAO <= '" & TextoSql(sDtaFinal) & "'" & vbCrLf
        End If

        strCommand += " ORDER BY DTA_ORCAMENTO " & vbCrLf

        Return strCommand
    End Function

    ''' <summary>
    ''' Mirrors SelectOrcamento against TB_ORCAMENTOS_REMOTO, but adds the TRA_ volume and weight
    ''' columns and COD_LOJA_ORIGEM and has no expedition filter. The period again uses
    ''' DTA_ULT_ALTERACAO and the order is by DTA_ORCAMENTO.
    ''' </summary>
    Public Shared Function SelectOrcamentoRemoto(ByVal sCodLoja As String, ByVal sDtaIni As String, ByVal sDtaFinal As String) As String
        Dim strCommand As String = " SELECT" & vbCrLf & _
                                   " NRO_ORCAMENTO," & vbCrLf & _
                                    " DTA_ORCAMENTO," & vbCrLf & _
                                    " COD_LOJA," & vbCrLf & _
                                    " STS_ORCAMENTO," & vbCrLf & _
                                    " COD_ATENDENTE," & vbCrLf & _
                                    " ISNULL(VLR_ORCAMENTO,0) AS VLR_ORCAMENTO," & vbCrLf & _
                                    " ISNULL(VLR_TROCA,0) AS VLR_TROCA," & vbCrLf & _
                                    " ISNULL(PER_DESCONTO,0) AS PER_DESCONTO," & vbCrLf & _
                                    " ISNULL(PER_SERVICO,0) AS PER_SERVICO," & vbCrLf & _
                                    " ISNULL(VLR_SERVICO,0) AS VLR_SERVICO," & vbCrLf & _
                                    " DTA_ULT_ALTERACAO," & vbCrLf & _
                                    " ISNULL(VLR_TROCO,0) AS VLR_TROCO," & vbCrLf & _
                                    " COD_ENTREGADOR," & vbCrLf & _
                                    " COD_TERMINAL," & vbCrLf & _
                                    " TIP_PAGAMENTO," & vbCrLf & _
                                    " COD_CLIENTE," & vbCrLf & _
                                    " COD_DEPENDENTE," & vbCrLf & _
                                    " DTA_DOWN," & vbCrLf & _
                                    " COD_TIPO_DESCONTO," & vbCrLf & _
                                    " DSC_REFERENCIA," & vbCrLf & _
                                    " DSC_OBSERVACAO," & vbCrLf & _
                                    " DSC_ARQUIVO," & vbCrLf & _
                                    " NRO_PEDIDO," & vbCrLf & _
                                    " COD_PBM," & vbCrLf & _
                                    " NRO_AUTORIZACAO," & vbCrLf & _
                                    " NRO_GERADO," & vbCrLf & _
                                    " DSC_COMPROVANTE," & vbCrLf & _
                                    " DSC_MAQUINA," & vbCrLf & _
                                    " NRO_DAV," & vbCrLf & _
                                    " ISNULL(COO,0) AS COO," & vbCrLf & _
                                    " ISNULL(CCF,0) AS CCF," & vbCrLf & _
                                    " FLG_IMPRESSAO," & vbCrLf & _
                                    " NRO_CARTAO," & vbCrLf & _
                                    " PBM_AUX1," & vbCrLf & _
                                    " PBM_AUX2," & vbCrLf & _
                                    " FLG_EXPEDICAO," & vbCrLf & _
                                    " DSC_VEICULO," & vbCrLf & _
                                    " ISNULL(NRO_DIAS_PRAZO,0) AS NRO_DIAS_PRAZO," & vbCrLf & _
                                    " ISNULL(NRO_DIAS_ENTREGA,0) AS NRO_DIAS_ENTREGA," & vbCrLf & _
                                    " TRA_QVOL, " & vbCrLf & _
                                    " TRA_NVOL, " & vbCrLf & _
                                    " TRA_PESOL, " & vbCrLf & _
                                    " TRA_PESOB, " & vbCrLf & _
                                    " COD_LOJA_ORIGEM " & vbCrLf & _
                                    " FROM TB_ORCAMENTOS_REMOTO (NOLOCK) " & vbCrLf & _
                                    " WHERE" & vbCrLf & _
                                    " COD_LOJA = '" & TextoSql(sCodLoja) & "' " & vbCrLf

        If sDtaIni <> String.Empty Then
            strCommand = strCommand + " AND DTA_ULT_ALTERACAO >= '" & TextoSql(sDtaIni) & "'" & vbCrLf
        End If

        If sDtaFinal <> String.Empty Then
            strCommand = strCommand + " AND DTA_ULT_ALTERACAO <= '" & TextoSql(sDtaFinal) & "'" & vbCrLf
        End If

        strCommand += " ORDER BY DTA_ORCAMENTO " & vbCrLf

        Return strCommand
    End Function

    ''' <summary>
    ''' Lists system users whose FLG_ENTREGADOR is exactly 'N'. Rows with a NULL flag do not satisfy
    ''' the equality and are left out along with delivery users.
    ''' </summary>
    Public Shared Function SelectUsuario() As String
        Dim strCommand As String = " SELECT" & vbCrLf & _
                                   " COD_USUARIO_SISTEMA," & vbCrLf & _
                                   " DSC_USUARIO_SISTEMA," & vbCrLf & _
                                   " ST_REG," & vbCrLf & _
                                   " COD_GRUPO_COMISSAO," & vbCrLf & _
                                   " EMAIL," & vbCrLf & _
                                   " NRO_CGCPF" & vbCrLf & _
                                   " FROM TB_USUARIO_SISTEMA (NOLOCK) " & vbCrLf & _
                                   " WHERE" & vbCrLf & _
                                   " FLG_ENTREGADOR = 'N'" & vbCrLf

        Return strCommand
    End Function

    ''' <summary>
    ''' Returns type-'F' financial titles of one store paid from the full sDtPag value up to
    ''' 23:59:59 of that same day, taken from its first eight characters. Example: a value holding a
    ''' time of 14:00 returns payments from 14:00 to the end of that day. There is no handler, so a
    ''' Nothing or shorter-than-eight sDtPag throws from Substring to the caller. The function has
    ''' no As clause, so callers receive the text typed as Object.
    ''' </summary>
    Public Shared Function TituloSangria(ByVal sDtPag As String, ByVal sCodLoja As String)
        Dim strCommand As String = " SELECT " & vbCrLf & _
                                   vbTab & "NRO_TITULO_FINANCEIRO," & vbCrLf & _
                                   vbTab & "COD_RELACIONADO," & vbCrLf & _
                                   vbTab & "COD_LOJA," & vbCrLf & _
                                   vbTab & "DTA_TITULO_FINANCEIRO," & vbCrLf & _
                                   " DTA_PAGAMENTO, " & vbCrLf & _
                                   vbTab & "NRO_PARCELA," & vbCrLf & _
                                   vbTab & "NRO_PARCELA_ATUAL," & vbCrLf & _
                                   vbTab & "NRO_TITULO_BANCARIO," & vbCrLf & _
                                   vbTab & "FLG_TITULO_FINANCEIRO," & vbCrLf & _
                                   vbTab & "STS_TITULO_FINANCEIRO," & vbCrLf & _
                                   vbTab & "DTA_VENCIMENTO," & vbCrLf & _
                                   vbTab & "ISNULL(VLR_TITULO,0) AS VLR_TITULO," & vbCrLf & _
                                   vbTab & "ISNULL(VLR_PAGAMENTO,0) AS VLR_PAGAMENTO," & vbCrLf & _
                                   vbTab & "ISNULL(VLR_JUROS,0) AS VLR_JUROS," & vbCrLf & _
                                   vbTab & "ISNULL(VLR_DESCONTO,0) AS VLR_DESCONTO," & vbCrLf & _
                                   vbTab & "DTA_EMISSAO," & vbCrLf & _
                                   vbTab & "NRO_DOCUMENTO," & vbCrLf & _
                                   vbTab & "COD_PLANO_CONTAS," & vbCrLf & _
                                   vbTab & "NRO_CGCPF," & vbCrLf & _
                                   vbTab & "FLG_CTA," & vbCrLf & _
                                   vbTab & "FLG_SERVICO, " & vbCrLf & _
                                   " COD_CAIXA " & vbCrLf & _
                                   " FROM TB_TITULO_FINANCEIRO (NOLOCK) " & vbCrLf & _
                                   " WHERE " & vbCrLf & _
                                   " FLG_TITULO_FINANCEIRO = 'F' AND " & vbCrLf & _
                                   " DTA_PAGAMENTO >= '" & TextoSql(sDtPag) & "' AND" & vbCrLf & _
                                   " DTA_PAGAMENTO <= '" & TextoSql(sDtPag.Substring(0, 8)) & " 23:59:59' AND" & vbCrLf & _
                                   " COD_LOJA = '" & TextoSql(sCodLoja) & "' " & vbCrLf


        Return strCommand
    End Function

    ''' <summary>
    ''' Builds an UPDATE that subtracts dQtd from the product's stock in one store. A positive
    ''' quantity lowers stock and a negative one raises it. The function has no As clause, so
    ''' callers receive the text typed as Object, and String.Empty comes back on failure.
    ''' </summary>
    Public Shared Function Troca_Estoque(ByVal sCodProd As String, ByVal dQtd As Decimal, ByVal sCodLoja As String)
        Try
            ' The quantity is negated and written as a number, not a quoted string. Replace turns
            ' a comma decimal separator from the current culture into the dot SQL expects: 2.5
            ' becomes "-2,5" under a comma culture and then "-2.5", giving "QTA_ESTOQUE + -2.5".
            ' Decimal.ToString() without a format adds no group separators, so only the decimal
            ' mark is affected.
            Return " UPDATE TB_PRODUTO_ESTOQUE SET " & vbCrLf & _
                          " QTA_ESTOQUE = QTA_ESTOQUE + " & (dQtd * -1).ToString.Replace(",", ".") & vbCrLf & _
                          " WHERE " & vbCrLf & _
                          " COD_PRODUTO ='" & TextoSql(sCodProd) & "' AND " & vbCrLf & _
                          " COD_LOJA ='" & TextoSql(sCodLoja) & "'" & vbCrLf

        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Returns the most recent sale number of the store by DTA_HRA_VENDA among sales whose sale
    ''' time or last-change time falls inside the range. The outer parentheses keep the store filter
    ''' applied to both date alternatives. Both bounds are always written, so empty arguments become
    ''' '' comparisons instead of being skipped as in the other selects.
    ''' </summary>
    Public Shared Function UltVda(scodloja As String, ByVal sDtInicio As String, ByVal sDtFinal As String) As String
        Dim strCommand As String
        strCommand = " SELECT TOP 1 " & vbCrLf & _
                       " NRO_VENDA " & vbCrLf & _
                       " FROM TB_VENDA " & vbCrLf & _
                   " WHERE " & _
                   " COD_LOJA = '" & TextoSql(scodloja) & "' AND " & vbCrLf & _
               " ((DTA_HRA_VENDA >= '" & TextoSql(sDtInicio) & "' AND " & vbCrLf & _
               " DTA_HRA_VENDA <= '" & TextoSql(sDtFinal) & "') " & " OR " & vbCrLf & _
               " (DTA_ULT_ALTERACAO >= '" & TextoSql(sDtInicio) & "' AND DTA_ULT_ALTERACAO <= '" & TextoSql(sDtFinal) & "')) " & vbCrLf & _
               " ORDER BY DTA_HRA_VENDA DESC " & vbCrLf

        Return strCommand
    End Function

    ''' <summary>
    ''' Builds an UPDATE that writes the four curve values as quoted text for one product in one
    ''' store. The values are not checked here, so whatever text the caller passes is stored.
    ''' String.Empty comes back on failure.
    ''' </summary>
    Public Shared Function UpdateCurva(ByVal sCURVA_ABCQ As String, _
                                       ByVal sCURVA_RANKQ As String, _
                                       ByVal sCURVA_ABCV As String, _
                                       ByVal sCURVA_RANKV As String, _
                                       ByVal sProduto As String, _
                                       ByVal sLoja As String) As String
        Try
            Return " UPDATE TB_PRODUTO_ESTOQUE SET " + vbCrLf + _
                          " CURVA_ABCQ='" & TextoSql(sCURVA_ABCQ) & "'," + vbCrLf + _
                          " CURVA_RANKQ ='" & TextoSql(sCURVA_RANKQ) & "'," + vbCrLf + _
                          " CURVA_ABCV='" & TextoSql(sCURVA_ABCV) & "'," + vbCrLf + _
                          " CURVA_RANKV ='" & TextoSql(sCURVA_RANKV) & "'" + vbCrLf + _
                          " WHERE " + vbCrLf + _
                          " COD_LOJA ='" & TextoSql(sLoja) & "' AND " + vbCrLf + _
                          " COD_PRODUTO='" & TextoSql(sProduto) & "'" + vbCrLf
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Doubles every apostrophe so a value stays inside its surrounding single quotes: O'BRIEN
    ''' becomes O''BRIEN. Every method in this class sends its string arguments through this helper
    ''' before placing them in the text.
    ''' </summary>
    Private Shared Function TextoSql(ByVal sValor As String) As String
        ' Nothing is returned unchanged instead of calling Replace on it. VB's & then concatenates
        ' it as an empty string, so the literal in the command becomes ''.
        If sValor Is Nothing Then
            Return sValor
        End If
        Return sValor.Replace("'", "''")
    End Function

End Class
