' Builds, as plain text, the SQL that looks up products for one store, with their stock, fiscal,
' descriptive and optional lot data, for a caller to run. RecProduto assembles the statement in a
' fixed order: select list, optional lot columns, joins, optional lot join, then either an
' alternate-code filter or a code or description filter, a status filter and the sort. Caller text
' is embedded as quoted literals after its single quotes are doubled. The @CODALTERNATIVO marker
' in the select list is always swapped for a column or a subquery before the text is returned. Any
' exception yields an empty string instead of SQL.
Imports Conexao

Partial Public Class StringConexao

#Region "Receita"
	''' <summary>
	''' Returns the finished SELECT text, not a result set. bCodAlter switches to an exact
	''' alternate-code search for manufacturer sCodFab. sTipo "C" or "D" (any case) forces an exact
	''' code or description match, and an empty sTipo guesses from sPesquisa. iDias scales the _DIA
	''' demand columns, bEspecial widens the description match, and bLote adds the earliest-expiring
	''' lot.
	''' </summary>
	Public Shared Function RecProduto(ByVal sCodLoja As String,
									ByVal sPesquisa As String,
									ByVal bCodAlter As Boolean,
									ByVal sCodFab As String,
									ByVal sTipo As String,
									ByVal sStatus As String,
									Optional ByVal iDias As Integer = 1,
									Optional ByVal bEspecial As Boolean = False,
									Optional ByVal bLote As Boolean = False) As String

		'-----------------------------------------------------------------------------------
		Try

			' Doubling single quotes lets each value sit inside a '...' literal, so D'AGUA becomes
			' D''AGUA. sTipo is only compared against letters and iDias is an Integer, so neither
			' is escaped.
			sCodLoja = Replace(sCodLoja, "'", "''")
			sPesquisa = Replace(sPesquisa, "'", "''")
			sCodFab = Replace(sCodFab, "'", "''")
			sStatus = Replace(sStatus, "'", "''")

			' VALOR_VENDA and VALOR_COMPRA are rounded to ProPublicas.iCasasVlr places, while
			' VALOR_VENDA1 and VALOR_COMPRA1 keep the stored value. QTD_ENCOMENDA sums ordered
			' minus delivered over this store's orders: 10 ordered with 4 delivered plus 5 with 5
			' delivered gives 6, and no orders gives 0. @CODALTERNATIVO is a text marker, not a
			' bound parameter.
			RecProduto = " SELECT " & vbNewLine &
							" TB_PRODUTO_BASICO.COD_PRODUTO, " & vbNewLine &
							" TB_PRODUTO_BASICO.COD_LINHA_PRODUTO, " & vbNewLine &
							" TB_PRODUTO_BASICO.COD_ATRIBUTO_1, " & vbNewLine &
							" TB_PRODUTO_BASICO.COD_ATRIBUTO_2, " & vbNewLine &
							" TB_PRODUTO_BASICO.COD_FABRICANTE, " & vbNewLine &
							" TB_PRODUTO_BASICO.COD_UNIDADE, " & vbNewLine &
							" TB_PRODUTO_BASICO.DSC_PRODUTO, " & vbNewLine &
							" TB_PRODUTO_BASICO.DSC_OBSERVACAO, " & vbNewLine &
							" ISNULL(TB_PRODUTO_BASICO.DSC_TECNICO, TB_PRODUTO_BASICO.DSC_PRODUTO) AS DSC_TECNICO, " & vbNewLine &
							" TB_PRODUTO_BASICO.COD_GRUPO_PRODUTO, " & vbNewLine &
							" TB_PRODUTO_BASICO.COD_TIPO_PRODUTO, " & vbNewLine &
							" ISNULL(TB_PRODUTO_BASICO.QTA_INFO, 0) AS QTA_INFO, " & vbNewLine &
							" TB_PRODUTO_BASICO.DTA_ULT_ALTERACAO, " & vbNewLine &
							" TB_PRODUTO_BASICO.COD_CLASSIFICACAO, " & vbNewLine &
							" TB_PRODUTO_BASICO.FLAG_ARREDONDAMENTO, " & vbNewLine &
							" ISNULL(TB_PRODUTO_BASICO.NRO_ALTURA, 0) As NRO_ALTURA, " & vbNewLine &
							" ISNULL(TB_PRODUTO_BASICO.NRO_LARGURA, 0) As NRO_LARGURA, " & vbNewLine &
							" ISNULL(TB_PRODUTO_BASICO.NRO_COMPRIMENTO, 0) As NRO_COMPRIMENTO, " & vbNewLine &
							" ISNULL(TB_PRODUTO_BASICO.COD_LOJA_REMOTA,'') AS COD_LOJA_REMOTA, " & vbNewLine &
							" ISNULL(TB_PRODUTO_BASICO.COD_TUSS,'') AS COD_TUSS, " & vbNewLine &
							" TB_PRODUTO_BASICO.COD_LARGURA, " & vbNewLine &
							" TB_PRODUTO_BASICO.COD_ALTURA, " & vbNewLine &
							" TB_PRODUTO_BASICO.COD_COMPRIMENTO, " & vbNewLine &
							" TB_PRODUTO_BASICO.FLAG_PROPRIO, " & vbNewLine &
							" (Case When ISNULL(TB_PRODUTO_BASICO.FLAG_ARREDONDAMENTO,'N') = 'S' THEN 'A' ELSE 'T' END) AS FLG_ARREDONDAMENTO, " & vbNewLine &
							" (CASE WHEN ISNULL(TB_PRODUTO_BASICO.FLAG_PROPRIO,'N') = 'S' THEN 'P' ELSE 'T' END) AS FLG_PROPRIO, " & vbNewLine &
							" TB_PRODUTO_BASICO.FLG_REDUCAO, " & vbNewLine &
							" TB_PRODUTO_BASICO.DSC_CEST, " & vbNewLine &
							" TB_PRODUTO_BASICO.COD_UNIDADE_MEDIDA, " & vbNewLine &
							" TB_PRODUTO_ESTOQUE.COD_PRODUTO, " & vbNewLine &
							" TB_PRODUTO_ESTOQUE.COD_LOJA, " & vbNewLine &
							" TB_PRODUTO_ESTOQUE.DTA_COMPRA, " & vbNewLine &
							" TB_PRODUTO_ESTOQUE.DTA_ATUAL, " & vbNewLine &
							" TB_PRODUTO_ESTOQUE.DTA_VALIDADE, " & vbNewLine &
							" TB_PRODUTO_ESTOQUE.FLAG_MAXIMO, " & vbNewLine &
							" TB_PRODUTO_ESTOQUE.FLG_MARGEM, " & vbNewLine &
							" ISNULL(TB_PRODUTO_ESTOQUE.FLAG_KIT,'N') AS FLG_KIT, " & vbNewLine &
							" ISNULL(TB_PRODUTO_ESTOQUE.FLAG_KIT,'N') AS FLAG_KIT, " & vbNewLine &
							" ISNULL(TB_PRODUTO_ESTOQUE.PORCENTO_DESCONTO, 0) AS PORCENTO_DESCONTO, " & vbNewLine &
							" ISNULL(TB_PRODUTO_ESTOQUE.DESCONTO_MAXIMO,0) AS DESCONTO_MAXIMO, " & vbNewLine &
							" ISNULL(TB_PRODUTO_ESTOQUE.VALOR_PRECO_ANTERIOR,0) AS VALOR_PRECO_ANTERIOR, " & vbNewLine &
							" CONVERT(DECIMAL(12," & ProPublicas.iCasasVlr & "),ISNULL(TB_PRODUTO_ESTOQUE.VALOR_VENDA, 0)) AS VALOR_VENDA, " & vbNewLine &
							" ISNULL(TB_PRODUTO_ESTOQUE.VALOR_VENDA, 0) AS VALOR_VENDA1, " & vbNewLine &
							" ISNULL(TB_PRODUTO_ESTOQUE.VALOR_DESCONTO_1, 0) AS VALOR_DESCONTO_1, " & vbNewLine &
							" CONVERT(DECIMAL(12," & ProPublicas.iCasasVlr & "),ISNULL(TB_PRODUTO_ESTOQUE.VALOR_COMPRA, 0)) AS VALOR_COMPRA, " & vbNewLine &
							" ISNULL(TB_PRODUTO_ESTOQUE.VALOR_COMPRA, 0) AS VALOR_COMPRA1, " & vbNewLine &
							" TB_PRODUTO_ESTOQUE.CURVA_ABCQ, " & vbNewLine &
							" TB_PRODUTO_ESTOQUE.CURVA_ABCV, " & vbNewLine &
							" TB_PRODUTO_ESTOQUE.CURVA_RANKQ, " & vbNewLine &
							" TB_PRODUTO_ESTOQUE.CURVA_RANKV, " & vbNewLine &
							" TB_PRODUTO_ESTOQUE.DTA_ESTOQUE_ZERADO, " & vbNewLine &
							" TB_PRODUTO_ESTOQUE.DTA_ULTIMA_COMPRA, " & vbNewLine &
							" TB_PRODUTO_ESTOQUE.DTA_ULTIMA_ENTRADA, " & vbNewLine &
							" TB_PRODUTO_ESTOQUE.DTA_ULTIMA_VENDA, " & vbNewLine &
							" TB_PRODUTO_ESTOQUE.FLAG_ENDERECO, " & vbNewLine &
							" ISNULL(TB_PRODUTO_ESTOQUE.QTA_DEMANDA_CALCULADA * " & iDias & ",0) AS QTA_DEMANDA_CALCULADA_DIA, " & vbNewLine &
							" ISNULL(TB_PRODUTO_ESTOQUE.QTA_DEMANDA_INFORMADA * " & iDias & ",0) AS QTA_DEMANDA_INFORMADA_DIA,  " & vbNewLine &
							" ISNULL(TB_PRODUTO_ESTOQUE.QTA_DEMANDA_CALCULADA, 0) AS QTA_DEMANDA_CALCULADA, " & vbNewLine &
							" ISNULL(TB_PRODUTO_ESTOQUE.QTA_DEMANDA_INFORMADA, 0) AS QTA_DEMANDA_INFORMADA, " & vbNewLine &
							" ISNULL(TB_PRODUTO_ESTOQUE.QTA_EMPE, 0) AS QTA_EMPE, " & vbNewLine &
							" ISNULL(TB_PRODUTO_ESTOQUE.QTA_FALTA, 0) AS QTA_FALTA, " & vbNewLine &
							" CONVERT(DECIMAL(11," & ProPublicas.iCasasQtd & "),ISNULL(TB_PRODUTO_ESTOQUE.QTA_ESTOQUE, 0)) AS QTA_ESTOQUE, " & vbNewLine &
							" ISNULL(TB_PRODUTO_ESTOQUE.QTA_ESTOQUE_MINIMO, 0) AS QTA_ESTOQUE_MINIMO, " & vbNewLine &
							" ISNULL(TB_PRODUTO_ESTOQUE.QTA_PENDENTE, 0) AS QTA_PENDENTE, " & vbNewLine &
							" ISNULL(TB_PRODUTO_ESTOQUE.VALOR_PMU, 0) AS VALOR_PMU, " & vbNewLine &
							" TB_PRODUTO_ESTOQUE.COD_LOTE, " & vbNewLine &
							" TB_PRODUTO_ESTOQUE.FLAG_ETIQUETA, " & vbNewLine &
							" TB_PRODUTO_ESTOQUE.FLAG_CONTROLE, " & vbNewLine &
							" TB_PRODUTO_ESTOQUE.DTA_ALTERACAO_VALOR, " & vbNewLine &
							" TB_PRODUTO_ESTOQUE.DTA_ULT_ALTERACAO, " & vbNewLine &
							" TB_PRODUTO_ESTOQUE.DTA_ALTERACAO_VENDA, " & vbNewLine &
							" ISNULL(TB_PRODUTO_ESTOQUE.VALOR_VENDA_ANTERIOR,0) AS VALOR_VENDA_ANTERIOR, " & vbNewLine &
							" ISNULL(TB_PRODUTO_ESTOQUE.QTA_EMBALAGEM,1) AS QTA_EMBALAGEM, " & vbNewLine &
							" ISNULL(TB_PRODUTO_ESTOQUE.PER_MARGEM,1) AS PER_MARGEM, " & vbNewLine &
							" ISNULL(TB_PRODUTO_ESTOQUE.PER_CONVERSOR, 1) AS PER_CONVERSOR, " & vbNewLine &
							" ISNULL((SELECT SUM(ISNULL(QTD_ENCOMENDA, 0) - ISNULL(QTD_ENTREGA, 0))  FROM TB_ENCOMENDAS (NOLOCK)  WHERE " &
										" COD_PRODUTO = TB_PRODUTO_BASICO.COD_PRODUTO And  COD_LOJA = TB_PRODUTO_ESTOQUE.COD_LOJA),0) As QTD_ENCOMENDA, " & vbNewLine &
							" TB_PRODUTO_ESTOQUE.STATUS_PRODUTO, " & vbNewLine &
							" TB_PRODUTO_DETALHE.DSC_DETALHE, " & vbNewLine &
							" TB_PRODUTO_DETALHE.DSC_OBS1, " & vbNewLine &
							" TB_PRODUTO_DETALHE.COD_DETALHE, " & vbNewLine &
							" TB_EMPRESAS.DSC_LOJA, " & vbNewLine &
							" ISNULL(TB_PRODUTO_RELACIONA.QTA_DETALHE,0) As QTA_DETALHE, " & vbNewLine &
							" @CODALTERNATIVO, " & vbNewLine &
							" TB_PRODUTO_ESTOQUE.COD_ENDERECO_PRODUTO, " & vbNewLine &
							" ISNULL(TB_MVA.PER_ESTADUAL, 0 ) As PER_ESTADUAL, " & vbNewLine &
							" ISNULL(TB_MVA.PER_INTER_ESTADUAL, 0) As PER_INTER_ESTADUAL, " & vbNewLine &
							" TB_FABRICANTE.DSC_FANTASIA, " & vbNewLine &
							" TB_ATRIBUTO_1.DSC_ATRIBUTO_1, " & vbNewLine &
							" TB_ATRIBUTO_2.DSC_ATRIBUTO_2, " & vbNewLine &
							" TB_TIPO_PRODUTO.DSC_TIPO_PRODUTO, " & vbNewLine &
							" TB_ENDERECO_PRODUTO.DSC_ENDERECO_PRODUTO, " & vbNewLine &
							" (Case When TB_DADOS_OPERACAO.COD_SITUACAO Is Not NULL Then TB_DADOS_OPERACAO.COD_SITUACAO Else TB_OPERACAO_FISCAL.COD_SITUACAO End) As COD_SITUACAO,  " & vbNewLine &
							" ISNULL((Case When TB_DADOS_OPERACAO.PER_TRIBUTACAO Is Not NULL Then TB_DADOS_OPERACAO.PER_TRIBUTACAO Else TB_OPERACAO_FISCAL.PER_TRIBUTACAO End),0) As PER_TRIBUTACAO,  " & vbNewLine &
							" (Case When TB_DADOS_OPERACAO.COD_TRIBUTACAO Is Not NULL Then TB_DADOS_OPERACAO.COD_TRIBUTACAO Else TB_OPERACAO_FISCAL.COD_TRIBUTACAO End) As COD_TRIBUTACAO,  " & vbNewLine &
							" ISNULL((Case When TB_DADOS_OPERACAO.PER_TRIBUTACAO Is Not NULL Then TB_DADOS_OPERACAO.PER_TRIBUTACAO Else TB_OPERACAO_FISCAL.PER_TRIBUTACAO End),0) As TRIBUTACAO,  " & vbNewLine

			' The last column carries no trailing comma, so either the lot columns, which start
			' with their own comma, or FROM can follow directly.
			RecProduto &= " ISNULL(TB_OPERACAO_FISCAL.VLR_IPI,0) As VALOR_IPI, " & vbNewLine &
							" TB_OPERACAO_FISCAL.COD_SITUACAO, " & vbNewLine &
							" TB_CLASSIFICACAO.DSC_CLASSIFICACAO, " & vbNewLine &
							" TB_LINHA_PRODUTO.DSC_LINHA_PRODUTO " & vbNewLine

			' Lot columns must be added here, before FROM, and their join after all the other
			' joins. The two bLote blocks must stay in step, or the select list names TB_LOTE
			' without a join. Style 103 formats the dates as dd/mm/yyyy, and a missing lot shows
			' as ''.
			If bLote Then
				RecProduto &= ", ISNULL(TB_LOTE.NRO_LOTE,'') AS NRO_LOTE, " & vbNewLine &
								" ISNULL(CONVERT(VARCHAR, TB_LOTE.DTA_VENCIMENTO, 103),'') AS DTA_VENCIMENTO, " & vbNewLine &
								" ISNULL(CONVERT(VARCHAR, TB_LOTE.DTA_FABRICACAO, 103),'') AS DTA_FABRICACAO " & vbNewLine
			End If

			' The stock join is limited to sCodLoja inside ON. Only the fiscal row flagged
			' FLG_PRINCIPAL = 'S' for the store is used, and TB_DADOS_OPERACAO overrides it per
			' product only when that row exists.
			RecProduto &= " FROM TB_PRODUTO_BASICO (NOLOCK) " & vbNewLine &
						 " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE (NOLOCK) ON " & vbNewLine &
						 " TB_PRODUTO_BASICO.COD_PRODUTO=TB_PRODUTO_ESTOQUE.COD_PRODUTO AND " & vbNewLine &
						 " TB_PRODUTO_ESTOQUE.COD_LOJA = '" & Trim(sCodLoja) & "' " & vbNewLine &
						 " LEFT OUTER JOIN TB_FABRICANTE (NOLOCK) ON " & vbNewLine &
						 " TB_FABRICANTE.COD_FABRICANTE=TB_PRODUTO_BASICO.COD_FABRICANTE " & vbNewLine &
						 " LEFT OUTER JOIN TB_PRODUTO_RELACIONA (NOLOCK) ON " & vbNewLine &
						 " TB_PRODUTO_BASICO.COD_PRODUTO = TB_PRODUTO_RELACIONA.COD_PRODUTO " & vbNewLine &
						 " LEFT OUTER JOIN TB_PRODUTO_DETALHE (NOLOCK) ON " & vbNewLine &
						 " TB_PRODUTO_RELACIONA.COD_DETALHE = TB_PRODUTO_DETALHE.COD_DETALHE " & vbNewLine &
						 " LEFT OUTER JOIN TB_EMPRESAS (NOLOCK) ON " & vbNewLine &
						 " TB_PRODUTO_ESTOQUE.COD_LOJA=TB_EMPRESAS.COD_LOJA " & vbNewLine &
						 " LEFT OUTER JOIN TB_OPERACAO_FISCAL (NOLOCK) ON " & vbNewLine &
						 " TB_OPERACAO_FISCAL.COD_CLASSIFICACAO = TB_PRODUTO_BASICO.COD_CLASSIFICACAO AND " & vbNewLine &
						 " TB_OPERACAO_FISCAL.FLG_PRINCIPAL = 'S' AND " & vbNewLine &
						 " TB_OPERACAO_FISCAL.COD_LOJA = TB_PRODUTO_ESTOQUE.COD_LOJA " & vbNewLine &
						 " LEFT OUTER JOIN TB_DADOS_OPERACAO (NOLOCK) ON " & vbNewLine &
						 " TB_DADOS_OPERACAO.COD_CLASSIFICACAO = TB_PRODUTO_BASICO.COD_CLASSIFICACAO AND " & vbNewLine &
						 " TB_DADOS_OPERACAO.FLG_TIPO_OPERACAO = TB_OPERACAO_FISCAL.FLG_TIPO_OPERACAO AND " & vbNewLine &
						 " TB_DADOS_OPERACAO.FLG_OPERACAO = TB_OPERACAO_FISCAL.FLG_OPERACAO AND " & vbNewLine &
						 " TB_DADOS_OPERACAO.FLG_CGCPF = TB_OPERACAO_FISCAL.FLG_CGCPF AND " & vbNewLine &
						 " TB_DADOS_OPERACAO.FLG_ESTADO = TB_OPERACAO_FISCAL.FLG_ESTADO AND " & vbNewLine &
						 " TB_DADOS_OPERACAO.COD_LOJA = TB_OPERACAO_FISCAL.COD_LOJA AND " & vbNewLine &
						 " TB_DADOS_OPERACAO.COD_PRODUTO = TB_PRODUTO_BASICO.COD_PRODUTO " & vbNewLine &
						 " LEFT OUTER JOIN TB_CLASSIFICACAO (NOLOCK) ON " & vbNewLine &
						 " TB_CLASSIFICACAO.COD_CLASSIFICACAO = TB_PRODUTO_BASICO.COD_CLASSIFICACAO " & vbNewLine &
						 " LEFT OUTER JOIN TB_MVA (NOLOCK) ON " & vbNewLine &
						 " TB_MVA.COD_MVA = TB_OPERACAO_FISCAL.COD_MVA  AND " & vbNewLine &
						 " TB_MVA.COD_LOJA = TB_OPERACAO_FISCAL.COD_LOJA " & vbNewLine &
						 " LEFT OUTER JOIN TB_ATRIBUTO_1 (NOLOCK) ON " & vbNewLine &
						 " TB_ATRIBUTO_1.COD_ATRIBUTO_1 = TB_PRODUTO_BASICO.COD_ATRIBUTO_1 " & vbNewLine &
						 " LEFT OUTER JOIN TB_ATRIBUTO_2 (NOLOCK) ON " & vbNewLine &
						 " TB_ATRIBUTO_2.COD_ATRIBUTO_2 = TB_PRODUTO_BASICO.COD_ATRIBUTO_2 " & vbNewLine &
						 " LEFT OUTER JOIN TB_TIPO_PRODUTO (NOLOCK) ON " & vbNewLine &
						 " TB_TIPO_PRODUTO.COD_TIPO_PRODUTO = TB_PRODUTO_BASICO.COD_TIPO_PRODUTO " & vbNewLine &
						 " LEFT OUTER JOIN TB_ENDERECO_PRODUTO (NOLOCK) ON " & vbNewLine &
						 " TB_ENDERECO_PRODUTO.COD_ENDERECO_PRODUTO = TB_PRODUTO_ESTOQUE.COD_ENDERECO_PRODUTO " & vbNewLine &
						 " LEFT OUTER JOIN TB_LINHA_PRODUTO (NOLOCK) ON " & vbNewLine &
						 " TB_LINHA_PRODUTO.COD_LINHA_PRODUTO = TB_PRODUTO_BASICO.COD_LINHA_PRODUTO " & vbNewLine

			' Among the product's active lots with a positive quantity in this store, it picks the
			' lot with the earliest DTA_VENCIMENTO. NRO_LOTE and DTA_MOVIMENTACAO come from two
			' separate TOP 1 subqueries with the same ordering. With equal expiry dates, which row
			' each one picks is not fixed.
			If bLote Then
				RecProduto &= " LEFT OUTER JOIN TB_LOTE (NOLOCK) ON " & vbNewLine &
									" TB_LOTE.COD_PRODUTO = TB_PRODUTO_ESTOQUE.COD_PRODUTO AND " & vbNewLine &
									" TB_LOTE.COD_LOJA = TB_PRODUTO_ESTOQUE.COD_LOJA AND " & vbNewLine &
									" TB_LOTE.STATUS_LOTE = 'A' AND " & vbNewLine &
									" TB_LOTE.QTA_LOTE > 0 AND " & vbNewLine &
									" TB_LOTE.NRO_LOTE = (SELECT TOP 1 NRO_LOTE FROM TB_LOTE WHERE COD_LOJA = TB_PRODUTO_ESTOQUE.COD_LOJA AND COD_PRODUTO = TB_PRODUTO_ESTOQUE.COD_PRODUTO AND STATUS_LOTE = 'A' AND QTA_LOTE > 0 ORDER BY DTA_VENCIMENTO ) AND " & vbNewLine &
									" TB_LOTE.DTA_MOVIMENTACAO = (SELECT TOP 1 DTA_MOVIMENTACAO FROM TB_LOTE WHERE COD_LOJA = TB_PRODUTO_ESTOQUE.COD_LOJA AND COD_PRODUTO = TB_PRODUTO_ESTOQUE.COD_PRODUTO AND STATUS_LOTE = 'A' AND QTA_LOTE > 0 ORDER BY DTA_VENCIMENTO ) " & vbNewLine
			End If

			' The alternate-code search makes sTipo and bEspecial irrelevant. Only an exact match
			' on the code for this manufacturer and store is returned.
			If bCodAlter Then
				' The marker becomes the joined column, so the row shows the code that matched the
				' search.
				RecProduto = RecProduto.Replace("@CODALTERNATIVO", "TB_CODIGO_ALTERNATIVO.COD_ALTERNATIVO")

				RecProduto &= " LEFT OUTER JOIN TB_CODIGO_ALTERNATIVO (NOLOCK) ON " & vbNewLine &
									" TB_PRODUTO_ESTOQUE.COD_PRODUTO = TB_CODIGO_ALTERNATIVO.COD_PRODUTO AND " & vbNewLine &
									" TB_PRODUTO_ESTOQUE.COD_LOJA = TB_CODIGO_ALTERNATIVO.COD_LOJA AND " & vbNewLine

				' The manufacturer test sits in the ON clause, and the WHERE below still requires
				' a matching code. Rows survive only when this manufacturer's code equals
				' sPesquisa.
				RecProduto &= " TB_CODIGO_ALTERNATIVO.COD_FABRICANTE = '" & sCodFab.Trim & "' " & vbNewLine

				RecProduto &= " WHERE " & vbNewLine &
									" TB_CODIGO_ALTERNATIVO.COD_ALTERNATIVO = '" & Trim(sPesquisa) & "' AND" & vbNewLine
				' This WHERE ends without a trailing AND, so the status filter below can append
				' its own AND.
				RecProduto &= " TB_PRODUTO_ESTOQUE.COD_LOJA = '" & Trim(sCodLoja) & "' "

			Else
				' Without the alternate join, a correlated subquery fills the column with one code
				' of sCodFab for the product and store. A product with no such code gets NULL.
				RecProduto = RecProduto.Replace("@CODALTERNATIVO", "(SELECT TOP 1 COD_ALTERNATIVO FROM TB_CODIGO_ALTERNATIVO (NOLOCK) " & vbNewLine &
																" WHERE  " & vbNewLine &
																" COD_PRODUTO = TB_PRODUTO_ESTOQUE.COD_PRODUTO AND " & vbNewLine &
																" COD_LOJA = TB_PRODUTO_ESTOQUE.COD_LOJA AND " & vbNewLine &
																" TB_CODIGO_ALTERNATIVO.COD_FABRICANTE = '" & sCodFab & "') AS COD_ALTERNATIVO")

				' An empty sTipo means the kind of search is inferred from the text itself.
				If sTipo = "" Then
					If sPesquisa <> "" Then
						' The first character, untrimmed, is passed to TestNumero. If it is
						' accepted, the text is treated as a product code, so "123" matches
						' COD_PRODUTO = '123'. A leading space sends the text to the description
						' branch.
						If sPesquisa.Trim <> String.Empty AndAlso Auxiliares.Publicas.objAUX.TestNumero(sPesquisa.Substring(0, 1)) Then
							RecProduto &= " WHERE TB_PRODUTO_BASICO.COD_PRODUTO = '" & Trim(sPesquisa) & "' "
						Else
							' With bEspecial, 'PARAF' matches any description containing it.
							' Without it, only descriptions starting with it match.
							If bEspecial Then
								RecProduto &= " WHERE DSC_PRODUTO like '%" & Trim(sPesquisa) & "%' "
							Else
								RecProduto &= " WHERE DSC_PRODUTO like '" & Trim(sPesquisa) & "%' "
							End If
						End If

						' Every branch above opens the WHERE, so the store filter joins with AND.
						RecProduto &= " AND TB_PRODUTO_ESTOQUE.COD_LOJA = '" & Trim(sCodLoja) & "' "
					Else
						' With empty search text, the result is every product that has a stock row
						' in the store.
						RecProduto &= " WHERE TB_PRODUTO_ESTOQUE.COD_LOJA = '" & Trim(sCodLoja) & "'"
					End If
				Else
					' Any letter other than C or D appends nothing here. The check below then
					' opens the WHERE with the store filter instead.
					Select Case sTipo.ToUpper
						Case "C"
							RecProduto &= " WHERE " & vbNewLine &
												" TB_PRODUTO_BASICO.COD_PRODUTO = '" & Trim(sPesquisa) & "' "
						Case "D"
							RecProduto &= " WHERE " & vbNewLine &
									" TB_PRODUTO_BASICO.DSC_PRODUTO = '" & Trim(sPesquisa) & "' "
					End Select

					' This mirrors the Select Case: AND only where a WHERE was just written,
					' otherwise a fresh WHERE.
					If sTipo.ToUpper = "C" OrElse sTipo.ToUpper = "D" Then
						RecProduto &= " AND TB_PRODUTO_ESTOQUE.COD_LOJA = '" & Trim(sCodLoja) & "' "
					Else
						' Unknown sTipo values ignore sPesquisa and list the whole store.
						RecProduto &= " WHERE TB_PRODUTO_ESTOQUE.COD_LOJA = '" & Trim(sCodLoja) & "' "
					End If
				End If

			End If

			' Statuses 'A' and 'E' always filter. Any other sStatus filters only when
			' StatusPedido() returns empty, and in that case an empty sStatus keeps only rows
			' whose STATUS_PRODUTO is ''. Every path above has already opened a WHERE, so the
			' leading AND is valid.
			If sStatus = "A" OrElse sStatus = "E" OrElse StatusPedido() = String.Empty Then
				RecProduto &= " AND STATUS_PRODUTO = '" & Trim(sStatus) & "' " & vbNewLine
			End If

			' The sort is appended last because every branch above only adds filter text.
			RecProduto &= "ORDER BY DSC_PRODUTO "

		Catch Ex As Exception
			' Callers get an empty string rather than an exception and must test for it before
			' running the text.
			RecProduto = String.Empty
		End Try
	End Function
#End Region

End Class
