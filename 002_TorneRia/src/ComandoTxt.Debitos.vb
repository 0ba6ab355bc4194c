' Builds SQL command text for lookup lists (address types, observation types, carriers, states),
' for client data, for alternate product codes, and for debt, late-payment and balance totals of
' clients and their consumers. Each shared function only returns a string, and the caller runs it.
' For most of these functions the caller must also bind the @-named parameters the text
' references, such as @PESQUISA or @CODCLIENTE. Lookup functions choose a WHERE clause from a
' one-letter type code. Most functions wrap the building in Try, so an exception such as a Nothing
' type code yields an empty string instead of propagating.
Imports System.Data.SqlClient
Imports CLS_Auxiliares.MensagensPadrao
Imports CLS_Auxiliares.ManipulaTexto
Imports CLS_Auxiliares.ManipulaDatas

Partial Public Class ComandoTxt


#Region " Consultas "

    ''' <summary>
    ''' Retorna o Comando SQL de consulta minima dos dados de TB_TIPO_ENDERECO
    ''' </summary>
    ''' <param name="sTipo">
    ''' Tipo de Consulta do comando
    ''' C=CÓDIGO
    ''' D=DESCRIÇÃO
    ''' </param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function Tipo_Endereco(ByVal sTipo As String) As String
        Dim sSql As String

        Try
            sSql = " SELECT " & vbCrLf
            sSql += " COD_TIPO_ENDERECO, " & vbCrLf
            sSql += " DSC_TIPO_ENDERECO " & vbCrLf
            sSql += " FROM TB_TIPO_ENDERECO "

            ' ToUpper makes the type code case-insensitive, so "c" and "C" both filter by code.
            ' Any other value, including an empty string, adds no WHERE, and the query lists every
            ' address type. A Nothing sTipo throws on ToUpper, and the Catch turns that into an
            ' empty string.
            Select Case sTipo.ToUpper
                Case "C"
                    sSql += " WHERE " & vbCrLf
                    sSql += " COD_TIPO_ENDERECO=@PESQUISA"
                Case "D"
                    sSql += " WHERE " & vbCrLf
                    sSql += " DSC_TIPO_ENDERECO=@PESQUISA"
            End Select
            ' The ORDER BY is appended after the optional filter in every case, so rows always
            ' come sorted by description; it has to stay last for the text to be valid SQL.
            sSql += " ORDER BY DSC_TIPO_ENDERECO "
        Catch ex As Exception
            ' The empty string is the only failure signal, because no exception leaves this
            ' function.
            sSql = String.Empty
        End Try
        Return sSql
    End Function

    ''' <summary>
    ''' Retorna o Comando SQL de consulta minima dos dados de TB_TIPO_OBS
    ''' </summary>
    ''' <param name="sTipo">
    ''' Tipo de Consulta do comando
    ''' C=CÓDIGO
    ''' D=DESCRIÇÃO
    ''' </param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function Tipo_Obs(ByVal sTipo As String) As String
        Dim sSql As String

        Try
            sSql = " SELECT " & vbCrLf
            sSql += " COD_TIPO_OBS, " & vbCrLf
            sSql += " DESC_TIPO_OBS " & vbCrLf
            sSql += " FROM TB_TIPO_OBS "

            ' Same C/D selection as Tipo_Endereco, here on COD_TIPO_OBS and DESC_TIPO_OBS; any
            ' other value returns all observation types ordered by description.
            Select Case sTipo.ToUpper
                Case "C"
                    sSql += " WHERE " & vbCrLf
                    sSql += " COD_TIPO_OBS=@PESQUISA"
                Case "D"
                    sSql += " WHERE " & vbCrLf
                    sSql += " DESC_TIPO_OBS=@PESQUISA"
            End Select
            sSql += " ORDER BY DESC_TIPO_OBS "
        Catch ex As Exception
            sSql = String.Empty
        End Try
        Return sSql
    End Function

    ''' <summary>
    ''' Retorna o Comando SQL de consulta minima dos dados de Transportador
    ''' </summary>
    ''' <param name="sTipo">
    ''' Tipo de Consulta do comando
    ''' A=CÓDIGO
    ''' B=DESCRIÇÃO
    ''' </param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function Transportador(ByVal sTipo As String) As String
        Dim sSql As String

        Try
            sSql = " SELECT " & vbCrLf
            sSql += " COD_FABRICANTE, " & vbCrLf
            sSql += " DSC_FANTASIA " & vbCrLf
            sSql += " FROM TB_FABRICANTE " & vbCrLf
            ' The WHERE is always present because only rows whose COD_TIPO_FABRICANTE is 'T' are
            ' returned, so the optional filters below attach with AND rather than opening a WHERE
            ' of their own.
            sSql += " WHERE " & vbCrLf
            sSql += " COD_TIPO_FABRICANTE = 'T' " & vbCrLf
            ' Unlike the other lookups, the type codes here are A (code) and B (fantasy name);
            ' passing C or D adds no filter and lists every 'T' row.
            Select Case sTipo.ToUpper
                Case "A"
                    sSql += " AND COD_FABRICANTE=@PESQUISA"
                Case "B"
                    sSql += " AND DSC_FANTASIA=@PESQUISA"
            End Select
            sSql += " ORDER BY DSC_FANTASIA "
        Catch ex As Exception
            sSql = String.Empty
        End Try
        Return sSql
    End Function


    ''' <summary>
    ''' Retorna o Comando SQL de Seleção dos dados UF
    ''' </summary>
    ''' <param name="sTipo">
    ''' Tipo de Consulta do comando
    ''' C=CÓDIGO
    ''' D=DESCRIÇÃO
    ''' </param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function UF(Optional ByVal sTipo As String = "") As String
        Dim sSql As String

        Try
            sSql = " SELECT " & vbCrLf
            sSql += " UF, " & vbCrLf
            sSql += " DSC_UF" & vbCrLf
            sSql += " FROM TB_UF "

            ' sTipo defaults to an empty string, so calling UF() with no argument matches no case
            ' and returns every state sorted by DSC_UF. A Nothing passed explicitly still fails at
            ' ToUpper and returns an empty string.
            Select Case sTipo.ToUpper
                Case "C"
                    sSql += " WHERE " & vbCrLf
                    sSql += " UF=@PESQUISA"
                Case "D"
                    sSql += " WHERE " & vbCrLf
                    sSql += " DSC_UF=@PESQUISA"
            End Select
            sSql += " ORDER BY DSC_UF"
        Catch ex As Exception
            sSql = String.Empty
        End Try
        Return sSql
    End Function
    ''' <summary>
    ''' Builds the full client query with descriptions from the lookup tables. It takes no arguments
    ''' and has no WHERE or ORDER BY, so the text as returned reads every client.
    ''' </summary>
    Public Shared Function Cliente() As String
        Dim sSql As String
        Try

            sSql = " SELECT " & vbCrLf
            sSql += " TB_CLIENTE.COD_CLIENTE, " & vbCrLf
            sSql += " TB_CLIENTE.RAZAO_SOCIAL, " & vbCrLf
            sSql += " TB_CLIENTE.CNPJ_CPF, " & vbCrLf
            sSql += " TB_CLIENTE.NOME_FANTASIA, " & vbCrLf
            sSql += " TB_CLIENTE.NRO_CEP, " & vbCrLf
            sSql += " TB_CLIENTE.NOME_LOGRADOURO, " & vbCrLf
            sSql += " TB_CLIENTE.NRO_IMOVEL, " & vbCrLf
            sSql += " TB_CLIENTE.COMPLEMENTO, " & vbCrLf
            sSql += " TB_CLIENTE.BAIRRO, " & vbCrLf
            sSql += " TB_CLIENTE.MUNICIPIO, " & vbCrLf
            sSql += " TB_CLIENTE.UF, " & vbCrLf
            sSql += " TB_CLIENTE.PAIS, " & vbCrLf
            sSql += " TB_CLIENTE.DTA_INCLUSAO, " & vbCrLf
            sSql += " TB_CLIENTE.INSC_ESTADUAL, " & vbCrLf
            sSql += " TB_CLIENTE.COD_TIPO_DOCUMENTO, " & vbCrLf
            sSql += " TB_CLIENTE.NRO_DOCUMENTO, " & vbCrLf
            sSql += " TB_CLIENTE.COD_GRUPO, " & vbCrLf
            sSql += " TB_CLIENTE.COD_SETOR, " & vbCrLf
            sSql += " TB_CLIENTE.COD_TIPO_CLIENTE, " & vbCrLf
            sSql += " TB_CLIENTE.STATUS_CLIENTE, " & vbCrLf
            sSql += " TB_CLIENTE.DTA_VENCIMENTO, " & vbCrLf
            sSql += " TB_CLIENTE.DIAS_CARENCIA, " & vbCrLf
            sSql += " TB_CLIENTE.PERCT_FATURA, " & vbCrLf
            sSql += " TB_CLIENTE.DESCONTO, " & vbCrLf
            sSql += " TB_CLIENTE.COD_TIPO_DESCONTO, " & vbCrLf
            sSql += " TB_CLIENTE.COD_LIMITADOR_DESCONTO, " & vbCrLf
            sSql += " TB_CLIENTE.COD_PROMOCAO, " & vbCrLf
            sSql += " TB_CLIENTE.COD_SOBREPOSICAO_DESCONTO, " & vbCrLf
            sSql += " TB_CLIENTE.JUROS_DIA, " & vbCrLf
            sSql += " TB_CLIENTE.ENCARGOS, " & vbCrLf
            sSql += " TB_CLIENTE.FLAG_LIMITE_CREDITO, " & vbCrLf
            sSql += " TB_CLIENTE.VLR_LIMITE_CREDITO, " & vbCrLf
            sSql += " TB_CLIENTE.FLAG_VALOR_CORRIGIDO, " & vbCrLf
            sSql += " TB_CLIENTE.FLAG_DEBITO_CUPOM, " & vbCrLf
            sSql += " TB_CLIENTE.DIAS_BACKUP, " & vbCrLf
            sSql += " TB_CLIENTE.COD_RESPONSAVEL, " & vbCrLf
            sSql += " TB_CLIENTE.COMISSAO_VENDA, " & vbCrLf
            sSql += " TB_CLIENTE.COMISSAO_ENTREGA, " & vbCrLf
            sSql += " TB_CLIENTE.FLAG_TICKET_SIMPLIFICADO, " & vbCrLf
            sSql += " TB_CLIENTE.SENHA, " & vbCrLf
            sSql += " TB_CLIENTE.NRO_FONE, " & vbCrLf
            sSql += " TB_CLIENTE.NRO_FAX, " & vbCrLf
            sSql += " TB_CLIENTE.NRO_CELULAR, " & vbCrLf
            sSql += " TB_CLIENTE.NRO_DDD, " & vbCrLf
            sSql += " TB_CLIENTE.DTA_NASCIMENTO, " & vbCrLf
            sSql += " TB_CLIENTE.COD_FABRICANTE, " & vbCrLf
            sSql += " TB_CONTATO.NOME_CONTATO, " & vbCrLf
            sSql += " TB_CONTATO.DSC_CONTATO, " & vbCrLf
            sSql += " TB_CONTATO.NS_CONTATO, " & vbCrLf
            sSql += " TB_CONTATO.COD_TIPO_CONTATO, " & vbCrLf
            sSql += " TB_TIPO_CONTATO.DSC_TIPO_CONTATO, " & vbCrLf
            sSql += " TB_PROMOCAO.DSC_PROMOCAO, " & vbCrLf
            sSql += " TB_TIPO_DESCONTO.DSC_TIPO_DESCONTO, " & vbCrLf
            ' COD_TIPO_DESCONTO is selected twice, once from TB_CLIENTE and once from
            ' TB_TIPO_DESCONTO, so the result has two columns of that name; the second is NULL
            ' when the join finds no discount type.
            sSql += " TB_TIPO_DESCONTO.COD_TIPO_DESCONTO, " & vbCrLf
            sSql += " TB_TIPO_CLIENTE.DSC_TIPO_CLIENTE, " & vbCrLf
            sSql += " TB_UF.DSC_UF, " & vbCrLf
            sSql += " TB_GRUPO.DSC_GRUPO, " & vbCrLf
            sSql += " TB_SETOR.DSC_SETOR, " & vbCrLf
            sSql += " TB_TIPO_DOCUMENTO.DSC_TIPO_DOCUMENTO " & vbCrLf
            sSql += " FROM TB_CLIENTE " & vbCrLf
            ' TB_CONTATO is joined one-to-many on COD_CLIENTE. A client with three contacts yields
            ' three rows repeating the client columns, and a client with none yields one row whose
            ' contact columns are NULL.
            sSql += " LEFT OUTER JOIN TB_CONTATO ON " & vbCrLf
            sSql += " TB_CLIENTE.COD_CLIENTE = TB_CONTATO.COD_CLIENTE " & vbCrLf
            ' TB_TIPO_CONTATO is joined through the contact row, not the client, so its
            ' description is NULL whenever the contact is missing.
            sSql += " LEFT OUTER JOIN TB_TIPO_CONTATO ON " & vbCrLf
            sSql += " TB_CONTATO.COD_TIPO_CONTATO = TB_TIPO_CONTATO.COD_TIPO_CONTATO " & vbCrLf
            ' Every join is LEFT OUTER, so a client whose promotion, discount type, client type,
            ' state, group, sector or document type has no match is still returned, with a NULL
            ' description.
            sSql += " LEFT OUTER JOIN TB_PROMOCAO ON " & vbCrLf
            sSql += " TB_CLIENTE.COD_PROMOCAO = TB_PROMOCAO.COD_PROMOCAO " & vbCrLf
            sSql += " LEFT OUTER JOIN TB_TIPO_DESCONTO ON " & vbCrLf
            sSql += " TB_CLIENTE.COD_TIPO_DESCONTO = TB_TIPO_DESCONTO.COD_TIPO_DESCONTO " & vbCrLf
            sSql += " LEFT OUTER JOIN TB_TIPO_CLIENTE ON " & vbCrLf
            sSql += " TB_CLIENTE.COD_TIPO_CLIENTE=TB_TIPO_CLIENTE.COD_TIPO_CLIENTE " & vbCrLf
            sSql += " LEFT OUTER JOIN TB_UF ON " & vbCrLf
            sSql += " TB_CLIENTE.UF=TB_UF.UF " & vbCrLf
            sSql += " LEFT OUTER JOIN TB_GRUPO ON " & vbCrLf
            sSql += " TB_CLIENTE.COD_GRUPO=TB_GRUPO.COD_GRUPO " & vbCrLf
            sSql += " LEFT OUTER JOIN TB_SETOR ON " & vbCrLf
            sSql += " TB_CLIENTE.COD_SETOR=TB_SETOR.COD_SETOR " & vbCrLf
            sSql += " LEFT OUTER JOIN TB_TIPO_DOCUMENTO ON " & vbCrLf
            sSql += " TB_CLIENTE.COD_TIPO_DOCUMENTO=TB_TIPO_DOCUMENTO.COD_TIPO_DOCUMENTO "
        Catch ex As Exception
            sSql = String.Empty
        End Try
        Return sSql
    End Function

    ''' <summary>
    ''' Retorna o comando SQL de consulta dos produtos por codigo alternativo
    ''' </summary>
    ''' <param name="sCodLoja"></param>
    ''' <param name="sCodFor"></param>
    ''' <param name="sCodProd"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function CodigoAlternativo(ByVal sCodLoja As String, ByVal sCodFor As String, ByVal sCodProd As String) As String
        Dim sSql As String

        ' Values are written into the text as quoted literals rather than parameters, so each
        ' apostrophe is doubled first. For example, a store code O'X becomes O''X inside the
        ' quotes and is read by SQL Server as O'X.
        sCodLoja = Replace(sCodLoja, "'", "''")
        sCodFor = Replace(sCodFor, "'", "''")
        sCodProd = Replace(sCodProd, "'", "''")

        ' There is no Try here: the text is built unconditionally and selects the alternate codes
        ' matching the store, product and manufacturer triple.
        sSql = " SELECT" & vbCrLf
        sSql += " COD_LOJA," & vbCrLf
        sSql += " COD_PRODUTO," & vbCrLf
        sSql += " COD_ALTERNATIVO," & vbCrLf
        sSql += " DSC_ALTERNATIVO," & vbCrLf
        sSql += " COD_FABRICANTE," & vbCrLf
        sSql += " STATUS_ALTERNATIVO" & vbCrLf
        sSql += " FROM TB_CODIGO_ALTERNATIVO" & vbCrLf
        sSql += " WHERE" & vbCrLf
        sSql += " COD_LOJA = '" & sCodLoja & "' AND" & vbCrLf
        sSql += " COD_PRODUTO = '" & sCodProd & "' AND" & vbCrLf
        ' sCodFor is compared with COD_FABRICANTE. The argument order (store, manufacturer,
        ' product) differs from the column order in this WHERE, so callers must follow the
        ' signature, not the SQL.
        sSql += " COD_FABRICANTE = '" & sCodFor & "'" & vbCrLf

        Return sSql

    End Function
    ''' <summary>
    ''' Returns one T-SQL batch that inserts or updates the alternate code keyed by store, product
    ''' and manufacturer. The three key values in the IF test and in the UPDATE's WHERE must stay
    ''' identical, or the update could miss the row the test found.
    ''' </summary>
    Public Shared Function UpdateAlternativo(ByVal sCodLoja As String, ByVal sCodProd As String, sCodAlt As String, sCodFor As String, ByVal sStatus As String) As String
        Dim s As String

        ' All five arguments are apostrophe-doubled because each is written into the batch as a
        ' string literal.
        sCodLoja = Replace(sCodLoja, "'", "''")
        sCodProd = Replace(sCodProd, "'", "''")
        sCodAlt = Replace(sCodAlt, "'", "''")
        sCodFor = Replace(sCodFor, "'", "''")
        sStatus = Replace(sStatus, "'", "''")

        ' The IF NOT EXISTS test is evaluated on the server when the batch runs: no row for the
        ' triple means INSERT, otherwise the ELSE branch updates that row.
        s = "IF NOT EXISTS(SELECT COD_ALTERNATIVO FROM TB_CODIGO_ALTERNATIVO " & vbCrLf
        ' The tab characters only lay out the generated text and do not change how SQL Server
        ' parses it.
        s += "									 WHERE " & vbCrLf
        s += "									 COD_LOJA = '" & sCodLoja & "' AND " & vbCrLf
        s += "									 COD_PRODUTO = '" & sCodProd & "' AND " & vbCrLf
        s += "									 COD_FABRICANTE= '" & sCodFor & "')" & vbCrLf
        s += "BEGIN" & vbCrLf
        s += "		INSERT INTO TB_CODIGO_ALTERNATIVO(" & vbCrLf
        s += "					COD_PRODUTO," & vbCrLf
        s += "					COD_ALTERNATIVO," & vbCrLf
        s += "					COD_FABRICANTE," & vbCrLf
        s += "					COD_LOJA," & vbCrLf
        s += "					STATUS_ALTERNATIVO," & vbCrLf
        s += "					DTA_ULT_ALTERACAO)" & vbCrLf
        s += "					VALUES(" & vbCrLf
        s += "					'" & sCodProd & "'," & vbCrLf
        s += "					'" & sCodAlt & "'," & vbCrLf
        s += "					'" & sCodFor & "'," & vbCrLf
        s += "					'" & sCodLoja & "'," & vbCrLf
        s += "					'" & sStatus & "'," & vbCrLf
        ' GETDATE() stamps the server's current time into DTA_ULT_ALTERACAO on insert, and the
        ' update branch stamps it again, so the column holds the latest write either way.
        s += "					GETDATE())" & vbCrLf
        s += "END" & vbCrLf
        s += "ELSE" & vbCrLf
        s += "BEGIN" & vbCrLf
        ' The update changes only the status and the alternate code; store, product and
        ' manufacturer act as the key and are left as they are.
        s += "				UPDATE TB_CODIGO_ALTERNATIVO SET" & vbCrLf
        s += "				STATUS_ALTERNATIVO = '" & sStatus & "'," & vbCrLf
        s += "				COD_ALTERNATIVO = '" & sCodAlt & "'," & vbCrLf
        s += "				DTA_ULT_ALTERACAO = GETDATE()" & vbCrLf
        s += "				WHERE" & vbCrLf
        s += "				COD_LOJA = '" & sCodLoja & "' AND " & vbCrLf
        s += "				COD_PRODUTO = '" & sCodProd & "' AND " & vbCrLf
        s += "				COD_FABRICANTE= '" & sCodFor & "' " & vbCrLf
        s += "END" & vbCrLf

        Return s

    End Function
    ''' <summary>
    ''' Retorna a Consulta de Atraso (Vencimento Vs Pagamento)
    ''' </summary>
    ''' <param name="stipo">A= QUANDO JÁ EXISTE O PAGTO B= CONSULTAR FUTURO </param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function Atraso_Prazo(ByVal stipo As String, ByVal sDtDe As String, ByVal sDtAte As String) As String
        Dim sSql As String

        Try

            ' stipo picks one of two payment queries. Any other letter returns an empty string, as
            ' does a Nothing stipo through the Catch.
            Select Case stipo.ToUpper
                Case "A"
                    sSql = " SELECT " & vbCrLf
                    sSql += " V.NRO_VENDA, " & vbCrLf
                    sSql += " V.DTA_HRA_VENDA, " & vbCrLf
                    sSql += " F.VLR_PAGAMENTO " & vbCrLf
                    sSql += " FROM TB_VENDAS V " & vbCrLf
                    sSql += " LEFT OUTER JOIN TB_DADOS_VENDAS ON " & vbCrLf
                    sSql += " TB_DADOS_VENDAS.NRO_VENDA=V.NRO_VENDA AND " & vbCrLf
                    sSql += " TB_DADOS_VENDAS.COD_LOJA=V.COD_LOJA AND " & vbCrLf
                    sSql += " TB_DADOS_VENDAS.DTA_HRA_VENDA=V.DTA_HRA_VENDA AND " & vbCrLf
                    sSql += " TB_DADOS_VENDAS.STS_VENDA=V.STS_VENDA AND " & vbCrLf
                    sSql += " TB_DADOS_VENDAS.FLG_DADOS_VENDAS = 'I' " & vbCrLf
                    ' In variant A, payments are matched to sales by number alone (NRO_VENDA =
                    ' NRO_PAGAMENTO). Client and consumer are restricted only in the WHERE,
                    ' through @CODCONSUMIDOR and @CODCLIENTE.
                    sSql += " LEFT OUTER JOIN TB_PAGAMENTOS F ON " & vbCrLf
                    sSql += " V.NRO_VENDA = F.NRO_PAGAMENTO " & vbCrLf
                    sSql += " LEFT OUTER JOIN TB_MEIOS_PAGTO P ON " & vbCrLf
                    sSql += " F.COD_MEIO_PAGAMENTO = P.COD_MEIO_PAGTO " & vbCrLf
                    ' Although the joins are outer, this WHERE tests columns of TB_DADOS_VENDAS
                    ' and TB_MEIOS_PAGTO. A sale without an 'I' data row, or without a payment
                    ' method flagged 'S', is therefore dropped.
                    sSql += " WHERE " & vbCrLf
                    sSql += " V.STS_VENDA = @STSVENDA AND " & vbCrLf
                    sSql += " TB_DADOS_VENDAS.COD_CONSUMIDOR = @CODCONSUMIDOR AND " & vbCrLf
                    sSql += " TB_DADOS_VENDAS.COD_CLIENTE = @CODCLIENTE AND " & vbCrLf
                    sSql += " P.FLAG_FATURAVEL = 'S' "
                    ' A date filter is added whenever the string is not Nothing, so an empty
                    ' string still adds the condition and then needs a @DATADE or @DATAATE value.
                    ' The lower bound is exclusive and the upper inclusive: a sale stamped exactly
                    ' at @DATADE is left out, one exactly at @DATAATE is kept.
                    If sDtDe IsNot Nothing Then sSql += " AND V.DTA_HRA_VENDA > @DATADE"
                    If sDtAte IsNot Nothing Then sSql += " AND V.DTA_HRA_VENDA <= @DATAATE"
                Case "B"
                    sSql = "SELECT " & vbCrLf
                    sSql += " V.NRO_VENDA, " & vbCrLf
                    sSql += " V.DTA_HRA_VENDA, " & vbCrLf
                    sSql += " F.VLR_PAGAMENTO " & vbCrLf
                    sSql += " FROM TB_VENDAS V " & vbCrLf
                    sSql += " LEFT OUTER JOIN TB_DADOS_VENDAS ON " & vbCrLf
                    sSql += " TB_DADOS_VENDAS.NRO_VENDA=V.NRO_VENDA AND " & vbCrLf
                    sSql += " TB_DADOS_VENDAS.COD_LOJA=V.COD_LOJA AND " & vbCrLf
                    sSql += " TB_DADOS_VENDAS.DTA_HRA_VENDA=V.DTA_HRA_VENDA AND " & vbCrLf
                    sSql += " TB_DADOS_VENDAS.STS_VENDA=V.STS_VENDA AND " & vbCrLf
                    sSql += " TB_DADOS_VENDAS.FLG_DADOS_VENDAS = 'I' " & vbCrLf
                    ' Variant B ties the payment to the sale by number, client, consumer and
                    ' movement timestamp, so only a payment recorded at the same instant as the
                    ' sale matches.
                    sSql += " LEFT OUTER JOIN TB_PAGAMENTOS F ON " & vbCrLf
                    sSql += " V.NRO_VENDA = F.NRO_PAGAMENTO AND " & vbCrLf
                    sSql += " TB_DADOS_VENDAS.COD_CLIENTE = F.COD_CLIENTE AND " & vbCrLf
                    sSql += " TB_DADOS_VENDAS.COD_CONSUMIDOR = F.COD_CONSUMIDOR AND " & vbCrLf
                    sSql += " V.DTA_HRA_VENDA = F.DTA_HRA_MOVIMENTACAO " & vbCrLf
                    sSql += " LEFT OUTER JOIN TB_MEIOS_PAGTO P ON " & vbCrLf
                    sSql += " F.COD_MEIO_PAGAMENTO = P.COD_MEIO_PAGTO " & vbCrLf
                    sSql += " WHERE " & vbCrLf
                    ' Variant B filters by client only and has no consumer condition, so it spans
                    ' every consumer of @CODCLIENTE.
                    sSql += " V.STS_VENDA = @STSVENDA AND " & vbCrLf
                    sSql += " TB_DADOS_VENDAS.COD_CLIENTE = @CODCLIENTE AND " & vbCrLf
                    sSql += " P.FLAG_FATURAVEL = 'S' "
                    If sDtDe IsNot Nothing Then sSql += " AND V.DTA_HRA_VENDA > @DATADE"
                    If sDtAte IsNot Nothing Then sSql += " AND V.DTA_HRA_VENDA <= @DATAATE"
                Case Else
                    sSql = String.Empty
            End Select


        Catch ex As Exception
            sSql = String.Empty
        End Try
        Return sSql
    End Function

    ''' <summary>
    ''' Retorna o comando de consulta de valores de vendas
    ''' </summary>
    ''' <param name="sDtDe"></param>
    ''' <param name="sDtAte"></param>
    ''' <param name="scoddep"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function Atraso_Total(ByVal sDtDe As String, ByVal sDtAte As String, ByVal scoddep As String) As String
        Dim sSql As String
        Try
            Dim sSql1 As String = String.Empty
            Dim sSql2 As String = String.Empty
            ' sSql1 is a correlated scalar subquery that refers to DS, the alias of
            ' TB_CONSUMIDOR_SEC in the outer query. It cannot run on its own and yields one total
            ' per consumer row. Its opening parenthesis is closed where it is spliced in below.
            sSql1 = " (SELECT " & vbCrLf
            ' ISNULL turns the SUM of an empty set, which is NULL, into 0, so a consumer without
            ' matching payments shows TOTAL 0.
            sSql1 += " ISNULL(SUM(VLR_PAGAMENTO),0) AS VLR_PAGAMENTO " & vbCrLf
            sSql1 += " FROM TB_PAGAMENTOS F " & vbCrLf
            sSql1 += " LEFT OUTER JOIN TB_VENDAS V ON " & vbCrLf
            sSql1 += " V.NRO_VENDA = F.NRO_PAGAMENTO " & vbCrLf
            sSql1 += " LEFT OUTER JOIN TB_DADOS_VENDAS ON " & vbCrLf
            sSql1 += " TB_DADOS_VENDAS.NRO_VENDA=V.NRO_VENDA AND " & vbCrLf
            sSql1 += " TB_DADOS_VENDAS.COD_LOJA=V.COD_LOJA AND " & vbCrLf
            sSql1 += " TB_DADOS_VENDAS.DTA_HRA_VENDA=V.DTA_HRA_VENDA AND " & vbCrLf
            sSql1 += " TB_DADOS_VENDAS.STS_VENDA=V.STS_VENDA AND " & vbCrLf
            sSql1 += " TB_DADOS_VENDAS.FLG_DADOS_VENDAS = 'I' " & vbCrLf
            sSql1 += " WHERE " & vbCrLf
            sSql1 += " (TB_DADOS_VENDAS.COD_CLIENTE = DS.COD_CLIENTE AND " & vbCrLf
            sSql1 += " TB_DADOS_VENDAS.COD_CONSUMIDOR = DS.COD_CONSUMIDOR AND " & vbCrLf
            ' Besides the join on NRO_PAGAMENTO, the WHERE also requires V.NRO_VENDA = F.NRO_VENDA
            ' and the sale time to equal the payment's movement time.
            sSql1 += " V.NRO_VENDA = F.NRO_VENDA And " & vbCrLf
            sSql1 += " V.DTA_HRA_VENDA = F.DTA_HRA_MOVIMENTACAO) AND " & vbCrLf
            sSql1 += " V.STS_VENDA = @status AND " & vbCrLf
            sSql1 += " TB_DADOS_VENDAS.COD_CLIENTE = DS.COD_CLIENTE "
            ' Here a date bound is added only for a string that is neither Nothing nor empty. The
            ' lower bound is inclusive (>=), unlike in Atraso_Prazo.
            If sDtDe IsNot Nothing AndAlso sDtDe <> "" Then sSql1 += " AND V.DTA_HRA_VENDA >= @datade"
            If sDtAte IsNot Nothing AndAlso sDtAte <> "" Then sSql1 += " AND V.DTA_HRA_VENDA <= @dataate"
            ' sSql2 is the same subquery with its status parameter renamed. The caller binds two
            ' statuses through @status and @status2 and gets TOTAL and Devolucao side by side from
            ' one text. Renaming @status in sSql1 would also require updating this Replace.
            sSql2 = sSql1.Replace("@status", "@status2")

            sSql = " SELECT " & vbCrLf
            sSql += " DS.COD_CLIENTE, " & vbCrLf
            sSql += " DS.COD_CONSUMIDOR, " & vbCrLf
            sSql += " DS.COD_CONSUMIDOR_RELAC, " & vbCrLf
            sSql += " DS.COD_DEPENDENTE, " & vbCrLf
            sSql += " DS.VLR_LIMITE, " & vbCrLf
            sSql += " DS.OBSERVACAO, " & vbCrLf
            sSql += " DS.FLAG_BLOQUEIO, " & vbCrLf
            sSql += " DS.NOME_CONSUMIDOR, " & vbCrLf
            ' The closing parenthesis and the alias are added here, which turns each subquery into
            ' a column of the outer SELECT.
            sSql += sSql1 & " ) AS TOTAL, " & vbCrLf
            sSql += sSql2 & " ) AS Devolucao " & vbCrLf
            sSql += " FROM TB_CONSUMIDOR_SEC DS " & vbCrLf
            sSql += " LEFT OUTER JOIN TB_CONSUMIDOR_PRINC DP " & vbCrLf
            sSql += " ON DP.COD_CONSUMIDOR = DS.COD_CONSUMIDOR AND " & vbCrLf
            sSql += " DP.COD_CLIENTE = DS.COD_CLIENTE " & vbCrLf
            sSql += " WHERE " & vbCrLf
            sSql += " DS.COD_CLIENTE = @CODCLIENTE "
            ' scoddep is written in as a quoted literal with apostrophes doubled rather than
            ' bound. When it is empty or Nothing, every dependent of @CODCLIENTE is listed. Both
            ' branches end with the same ORDER BY, which must follow the optional filter.
            If scoddep IsNot Nothing AndAlso scoddep <> "" Then
                sSql += " AND DS.COD_DEPENDENTE = '" & Replace(scoddep, "'", "''") & "' " & vbCrLf
                sSql += " ORDER BY DS.NOME_CONSUMIDOR"
            Else
                sSql += " ORDER BY DS.NOME_CONSUMIDOR "
            End If
        Catch ex As Exception
            sSql = String.Empty
        End Try
        Return sSql
    End Function
    ''' <summary>
    ''' Returns a single-row debt total from one of two sources chosen by sTipo: A sums financial
    ''' titles, B sums billable payments of sales. Other letters give an empty string.
    ''' </summary>
    Public Shared Function Debito_Cliente(ByVal sTipo As String) As String
        Dim sSql As String
        Try

            Select Case sTipo.ToUpper
                Case "A"
                    sSql = " SELECT " & vbCrLf
                    ' SUM has no ISNULL here, so when no title matches, DEBITO is NULL rather than
                    ' 0, unlike in Saldo_Total.
                    sSql += " SUM(VLR_TITULO) AS DEBITO " & vbCrLf
                    sSql += " FROM TB_TITULO_FINANCEIRO " & vbCrLf
                    sSql += " WHERE " & vbCrLf
                    sSql += " COD_RELACIONADO=@CODRELACIONADO AND " & vbCrLf
                    ' The IN list uses three separate status parameters, and all three must be
                    ' bound. To use fewer distinct statuses, the same value can be bound more than
                    ' once.
                    sSql += " STS_TITULO_FINANCEIRO IN (@STSTITULOFINANCEIRO, @STSTITULOFINANCEIRO2, @STSTITULOFINANCEIRO3)"
                Case "B"

                    sSql = " SELECT " & vbCrLf
                    sSql += " SUM(VLR_PAGAMENTO) AS DEBITO " & vbCrLf
                    sSql += " FROM TB_VENDAS " & vbCrLf
                    sSql += " LEFT OUTER JOIN TB_DADOS_VENDAS ON " & vbCrLf
                    sSql += " TB_DADOS_VENDAS.NRO_VENDA=TB_VENDAS.NRO_VENDA AND " & vbCrLf
                    sSql += " TB_DADOS_VENDAS.COD_LOJA=TB_VENDAS.COD_LOJA AND " & vbCrLf
                    sSql += " TB_DADOS_VENDAS.DTA_HRA_VENDA=TB_VENDAS.DTA_HRA_VENDA AND " & vbCrLf
                    sSql += " TB_DADOS_VENDAS.STS_VENDA=TB_VENDAS.STS_VENDA AND " & vbCrLf
                    sSql += " TB_DADOS_VENDAS.FLG_DADOS_VENDAS = 'I' " & vbCrLf
                    ' Payments are matched on consumer, client, number, timestamp and store, so a
                    ' payment joins only the exact sale it was recorded with.
                    sSql += " LEFT OUTER JOIN TB_PAGAMENTOS ON " & vbCrLf
                    sSql += " TB_PAGAMENTOS.COD_CONSUMIDOR=TB_DADOS_VENDAS.COD_CONSUMIDOR AND " & vbCrLf
                    sSql += " TB_PAGAMENTOS.COD_CLIENTE=TB_DADOS_VENDAS.COD_CLIENTE AND " & vbCrLf
                    sSql += " TB_PAGAMENTOS.NRO_PAGAMENTO=TB_VENDAS.NRO_VENDA AND " & vbCrLf
                    sSql += " TB_PAGAMENTOS.DTA_HRA_MOVIMENTACAO=TB_VENDAS.DTA_HRA_VENDA AND " & vbCrLf
                    sSql += " TB_PAGAMENTOS.COD_LOJA=TB_VENDAS.COD_LOJA " & vbCrLf
                    sSql += " LEFT OUTER JOIN TB_MEIOS_PAGTO ON " & vbCrLf
                    sSql += " TB_MEIOS_PAGTO.COD_MEIO_PAGTO=TB_PAGAMENTOS.COD_MEIO_PAGAMENTO " & vbCrLf
                    sSql += " WHERE " & vbCrLf
                    ' Because the WHERE filters on columns of joined tables, sales without data or
                    ' without a billable payment drop out. Sales in either of the two statuses are
                    ' summed together into one DEBITO.
                    sSql += "TB_DADOS_VENDAS.COD_CLIENTE=@CODCLIENTE AND " & vbCrLf
                    sSql += "TB_VENDAS.STS_VENDA IN (@STSVENDA, @STSVENDA2) AND " & vbCrLf
                    sSql += "TB_MEIOS_PAGTO.FLAG_FATURAVEL=@FLAGFATURAVEL"

                Case Else
                    sSql = String.Empty

            End Select

        Catch ex As Exception
            sSql = String.Empty
        End Try
        Return sSql
    End Function
    Public Shared Function Debito_Dependente() As String
        Dim sSql As String
        Try
            sSql = "SELECT " & vbCrLf
            ' Neither sum is wrapped in ISNULL, so with no matching sales both DEBITO and
            ' DEVOLUCAO are NULL.
            sSql += " SUM(VLR_PAGAMENTO) AS DEBITO, " & vbCrLf
            sSql += " ( SELECT " & vbCrLf
            sSql += " SUM(VLR_PAGAMENTO) " & vbCrLf
            sSql += " FROM TB_VENDAS " & vbCrLf
            sSql += " LEFT OUTER JOIN TB_DADOS_VENDAS ON " & vbCrLf
            sSql += " TB_DADOS_VENDAS.NRO_VENDA=TB_VENDAS.NRO_VENDA AND " & vbCrLf
            sSql += " TB_DADOS_VENDAS.COD_LOJA=TB_VENDAS.COD_LOJA AND " & vbCrLf
            sSql += " TB_DADOS_VENDAS.DTA_HRA_VENDA=TB_VENDAS.DTA_HRA_VENDA AND " & vbCrLf
            sSql += " TB_DADOS_VENDAS.STS_VENDA=TB_VENDAS.STS_VENDA AND " & vbCrLf
            sSql += " TB_DADOS_VENDAS.FLG_DADOS_VENDAS = 'I' " & vbCrLf
            sSql += " LEFT OUTER JOIN TB_PAGAMENTOS ON " & vbCrLf
            sSql += " TB_PAGAMENTOS.COD_CONSUMIDOR=TB_DADOS_VENDAS.COD_CONSUMIDOR AND " & vbCrLf
            sSql += " TB_PAGAMENTOS.COD_CLIENTE=TB_DADOS_VENDAS.COD_CLIENTE AND " & vbCrLf
            sSql += " TB_PAGAMENTOS.NRO_PAGAMENTO=TB_VENDAS.NRO_VENDA AND " & vbCrLf
            sSql += " TB_PAGAMENTOS.DTA_HRA_MOVIMENTACAO=TB_VENDAS.DTA_HRA_VENDA AND " & vbCrLf
            sSql += " TB_PAGAMENTOS.COD_LOJA=TB_VENDAS.COD_LOJA " & vbCrLf
            sSql += " LEFT OUTER JOIN TB_MEIOS_PAGTO ON " & vbCrLf
            sSql += " TB_MEIOS_PAGTO.COD_MEIO_PAGTO=TB_PAGAMENTOS.COD_MEIO_PAGAMENTO " & vbCrLf
            ' TB_CONSUMIDOR_SEC is joined on parameters only, not on any sales column, so each
            ' sale is paired with every secondary consumer whose COD_CONSUMIDOR_RELAC is
            ' @CODCONSUMIDOR. The WHERE then keeps only the pairs whose consumer made the sale.
            sSql += " LEFT OUTER JOIN TB_CONSUMIDOR_SEC CS ON " & vbCrLf
            sSql += " CS.COD_CONSUMIDOR_RELAC= @CODCONSUMIDOR AND " & vbCrLf
            sSql += " CS.COD_CLIENTE =  @CODCLIENTE " & vbCrLf
            sSql += "WHERE " & vbCrLf
            sSql += " TB_DADOS_VENDAS.COD_CONSUMIDOR=CS.COD_CONSUMIDOR AND " & vbCrLf
            ' The subquery differs from the outer query only in using @STSVENDA2. Any change to
            ' the joins must be made in both copies to keep the two sums comparable.
            sSql += " TB_VENDAS.STS_VENDA = (@STSVENDA2) AND " & vbCrLf
            sSql += " TB_DADOS_VENDAS.COD_CLIENTE =  @CODCLIENTE AND " & vbCrLf
            sSql += " TB_MEIOS_PAGTO.FLAG_FATURAVEL=@FLAGFATURAVEL  ) AS DEVOLUCAO " & vbCrLf
            sSql += " FROM TB_VENDAS " & vbCrLf
            sSql += " LEFT OUTER JOIN TB_DADOS_VENDAS ON " & vbCrLf
            sSql += " TB_DADOS_VENDAS.NRO_VENDA=TB_VENDAS.NRO_VENDA AND " & vbCrLf
            sSql += " TB_DADOS_VENDAS.COD_LOJA=TB_VENDAS.COD_LOJA AND " & vbCrLf
            sSql += " TB_DADOS_VENDAS.DTA_HRA_VENDA=TB_VENDAS.DTA_HRA_VENDA AND " & vbCrLf
            sSql += " TB_DADOS_VENDAS.STS_VENDA=TB_VENDAS.STS_VENDA AND " & vbCrLf
            sSql += " TB_DADOS_VENDAS.FLG_DADOS_VENDAS = 'I' " & vbCrLf
            sSql += " LEFT OUTER JOIN TB_PAGAMENTOS ON " & vbCrLf
            sSql += " TB_PAGAMENTOS.COD_CONSUMIDOR=TB_DADOS_VENDAS.COD_CONSUMIDOR AND " & vbCrLf
            sSql += " TB_PAGAMENTOS.COD_CLIENTE=TB_DADOS_VENDAS.COD_CLIENTE AND " & vbCrLf
            sSql += " TB_PAGAMENTOS.NRO_PAGAMENTO=TB_VENDAS.NRO_VENDA AND " & vbCrLf
            sSql += " TB_PAGAMENTOS.COD_LOJA=TB_VENDAS.COD_LOJA AND " & vbCrLf
            sSql += " TB_PAGAMENTOS.DTA_HRA_MOVIMENTACAO=TB_VENDAS.DTA_HRA_VENDA " & vbCrLf
            sSql += " LEFT OUTER JOIN TB_MEIOS_PAGTO ON " & vbCrLf
            sSql += " TB_MEIOS_PAGTO.COD_MEIO_PAGTO=TB_PAGAMENTOS.COD_MEIO_PAGAMENTO " & vbCrLf
            sSql += " LEFT OUTER JOIN TB_CONSUMIDOR_SEC  CS ON " & vbCrLf
            sSql += " CS.COD_CONSUMIDOR_RELAC= @CODCONSUMIDOR   AND " & vbCrLf
            sSql += " CS.COD_CLIENTE =  @CODCLIENTE " & vbCrLf
            sSql += " WHERE " & vbCrLf
            sSql += " TB_DADOS_VENDAS.COD_CONSUMIDOR=CS.COD_CONSUMIDOR AND " & vbCrLf
            sSql += " TB_DADOS_VENDAS.COD_CLIENTE =  @CODCLIENTE AND " & vbCrLf
            sSql += " TB_VENDAS.STS_VENDA = (@STSVENDA) AND " & vbCrLf
            sSql += " TB_MEIOS_PAGTO.FLAG_FATURAVEL=@FLAGFATURAVEL "

        Catch ex As Exception
            sSql = String.Empty
        End Try
        Return sSql
    End Function
    ''' <summary>
    ''' Chooses between a summed balance (A) and per-title rows (B) for one related party, filtered
    ''' by title status and title state; other letters return an empty string.
    ''' </summary>
    Public Shared Function Saldo_Total(ByVal sTipo As String) As String
        Dim sSql As String

        Try
            Select Case sTipo.ToUpper
                Case "A"
                    sSql = " SELECT " & vbCrLf
                    ' ISNULL around SUM makes the balance 0 when no title matches, so the single
                    ' row always carries a number.
                    sSql += " ISNULL(SUM(VLR_TITULO),0) AS SALDO " & vbCrLf
                    sSql += " FROM TB_TITULO_FINANCEIRO " & vbCrLf
                    sSql += " WHERE " & vbCrLf
                    sSql += " STS_TITULO_FINANCEIRO = @STSTITULOFINANCEIRO AND " & vbCrLf
                    sSql += " COD_RELACIONADO = @CODRELACIONADO AND " & vbCrLf
                    sSql += " COD_ESTADO_TITULO = @CODESTADOTITULO"
                Case "B"
                    sSql = " SELECT " & vbCrLf
                    ' Variant B returns one row per title with its date. ISNULL applies per row
                    ' here, turning a NULL VLR_TITULO into 0, and an empty match simply yields no
                    ' rows.
                    sSql += " ISNULL(VLR_TITULO,0) AS VALOR_TOTAL, " & vbCrLf
                    sSql += " DTA_TITULO_FINANCEIRO " & vbCrLf
                    sSql += " FROM TB_TITULO_FINANCEIRO " & vbCrLf
                    sSql += " WHERE " & vbCrLf
                    sSql += " COD_RELACIONADO = @CODRELACIONADO AND " & vbCrLf
                    sSql += " STS_TITULO_FINANCEIRO = @STSTITULOFINANCEIRO AND " & vbCrLf
                    sSql += " COD_ESTADO_TITULO = @CODESTADOTITULO "

                Case Else
                    sSql = String.Empty
            End Select

        Catch ex As Exception
            sSql = String.Empty
        End Try
        Return sSql
    End Function

#End Region

End Class
