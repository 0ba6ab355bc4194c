' Builds T-SQL batches as strings for a store and product database and returns them without
' running them; the caller executes the text. Values passed in as arguments are embedded as quoted
' literals with single quotes doubled, while names such as @CODLOJA, @CODPRODUTO and the suffixed
' names in Dados_Operacao are placeholders the caller must bind first. The statements cover a
' price-change listing, upserts of fiscal reference codes, reading one store's settings, product
' and inventory removal with a deletion log, and database shrink and index rebuilds. Wherever
' product rows are removed, dependent tables come before TB_PRODUTO_BASICO, and
' DeletaInativoLimpeza returns one statement per table with a label instead of a single batch.
Partial Public Class LandeZaOn

	''' <summary>
	''' Returns a SELECT with no WHERE or ORDER BY, ending in a line break so the caller can append
	''' its own filter and sort. Every join is LEFT OUTER, so a product with no stock row,
	''' attribute, line, classification or manufacturer still appears, and those columns come back
	''' NULL.
	''' </summary>
	Public Shared Function AlteracaoPreco() As String

		Dim sSql As String

		sSql = "SELECT" & vbCrLf _
		& "TB_PRODUTO_BASICO.COD_PRODUTO," & vbCrLf _
		& "TB_PRODUTO_BASICO.DSC_PRODUTO," & vbCrLf _
		& "TB_PRODUTO_BASICO.DSC_TECNICO," & vbCrLf _
		& "TB_PRODUTO_ESTOQUE.VALOR_VENDA_ANTERIOR," & vbCrLf _
		& "TB_PRODUTO_ESTOQUE.VALOR_VENDA," & vbCrLf _
		& "TB_PRODUTO_ESTOQUE.DTA_ALTERACAO_VENDA," & vbCrLf _
		& "TB_LINHA_PRODUTO.COD_LINHA_PRODUTO," & vbCrLf _
		& "TB_LINHA_PRODUTO.DSC_LINHA_PRODUTO," & vbCrLf _
		& "TB_ATRIBUTO_1.COD_ATRIBUTO_1," & vbCrLf _
		& "TB_ATRIBUTO_1.DSC_ATRIBUTO_1," & vbCrLf _
		& "TB_ATRIBUTO_2.COD_ATRIBUTO_2," & vbCrLf _
		& "TB_ATRIBUTO_2.DSC_ATRIBUTO_2," & vbCrLf _
		& "TB_CLASSIFICACAO.COD_CLASSIFICACAO," & vbCrLf _
		& "TB_CLASSIFICACAO.DSC_CLASSIFICACAO," & vbCrLf _
		& "TB_FABRICANTE.COD_FABRICANTE," & vbCrLf _
		& "TB_FABRICANTE.DSC_FANTASIA" & vbCrLf _
		& "FROM TB_PRODUTO_BASICO (NOLOCK)" & vbCrLf _
		& "LEFT OUTER JOIN TB_PRODUTO_ESTOQUE (NOLOCK) ON" & vbCrLf _
		& "TB_PRODUTO_ESTOQUE.COD_PRODUTO = TB_PRODUTO_BASICO.COD_PRODUTO" & vbCrLf _
		& "LEFT OUTER JOIN TB_ATRIBUTO_1 (NOLOCK)  ON" & vbCrLf _
		& "TB_ATRIBUTO_1.COD_ATRIBUTO_1 = TB_PRODUTO_BASICO.COD_ATRIBUTO_1" & vbCrLf _
		& "LEFT OUTER JOIN TB_ATRIBUTO_2 (NOLOCK)  ON" & vbCrLf _
		& "TB_ATRIBUTO_2.COD_ATRIBUTO_2 = TB_PRODUTO_BASICO.COD_ATRIBUTO_2" & vbCrLf _
		& "LEFT OUTER JOIN TB_LINHA_PRODUTO (NOLOCK)  ON" & vbCrLf _
		& "TB_LINHA_PRODUTO.COD_LINHA_PRODUTO = TB_PRODUTO_BASICO.COD_LINHA_PRODUTO" & vbCrLf _
		& "LEFT OUTER JOIN TB_GRUPO_PRODUTO (NOLOCK)  ON" & vbCrLf _
		& "TB_GRUPO_PRODUTO.COD_GRUPO_PRODUTO = TB_PRODUTO_BASICO.COD_GRUPO_PRODUTO" & vbCrLf _
		& "LEFT OUTER JOIN TB_CLASSIFICACAO (NOLOCK) ON" & vbCrLf _
		& "TB_CLASSIFICACAO.COD_CLASSIFICACAO = TB_PRODUTO_BASICO.COD_CLASSIFICACAO" & vbCrLf _
		& "LEFT OUTER JOIN TB_FABRICANTE (NOLOCK) ON" & vbCrLf _
		& "TB_FABRICANTE.COD_FABRICANTE = TB_PRODUTO_BASICO.COD_FABRICANTE" & vbCrLf

		Return sSql

	End Function

	''' <summary>
	''' Changes no data except the last-change date of every TB_CLASSIFICACAO row with the given
	''' code. Quotes are doubled so the value stays one literal: a code of 12'3 becomes '12''3'.
	''' </summary>
	Public Shared Function AtuClasFis(ByVal sCodClasFis As String) As String

		Dim sSql As String

		sSql = " UPDATE TB_CLASSIFICACAO SET " & vbCrLf _
		& " DTA_ULT_ALTERACAO = GETDATE() " & vbCrLf _
		& " WHERE " & vbCrLf _
		& " COD_CLASSIFICACAO = '" & Replace(sCodClasFis, "'", "''") & "'"

		Return sSql

	End Function

	Public Shared Function Banco(ByVal sBanco As String) As String

		Dim sSql As String

		sSql = "DECLARE @LOG VARCHAR(MAX)" & vbCrLf
		sSql = sSql & "SELECT @LOG = ISNULL((select NAME from sys.sysfiles WHERE FILENAME LIKE '%.LDF'),'')" & vbCrLf
		sSql = sSql & "DBCC SHRINKDATABASE ('" & Replace(sBanco, "'", "''") & "',1)" & vbCrLf
		sSql = sSql & "DBCC SHRINKFILE(@LOG,1)"

		Return sSql

	End Function

	''' <summary>
	''' Inserts a CFOP only when its code is not present yet, and an existing row is left as it is.
	''' The argument order differs from the column order: sFlgOperacao fills TIP_CFOP and sFlgCFOP
	''' fills FLAG_CFOP. DSC_CFOP is always inserted as an empty string.
	''' </summary>
	Public Shared Function CadastraCFOP(ByVal sCFOP As String, ByVal sFlgCFOP As String, ByVal sFlgOperacao As String) As String

		Dim sSql As String

		sSql = " IF NOT EXISTS(SELECT COD_CFOP FROM TB_CFOP " & _
					" WHERE " & _
					" COD_CFOP = '" & Replace(sCFOP, "'", "''") & "' ) " & vbCrLf & _
					" BEGIN " & vbCrLf
		sSql = sSql & "    INSERT INTO TB_CFOP( " &
              vbCrLf & vbTab & vbTab & _
              "   COD_CFOP,  " & vbCrLf & vbTab & vbTab & _
              "   DSC_CFOP,  " & vbCrLf & _
              " " & vbTab & "   TIP_CFOP,  " & _
              vbCrLf & vbTab & vbTab & _
              "   FLAG_CFOP, " & vbCrLf & _
              "       DTA_ULT_ALTERACAO) " & _
              vbCrLf & vbTab & vbTab & "VALUES ( " & _
              vbCrLf & vbTab & vbTab & "'" & Replace(sCFOP, "'", "''") & "',  " & vbCrLf & _
              vbTab & vbTab & "'',  " & _
              vbCrLf & vbTab & vbTab & "'" & Replace(sFlgOperacao, "'", "''") & "',  " & vbCrLf & _
              vbTab & vbTab & "'" & Replace(sFlgCFOP, "'", "''") & "', " & vbCrLf & _
              "    GETDATE()) " & vbCrLf
		sSql = sSql & " END " & vbCrLf

		Return sSql

	End Function

	''' <summary>
	''' Upserts a COFINS rate keyed on code plus flag. A new pair gets an inserted row, and an
	''' existing pair only has its percentage and change date rewritten. The percentage is written
	''' as a bare numeric literal. Decimal.ToString follows the current culture, so under a
	''' comma-decimal culture 7.6 first prints as "7,6", and the Replace turns it into 7.6, which
	''' SQL reads as a number.
	''' </summary>
	Public Shared Function CadastraCofins(ByVal sCodCofins As String, ByVal sFlgCofins As String, ByVal dPer As Decimal) As String

		Dim sSql As String

		sSql = " IF NOT EXISTS(SELECT COD_COFINS FROM TB_COFINS " & _
					" WHERE " & _
					" COD_COFINS = '" & Replace(sCodCofins, "'", "''") & "' AND " & _
					" FLAG_COFINS = '" & Replace(sFlgCofins, "'", "''") & "') " & vbCrLf & _
					" BEGIN " & vbCrLf
		sSql = sSql & " INSERT INTO TB_COFINS(COD_COFINS, " & vbCrLf & _
		 " FLAG_COFINS, " & vbCrLf & _
		 " PER_COFINS, " & vbCrLf & _
		 " DTA_ULT_ALTERACAO) " & vbCrLf & _
		 " VALUES ( '" & Replace(sCodCofins, "'", "''") & "', " & vbCrLf & _
		 "'" & Replace(sFlgCofins, "'", "''") & "', " & vbCrLf & _
		 dPer.ToString.Replace(",", ".") & ", " & vbCrLf & _
		 " GETDATE()) " & vbCrLf
		' The ELSE branch runs when the code and flag pair already exists, and it never changes
		' the key columns.
		sSql = sSql & " END " & vbCrLf & _
					" ELSE " & vbCrLf & _
					" BEGIN " & vbCrLf
		sSql = sSql & " UPDATE TB_COFINS SET " & vbCrLf & _
					" PER_COFINS = " & dPer.ToString.Replace(",", ".") & ", " & vbCrLf & _
					" DTA_ULT_ALTERACAO = GETDATE() " & vbCrLf & _
					" WHERE " & vbCrLf & _
					" COD_COFINS = '" & Replace(sCodCofins, "'", "''") & "' AND " & vbCrLf & _
					" FLAG_COFINS = '" & Replace(sFlgCofins, "'", "''") & "'" & vbCrLf
		sSql = sSql & " END " & vbCrLf

		Return sSql

	End Function

	''' <summary>
	''' Follows the same upsert pattern as CadastraCofins against TB_PIS. Code plus flag form the
	''' key, the insert runs for a new pair, and an existing pair only has PER_PIS and the date
	''' updated. The percentage uses the same comma-to-dot conversion, so 0,65 becomes 0.65.
	''' </summary>
	Public Shared Function CadastraPis(ByVal sCodPis As String, ByVal sFlgPis As String, ByVal dPer As Decimal) As String

		Dim sSql As String

		sSql = " IF NOT EXISTS(SELECT COD_PIS FROM TB_PIS " & _
					" WHERE " & _
					" COD_PIS = '" & Replace(sCodPis, "'", "''") & "' AND " & _
					" FLAG_PIS = '" & Replace(sFlgPis, "'", "''") & "') " & vbCrLf & _
					" BEGIN " & vbCrLf
		sSql = sSql & " INSERT INTO TB_PIS(COD_PIS, " & vbCrLf &
				" FLAG_PIS, " & vbCrLf & _
				" PER_PIS, " & vbCrLf & _
				" DTA_ULT_ALTERACAO) " & vbCrLf & _
				" VALUES ( '" & Replace(sCodPis, "'", "''") & "', " & vbCrLf & _
				"'" & Replace(sFlgPis, "'", "''") & "', " & vbCrLf & _
				dPer.ToString.Replace(",", ".") & ", " & vbCrLf & _
				" GETDATE()) " & vbCrLf
		sSql = sSql & " END " & vbCrLf & _
					" ELSE " & vbCrLf & _
					" BEGIN " & vbCrLf
		sSql = sSql & " UPDATE TB_PIS SET " & vbCrLf & _
					" PER_PIS = " & dPer.ToString.Replace(",", ".") & ", " & vbCrLf & _
					" DTA_ULT_ALTERACAO = GETDATE() " & vbCrLf & _
					" WHERE " & vbCrLf & _
					" COD_PIS = '" & Replace(sCodPis, "'", "''") & "' AND " & vbCrLf & _
					" FLAG_PIS = '" & Replace(sFlgPis, "'", "''") & "'" & vbCrLf
		sSql = sSql & " END " & vbCrLf

		Return sSql

	End Function

	Public Shared Function DadosEmpresa() As String

		Dim sSql As String

		Try
			sSql = " SELECT " & vbCrLf &
                   " COD_LOJA, " & vbCrLf &
                   " DSC_LOJA, " & vbCrLf &
                   " DTA_ULT_ALTERACAO, " & vbCrLf &
                   " FLAG_EMPRESA, " & vbCrLf &
                   " COD_GRUPO, " & vbCrLf &
                   " QTD_PARCELAS, " & vbCrLf &
                   " DSC_RAZAO_SOCIAL, " & vbCrLf &
                   " NRO_CNPJ, " & vbCrLf &
                   " NRO_IMOVEL, " & vbCrLf &
                   " DSC_BAIRRO, " & vbCrLf &
                   " DSC_ENDERECO, " & vbCrLf &
                   " NRO_CEP, " & vbCrLf &
                   " DSC_MUNICIPIO, " & vbCrLf &
                   " NRO_DDD, " & vbCrLf &
                   " NRO_TELEFONE, " & vbCrLf &
                   " UF, " & vbCrLf &
                   " DSC_INSCRICAO_ESTADUAL, " & vbCrLf &
                   " DSC_EMAIL, " & vbCrLf &
                   " DSC_FANTASIA, " & vbCrLf &
                   " DSC_COMPLEMENTO, " & vbCrLf &
                   " COD_RAMO, " & vbCrLf &
                   " COD_VERSAO, " & vbCrLf &
                   " COD_USUARIO, " & vbCrLf &
                   " DTA_FATURAMENTO, " & vbCrLf &
                   " DTA_FATURAMENTO_ANTERIOR, " & vbCrLf &
                   " FLG_TROCO, " & vbCrLf &
                   " FLG_CODIGO_CLIENTE, " & vbCrLf &
                   " FLG_CODIGO_DEPENDENTE, " & vbCrLf &
                   " FLG_COMPRA_CLIENTE, " & vbCrLf &
                   " FLG_SOMA_QUANTIDADE, " & vbCrLf &
                   " COD_DESCONTO_VENDEDOR, " & vbCrLf &
                   " FLG_CONFIRMA_ORCAMENTO, " & vbCrLf &
                   " FLG_SOBRE_DESCONTO, " & vbCrLf &
                   " FLG_CODIGO_PRODUTO, " & vbCrLf &
                   " FLG_CODIGO_FORNECEDOR, " & vbCrLf &
                   " FLG_CODIGO_ORCAMENTO, " & vbCrLf &
                   " FLG_CADASTRO_PRODUTO, " & vbCrLf &
                   " IDE_CASAS_QUANTIDADE, " & vbCrLf &
                   " IDE_CASAS_VALOR, " & vbCrLf &
                   " FLG_MARGEM_FIXO, " & vbCrLf &
                   " FLG_SEM_ESTOQUE, " & vbCrLf &
                   " FLG_ARREDONDAMENTO, " & vbCrLf &
                   " FLG_ACRESCIMO, " & vbCrLf &
                   " ISNULL(NRO_DIAS_BACKUP,0) AS NRO_DIAS_BACKUP, " & vbCrLf &
                   " NRO_DIAS_ORCAMENTO, " & vbCrLf &
                   " PER_MAXIMO_PRECO, " & vbCrLf &
                   " COD_TABELA_PADRAO, " & vbCrLf &
                   " DTA_FATURAMENTO, " & vbCrLf &
                   " COD_DESCONTO_VENDEDOR, " & vbCrLf &
                   " COD_TABELA_PADRAO, " & vbCrLf &
                   " FLG_COMISSAO, " & vbCrLf &
                   " FLG_QUANTIDADE, " & vbCrLf &
                   " FLG_ESTOQUE, " & vbCrLf &
                   " SMTP_EMAIL, " & vbCrLf &
                   " PWD_EMAIL, " & vbCrLf &
                   " DSC_PRAZO, " & vbCrLf &
                   " DSC_AVISTA, " & vbCrLf &
                   " GETDATE() AS DATA " & vbCrLf &
                   " FROM TB_EMPRESAS " & vbCrLf &
                   " WHERE " & vbCrLf &
                   " COD_LOJA = @CODLOJA " & vbCrLf
		Catch ex As Exception
			' When building fails, callers receive an empty string, which they should test for
			' before executing.
			sSql = String.Empty
		End Try

		Return sSql

	End Function

	Public Shared Function Dados_Operacao(ByVal sVal As String) As String

		Dim sSql As String

		' Holds the principal flag this copy will write. It is set to 'S' or 'N' from
		' @FLAGPRINCIPAL plus sVal just below.
		sSql = "DECLARE @FLGPRINC" & sVal & " VARCHAR(1) " & vbCrLf
		' When this row is marked principal, 'N' is first written to every TB_OPERACAO_FISCAL row
		' for the store and classification, and the UPDATE further down then writes 'S' to the
		' matched row. Running them the other way round would clear the flag just set.
		sSql = sSql & " IF (@FLAGPRINCIPAL" & sVal & " = 'S') " & vbCrLf & _
		 " BEGIN " & vbCrLf & _
		 vbTab & vbTab & "SELECT @FLGPRINC" & sVal & " = 'S'  " & vbCrLf & _
		 "    UPDATE TB_OPERACAO_FISCAL SET " & vbCrLf & _
			 "           FLG_PRINCIPAL = 'N', " & vbCrLf & _
			 "           DTA_ULT_ALTERACAO = GETDATE() " & vbCrLf & _
			 "           WHERE " & vbCrLf & _
			 "           COD_LOJA = @CODLOJA AND " & vbCrLf & _
			 "           COD_CLASSIFICACAO = @CODCLASSIFICACAO" & sVal & " " & vbCrLf & _
			 " END " & vbCrLf & _
			 " ELSE " & vbCrLf & _
			 " BEGIN" & vbTab & " " & vbCrLf & _
			 vbTab & " SELECT @FLGPRINC" & sVal & " = 'N' " & vbCrLf & _
			 " END " & vbCrLf
		' The existing fiscal row is located by the previous values (the ANT parameters) of
		' operation type, operation and CGC/CPF flag. If none matches, nothing is inserted into
		' TB_OPERACAO_FISCAL, and only its PIS, COFINS, reduction and exemption fields are
		' rewritten, never the key columns.
		sSql = sSql & " IF EXISTS (SELECT" & _
			 " COD_CLASSIFICACAO " & _
			 " FROM TB_OPERACAO_FISCAL " & _
			 " WHERE " & _
			 " COD_CLASSIFICACAO = @CODCLASSIFICACAO" & sVal & " AND " & _
			 " FLG_TIPO_OPERACAO = @FLAGTIPOOPERACAOANT" & sVal & " AND " & _
			 " FLG_OPERACAO = @FLAGOPERACAOANT" & sVal & " AND " & _
			 " FLG_CGCPF = @FLAGCGCPFANT" & sVal & " AND " & _
			 " FLG_ESTADO = @FLAGESTADO" & sVal & " AND " & _
			 " COD_LOJA = @CODLOJA " & _
			 ") " & vbCrLf & _
			 " BEGIN " & vbCrLf
		sSql = sSql & " UPDATE TB_OPERACAO_FISCAL SET " & vbCrLf & _
			 " FLG_PRINCIPAL = @FLGPRINC" & sVal & "," & vbCrLf & _
			 " COD_PIS = @CODPIS" & sVal & "," & vbCrLf & _
			 " COD_COFINS = @CODCOFINS" & sVal & "," & vbCrLf & _
			 " FLG_PIS = @FLGPIS" & sVal & "," & vbCrLf & _
			 " FLG_COFINS = @FLGCOFINS" & sVal & "," & vbCrLf & _
			 " PER_REDUCAO = @PERREDUCAO" & sVal & "," & vbCrLf & _
			 " PER_REDUCAOST = @PERREDUCAOST" & sVal & "," & vbCrLf & _
			 " PER_DESONERADO = @PERDESONERADO" & sVal & vbCrLf & _
			 " WHERE " & _
			 " COD_CLASSIFICACAO = @CODCLASSIFICACAO" & sVal & " AND " & _
			 " FLG_TIPO_OPERACAO = @FLAGTIPOOPERACAOANT" & sVal & " AND " & _
			 " FLG_OPERACAO = @FLAGOPERACAOANT" & sVal & " AND " & _
			 " FLG_CGCPF = @FLAGCGCPFANT" & sVal & " AND " & _
			 " FLG_ESTADO = @FLAGESTADO" & sVal & " AND " & _
			 " COD_LOJA = @CODLOJA " & vbCrLf
		sSql = sSql & " END " & vbCrLf
		' Upserts the product's row in TB_DADOS_OPERACAO using the current FLG values, including
		' the product code, as the key. A new key is inserted with every column, and IDE_CFOP is
		' written only then. An existing key only has its tax percentage, tax code, situation code
		' and exempted percentage updated.
		sSql = sSql & " IF NOT EXISTS(SELECT COD_PRODUTO FROM TB_DADOS_OPERACAO  " & vbCrLf & _
				 " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "    WHERE  " & vbCrLf & _
				 "   " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " COD_CLASSIFICACAO = @CODCLASSIFICACAO" & sVal & " AND  " & vbCrLf & _
				 "   " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " FLG_TIPO_OPERACAO = @FLGTIPOOPERACAO" & sVal & " AND  " & vbCrLf & _
				 "   " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " FLG_OPERACAO = @FLGOPERACAO" & sVal & " AND  " & vbCrLf & _
				 "   " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " FLG_CGCPF = @FLGCGCPF" & sVal & " AND  " & vbCrLf & _
				 " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "    FLG_ESTADO = @FLGESTADO" & sVal & " AND  " & vbCrLf & _
				 "   " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " COD_LOJA = @CODLOJA AND  " & vbCrLf & _
				 "   " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " COD_PRODUTO = @CODPRODUTO" & sVal & ") " & vbCrLf & _
				 " BEGIN " & vbCrLf & _
				 " " & vbTab & vbTab & "INSERT INTO TB_DADOS_OPERACAO(  " & vbCrLf & _
				 "  " & vbTab & vbTab & vbTab & "COD_CLASSIFICACAO,  " & vbCrLf & _
				 "  " & vbTab & vbTab & vbTab & "COD_TRIBUTACAO,  " & vbCrLf & _
				 "  " & vbTab & vbTab & vbTab & "COD_SITUACAO,  " & vbCrLf & _
				 "  " & vbTab & vbTab & vbTab & "FLG_TIPO_OPERACAO,  " & vbCrLf & _
				 "  " & vbTab & vbTab & vbTab & "FLG_OPERACAO,  " & vbCrLf & _
				 "  " & vbTab & vbTab & vbTab & "PER_TRIBUTACAO,  " & vbCrLf & _
				 "  " & vbTab & vbTab & vbTab & "FLG_CGCPF,  " & vbCrLf & _
				 " " & vbTab & vbTab & vbTab & "FLG_ESTADO, " & vbCrLf & _
				 "  " & vbTab & vbTab & vbTab & "COD_LOJA,  " & vbCrLf & _
				 "  " & vbTab & vbTab & vbTab & "COD_PRODUTO, " & vbCrLf & _
				 "         IDE_CFOP, " & vbCrLf & _
				 "         PER_DESONERADO)  " & vbCrLf & _
				 "  " & vbTab & vbTab & vbTab & "VALUES(  " & vbCrLf & _
				 "  " & vbTab & vbTab & vbTab & "@CODCLASSIFICACAO" & sVal & ",  " & vbCrLf & _
				 "  " & vbTab & vbTab & vbTab & "@CODTRIBUTACAO" & sVal & ",  " & vbCrLf & _
				 "  " & vbTab & vbTab & vbTab & "@CODSITUACAO" & sVal & ",  " & vbCrLf & _
				 "  " & vbTab & vbTab & vbTab & "@FLGTIPOOPERACAO" & sVal & ",  " & vbCrLf & _
				 "  " & vbTab & vbTab & vbTab & "@FLGOPERACAO" & sVal & ",  " & vbCrLf & _
				 "  " & vbTab & vbTab & vbTab & "@PERTRIBUTACAO" & sVal & ",  " & vbCrLf & _
				 "  " & vbTab & vbTab & vbTab & "@FLGCGCPF" & sVal & ", " & vbCrLf & _
				 " " & vbTab & vbTab & vbTab & "@FLGESTADO" & sVal & ",  " & vbCrLf & _
				 "  " & vbTab & vbTab & vbTab & "@CODLOJA,  " & vbCrLf & _
				 "  " & vbTab & vbTab & vbTab & "@CODPRODUTO" & sVal & ", " & vbCrLf & _
				 "         @IDECFOP" & sVal & ", " & vbCrLf & _
				 "  " & vbTab & vbTab & vbTab & "@PERDESONERADO" & sVal & ")  " & vbCrLf & _
				 " END " & vbCrLf & _
				 " ELSE " & vbCrLf & _
				 " BEGIN " & vbCrLf & _
				 " " & vbTab & vbTab & "UPDATE TB_DADOS_OPERACAO SET   " & vbCrLf & _
				 "   " & vbTab & vbTab & vbTab & "PER_TRIBUTACAO =  @PERTRIBUTACAO" & sVal & ", " & vbCrLf & _
				 " " & vbTab & vbTab & vbTab & "   COD_TRIBUTACAO = @CODTRIBUTACAO" & sVal & ",  " & vbCrLf & _
				 "   " & vbTab & vbTab & vbTab & "COD_SITUACAO = @CODSITUACAO" & sVal & ", " & vbCrLf & _
				 "            PER_DESONERADO = @PERDESONERADO" & sVal & vbCrLf & _
				 " " & vbTab & vbTab & vbTab & "WHERE  " & vbCrLf & _
				 "   " & vbTab & vbTab & vbTab & "COD_CLASSIFICACAO = @CODCLASSIFICACAO" & sVal & " And  " & vbCrLf & _
				 "   " & vbTab & vbTab & vbTab & "FLG_TIPO_OPERACAO = @FLGTIPOOPERACAO" & sVal & " And  " & vbCrLf & _
				 "   " & vbTab & vbTab & vbTab & "FLG_OPERACAO = @FLGOPERACAO" & sVal & " And  " & vbCrLf & _
				 "   " & vbTab & vbTab & vbTab & "FLG_CGCPF = @FLGCGCPF" & sVal & " And  " & vbCrLf & _
				 " " & vbTab & vbTab & vbTab & "   FLG_ESTADO = @FLGESTADO" & sVal & " And  " & vbCrLf & _
				 "   " & vbTab & vbTab & vbTab & "COD_LOJA = @CODLOJA And  " & vbCrLf & _
				 "   " & vbTab & vbTab & vbTab & "COD_PRODUTO = @CODPRODUTO" & sVal & vbCrLf & _
				 " END " & vbCrLf

		Return sSql

	End Function

	Public Shared Function DeletaInativo() As String

		Dim sSql As String

		sSql = " DELETE TB_CODIGO_ALTERNATIVO WHERE COD_PRODUTO = @CODPRODUTO " & vbCrLf _
		& " DELETE TB_CONTROLADO WHERE COD_PRODUTO = @CODPRODUTO " & vbCrLf _
		& " DELETE TB_DEV_PROD WHERE COD_PRODUTO = @CODPRODUTO " & vbCrLf _
		& " DELETE TB_ENCOMENDAS WHERE COD_PRODUTO = @CODPRODUTO " & vbCrLf _
		& " DELETE TB_INFO_ESTOQUE WHERE COD_PRODUTO = @CODPRODUTO " & vbCrLf _
		& " DELETE TB_INVENTARIO_PRODUTO WHERE COD_PRODUTO = @CODPRODUTO " & vbCrLf _
		& " DELETE TB_ITENS_COMISSAO WHERE COD_PRODUTO = @CODPRODUTO " & vbCrLf _
		& " DELETE TB_ITENS_CONTROLADO WHERE COD_PRODUTO = @CODPRODUTO " & vbCrLf _
		& " DELETE TB_ITENS_MOVIMENTACAO WHERE COD_PRODUTO = @CODPRODUTO " & vbCrLf _
		& " DELETE TB_ITENS_ORCAMENTO WHERE COD_PRODUTO = @CODPRODUTO " & vbCrLf _
		& " DELETE TB_ITENS_RECEITA WHERE COD_PRODUTO = @CODPRODUTO " & vbCrLf _
		& " DELETE TB_KIT WHERE COD_PRODUTO = @CODPRODUTO " & vbCrLf _
		& " DELETE TB_LOTE WHERE COD_PRODUTO = @CODPRODUTO " & vbCrLf _
		& " DELETE TB_PEDIDO_PRODUTO WHERE COD_PRODUTO = @CODPRODUTO " & vbCrLf _
		& " DELETE TB_PRODUTO_FORNECEDOR WHERE COD_PRODUTO = @CODPRODUTO " & vbCrLf _
		& " DELETE TB_PRODUTO_RELACIONA WHERE COD_PRODUTO = @CODPRODUTO " & vbCrLf _
		& " DELETE TB_PROMO_PRODUTO WHERE COD_PRODUTO = @CODPRODUTO " & vbCrLf _
		& " DELETE TB_REDUCAO WHERE COD_PRODUTO = @CODPRODUTO " & vbCrLf _
		& " DELETE TB_PRODUTO_ESTOQUE WHERE COD_PRODUTO = @CODPRODUTO " & vbCrLf _
		& " DELETE TB_PRODUTO_BASICO WHERE COD_PRODUTO = @CODPRODUTO " & vbCrLf

		Return sSql

	End Function
	''' <summary>
	''' Returns pairs of [SQL, label], one per table, in the order they should run, so the caller
	''' can execute and report each step separately. Stock and then the base product record are
	''' last. On any exception the result is an empty list, so a caller's loop simply runs zero
	''' times.
	''' </summary>
	Public Shared Function DeletaInativoLimpeza() As List(Of List(Of String))

		Dim _lista As New List(Of List(Of String))
		Dim sSql As New String("")

		Try

			' Each inner list starts as [table name, label], and the loop below overwrites both
			' slots in place.
			_lista.Add(New List(Of String) From {"TB_PRODUTO_FORNECEDOR", "Fornecedor"})
			_lista.Add(New List(Of String) From {"TB_PRODUTO_RELACIONA", "Relacionado"})
			_lista.Add(New List(Of String) From {"TB_INFO_ESTOQUE", "Info Estoque"})
			_lista.Add(New List(Of String) From {"TB_PROMO_PRODUTO", "Promoção"})
			_lista.Add(New List(Of String) From {"TB_FCP_UF", "Imposto FCP UF"})
			_lista.Add(New List(Of String) From {"TB_REDUCAO", "Imposto Redução"})
			_lista.Add(New List(Of String) From {"TB_ENCOMENDAS", "Encomendas"})
			_lista.Add(New List(Of String) From {"TB_CONTROLADO", "Controlados"})
			_lista.Add(New List(Of String) From {"TB_ITENS_CONTROLADO", "Controlados-Itens"})
			_lista.Add(New List(Of String) From {"TB_ITENS_COMISSAO", "Comissão"})
			_lista.Add(New List(Of String) From {"TB_ITENS_ORCAMENTO", "Orçamento"})
			_lista.Add(New List(Of String) From {"TB_ITENS_RECEITA", "Receita"})
			_lista.Add(New List(Of String) From {"TB_CODIGO_ALTERNATIVO", "Alternativo"})
			_lista.Add(New List(Of String) From {"TB_DEV_PROD", "Devolvido"})
			_lista.Add(New List(Of String) From {"TB_ECOMD", "Ecommerce"})
			_lista.Add(New List(Of String) From {"TB_PRODUTO_AUXILIAR", "Auxiliar"})
			_lista.Add(New List(Of String) From {"TB_KIT", "KIT"})
			_lista.Add(New List(Of String) From {"TB_LOTE", "Lote"})
			_lista.Add(New List(Of String) From {"TB_PRECO", "Preço"})
			_lista.Add(New List(Of String) From {"TB_INVENTARIO_PRODUTO", "Inventário"})
			_lista.Add(New List(Of String) From {"TB_PEDIDO_PRODUTO", "Pedido"})
			_lista.Add(New List(Of String) From {"TB_PRODUTO_FISCAL_REMOTO", "Fiscal-Remoto"})
			_lista.Add(New List(Of String) From {"TB_DADOS_OPERACAO", "Dados Operação"})
			_lista.Add(New List(Of String) From {"TB_ITENS_MOVIMENTACAO", "Vendas-Itens"})
			_lista.Add(New List(Of String) From {"TB_PRODUTO_ESTOQUE", "Estoque"})
			_lista.Add(New List(Of String) From {"TB_PRODUTO_BASICO", "Cadastro"})

			For i As Integer = 0 To _lista.Count - 1

				' Every statement targets the product bound as @codproduto.
				sSql = "delete from " & _lista(i)(0) & " where cod_produto = @codproduto" & vbCrLf

				' Four tables are deleted across all stores; every other table is limited to the
				' bound store. For example, TB_LOTE yields "delete from TB_LOTE where cod_produto
				' = @codproduto" followed by " And COD_LOJA = @CODLOJA", and TB_PRODUTO_BASICO
				' gets no store clause.
				If _lista(i)(0) <> "TB_PRODUTO_BASICO" AndAlso
				   _lista(i)(0) <> "TB_PROMO_PRODUTO" AndAlso
				   _lista(i)(0) <> "TB_PRODUTO_RELACIONA" AndAlso
				   _lista(i)(0) <> "TB_FCP_UF" Then
					sSql = sSql & " And COD_LOJA = @CODLOJA " & vbCrLf
					' In the two item tables only rows whose movement flag is one of the six
					' listed letters are removed, and rows with any other flag stay.
					If _lista(i)(0) = "TB_ITENS_CONTROLADO" OrElse _lista(i)(0) = "TB_ITENS_MOVIMENTACAO" Then
						sSql = sSql & " And FLG_MOVIMENTACAO IN ('I','M','N','V','T','R') " & vbCrLf
					End If
				End If

				' From here on slot 0 holds SQL text instead of the table name.
				_lista(i)(0) = sSql
				' The label becomes "(Produtos) ", a line break and then the original text; for
				' example, "Lote" turns into "(Produtos) \r\nLote".
				_lista(i)(1) = "(Produtos) " & vbCrLf & _lista(i)(1)

			Next

			Return _lista

		Catch ex As Exception
			Return New List(Of List(Of String))
		End Try

	End Function

	''' <summary>
	''' Removes one inventory: first its items, then its header, and then the movement items flagged
	''' 'I' whose movement number equals the inventory number. That shared number is what links an
	''' inventory to its stock movements. Both arguments have quotes doubled, and the catch returns
	''' an empty string.
	''' </summary>
	Public Shared Function DeletaInv(ByVal sCodLoja As String, ByVal sNroInv As String) As String

		Dim sSql As String

		Try
			sSql = " DELETE TB_INVENTARIO_PRODUTO " & _
				" WHERE " & _
				" COD_LOJA = '" & Replace(sCodLoja, "'", "''") & "' AND " & _
				" NRO_INVENTARIO = '" & Replace(sNroInv, "'", "''") & "' " & vbCrLf

			sSql = sSql & " DELETE TB_INVENTARIO " & vbCrLf & _
						" WHERE " & _
						" COD_LOJA = '" & Replace(sCodLoja, "'", "''") & "' AND " & _
						" NRO_INVENTARIO = '" & Replace(sNroInv, "'", "''") & "' " & vbCrLf

			sSql = sSql & " DELETE TB_ITENS_MOVIMENTACAO " & _
					" WHERE " & _
					" COD_LOJA = '" & Replace(sCodLoja, "'", "''") & "' AND " & _
					" NRO_MOVIMENTACAO = '" & Replace(sNroInv, "'", "''") & "' AND " & _
					" FLG_MOVIMENTACAO = 'I'" & vbCrLf
		Catch ex As Exception
			sSql = String.Empty
		End Try

		Return sSql

	End Function

	Public Shared Function GravaDeletado(ByVal sCodLoja As String) As String

		Dim sSql As String

		sSql = " INSERT INTO TB_DELETADO( " & vbCrLf _
		& " " & vbTab & vbTab & vbTab & "COD_DELETADO, " & vbCrLf _
		& " " & vbTab & vbTab & vbTab & "FLG_DELETADO, " & vbCrLf _
		& " " & vbTab & vbTab & vbTab & "IDE_SEQFIS, " & vbCrLf _
		& " " & vbTab & vbTab & vbTab & "COD_LOJA, " & vbCrLf _
		& " " & vbTab & vbTab & vbTab & "DSC_DELETADO, " & vbCrLf _
		& " " & vbTab & vbTab & vbTab & "DTA_DELETADO) " & vbCrLf _
		& " " & vbTab & vbTab & vbTab & "VALUES( " & vbCrLf _
		& " " & vbTab & vbTab & vbTab & "@CODPRODUTO, " & vbCrLf _
		& " " & vbTab & vbTab & vbTab & "'P', " & vbCrLf _
		& " " & vbTab & vbTab & vbTab & "1, " & vbCrLf _
		& " " & vbTab & vbTab & vbTab & "'" & Replace(sCodLoja, "'", "''") & "', " & vbCrLf _
		& " " & vbTab & vbTab & vbTab & "'LIMPEZA', " & vbCrLf _
		& " " & vbTab & vbTab & vbTab & "GETDATE()) " & vbCrLf

		Return sSql

	End Function

	Public Shared Function Index(ByVal sBanco As String) As String

		Dim sSql As String

		sSql = " DECLARE @ID INT, " & vbCrLf _
				& "         @OBJID INT, " & vbCrLf _
				& vbTab & vbTab & "   @PERMOV INT, " & vbCrLf _
				& vbTab & vbTab & "   @DSCARQ AS VARCHAR(100), " & vbCrLf _
				& vbTab & vbTab & "   @CONTADOR AS INT, " & vbCrLf _
				& vbTab & vbTab & "   @TOTAL AS INT," & vbCrLf _
				& vbTab & vbTab & "   @TABELA AS VARCHAR(100)" & vbCrLf _
				& vbCrLf _
				& " IF OBJECT_ID('tempdb..#TESTE') IS NOT NULL" & vbCrLf _
				& " BEGIN" & vbCrLf _
				& vbTab & " DROP TABLE #TESTE" & vbCrLf _
				& " END" & vbCrLf _
				& vbCrLf _
				& " CREATE TABLE #TESTE(NOME VARCHAR(100), CONTADOR INT)" & vbCrLf _
				& vbCrLf _
				& " INSERT INTO #TESTE (NOME,CONTADOR)((SELECT NAME, ROW_NUMBER() OVER(ORDER BY NAME) " _
				& " FROM SYS.TABLES))" & vbCrLf _
				& vbCrLf _
				& " SELECT @TOTAL = (SELECT COUNT(*) FROM #TESTE), @CONTADOR = 0" & vbCrLf _
				& vbCrLf _
				& " WHILE @CONTADOR < @TOTAL" & vbCrLf _
				& " BEGIN" & vbCrLf _
				& vbCrLf _
				& " SELECT @CONTADOR = @CONTADOR + 1" & vbCrLf _
				& vbCrLf _
				& " SELECT @TABELA = (SELECT NOME FROM #TESTE WHERE CONTADOR = @CONTADOR)" & vbCrLf _
				& " " & vbCrLf _
				& " SELECT @ID = (SELECT DATABASE_ID FROM SYS.DATABASES WHERE NAME = '" & Replace(sBanco, "'", "''") & "')," &
						vbCrLf & _
						vbTab & "   @OBJID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = @TABELA)," &
						vbCrLf & _
						vbTab & "   @DSCARQ = (SELECT NAME FROM SYS.SYSFILES WHERE GROUPID = 0)" & vbCrLf
		' Each table is rebuilt through dynamic SQL in its own transaction, with fill factor 99,
		' sorting in tempdb and automatic statistics recomputation switched off.
		sSql = sSql & vbCrLf & _
				" begin transaction " & vbCrLf &
				" EXEC ('ALTER INDEX ALL ON ' + @TABELA + '" & vbCrLf & _
				vbTab & _
				"   REBUILD WITH (FILLFACTOR = 99, SORT_IN_TEMPDB = ON," & vbCrLf & _
				"              STATISTICS_NORECOMPUTE = ON);')" & vbCrLf & _
				" commit " & vbCrLf
		' Closes the WHILE loop opened above.
		sSql = sSql & vbCrLf & " END" & vbCrLf
		' Drops #TESTE after the loop.
		sSql = sSql & vbCrLf & " DROP TABLE #TESTE" & vbCrLf

		Return sSql

	End Function

	''' <summary>
	''' The USE switches the connection to sBanco, and that context remains for later commands on
	''' the same connection. Brackets are escaped by doubling ], so a]b becomes [a]]b]. The table
	''' name is escaped twice because it sits inside the EXEC string literal: O'X becomes [O''X] in
	''' the literal, and EXEC reads it back as [O'X].
	''' </summary>
	Public Shared Function IndexIndividual(ByVal sBanco As String, ByVal sTabela As String) As String

		Dim sSql As String

		sSql = " use [" & Replace(sBanco, "]", "]]") & "] " & vbCrLf & _
				" begin transaction " & vbCrLf & _
				" EXEC ('ALTER INDEX ALL ON [" & Replace(Replace(sTabela, "]", "]]"), "'", "''") & "]" & vbCrLf & _
				"    REBUILD WITH " & vbCrLf & _
				"       (FILLFACTOR = 99, SORT_IN_TEMPDB = ON," & vbCrLf & _
				"       STATISTICS_NORECOMPUTE = ON);')" & vbCrLf & _
				" commit " & vbCrLf & _
				vbCrLf

		Return sSql

	End Function


End Class
