' Builds T-SQL batch text for loading sales data and fiscal-printer data. Each shared function
' takes one row structure and returns a command string; none of them runs anything against a
' database. Each function first turns string fields into SQL literal text, either by doubling
' single quotes and wrapping the value in quotes, or by substituting an unquoted NULL. It then
' splices them into an IF NOT EXISTS guard followed by an INSERT, so running the same batch twice
' adds no second row for the same key. Day matching compares the first eight characters of the
' supplied date with CONVERT style 112, which yields yyyymmdd. InsertDadosVendas returns an empty
' string on failure, while the other two rethrow with the function name in the message.
Partial Public Class ClassCommand


    ''' <summary>
    ''' Produces one guarded insert into TB_DADOS_VENDAS, keyed by sale number, day, store and flag.
    ''' The sale date that gets written is read from TB_VENDAS when that sale's status there is not
    ''' 'C'.
    ''' </summary>
    Public Shared Function InsertDadosVendas(strDados As ClassEstrutura.TB_DADOS_VENDAS) As String

        Try
            ' Client and consumer codes become either the bare NULL keyword or a quoted literal
            ' here, so the INSERT below splices them in without quotes of its own. The other
            ' fields stay unquoted and get their quotes at the splice points.
            If strDados.sCOD_CLIENTE Is Nothing OrElse strDados.sCOD_CLIENTE = String.Empty Then
                strDados.sCOD_CLIENTE = "NULL"
            Else
                strDados.sCOD_CLIENTE = "'" + strDados.sCOD_CLIENTE.Replace("'", "''") + "'"
            End If
            If strDados.sCOD_CONSUMIDOR Is Nothing OrElse strDados.sCOD_CONSUMIDOR = String.Empty Then
                strDados.sCOD_CONSUMIDOR = "NULL"
            Else
                strDados.sCOD_CONSUMIDOR = "'" + strDados.sCOD_CONSUMIDOR.Replace("'", "''") + "' "
            End If
            ' Nothing becomes empty so the Replace and Substring calls below never run on a null
            ' reference. Empty values still end up as '' literals rather than NULL.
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
            ' The day is taken before escaping, as the first eight characters; for example,
            ' "yyyymmddhhmmss" gives "yyyymmdd". A value shorter than eight characters throws
            ' here, and the Catch turns that into an empty result.
            Dim strDataVenda As String = strDados.sDTA_HRA_VENDA.Substring(0, 8).Replace("'", "''")
            strDados.sCOD_LOJA = strDados.sCOD_LOJA.Replace("'", "''")
            strDados.sDTA_HRA_VENDA = strDados.sDTA_HRA_VENDA.Replace("'", "''")
            strDados.sFLG_DADOS_VENDAS = strDados.sFLG_DADOS_VENDAS.Replace("'", "''")
            strDados.sNRO_CGCPF = strDados.sNRO_CGCPF.Replace("'", "''")
            strDados.sNRO_VENDA = strDados.sNRO_VENDA.Replace("'", "''")
            strDados.sSTS_VENDA = strDados.sSTS_VENDA.Replace("'", "''")

            ' The outer guard skips everything if a details row already exists for this sale, day,
            ' store and flag. The BEGIN opened here is closed by the END appended last.
            Dim strComando As String = " IF NOT EXISTS(SELECT NRO_VENDA FROM TB_DADOS_VENDAS (NOLOCK) 
							   where  
							   NRO_VENDA = '" + strDados.sNRO_VENDA + "' AND 
							   CONVERT(VARCHAR,DTA_HRA_VENDA,112) = '" + strDataVenda + "' AND 
							   COD_LOJA = '" + strDados.sCOD_LOJA + "' AND  
							   FLG_DADOS_VENDAS = '" + strDados.sFLG_DADOS_VENDAS + "') 
 BEGIN 
"
            ' If TB_VENDAS has no matching sale, the subquery yields NULL, and NULL <> 'C' is not
            ' true in SQL. Control then goes to the ELSE branch, which inserts the supplied date
            ' instead of one read from TB_VENDAS.
            strComando += "IF (SELECT STS_VENDA FROM TB_VENDAS 
                  WHERE  
			         NRO_VENDA = '" + strDados.sNRO_VENDA + "' AND  
			         CONVERT(VARCHAR,DTA_HRA_VENDA,112) = '" + strDataVenda + "' AND  
			         COD_LOJA = '" + strDados.sCOD_LOJA + "') <> 'C' 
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
					'" + strDados.sNRO_VENDA + "', 
					(SELECT DTA_HRA_VENDA FROM TB_VENDAS WHERE NRO_VENDA = '" + strDados.sNRO_VENDA + "' AND CONVERT(VARCHAR,DTA_HRA_VENDA,112) = '" + strDataVenda + "' AND COD_LOJA = '" + strDados.sCOD_LOJA + "'), 
					'" + strDados.sCOD_LOJA + "', 
					'" + strDados.sSTS_VENDA + "', 
					'" + strDados.sFLG_DADOS_VENDAS + "', 
					" + strDados.sCOD_CLIENTE + ", 
					" + strDados.sCOD_CONSUMIDOR + ", 
					'" + strDados.sNRO_CGCPF + "') 
 END 
"
            ' Reached when the sale status is 'C' or the sale is absent from TB_VENDAS; this
            ' branch writes the caller's full date-time text as given.
            strComando += " ELSE 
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
					'" + strDados.sNRO_VENDA + "', 
					'" + strDados.sDTA_HRA_VENDA + "', 
					'" + strDados.sCOD_LOJA + "', 
					'" + strDados.sSTS_VENDA + "', 
					'" + strDados.sFLG_DADOS_VENDAS + "', 
					" + strDados.sCOD_CLIENTE + ", 
					" + strDados.sCOD_CONSUMIDOR + ", 
					'" + strDados.sNRO_CGCPF + "') 
 END 
"

            ' Closes the BEGIN opened by the NOT EXISTS guard, so the status check and both
            ' inserts sit inside it.
            strComando += " END 
"
            Return strComando
        Catch ex As Exception
            ' Any failure, such as a date shorter than eight characters, yields an empty command
            ' rather than an exception, so callers must check for empty text.
            Return String.Empty
        End Try

    End Function

    ''' <summary>
    ''' Produces a guarded insert of one TB_ECF summary row, keyed by store, terminal and day. Every
    ''' string field becomes a quoted literal or Null before use, so the splice points below add no
    ''' quotes.
    ''' </summary>
    Public Shared Function InsertEcfc(strEcfc As ClassEstrutura.TB_ECFC) As String

        Try
            Dim strComando As String = String.Empty
            ' VB compares Nothing as equal to String.Empty, so the non-short-circuit Or evaluates
            ' both sides without error, and a Nothing field also becomes Null.
            If strEcfc.sCOD_LOJA Is Nothing Or strEcfc.sCOD_LOJA = String.Empty Then
                strEcfc.sCOD_LOJA = "Null"
            Else
                strEcfc.sCOD_LOJA = "'" + strEcfc.sCOD_LOJA.Replace("'", "''") + "'"
            End If
            If strEcfc.sCOO_FINAL Is Nothing Or strEcfc.sCOO_FINAL = String.Empty Then
                strEcfc.sCOO_FINAL = "Null"
            Else
                strEcfc.sCOO_FINAL = "'" + strEcfc.sCOO_FINAL.Replace("'", "''") + "'"
            End If
            If strEcfc.sCOO_INICIAL Is Nothing Or strEcfc.sCOO_INICIAL = String.Empty Then
                strEcfc.sCOO_INICIAL = "Null"
            Else
                strEcfc.sCOO_INICIAL = "'" + strEcfc.sCOO_INICIAL.Replace("'", "''") + "'"
            End If
            If strEcfc.sCOO_REDUCAOZ Is Nothing Or strEcfc.sCOO_REDUCAOZ = String.Empty Then
                strEcfc.sCOO_REDUCAOZ = "Null"
            Else
                strEcfc.sCOO_REDUCAOZ = "'" + strEcfc.sCOO_REDUCAOZ.Replace("'", "''") + "'"
            End If
            If strEcfc.sDTA_ECF Is Nothing Or strEcfc.sDTA_ECF = String.Empty Then
                strEcfc.sDTA_ECF = "Null"
            Else
                strEcfc.sDTA_ECF = "'" + strEcfc.sDTA_ECF.Replace("'", "''") + "'"
            End If
            If strEcfc.sDTA_REDUCAO Is Nothing Or strEcfc.sDTA_REDUCAO = String.Empty Then
                strEcfc.sDTA_REDUCAO = "Null"
            Else
                strEcfc.sDTA_REDUCAO = "'" + strEcfc.sDTA_REDUCAO.Replace("'", "''") + "'"
            End If
            If strEcfc.sNRO_REDUCAOZ Is Nothing Or strEcfc.sNRO_REDUCAOZ = String.Empty Then
                strEcfc.sNRO_REDUCAOZ = "Null"
            Else
                strEcfc.sNRO_REDUCAOZ = "'" + strEcfc.sNRO_REDUCAOZ.Replace("'", "''") + "'"
            End If
            If strEcfc.sNRO_REINICIO Is Nothing Or strEcfc.sNRO_REINICIO = String.Empty Then
                strEcfc.sNRO_REINICIO = "Null"
            Else
                strEcfc.sNRO_REINICIO = "'" + strEcfc.sNRO_REINICIO.Replace("'", "''") + "'"
            End If
            If strEcfc.sNRO_SERIE Is Nothing Or strEcfc.sNRO_SERIE = String.Empty Then
                strEcfc.sNRO_SERIE = "Null"
            Else
                strEcfc.sNRO_SERIE = "'" + strEcfc.sNRO_SERIE.Replace("'", "''") + "'"
            End If
            If strEcfc.sNRO_TERMINAL Is Nothing Or strEcfc.sNRO_TERMINAL = String.Empty Then
                strEcfc.sNRO_TERMINAL = "Null"
            Else
                strEcfc.sNRO_TERMINAL = "'" + strEcfc.sNRO_TERMINAL.Replace("'", "''") + "'"
            End If
            If strEcfc.sNRO_VENDA_FINAL Is Nothing Or strEcfc.sNRO_VENDA_FINAL = String.Empty Then
                strEcfc.sNRO_VENDA_FINAL = "Null"
            Else
                strEcfc.sNRO_VENDA_FINAL = "'" + strEcfc.sNRO_VENDA_FINAL.Replace("'", "''") + "'"
            End If
            If strEcfc.sNRO_VENDA_INICIAL Is Nothing Or strEcfc.sNRO_VENDA_INICIAL = String.Empty Then
                strEcfc.sNRO_VENDA_INICIAL = "Null"
            Else
                strEcfc.sNRO_VENDA_INICIAL = "'" + strEcfc.sNRO_VENDA_INICIAL.Replace("'", "''") + "'"
            End If
            ' The date was already wrapped in quotes above, so the quotes are stripped before
            ' taking the eight-character day. A Null date leaves only four characters, so
            ' Substring throws and the Catch rethrows. If store or terminal is Null, "= Null"
            ' never matches, so the guard always lets the insert run. Numeric fields are formatted
            ' with the current culture and any comma is turned into a dot so SQL reads them as
            ' decimals; for example, 1234,56 becomes 1234.56.
            strComando = " IF NOT EXISTS (SELECT NRO_TERMINAL FROM TB_ECF (NOLOCK) 
 								   WHERE  
 								   COD_LOJA = " + strEcfc.sCOD_LOJA + " AND  
 								   NRO_TERMINAL = " + strEcfc.sNRO_TERMINAL + " AND  
 								   CONVERT(VARCHAR,DTA_ECF,112) = '" + strEcfc.sDTA_ECF.Replace("'", "").Substring(0, 8) + "') 
 BEGIN 
 		INSERT INTO TB_ECF( 
 		DTA_ECF, 
 		NRO_TERMINAL, 
 		COD_LOJA, 
 		NRO_SERIE, 
 		DTA_REDUCAO, 
 		NRO_REINICIO, 
 		COO_INICIAL, 
 		COO_FINAL, 
 		COO_REDUCAOZ, 
 		NRO_VENDA_INICIAL, 
 		NRO_VENDA_FINAL, 
 		NRO_GTINICIAL, 
 		NRO_GTFINAL, 
 		VLR_BRUTO, 
 		VLR_NAO_FISCAL, 
 		QTD_CANCELADO, 
 		VLR_ACRESCIMO, 
 		VLR_CANCELAMENTO, 
 		VLR_DESCONTO, 
 		NRO_REDUCAOZ) 
 		VALUES( 
 		" + strEcfc.sDTA_ECF + ", 
 		" + strEcfc.sNRO_TERMINAL + ", 
 		" + strEcfc.sCOD_LOJA + ", 
 		" + strEcfc.sNRO_SERIE + ", 
 		" + strEcfc.sDTA_REDUCAO + ", 
 		" + strEcfc.sNRO_REINICIO + ", 
 		" + strEcfc.sCOO_INICIAL + ", 
 		" + strEcfc.sCOO_FINAL + ", 
 		" + strEcfc.sCOO_REDUCAOZ + ", 
 		" + strEcfc.sNRO_VENDA_INICIAL + ", 
 		" + strEcfc.sNRO_VENDA_FINAL + ", 
 		" + strEcfc.dNRO_GTINICIAL.ToString().Replace(",", ".") + ", 
 		" + strEcfc.dNRO_GTFINAL.ToString().Replace(",", ".") + ", 
 		" + strEcfc.dVLR_BRUTO.ToString().Replace(",", ".") + ", 
 		" + strEcfc.dVLR_NAO_FISCAL.ToString().Replace(",", ".") + ", 
 		" + strEcfc.dQTD_CANCELADO.ToString().Replace(",", ".") + ", 
 		" + strEcfc.dVLR_ACRESCIMO.ToString().Replace(",", ".") + ", 
 		" + strEcfc.dVLR_CANCELAMENTO.ToString().Replace(",", ".") + ", 
 		" + strEcfc.dVLR_DESCONTO.ToString().Replace(",", ".") + ", 
 		" + strEcfc.sNRO_REDUCAOZ + ") 
 END 
 ELSE 
