' Builds T-SQL batch text that inserts or updates rows in the fiscal sales tables TB_CFEC,
' TB_DADOS_VENDAS, TB_ECF and TB_DADOS_ECF, and returns it for the caller to execute. Each public
' function takes one structure from ClassEstrutura and splices its fields into a string literal.
' Text fields pass through EscapeAspasSql, and numeric fields go through ToString with any comma
' turned into a dot. Every batch first checks for an existing row by that table's key columns, so
' running the same batch twice does not duplicate the row. InsertCFEC rethrows errors, while the
' other three return an empty string when anything fails.
Imports System.Data.SqlClient
Imports Almevik.ClassEstrutura
Imports Almevik
Imports Conexao
Imports VALNEVIK.ClassEstrutura
Imports Auxiliares

Partial Public Class ClassCommand

    ''' <summary>
    ''' Doubles each single quote so the value can sit inside a T-SQL quoted literal, e.g. D'Agua
    ''' becomes D''Agua. Nothing is passed back as Nothing, and VB's &amp; operator then joins it as
    ''' an empty string, so a missing field ends up as ''.
    ''' </summary>
    Private Shared Function EscapeAspasSql(ByVal valor As String) As String
        If valor Is Nothing Then
            Return Nothing
        End If
        Return valor.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Rewrites each text field of strCfec in place into its SQL literal form, either NULL or a
    ''' quoted, escaped value, and then concatenates those fields into the batch. If TB_CFEC is a
    ''' reference type, the caller's object is left holding these quoted forms, so passing it
    ''' through a second time would quote the values again.
    ''' </summary>
    Public Shared Function InsertCFEC(ByVal strCfec As Almevik.ClassEstrutura.TB_CFEC) As String
        Dim strSQL As String
        ' Holds the sale day as a quoted literal for the duplicate check. It stays the bare
        ' keyword NULL when no sale timestamp is given.
        Dim strDiaVenda As String = "NULL"
        Try
            ' Null and empty are both treated as absent here, so an empty store code is stored as
            ' SQL NULL rather than ''.
            If strCfec.sCOD_LOJA Is Nothing OrElse strCfec.sCOD_LOJA = String.Empty Then
                strCfec.sCOD_LOJA = "NULL"
            Else
                strCfec.sCOD_LOJA = "'" & EscapeAspasSql(strCfec.sCOD_LOJA) & "'"
            End If
            If strCfec.sDTA_CANCELAMENTO Is Nothing OrElse strCfec.sDTA_CANCELAMENTO = String.Empty Then
                strCfec.sDTA_CANCELAMENTO = "NULL"
            Else
                strCfec.sDTA_CANCELAMENTO = "'" & EscapeAspasSql(strCfec.sDTA_CANCELAMENTO) & "'"
            End If
            If strCfec.sDTA_HRA_VENDA Is Nothing OrElse strCfec.sDTA_HRA_VENDA = String.Empty Then
                strCfec.sDTA_HRA_VENDA = "NULL"
            Else
                ' Keeps only the first eight characters, or fewer if the text is shorter, to match
                ' CONVERT(...,112) in the existence check, which renders the stored timestamp as
                ' yyyymmdd. This assumes sDTA_HRA_VENDA starts with that yyyymmdd form, e.g.
                ' "yyyymmdd hh:mm" yields 'yyyymmdd'.
                strDiaVenda = "'" & EscapeAspasSql(strCfec.sDTA_HRA_VENDA.Substring(0, Math.Min(8, strCfec.sDTA_HRA_VENDA.Length))) & "'"
                ' Must run after the line above, because that line still needs the raw, unquoted
                ' timestamp text.
                strCfec.sDTA_HRA_VENDA = "'" & EscapeAspasSql(strCfec.sDTA_HRA_VENDA) & "'"
            End If
            If strCfec.sKEY_ACESSO Is Nothing OrElse strCfec.sKEY_ACESSO = String.Empty Then
                strCfec.sKEY_ACESSO = "NULL"
            Else
                strCfec.sKEY_ACESSO = "'" & EscapeAspasSql(strCfec.sKEY_ACESSO) & "'"
            End If
            If strCfec.sKEY_CANCELAMENTO Is Nothing OrElse strCfec.sKEY_CANCELAMENTO = String.Empty Then
                strCfec.sKEY_CANCELAMENTO = "NULL"
            Else
                strCfec.sKEY_CANCELAMENTO = "'" & EscapeAspasSql(strCfec.sKEY_CANCELAMENTO) & "'"
            End If
            If strCfec.sNRO_CANCELAMENTO Is Nothing OrElse strCfec.sNRO_CANCELAMENTO = String.Empty Then
                strCfec.sNRO_CANCELAMENTO = "NULL"
            Else
                strCfec.sNRO_CANCELAMENTO = "'" & EscapeAspasSql(strCfec.sNRO_CANCELAMENTO) & "'"
            End If
            If strCfec.sNRO_CNPJ Is Nothing OrElse strCfec.sNRO_CNPJ = String.Empty Then
                strCfec.sNRO_CNPJ = "NULL"
            Else
                strCfec.sNRO_CNPJ = "'" & EscapeAspasSql(strCfec.sNRO_CNPJ) & "'"
            End If
            If strCfec.sNRO_CONTROLE Is Nothing OrElse strCfec.sNRO_CONTROLE = String.Empty Then
                strCfec.sNRO_CONTROLE = "NULL"
            Else
                strCfec.sNRO_CONTROLE = "'" & EscapeAspasSql(strCfec.sNRO_CONTROLE) & "'"
            End If
            If strCfec.sNRO_FABRICACAO Is Nothing OrElse strCfec.sNRO_FABRICACAO = String.Empty Then
                strCfec.sNRO_FABRICACAO = "NULL"
            Else
                strCfec.sNRO_FABRICACAO = "'" & EscapeAspasSql(strCfec.sNRO_FABRICACAO) & "'"
            End If
            If strCfec.sNRO_MODELO Is Nothing OrElse strCfec.sNRO_MODELO = String.Empty Then
                strCfec.sNRO_MODELO = "NULL"
            Else
                strCfec.sNRO_MODELO = "'" & EscapeAspasSql(strCfec.sNRO_MODELO) & "'"
            End If
            If strCfec.sNRO_PROTOCOLO Is Nothing OrElse strCfec.sNRO_PROTOCOLO = String.Empty Then
                strCfec.sNRO_PROTOCOLO = "NULL"
            Else
                strCfec.sNRO_PROTOCOLO = "'" & EscapeAspasSql(strCfec.sNRO_PROTOCOLO) & "'"
            End If
            If strCfec.sNRO_SERIE Is Nothing OrElse strCfec.sNRO_SERIE = String.Empty Then
                strCfec.sNRO_SERIE = "NULL"
            Else
                strCfec.sNRO_SERIE = "'" & EscapeAspasSql(strCfec.sNRO_SERIE) & "'"
            End If
            ' Unlike the other fields, only Nothing maps to NULL here. An empty sale number
            ' becomes '' and takes part in the duplicate check as that empty value.
            If strCfec.sNRO_VENDA Is Nothing Then
                strCfec.sNRO_VENDA = "NULL"
            Else
                strCfec.sNRO_VENDA = "'" & EscapeAspasSql(strCfec.sNRO_VENDA) & "'"
            End If
            If strCfec.sSTS_CFEC Is Nothing OrElse strCfec.sSTS_CFEC = String.Empty Then
                strCfec.sSTS_CFEC = "NULL"
            Else
                strCfec.sSTS_CFEC = "'" & EscapeAspasSql(strCfec.sSTS_CFEC) & "'"
            End If

            ' Inserts only when no row matches store, sale day and sale number. With default
            ' ANSI_NULLS, a NULL store, day or number makes the comparison unknown, so the check
            ' never matches and the insert always runs. dVLR_DESC is spliced unquoted with a dot
            ' as decimal mark, e.g. text 12,5 becomes 12.5.
            strSQL = " IF NOT EXISTS(SELECT NRO_VENDA FROM TB_CFEC (NOLOCK) 
 							   WHERE COD_LOJA = " & strCfec.sCOD_LOJA & " AND  
 							   CONVERT(VARCHAR,DTA_HRA_VENDA,112) = " & strDiaVenda & " AND  
 							   NRO_VENDA = " & strCfec.sNRO_VENDA & ") 
 BEGIN 
 				INSERT INTO TB_CFEC( 
 							COD_LOJA, 
 							DTA_HRA_VENDA, 
 							NRO_VENDA, 
 							NRO_SERIE, 
 							NRO_MODELO, 
 							NRO_CONTROLE, 
 							NRO_FABRICACAO, 
 							KEY_ACESSO, 
 							NRO_PROTOCOLO, 
 							NRO_CNPJ, 
 							VLR_DESC, 
 							STS_CFEC, 
 							NRO_CANCELAMENTO, 
 							KEY_CANCELAMENTO, 
 							DTA_CANCELAMENTO) 
 						VALUES( 
 							" & strCfec.sCOD_LOJA & ", 
 							" & strCfec.sDTA_HRA_VENDA & ", 
 							" & strCfec.sNRO_VENDA & ", 
 							" & strCfec.sNRO_SERIE & ", 
 							" & strCfec.sNRO_MODELO & ", 
 							" & strCfec.sNRO_CONTROLE & ", 
                    " & strCfec.sNRO_FABRICACAO & ", 
 							" & strCfec.sKEY_ACESSO & ", 
 							" & strCfec.sNRO_PROTOCOLO & ", 
 							" & strCfec.sNRO_CNPJ & ", 
 							" & strCfec.dVLR_DESC.ToString().Replace(",", ".") & ", 
 							" & strCfec.sSTS_CFEC & ", 
 							" & strCfec.sNRO_CANCELAMENTO & ", 
 							" & strCfec.sKEY_CANCELAMENTO & ", 
 							" & strCfec.sDTA_CANCELAMENTO & ") 
 END 
"

        Catch ex As Exception
            ' Wraps the original message in a new exception, so the caller gets an error rather
            ' than an empty string.
            Throw New Exception("Erro BuscaCfec" & vbNewLine & ex.Message)
        End Try

        Return strSQL
    End Function

    ''' <summary>
    ''' Produces a three-way IF / ELSE IF / ELSE IF batch for one sale data row, keyed by NRO_VENDA,
    ''' DTA_HRA_VENDA, COD_LOJA and FLG_DADOS_VENDAS.
    ''' </summary>
    Public Shared Function InsertDadosVendas(ByVal strDados As ClassEstrutura.TB_DADOS_VENDAS) As String
        Dim strSQL As String
        Try
            ' Only the client and consumer codes can become SQL NULL. The remaining text fields
            ' are turned from Nothing into empty strings and are always written as quoted ''
            ' values.
            If strDados.sCOD_CLIENTE Is Nothing OrElse strDados.sCOD_CLIENTE = String.Empty Then
                strDados.sCOD_CLIENTE = "NULL"
            Else
                strDados.sCOD_CLIENTE = "'" & EscapeAspasSql(strDados.sCOD_CLIENTE) & "'"
            End If

            If strDados.sCOD_CONSUMIDOR Is Nothing OrElse strDados.sCOD_CONSUMIDOR = String.Empty Then
                strDados.sCOD_CONSUMIDOR = "NULL"
            Else
                strDados.sCOD_CONSUMIDOR = "'" & EscapeAspasSql(strDados.sCOD_CONSUMIDOR) & "' "
            End If

            ' Fields left as Nothing would still join as empty text through &. These assignments
            ' make the empty value explicit before the key comparisons.
            If strDados.sCOD_LOJA Is Nothing Then
                strDados.sCOD_LOJA = String.Empty
            End If

            If strDados.sDTA_HRA_VENDA Is Nothing Then
                strDados.sDTA_HRA_VENDA = String.Empty
            End If


            If strDados.sFLG_DADOS_VENDAS Is Nothing Then
                strDados.sFLG_DADOS_VENDAS = String.Empty
            End If


            If strDados.sNRO_CGCPF Is Nothing Then
                strDados.sNRO_CGCPF = String.Empty
            End If

            If strDados.sNRO_VENDA Is Nothing Then
                strDados.sNRO_VENDA = String.Empty
            End If


            If strDados.sSTS_VENDA Is Nothing Then
                strDados.sSTS_VENDA = String.Empty
            End If


            ' Inserts only when the key row is absent and the matching TB_VENDAS sale does not
            ' have status 'C'. If TB_VENDAS has no such sale, the subquery yields NULL, the <>
            ' test is unknown, and control falls to the ELSE IF branches instead of inserting.
            strSQL = " IF NOT EXISTS(SELECT NRO_VENDA FROM TB_DADOS_VENDAS (NOLOCK) 
							   where  
							   NRO_VENDA = '" & EscapeAspasSql(strDados.sNRO_VENDA) & "' AND 
							   DTA_HRA_VENDA = '" & EscapeAspasSql(strDados.sDTA_HRA_VENDA) & "' AND 
							   COD_LOJA = '" & EscapeAspasSql(strDados.sCOD_LOJA) & "' AND  
							   FLG_DADOS_VENDAS = '" & EscapeAspasSql(strDados.sFLG_DADOS_VENDAS) & "') AND 
(SELECT STS_VENDA FROM TB_VENDAS (NOLOCK) 
                  WHERE  
			         NRO_VENDA = '" & EscapeAspasSql(strDados.sNRO_VENDA) & "' AND  
			         DTA_HRA_VENDA = '" & EscapeAspasSql(strDados.sDTA_HRA_VENDA) & "' AND  
			         COD_LOJA = '" & EscapeAspasSql(strDados.sCOD_LOJA) & "') <> 'C' 
 BEGIN 
		INSERT INTO TB_DADOS_VENDAS ( 
					NRO_VENDA, 
					DTA_HRA_VENDA, 
					COD_LOJA, 
					STS_VENDA, 
					FLG_DADOS_VENDAS, 
					COD_CLIENTE, 
					COD_CONSUMIDOR, 
					NRO_CGCPF) 
					VALUES( 
					'" & EscapeAspasSql(strDados.sNRO_VENDA) & "', 
					'" & EscapeAspasSql(strDados.sDTA_HRA_VENDA) & "', 
					'" & EscapeAspasSql(strDados.sCOD_LOJA) & "', 
					'" & EscapeAspasSql(strDados.sSTS_VENDA) & "', 
					'" & EscapeAspasSql(strDados.sFLG_DADOS_VENDAS) & "', 
					" & strDados.sCOD_CLIENTE & ", 
					" & strDados.sCOD_CONSUMIDOR & ", 
					'" & EscapeAspasSql(strDados.sNRO_CGCPF) & "') 
 END 
"

            ' Second case: the row already exists, the incoming status is 'C', and the stored
            ' status differs. This branch is the only one that changes STS_VENDA on an existing
            ' row.
            strSQL &= " ELSE IF EXISTS(SELECT NRO_VENDA FROM TB_DADOS_VENDAS (NOLOCK) 
							   where  
							   NRO_VENDA = '" & EscapeAspasSql(strDados.sNRO_VENDA) & "' AND 
							   DTA_HRA_VENDA = '" & EscapeAspasSql(strDados.sDTA_HRA_VENDA) & "' AND 
							   COD_LOJA = '" & EscapeAspasSql(strDados.sCOD_LOJA) & "' AND  
							   FLG_DADOS_VENDAS = '" & EscapeAspasSql(strDados.sFLG_DADOS_VENDAS) & "' AND 
                       '" & EscapeAspasSql(strDados.sSTS_VENDA) & "' = 'C' AND                        STS_VENDA <> '" & EscapeAspasSql(strDados.sSTS_VENDA) & "') 
 BEGIN 
"

            ' Overwrites status and customer fields on the single row matched by the full
            ' four-column key.
            strSQL &= " UPDATE TB_DADOS_VENDAS SET 
		STS_VENDA = '" & EscapeAspasSql(strDados.sSTS_VENDA) & "' , 
		COD_CLIENTE = " & strDados.sCOD_CLIENTE & " , 
		COD_CONSUMIDOR = " & strDados.sCOD_CONSUMIDOR & " , 
		NRO_CGCPF = '" & EscapeAspasSql(strDados.sNRO_CGCPF) & "' 
		WHERE 
		NRO_VENDA = '" & EscapeAspasSql(strDados.sNRO_VENDA) & "' AND 
		DTA_HRA_VENDA = '" & EscapeAspasSql(strDados.sDTA_HRA_VENDA) & "' AND 
		COD_LOJA = '" & EscapeAspasSql(strDados.sCOD_LOJA) & "' AND 
		FLG_DADOS_VENDAS = '" & EscapeAspasSql(strDados.sFLG_DADOS_VENDAS) & "' 
"

            strSQL &= " END 
"

            ' Third case: the row exists but the conditions for a status change were not met. The
            ' update that follows leaves STS_VENDA as stored.
            strSQL &= " ELSE IF EXISTS(SELECT NRO_VENDA FROM TB_DADOS_VENDAS (NOLOCK) 
							   where  
							   NRO_VENDA = '" & EscapeAspasSql(strDados.sNRO_VENDA) & "' AND 
							   DTA_HRA_VENDA = '" & EscapeAspasSql(strDados.sDTA_HRA_VENDA) & "' AND 
							   COD_LOJA = '" & EscapeAspasSql(strDados.sCOD_LOJA) & "' AND  
							   FLG_DADOS_VENDAS = '" & EscapeAspasSql(strDados.sFLG_DADOS_VENDAS) & "') 
 BEGIN 
"

            ' Refreshes only the client, consumer and CPF/CNPJ fields.
            strSQL &= " UPDATE TB_DADOS_VENDAS SET 
		COD_CLIENTE = " & strDados.sCOD_CLIENTE & " , 
		COD_CONSUMIDOR = " & strDados.sCOD_CONSUMIDOR & " , 
		NRO_CGCPF = '" & EscapeAspasSql(strDados.sNRO_CGCPF) & "' 
		WHERE 
		NRO_VENDA = '" & EscapeAspasSql(strDados.sNRO_VENDA) & "' AND 
		DTA_HRA_VENDA = '" & EscapeAspasSql(strDados.sDTA_HRA_VENDA) & "' AND 
		COD_LOJA = '" & EscapeAspasSql(strDados.sCOD_LOJA) & "' AND 
		FLG_DADOS_VENDAS = '" & EscapeAspasSql(strDados.sFLG_DADOS_VENDAS) & "' 
"

            strSQL &= " END 
"

        Catch ex As Exception
            ' Callers must treat an empty result as failure, because no exception escapes this
            ' function.
            strSQL = String.Empty
        End Try

        Return strSQL
    End Function

    ''' <summary>
    ''' Upserts one TB_ECF row identified by DTA_ECF, NRO_TERMINAL and COD_LOJA. Every other column
    ''' is taken from strEcf on both insert and update.
    ''' </summary>
    Public Shared Function InsertEcf(ByVal strEcf As Almevik.ClassEstrutura.TB_ECF) As String
        Dim strSQL As String
        Try
            ' The existence check and both branches use the same three key values, so the insert
            ' and the update always target one logical row.
            strSQL = " IF NOT EXISTS (SELECT NRO_SERIE FROM TB_ECF (NOLOCK) 
            WHERE DTA_ECF='" & EscapeAspasSql(strEcf.sDTA_ECF) & "' AND                  NRO_TERMINAL='" & EscapeAspasSql(strEcf.sNRO_TERMINAL) & "' AND COD_LOJA='" & EscapeAspasSql(strEcf.sCOD_LOJA) & "')
 BEGIN
     INSERT INTO TB_ECF(
        DTA_ECF, NRO_TERMINAL, 
        COD_LOJA, NRO_VENDA_INICIAL, 
        DTA_REDUCAO,  COO_INICIAL,
        NRO_REINICIO, COO_FINAL,
        COO_REDUCAOZ,  NRO_VENDA_FINAL,
        NRO_GTINICIAL, NRO_GTFINAL,
        VLR_BRUTO, VLR_NAO_FISCAL,
        QTD_CANCELADO, VLR_ACRESCIMO,
        VLR_CANCELAMENTO, VLR_DESCONTO,
        NRO_REDUCAOZ, NRO_SERIE )
     VALUES (
        '" & EscapeAspasSql(strEcf.sDTA_ECF) & "','" & EscapeAspasSql(strEcf.sNRO_TERMINAL) & "',
        '" & EscapeAspasSql(strEcf.sCOD_LOJA) & "','" & EscapeAspasSql(strEcf.sNRO_VENDA_INICIAL) & "',
        '" & EscapeAspasSql(strEcf.sDTA_REDUCAO) & "','" & EscapeAspasSql(strEcf.sCOO_INICIAL) & "',
        '" & EscapeAspasSql(strEcf.sNRO_REINICIO) & "','" & EscapeAspasSql(strEcf.sCOO_FINAL) & "',
        '" & EscapeAspasSql(strEcf.sCOO_REDUCAOZ) & "', '" & EscapeAspasSql(strEcf.sNRO_VENDA_FINAL) & "',
        " & strEcf.dNRO_GTINICIAL.ToString().Replace(",", ".") & "," & strEcf.dNRO_GTFINAL.ToString().Replace(",", ".") & ",
        " & strEcf.dVLR_BRUTO.ToString().Replace(",", ".") & ", " & strEcf.dVLR_NAO_FISCAL.ToString().Replace(",", ".") & ",
        " & strEcf.dQTD_CANCELADO.ToString().Replace(",", ".") & ", " & strEcf.dVLR_ACRESCIMO.ToString().Replace(",", ".") & ",
        " & strEcf.dVLR_CANCELAMENTO.ToString().Replace(",", ".") & "," & strEcf.dVLR_DESCONTO.ToString().Replace(",", ".") & ",
        '" & EscapeAspasSql(strEcf.sNRO_REDUCAOZ) & "','" & EscapeAspasSql(strEcf.sNRO_SERIE) & "')
  END
"

            ' Reached only when a row with the same date, terminal and store is already present.
            strSQL &= " ELSE 
 BEGIN 
"

            ' The key columns are excluded from SET, so an update can never move the row to
            ' another key. NRO_SERIE is overwritten here, even though it is the column the
            ' existence check selects.
            strSQL &= " UPDATE TB_ECF SET 
 NRO_VENDA_INICIAL = '" & EscapeAspasSql(strEcf.sNRO_VENDA_INICIAL) & "', 
 DTA_REDUCAO = '" & EscapeAspasSql(strEcf.sDTA_REDUCAO) & "', 
 COO_INICIAL = '" & EscapeAspasSql(strEcf.sCOO_INICIAL) & "', 
 NRO_REINICIO = '" & EscapeAspasSql(strEcf.sNRO_REINICIO) & "', 
 COO_FINAL = '" & EscapeAspasSql(strEcf.sCOO_FINAL) & "', 
 COO_REDUCAOZ = '" & EscapeAspasSql(strEcf.sCOO_REDUCAOZ) & "', 
 NRO_VENDA_FINAL = '" & EscapeAspasSql(strEcf.sNRO_VENDA_FINAL) & "', 
 NRO_GTINICIAL = " & strEcf.dNRO_GTINICIAL.ToString().Replace(",", ".") & ", 
 NRO_GTFINAL = " & strEcf.dNRO_GTFINAL.ToString().Replace(",", ".") & ", 
 VLR_BRUTO = " & strEcf.dVLR_BRUTO.ToString().Replace(",", ".") & " , 
 VLR_NAO_FISCAL = " & strEcf.dVLR_NAO_FISCAL.ToString().Replace(",", ".") & ", 
 QTD_CANCELADO = " & strEcf.dQTD_CANCELADO.ToString().Replace(",", ".") & ", 
 VLR_ACRESCIMO = " & strEcf.dVLR_ACRESCIMO.ToString().Replace(",", ".") & ", 
 VLR_CANCELAMENTO = " & strEcf.dVLR_CANCELAMENTO.ToString().Replace(",", ".") & ", 
 VLR_DESCONTO = " & strEcf.dVLR_DESCONTO.ToString().Replace(",", ".") & " , 
 NRO_REDUCAOZ = '" & EscapeAspasSql(strEcf.sNRO_REDUCAOZ) & "', 
 NRO_SERIE = '" & EscapeAspasSql(strEcf.sNRO_SERIE) & "'
 WHERE 
 DTA_ECF = '" & EscapeAspasSql(strEcf.sDTA_ECF) & "' AND NRO_TERMINAL = '" & EscapeAspasSql(strEcf.sNRO_TERMINAL) & "' AND 
 COD_LOJA = '" & EscapeAspasSql(strEcf.sCOD_LOJA) & "'
"

            strSQL &= " END 
"

        Catch ex As Exception
            ' Any exception while building the text yields an empty string instead of a partial
            ' batch.
            strSQL = String.Empty
        End Try

        Return strSQL
    End Function

    ''' <summary>
    ''' Upserts one TB_DADOS_ECF row per date, terminal, store, tax code and tax rate. A terminal's
    ''' day can therefore hold one row for each COD_TRIBUTADO and PER_TRIBUTACAO pair.
    ''' </summary>
    Public Shared Function InsertDadosEcf(ByVal strDadosEcf As Almevik.ClassEstrutura.TB_DADOS_ECF) As String
        Dim strSQL As String
        Try
            ' PER_TRIBUTACAO is part of the key and is compared as an unquoted number, so the
            ' dot-decimal text must equal the stored value exactly for the existing row to be
            ' found. The structure field dVLR_ICMS is written to the column VLR_ICM.
            strSQL = " IF NOT EXISTS (SELECT NRO_TERMINAL FROM TB_DADOS_ECF (NOLOCK) 
 WHERE DTA_ECF='" & EscapeAspasSql(strDadosEcf.sDTA_ECF) & "' AND COD_TRIBUTADO='" & EscapeAspasSql(strDadosEcf.sCOD_TRIBUTADO) & "' AND
                  NRO_TERMINAL='" & EscapeAspasSql(strDadosEcf.sNRO_TERMINAL) & "' AND COD_LOJA='" & EscapeAspasSql(strDadosEcf.sCOD_LOJA) & "' AND
                  PER_TRIBUTACAO=" & strDadosEcf.dPER_TRIBUTACAO.ToString().Replace(",", ".") & " )
  BEGIN
     INSERT INTO TB_DADOS_ECF (
        DTA_ECF, NRO_TERMINAL, 
        COD_LOJA, NRO_SERIE, 
        COD_TRIBUTADO, PER_TRIBUTACAO, 
        VLR_VENDA, VLR_ICM) 
     VALUES(
        '" & EscapeAspasSql(strDadosEcf.sDTA_ECF) & "','" & EscapeAspasSql(strDadosEcf.sNRO_TERMINAL) & "', 
        '" & EscapeAspasSql(strDadosEcf.sCOD_LOJA) & "', '" & EscapeAspasSql(strDadosEcf.sNRO_SERIE) & "', 
        '" & EscapeAspasSql(strDadosEcf.sCOD_TRIBUTADO) & "'," & strDadosEcf.dPER_TRIBUTACAO.ToString().Replace(",", ".") & ", 
        " & strDadosEcf.dVLR_VENDA.ToString().Replace(",", ".") & "," & strDadosEcf.dVLR_ICMS.ToString().Replace(",", ".") & ") 
  END
"

            strSQL &= " ELSE 
 BEGIN 
"

            ' Updates only the serial number and the sale and ICMS amounts, using the same
            ' five-column key as the existence check.
            strSQL &= " UPDATE TB_DADOS_ECF SET 
 NRO_SERIE = '" & EscapeAspasSql(strDadosEcf.sNRO_SERIE) & "', 
 VLR_VENDA = " & strDadosEcf.dVLR_VENDA.ToString().Replace(",", ".") & ", 
 VLR_ICM = " & strDadosEcf.dVLR_ICMS.ToString().Replace(",", ".") & "
 WHERE 
 DTA_ECF = '" & EscapeAspasSql(strDadosEcf.sDTA_ECF) & "' AND 
 COD_TRIBUTADO = '" & EscapeAspasSql(strDadosEcf.sCOD_TRIBUTADO) & "' AND
 NRO_TERMINAL = '" & EscapeAspasSql(strDadosEcf.sNRO_TERMINAL) & "' AND 
 COD_LOJA = '" & EscapeAspasSql(strDadosEcf.sCOD_LOJA) & "' AND
 PER_TRIBUTACAO = " & strDadosEcf.dPER_TRIBUTACAO.ToString().Replace(",", ".") & " 
"

            strSQL &= " END 
"
        Catch ex As Exception
            ' Same contract as the other builders: an empty string signals that building the batch
            ' failed.
            strSQL = String.Empty
        End Try

        Return strSQL
    End Function

End Class