"
            Return strComando
        Catch ex As Exception
            ' Only the message of the caught exception is carried into the new one, prefixed with
            ' the function name and a line break.
            Throw New Exception("Erro InsertEcfc" + vbCrLf + ex.Message)
        End Try

    End Function


    ''' <summary>
    ''' Produces a guarded insert of one TB_DADOS_ECF row. The existence check includes
    ''' COD_TRIBUTADO, so each tax code for the same store, terminal and day gets its own row.
    ''' </summary>
    Public Shared Function InsertEcfd(strecfd As ClassEstrutura.TB_DADOS_ECF) As String

        Try
            Dim strComando As String = String.Empty
            If strecfd.sCOD_LOJA Is Nothing Or strecfd.sCOD_LOJA = String.Empty Then
                strecfd.sCOD_LOJA = "Null"
            Else
                strecfd.sCOD_LOJA = "'" + strecfd.sCOD_LOJA.Replace("'", "''") + "'"
            End If
            If strecfd.sCOD_TRIBUTADO Is Nothing Or strecfd.sCOD_TRIBUTADO = String.Empty Then
                strecfd.sCOD_TRIBUTADO = "Null"
            Else
                strecfd.sCOD_TRIBUTADO = "'" + strecfd.sCOD_TRIBUTADO.Replace("'", "''") + "'"
            End If
            If strecfd.sDTA_ECF Is Nothing Or strecfd.sDTA_ECF = String.Empty Then
                strecfd.sDTA_ECF = "Null"
            Else
                strecfd.sDTA_ECF = "'" + strecfd.sDTA_ECF.Replace("'", "''") + "'"
            End If
            If strecfd.sNRO_SERIE Is Nothing Or strecfd.sNRO_SERIE = String.Empty Then
                strecfd.sNRO_SERIE = "Null"
            Else
                strecfd.sNRO_SERIE = "'" + strecfd.sNRO_SERIE.Replace("'", "''") + "'"
            End If
            If strecfd.sNRO_TERMINAL Is Nothing Or strecfd.sNRO_TERMINAL = String.Empty Then
                strecfd.sNRO_TERMINAL = "Null"
            Else
                strecfd.sNRO_TERMINAL = "'" + strecfd.sNRO_TERMINAL.Replace("'", "''") + "'"
            End If
            ' Uses the same quote stripping and day extraction as InsertEcfc, so a Null date makes
            ' Substring throw. Numeric values get the same comma-to-dot conversion; for example,
            ' 12,5 becomes 12.5. A Null tax code never satisfies "= Null", so such rows are
            ' inserted every time the batch runs.
            strComando = " IF NOT EXISTS (SELECT NRO_TERMINAL FROM TB_DADOS_ECF (NOLOCK) 
 								   WHERE  
 								   COD_LOJA = " + strecfd.sCOD_LOJA + " AND  
 								   NRO_TERMINAL = " + strecfd.sNRO_TERMINAL + " AND  
 								   CONVERT(VARCHAR,DTA_ECF,112) = '" + strecfd.sDTA_ECF.Replace("'", "").Substring(0, 8) + "' AND 
 								   COD_TRIBUTADO = " + strecfd.sCOD_TRIBUTADO + ") 
 BEGIN 
 		INSERT INTO TB_DADOS_ECF( 
 		DTA_ECF, 
 		NRO_TERMINAL, 
 		COD_LOJA, 
 		NRO_SERIE, 
 		COD_TRIBUTADO, 
 		PER_TRIBUTACAO, 
 		VLR_VENDA, 
 		VLR_ICM) 
 		VALUES( 
 		" + strecfd.sDTA_ECF + ", 
 		" + strecfd.sNRO_TERMINAL + ", 
 		" + strecfd.sCOD_LOJA + ", 
 		" + strecfd.sNRO_SERIE + ", 
 		" + strecfd.sCOD_TRIBUTADO + ", 
 		" + strecfd.dPER_TRIBUTACAO.ToString().Replace(",", ".") + ", 
 		" + strecfd.dVLR_VENDA.ToString().Replace(",", ".") + ", 
 		" + strecfd.dVLR_ICM.ToString().Replace(",", ".") + ") 
 END 
"
            Return strComando
        Catch ex As Exception
            ' Rethrows with the function name in the message, unlike InsertDadosVendas, which
            ' returns empty text on failure.
            Throw New Exception("Erro InsertEcfD" + vbCrLf + ex.Message)
        End Try

    End Function


End Class
