' Builds T-SQL command text for a receiving workflow: invoice headers and items, stock quantities
' and prices, pending order quantities, PIS/COFINS codes, fiscal operations, stores, suppliers and
' products. Every method is Shared and only returns a string; the caller executes it, so the order
' in which batches are run is up to the caller. Values are concatenated straight into the text.
' Decimals go through ToString with commas replaced by periods, so a culture that writes 12,5
' still yields the SQL literal 12.5. Many builders catch exceptions and return String.Empty, which
' callers need to test before executing. Nota is the only builder that expects bound @ parameters.
Imports System.Windows.Forms


''' <summary>
''' Stateless holder of SQL builders. It has no fields, and nothing is shared between calls except
''' what the database rows carry from one batch to the next.
''' </summary>
Public Class ClassComando

#Region "STRUCT_VALORES"

    ''' <summary>
    ''' Value holder grouping the purchase, discount, package, margin, received, unit, sale and
    ''' conversion amounts of a product with its margin flag, change flag and code. Dim members of a
    ''' Structure are public, so callers read and write the fields directly.
    ''' </summary>
    Public Structure ValorCadastro
        Dim dCompra As Decimal
        Dim dDesconto As Decimal
        Dim dEmbalagem As Decimal
        Dim dMargem As Decimal
        Dim dRecebido As Decimal
        Dim dUnitario As Decimal
        Dim dVenda As Decimal
        Dim dConversor As Decimal
        Dim sFlgMargem As String
        Dim sAltera As String
        Dim sCodProduto As String
    End Structure

#End Region


    ''' <summary>
    ''' Produces an update-only batch: the IF EXISTS guard skips the UPDATE when TB_PRODUTOS has no
    ''' row for the code, and no row is inserted in that case. This targets TB_PRODUTOS, the table
    ''' InsertProduto(sCodProd, sDscProd) fills; UpdateClassificacao writes the same column on
    ''' TB_PRODUTO_BASICO instead.
    ''' </summary>
    Public Shared Function AtuNcm(ByVal sCodProd As String, ByVal sCodNcm As String) As String

        Dim sCmd As String

        sCmd = " IF EXISTS(SELECT COD_PRODUTO FROM TB_PRODUTOS WHERE COD_PRODUTO = '" & sCodProd & "') " & vbCrLf &
               " BEGIN " & vbCrLf &
               "		UPDATE TB_PRODUTOS SET " & vbCrLf &
               "		COD_CLASSIFICACAO = '" & sCodNcm & "' " & vbCrLf &
               "		WHERE " & vbCrLf &
               "		COD_PRODUTO = '" & sCodProd & "' " & vbCrLf &
               " END " & vbCrLf

        Return sCmd

    End Function

    ''' <summary>
    ''' Existence probe for a COFINS code with a given flag. The caller treats a returned row as
    ''' "already registered" and otherwise runs InsertCofins with the same code and flag.
    ''' </summary>
    Public Shared Function Cofins(ByVal sCodCofins As String, ByVal sFlg As String) As String

        Dim sCmd As String

        sCmd = " SELECT " & _
               " COD_COFINS " & _
               " FROM TB_COFINS " & _
               " WHERE " & _
               " COD_COFINS = '" & sCodCofins & "' AND " & _
               " FLAG_COFINS = '" & sFlg & "' " & vbCrLf

        Return sCmd

    End Function

    ''' <summary>
    ''' Same probe narrowed by state, matching the InsertCofins overload that also writes UF. Rows
    ''' inserted without a UF hold NULL there and do not match any UF = '...' comparison.
    ''' </summary>
    Public Shared Function Cofins(ByVal sCodCofins As String, ByVal sFlg As String, ByVal sUf As String) As String

        Dim sCmd As String

        sCmd = " SELECT " & _
               " COD_COFINS " & _
               " FROM TB_COFINS " & _
               " WHERE " & _
               " COD_COFINS = '" & sCodCofins & "' AND " & _
               " FLAG_COFINS = '" & sFlg & "' AND " & _
               " UF = '" & sUf & "' " & vbCrLf

        Return sCmd

    End Function

    ''' <summary>
    ''' Has no As clause, so it returns Object holding the string. The UPDATE runs only when a
    ''' TB_DADOS_PRODUTOS row exists for all four keys (product, state, operation flag, regime);
    ''' there is no insert branch.
    ''' </summary>
    Public Shared Function DadosProduto(ByVal sCodProd As String, ByVal sUf As String, ByVal sFlg As String, ByVal sRegime As String, ByVal sCodPis As String, ByVal sCodCofins As String)

        Dim sCmd As String

        ' An empty code becomes the bare keyword NULL and any other value is wrapped in quotes.
        ' For example, "" gives COD_PIS = NULL, while "01" gives COD_PIS = '01'. This is why those
        ' two values are concatenated below without surrounding quotes.
        If sCodPis = String.Empty Then sCodPis = "NULL" Else sCodPis = "'" & sCodPis & "'"
        If sCodCofins = String.Empty Then sCodCofins = "NULL" Else sCodCofins = "'" & sCodCofins & "'"

        sCmd = " IF EXISTS(SELECT COD_PRODUTO FROM TB_DADOS_PRODUTOS " & vbCrLf & _
               "							 WHERE  " & vbCrLf & _
               "							 COD_PRODUTO = '" & sCodProd & "' AND  " & vbCrLf & _
               "							 UF = '" & sUf & "' AND  " & vbCrLf & _
               "							 FLG_OPERACAO = '" & sFlg & "' AND  " & vbCrLf & _
               "							 COD_REGIME = '" & sRegime & "') " & vbCrLf & _
               " BEGIN " & vbCrLf & _
               "	UPDATE TB_DADOS_PRODUTOS SET  " & vbCrLf & _
               "	      COD_PIS = " & sCodPis & " , " & vbCrLf & _
               "	      COD_COFINS = " & sCodCofins & " " & vbCrLf & _
               "	      WHERE " & vbCrLf & _
               "	      COD_PRODUTO = '" & sCodProd & "' AND " & vbCrLf & _
               "	      UF = '" & sUf & "' AND  " & vbCrLf & _
               "	      FLG_OPERACAO = '" & sFlg & "' AND  " & vbCrLf & _
               "	      COD_REGIME = '" & sRegime & "' " & vbCrLf & _
               " END " & vbCrLf

        Return sCmd

    End Function

    ''' <summary>
    ''' Inserts a COFINS rate stamped with the server clock. A rate of 7,6 in a comma-decimal
    ''' culture is written as 7.6; with a period culture the Replace leaves the text unchanged.
    ''' </summary>
    Public Shared Function InsertCofins(ByVal sCodCofins As String, ByVal dCofins As Decimal, ByVal sFlg As String) As String

        Dim sCmd As String

        sCmd = " INSERT INTO TB_COFINS( " & _
               " COD_COFINS, " & _
               " PER_COFINS, " & _
               " FLAG_COFINS, " & _
               " DTA_ULT_ALTERACAO) " & _
               " VALUES ( " & _
               " '" & sCodCofins & "', " & _
               " " & dCofins.ToString.Replace(",", ".") & ", " & _
               " '" & sFlg & "'," & _
               "GETDATE())"

        Return sCmd

    End Function

    ''' <summary>
    ''' Same insert with the state as a fifth column. It pairs with the three-argument Cofins probe.
    ''' </summary>
    Public Shared Function InsertCofins(ByVal sCodCofins As String, ByVal dCofins As Decimal, ByVal sFlg As String, ByVal sUf As String) As String

        Dim sCmd As String

        sCmd = " INSERT INTO TB_COFINS( " & _
               " COD_COFINS, " & _
               " PER_COFINS, " & _
               " FLAG_COFINS, " & _
               " DTA_ULT_ALTERACAO, " & _
               " UF) " & _
               " VALUES ( " & _
               " '" & sCodCofins & "', " & _
               " " & dCofins.ToString.Replace(",", ".") & ", " & _
               " '" & sFlg & "'," & _
              "GETDATE(), '" & sUf & "')"

        Return sCmd

    End Function

    ''' <summary>
    ''' PIS counterpart of InsertCofins, built the same way: code and flag quoted, rate normalised
    ''' to a period decimal, and the date taken from GETDATE() on the server.
    ''' </summary>
    Public Shared Function InsertPis(ByVal sCodPis As String, ByVal dPis As Decimal, ByVal sFlg As String) As String

        Dim sCmd As String

        sCmd = " INSERT INTO TB_PIS( " & _
               " COD_PIS, " & _
               " PER_PIS, " & _
               " FLAG_PIS, " & _
               " DTA_ULT_ALTERACAO) " & _
               " VALUES ( " & _
               "'" & sCodPis & "', " & _
               " " & dPis.ToString.Replace(",", ".") & ", " & _
               " '" & sFlg & "', GETDATE())"

        Return sCmd

    End Function

    ''' <summary>
    ''' PIS insert with the state column, pairing with the three-argument Pis probe.
    ''' </summary>
    Public Shared Function InsertPis(ByVal sCodPis As String, ByVal dPis As Decimal, ByVal sFlg As String, ByVal sUf As String) As String

        Dim sCmd As String

        sCmd = " INSERT INTO TB_PIS( " & _
               " COD_PIS, " & _
               " PER_PIS, " & _
               " FLAG_PIS, " & _
               " DTA_ULT_ALTERACAO, " & _
               " UF ) " & _
               " VALUES ( " & _
               "'" & sCodPis & "', " & _
               " " & dPis.ToString.Replace(",", ".") & ", " & _
               " '" & sFlg & "', GETDATE(), '" & sUf & "')"

        Return sCmd

    End Function

    ''' <summary>
    ''' Existence probe for a PIS code and flag, used the same way as Cofins before InsertPis.
    ''' </summary>
    Public Shared Function Pis(ByVal sCodPis As String, ByVal sFlg As String) As String

        Dim sCmd As String

        sCmd = " SELECT " & _
               " COD_PIS " & _
               " FROM TB_PIS " & _
               " WHERE " & _
               " COD_PIS = '" & sCodPis & "' AND " & _
               " FLAG_PIS = '" & sFlg & "' " & vbCrLf

        Return sCmd

    End Function

    ''' <summary>
    ''' State-qualified PIS probe. Rows stored with a NULL UF are not matched here.
    ''' </summary>
    Public Shared Function Pis(ByVal sCodPis As String, ByVal sFlg As String, ByVal sUf As String) As String

        Dim sCmd As String

        sCmd = " SELECT " & _
               " COD_PIS " & _
               " FROM TB_PIS " & _
               " WHERE " & _
               " COD_PIS = '" & sCodPis & "' AND " & _
               " FLAG_PIS = '" & sFlg & "' AND " & _
               " UF = '" & sUf & "' " & vbCrLf

        Return sCmd

    End Function

    ''' <summary>
    ''' Sets the status and delivery date of the order identified by number, ID and store. The
    ''' delivery date arrives as text and is quoted as is, so the server's date parsing decides how
    ''' it is read.
    ''' </summary>
    Public Shared Function AtualizaPedido(ByVal sStsPed As String, ByVal dEntrega As String, ByVal sNroPed As String, ByVal sIdePed As String, ByVal sCodLoja As String) As String

        Dim sCmd As String

        Try

            sCmd = " UPDATE TB_PEDIDO SET " & _
                   " STATUS_PEDIDO = '" & sStsPed & "', " & _
                   " DTA_ENTREGA = '" & dEntrega & "' " & _
                   " WHERE " & _
                   " NRO_PEDIDO = '" & sNroPed & "' AND " & _
                   " IDE_PEDIDO = '" & sIdePed & "' AND " & _
                   " COD_LOJA = '" & sCodLoja & "' "

        Catch ex As Exception

            ' Callers of the builders that catch exceptions receive an empty string on failure
            ' instead of an exception, so they must check for it before executing.
            sCmd = String.Empty

        End Try

        Return sCmd

    End Function

	''' <summary>
	''' Writes the three retained-tax amounts onto the stock row. InsertNotaProduto stores the same
	''' three values per invoice item in its VLR_SUBSTITUICAO_RETIDA, VLR_ICMS_RETIDA and
	''' VLR_ICMS_SUBSTITUTO columns.
	''' </summary>
	Public Shared Function AtualizaRetido(ByVal sCodProd As String, ByVal sCodLoja As String, ByVal dBaseRet As Decimal, ByVal dIcmsRet As Decimal, ByVal dIcmsSubstituto As Decimal) As String

		Dim sCmd As String

		Try

			sCmd = " UPDATE TB_PRODUTO_ESTOQUE SET " & vbCrLf &
				   " VALOR_SUBSTITUICAO_RETIDA = " & dBaseRet.ToString.Replace(",", ".") & ", " & vbCrLf &
				   " VALOR_ICMS_RETIDA = " & dIcmsRet.ToString.Replace(",", ".") & "," & vbCrLf &
				   " VALOR_ICMS_SUBSTITUTO = " & dIcmsSubstituto.ToString.Replace(",", ".") & vbCrLf &
				   ", DTA_ULT_ALTERACAO = GETDATE() " & vbCrLf

			sCmd += " WHERE " & _
					" COD_PRODUTO = '" & sCodProd & "' "
			' An empty store code leaves the filter off, so the UPDATE touches the product's row
			' in every store. A non-empty code limits it to that store.
			If sCodLoja <> String.Empty Then sCmd += " AND COD_LOJA = '" & sCodLoja & "' "

		Catch ex As Exception

			sCmd = String.Empty

		End Try

		Return sCmd

	End Function

	''' <summary>
	''' Rewrites purchase and sale prices on the stock row. dMargem and dEmbalagem are declared as
	''' strings but are used numerically, so they are converted implicitly, and text that is not
	''' numeric raises an exception and yields an empty result. In T-SQL the right-hand side of each
	''' SET sees the pre-update values, so VALOR_PRECO_ANTERIOR receives the old purchase price and
	''' the CASE tests compare against the old sale price.
	''' </summary>
	Public Shared Function AtualizaValor(ByVal dValor As Decimal, ByVal sCodProd As String, ByVal sCodLoja As String, ByVal dMargem As String, ByVal dEmbalagem As String, ByVal sFixa As String, ByVal dVenda As Decimal, ByVal dConversor As Decimal) As String

		Dim sCmd As String
		Dim dCompra As Decimal

		Try

			' Chooses between full price and per-unit price. With price 120, package 12 and
			' converter 1, the cost is 120 / 12 = 10. With converter 0 and package 12, or with
			' package 0, the cost stays 120, so a zero package never reaches the division.
			' InsertProduto creates stock rows with PER_CONVERSOR 1.
			If (dConversor <= 0 AndAlso dEmbalagem > 0) OrElse dEmbalagem = 0 Then
				dCompra = dValor
			Else
				dCompra = dValor / dEmbalagem
			End If

			' "S" in any case means the margin is fixed and the sale price is derived from cost.
			' Otherwise the given sale price is kept and the margin is derived from it.
			If sFixa.ToUpper = "S" Then

				Dim dTeste As Decimal

				' Expected sale price: cost plus margin percent. Cost 10 with margin 30 gives 10 *
				' 30 / 100 + 10 = 13. It is only used to decide whether the stored sale price
				' changes, while the SQL recomputes VALOR_VENDA from the same operands.
				dTeste = (((dCompra * dMargem) / 100) + dCompra)

				' VALOR_COMPRA receives the full price passed in, not the per-unit cost. If the
				' old VALOR_VENDA already equals the new price, the previous-price column and its
				' change date are left as they were.
				sCmd = " UPDATE TB_PRODUTO_ESTOQUE SET " & vbCrLf & _
					   " VALOR_PRECO_ANTERIOR = VALOR_COMPRA, " & vbCrLf & _
					   " VALOR_COMPRA = " & dValor.ToString.Replace(",", ".") & ", " & vbCrLf & _
						" VALOR_VENDA_ANTERIOR = CASE WHEN VALOR_VENDA <> " & dTeste.ToString.Replace(",", ".") & " THEN VALOR_VENDA ELSE VALOR_VENDA_ANTERIOR END, " & vbCrLf & _
						" DTA_ALTERACAO_VENDA = CASE WHEN VALOR_VENDA <> " & dTeste.ToString.Replace(",", ".") & " THEN GETDATE() ELSE DTA_ALTERACAO_VENDA END, " & vbCrLf & _
						" VALOR_VENDA = ((" & dCompra.ToString.Replace(",", ".") & " * " & dMargem.ToString.Replace(",", ".") & ") / 100) + " & dCompra.ToString.Replace(",", ".") & "," & vbCrLf & _
					   " QTA_EMBALAGEM = " & dEmbalagem.ToString.Replace(",", ".") & "," & vbCrLf & _
					   " PER_MARGEM = " & dMargem.ToString.Replace(",", ".") & vbCrLf & _
					   ", DTA_ULT_ALTERACAO = GETDATE(), " & vbCrLf & _
					   " DTA_ALTERACAO_VALOR = GETDATE() " & vbCrLf
			Else

				' Keeps the caller's sale price and derives the margin as venda * 100 / cost -
				' 100. Sale 15 over cost 10 gives 50. Sale 200 over cost 10 gives 1900 and is
				' capped at 999.99. A zero cost becomes NULL through NULLIF, and ISNULL then keeps
				' the existing PER_MARGEM.
				sCmd = " UPDATE TB_PRODUTO_ESTOQUE SET " & vbCrLf & _
						" VALOR_PRECO_ANTERIOR = VALOR_COMPRA, " & vbCrLf & _
						" VALOR_VENDA_ANTERIOR = CASE WHEN VALOR_VENDA <> " & dVenda.ToString.Replace(",", ".") & " THEN VALOR_VENDA ELSE VALOR_VENDA_ANTERIOR END, " & vbCrLf & _
						" DTA_ALTERACAO_VENDA = CASE WHEN VALOR_VENDA <> " & dVenda.ToString.Replace(",", ".") & " THEN GETDATE() ELSE DTA_ALTERACAO_VENDA END, " & vbCrLf & _
						" VALOR_COMPRA = " & dValor.ToString.Replace(",", ".") & ", " & vbCrLf & _
						" QTA_EMBALAGEM = " & dEmbalagem.ToString.Replace(",", ".") & "," & vbCrLf & _
						" PER_MARGEM = ISNULL(CASE WHEN (((" & dVenda.ToString.Replace(",", ".") & " * 100) / NULLIF(" & dCompra.ToString.Replace(",", ".") & ", 0)) - 100) > 999.99 THEN 999.99 ELSE ((" & dVenda.ToString.Replace(",", ".") & " * 100) / NULLIF(" & dCompra.ToString.Replace(",", ".") & ", 0)) - 100 END, PER_MARGEM), " & vbCrLf & _
						" VALOR_VENDA = " & dVenda.ToString.Replace(",", ".") & ", " & vbCrLf & _
						" DTA_ULT_ALTERACAO = GETDATE(), " & vbCrLf & _
						" DTA_ALTERACAO_VALOR = GETDATE() " & vbCrLf

			End If

			' Filters by product, with the store filter optional as in AtualizaRetido. Without a
			' store code every store's row of the product is repriced.
			sCmd += " WHERE " & _
					" COD_PRODUTO = '" & sCodProd & "' "
			If sCodLoja <> String.Empty Then sCmd += " AND COD_LOJA = '" & sCodLoja & "' "

		Catch ex As Exception

			sCmd = String.Empty

		End Try

		Return sCmd

	End Function

	''' <summary>
	''' Overwrites purchase, sale, margin and package values as given, with no derivation. The store
	''' code is required in both the guard and the WHERE, and a missing product/store row means
	''' nothing is changed.
	''' </summary>
	Public Shared Function AtualizaValores(ByVal sCodProd As String, ByVal sCodLoja As String, ByVal dCompra As Decimal, ByVal dVenda As Decimal, ByVal dEmbalagem As Decimal, ByVal dMargem As Decimal) As String

		Dim sCmd As String

		Try

			sCmd = " IF EXISTS(SELECT COD_PRODUTO FROM TB_PRODUTO_ESTOQUE " & _
				   " WHERE " & _
				   " COD_PRODUTO = '" & sCodProd & "' AND " & _
				   " COD_LOJA ='" & sCodLoja & "') " & vbCrLf & _
				   " BEGIN " & vbCrLf
			sCmd += " UPDATE TB_PRODUTO_ESTOQUE SET " & vbCrLf & _
					" VALOR_COMPRA = " & dCompra.ToString.Replace(",", ".") & ", " & vbCrLf & _
					" VALOR_VENDA = " & dVenda.ToString.Replace(",", ".") & ", " & vbCrLf & _
					" PER_MARGEM = " & dMargem.ToString.Replace(",", ".") & "," & vbCrLf & _
					" QTA_EMBALAGEM = " & dEmbalagem.ToString.Replace(",", ".") & ", DTA_ULT_ALTERACAO = GETDATE() " & _
				   " WHERE " & _
				   " COD_PRODUTO = '" & sCodProd & "' AND " & _
				   " COD_LOJA = '" & sCodLoja & "' " & vbCrLf
			sCmd += " END " & vbCrLf

		Catch ex As Exception

			sCmd = String.Empty

		End Try

		Return sCmd

	End Function

	''' <summary>
	''' Adjusts the pending quantity on one product/store row. bSoma True adds the quantity; False
	''' subtracts it without going below zero. NULL pending values count as 0 in both paths.
	''' </summary>
	Public Shared Function AtuPend(ByVal bSoma As Boolean, ByVal sCodPrd As String, ByVal sCodLoja As String, ByVal dQtaPend As Decimal) As String
		Dim sCmd As String

		Try

			If Not bSoma Then
				' Decrease path. With pending 5 and quantity 3 the first branch leaves 2. With
				' pending 3 and quantity 3 or 5 the ELSE IF sets 0. If the row does not exist,
				' each subquery yields NULL, both conditions are unknown, and no UPDATE runs.
				sCmd = " IF (SELECT ISNULL(QTA_PENDENTE,0) AS QTA_PENDENTE " &
						   "                  FROM TB_PRODUTO_ESTOQUE " &
						   "                     WHERE " &
						   "                  COD_LOJA = '" & sCodLoja & "' AND " &
						   "                  COD_PRODUTO = '" & sCodPrd & "') > " & dQtaPend.ToString.Replace(",", ".") & vbCrLf &
						   " BEGIN " & vbCrLf &
						   "      UPDATE TB_PRODUTO_ESTOQUE SET " & vbCrLf &
						   "      QTA_PENDENTE = ISNULL(QTA_PENDENTE,0) - " & dQtaPend.ToString.Replace(",", ".") & vbCrLf &
						   "         WHERE " & vbCrLf &
						   "      COD_PRODUTO = '" & sCodPrd & "' AND " & vbCrLf &
						   "      COD_LOJA ='" & sCodLoja & "' " & vbCrLf &
						   " END " & vbCrLf &
						   " ELSE IF (SELECT ISNULL(QTA_PENDENTE,0) AS QTA_PENDENTE " &
						   "                  FROM TB_PRODUTO_ESTOQUE " &
						   "                     WHERE " &
						   "                  COD_LOJA = '" & sCodLoja & "' AND " &
						   "                  COD_PRODUTO = '" & sCodPrd & "') <=" & dQtaPend.ToString.Replace(",", ".") & vbCrLf &
						   " BEGIN " & vbCrLf &
						   "      UPDATE TB_PRODUTO_ESTOQUE SET " & vbCrLf &
						   "      QTA_PENDENTE = 0 " & vbCrLf &
						   "         WHERE " & vbCrLf &
						   "      COD_PRODUTO = '" & sCodPrd & "' AND " & vbCrLf &
						   "      COD_LOJA = '" & sCodLoja & "' " & vbCrLf &
						   " END " & vbCrLf
			Else

				' Increase path: plain addition, so pending 2 plus 4 becomes 6. No row is created
				' when the product/store pair is missing.
				sCmd = " UPDATE TB_PRODUTO_ESTOQUE SET " &
						" QTA_PENDENTE = ISNULL(QTA_PENDENTE,0) + " & dQtaPend.ToString.Replace(",", ".") & vbCrLf &
						" WHERE " &
						" COD_PRODUTO = '" & sCodPrd & "' AND " &
						" COD_LOJA = '" & sCodLoja & "' " & vbCrLf
			End If

		Catch ex As Exception

			sCmd = String.Empty

		End Try

		Return sCmd

	End Function

	''' <summary>
	''' Looks up a classification code by its description. Apostrophes are doubled so a description
	''' containing one stays one literal. NOLOCK reads without shared locks and can see uncommitted
	''' rows.
	''' </summary>
	Public Shared Function Classificacao(sDscClassificacao As String) As String

		Dim sCmd As String

		Try

			sCmd = " SELECT " & _
				   " COD_CLASSIFICACAO " & _
				   " FROM TB_CLASSIFICACAO (NOLOCK) " & _
				   " WHERE " & _
				   " DSC_CLASSIFICACAO = '" & sDscClassificacao.Replace("'", "''") & "'"

		Catch ex As Exception

			sCmd = String.Empty

		End Try

		Return sCmd

	End Function

	''' <summary>
	''' Has no As clause and returns Object. The ByRef arguments are only read. It writes
	''' recalculated before/after stock quantities onto one movement row keyed by store, sequence,
	''' number, date and product; these are the key columns SelMovimentacao returns, so rows read
	''' there can be written back here. The integer sequence is concatenated without quotes.
	''' </summary>
	Public Shared Function Concilia(ByRef dQtaEstoqueAnt As Decimal, ByRef dQtaEstoque As Decimal, ByRef sCodLoja As String, ByRef sMovimentacao As String, ByRef sCodigo As String, ByRef iDeSeqfis As Integer, ByRef sDtaMovimentacao As String)

		Dim sComando As String

		Try

			sComando = " UPDATE TB_ITENS_MOVIMENTACAO                    " & vbCrLf &
					   "  SET QTD_ESTOQUE_ANTERIOR = " & dQtaEstoqueAnt.ToString.Replace(",", ".") & "," & vbCrLf &
					   "      QTD_ESTOQUE =" & dQtaEstoque.ToString.Replace(",", ".") & " " & vbCrLf &
					   " WHERE	                                         " & vbCrLf &
					   "   COD_LOJA ='" & sCodLoja & "' AND              " & vbCrLf &
					   "   IDE_SEQFIS =" & iDeSeqfis & " AND	         " & vbCrLf &
					   "   NRO_MOVIMENTACAO ='" & sMovimentacao & "' AND " & vbCrLf &
					   "   DTA_MOVIMENTACAO='" & sDtaMovimentacao & "' AND " & vbCrLf &
					   "   COD_PRODUTO ='" & sCodigo & "'                " & vbCrLf

			Return sComando

		Catch ex As Exception
			' Unlike most builders here, failure is rethrown with a prefixed message instead of
			' returning an empty string.
			Throw New Exception("Erro Concilia" & vbCrLf & ex.Message)
		End Try

	End Function

	''' <summary>
	''' Lists the payable titles (flag 'F') with a given number for a manufacturer and store, one
	''' row per instalment in title-date order. The LEFT JOIN keeps a title even when no
	''' manufacturer row matches, leaving DSC_FANTASIA NULL.
	''' </summary>
	Public Shared Function Duplicata(ByVal sDup As String, ByVal sCodLoja As String, ByVal sCodFab As String) As String

		Dim sCmd As String

		sCmd = " SELECT " & vbCrLf & _
			   " F.COD_FABRICANTE, " & vbCrLf & _
			   " F.DSC_FANTASIA, " & vbCrLf & _
			   " T.NRO_TITULO_FINANCEIRO, " & vbCrLf & _
			   " T.DTA_TITULO_FINANCEIRO, " & vbCrLf & _
			   " T.DTA_VENCIMENTO, " & vbCrLf & _
			   " T.VLR_TITULO, " & vbCrLf & _
			   " T.NRO_PARCELA " & vbCrLf & _
			   " FROM TB_TITULO_FINANCEIRO T " & vbCrLf & _
			   " LEFT OUTER JOIN TB_FABRICANTE F ON " & vbCrLf & _
			   " F.COD_FABRICANTE = T.COD_RELACIONADO " & vbCrLf & _
			   " WHERE " & vbCrLf & _
			   " FLG_TITULO_FINANCEIRO = 'F' AND " & vbCrLf & _
			   " COD_RELACIONADO = '" & sCodFab & "' AND " & vbCrLf & _
			   " COD_LOJA = '" & sCodLoja & "' AND " & vbCrLf & _
			   " NRO_TITULO_FINANCEIRO = '" & sDup & "' " & vbCrLf & _
			   " ORDER BY DTA_TITULO_FINANCEIRO " & vbCrLf

		Return sCmd

	End Function

	''' <summary>
	''' Reads code and description for one situation code under NOLOCK. No row means the code is not
	''' registered.
	''' </summary>
	Public Shared Function Situacao(ByVal sCodSituacao As String) As String

        Dim sCmd As String

        Try


            sCmd = " SELECT " & _
                       " COD_SITUACAO, " & _
                       " DSC_SITUACAO " & _
                       " FROM TB_SITUACAO (NOLOCK) " & _
                       " WHERE " & _
                       " COD_SITUACAO = '" & sCodSituacao & "'"


        Catch ex As Exception

            sCmd = String.Empty

        End Try

        Return sCmd

    End Function

    ''' <summary>
    ''' Inserts a classification. Only the description has apostrophes doubled; the code is quoted
    ''' as given.
    ''' </summary>
    Public Shared Function InsertClassificacao(ByVal sCodClas As String, ByVal sDscClas As String) As String

        Dim sCmd As String

        Try


            sCmd = " INSERT INTO TB_CLASSIFICACAO ( " & _
                   "COD_CLASSIFICACAO, " & _
                   " DSC_CLASSIFICACAO, " & _
                   " DTA_ULT_ALTERACAO) " & _
                   " VALUES ( " & _
                   " '" & sCodClas & "', " & _
                   " '" & sDscClas.Replace("'", "''") & "', GETDATE())"

        Catch ex As Exception

            sCmd = String.Empty

        End Try

        Return sCmd

    End Function

    ''' <summary>
    ''' Builds one INSERT for an invoice item in TB_ITENS_MOVIMENTACAO. The column list and the
    ''' VALUES list are positional, so adding or moving a column means editing both at the same
    ''' position. The stock before and after the entry, the sequence and the movement flag recorded
    ''' here are what Concilia later rewrites.
    ''' </summary>
    Public Shared Function InsertNotaProduto(ByVal sNroCnpj As String, ByVal sNroNota As String, ByVal sNroCfop As String, ByVal sCodProd As String, ByVal dQtaPed As Decimal, ByVal dVlrItem As Decimal, ByVal dVlrDesc As Decimal, ByVal dVlrBase As Decimal, ByVal dVlrSubs As Decimal, ByVal dVlrIpi As Decimal, ByVal dTributacao As Decimal, ByVal sCodTrib As String,
                                             ByVal sDscProd As String, ByVal sCodUni As String, ByVal sCodSit As String, ByVal dVlrIPIL As Decimal, ByVal dVlrIcms As Decimal, ByVal dVlrMva As Decimal, ByVal sCodLoja As String, ByVal sDtaHraNota As String, ByVal sFlgMov As String, ByVal sIdeSeqFis As String, ByVal dQtaEst As Decimal, ByVal dQtaEstAnt As Decimal, ByVal sFlgOper As String, ByVal dVlrPmu As Decimal,
                                             ByVal dQtdEmb As Decimal, ByVal sFlgPrim As String, ByVal sFlgControl As String, ByVal sDscClasfis As String, ByVal sLote As String, ByVal dVlrOutros As Decimal, ByVal dVlrFrete As Decimal, ByVal dVlrBaseRet As Decimal, ByVal dVlrBaseSt As Decimal, ByVal dPerFcp As Decimal, ByVal dVlrFcp As Decimal, ByVal dPerReducao As Decimal, ByVal dBaseRet As Decimal, ByVal dIcmsRet As Decimal, ByVal dIcmsSubstituto As Decimal) As String

        Dim sCmd As String

        Try

            ' The value passed as dVlrIPIL is written to VLR_LIQUIDO. The lot is placed before the
            ' classification description, matching the NRO_LOTE, DSC_CLASSIFICACAO column order.
            ' The product description has apostrophes replaced by spaces rather than doubled, so
            ' "D'AGUA" is stored as "D AGUA".
            sCmd = " INSERT INTO TB_ITENS_MOVIMENTACAO ( " & vbCrLf & _
                   " NRO_CGCPF, " & vbCrLf & _
                   " NRO_MOVIMENTACAO, " & vbCrLf & _
                   " NRO_CFOP, " & vbCrLf & _
                   " COD_PRODUTO, " & vbCrLf & _
                   " QTD_PEDIDO, " & vbCrLf & _
                   " VLR_ITEM, " & vbCrLf & _
                   " VLR_DESC_TOTAL, " & vbCrLf & _
                   " VLR_BASE, " & vbCrLf & _
                   " VLR_SUBSTITUICAO, " & vbCrLf & _
                   " VLR_IPI, " & vbCrLf & _
                   " PER_TRIBUTACAO, " & vbCrLf & _
                   " COD_TRIBUTACAO, " & vbCrLf & _
                   " DSC_PRODUTO, " & vbCrLf & _
                   " COD_UNIDADE, " & vbCrLf & _
                   " COD_SITUACAO, " & vbCrLf & _
                   " VLR_LIQUIDO, " & vbCrLf & _
                   " VLR_ICMS, " & vbCrLf & _
                   " VLR_MVA, " & vbCrLf & _
                   " COD_LOJA, " & vbCrLf & _
                   " DTA_MOVIMENTACAO, " & vbCrLf & _
                   " FLG_MOVIMENTACAO, " & vbCrLf & _
                   " IDE_SEQFIS, " & vbCrLf & _
                   " QTD_ESTOQUE, " & vbCrLf & _
                   " QTD_ESTOQUE_ANTERIOR, " & vbCrLf & _
                   " FLG_OPERACAO, " & vbCrLf & _
                   " VLR_PMU, " & vbCrLf & _
                   " QTD_EMBALAGEM, " & vbCrLf & _
                   " DTA_ULT_ALTERACAO, " & vbCrLf & _
                   " FLG_PRIMEIRO, " & vbCrLf & _
                   " FLG_CONTROLE, " & vbCrLf & _
                   " NRO_LOTE,     " & vbCrLf & _
                   " DSC_CLASSIFICACAO, " & vbCrLf & _
                   " VLR_OUTROS, " & vbCrLf & _
                   " VLR_FRETE, " & vbCrLf & _
                   " VLR_BASE_RETIDA, " & vbCrLf & _
                   " VLR_BASEST, " & vbCrLf & _
                   " PER_FCP, " & vbCrLf & _
                   " VLR_FCP, " & vbCrLf & _
                   " PER_REDUCAO, " & vbCrLf & _
                   " VLR_SUBSTITUICAO_RETIDA, " & vbCrLf & _
                   " VLR_ICMS_RETIDA, " & vbCrLf & _
                   " VLR_ICMS_SUBSTITUTO ) " & vbCrLf & _
                   " VALUES ( '" & sNroCnpj & "', " & vbCrLf & _
                   "'" & sNroNota & "', " & vbCrLf & _
                   "'" & sNroCfop & "', " & vbCrLf & _
                   "'" & sCodProd & "', " & vbCrLf & _
                   " " & dQtaPed.ToString.Replace(",", ".") & "," & vbCrLf & _
                   " " & dVlrItem.ToString.Replace(",", ".") & "," & vbCrLf & _
                   " " & dVlrDesc.ToString.Replace(",", ".") & "," & vbCrLf & _
                   " " & dVlrBase.ToString.Replace(",", ".") & "," & vbCrLf & _
                   " " & dVlrSubs.ToString.Replace(",", ".") & "," & vbCrLf & _
                   " " & dVlrIpi.ToString.Replace(",", ".") & "," & vbCrLf & _
                   " " & dTributacao.ToString.Replace(",", ".") & "," & vbCrLf & _
                   "'" & sCodTrib & "', " & vbCrLf & _
                   "'" & sDscProd.ToString.Replace("'", " ") & "', " & vbCrLf & _
                   "'" & sCodUni & "', " & vbCrLf & _
                   "'" & sCodSit & "', " & vbCrLf & _
                   " " & dVlrIPIL.ToString.Replace(",", ".") & "," & vbCrLf & _
                   " " & dVlrIcms.ToString.Replace(",", ".") & "," & vbCrLf & _
                   " " & dVlrMva.ToString.Replace(",", ".") & "," & vbCrLf & _
                   "'" & sCodLoja & "', " & vbCrLf & _
                   "'" & sDtaHraNota & "', " & vbCrLf & _
                   "'" & sFlgMov & "', " & vbCrLf & _
                   "'" & sIdeSeqFis & "', " & vbCrLf & _
                   " " & dQtaEst.ToString.Replace(",", ".") & "," & vbCrLf & _
                   " " & dQtaEstAnt.ToString.Replace(",", ".") & "," & vbCrLf & _
                   "'" & sFlgOper & "', " & vbCrLf & _
                   " " & dVlrPmu.ToString.Replace(",", ".") & "," & vbCrLf & _
                   " " & dQtdEmb.ToString.Replace(",", ".") & "," & vbCrLf & _
                   " GETDATE(), " & vbCrLf & _
                   "'" & sFlgPrim & "', " & vbCrLf & _
                   "'" & sFlgControl & "', " & vbCrLf & _
                   "'" & sLote & "'," & vbCrLf & _
                   "'" & sDscClasfis & "', " & vbCrLf & _
                   "" & dVlrOutros.ToString.Replace(",", ".") & "," & vbCrLf & _
                   "" & dVlrFrete.ToString.Replace(",", ".") & ", " & vbCrLf & _
                   "" & dVlrBaseRet.ToString.Replace(",", ".") & ", " & vbCrLf & _
                   "" & dVlrBaseSt.ToString.Replace(",", ".") & "," & vbCrLf & _
                   "" & dPerFcp.ToString.Replace(",", ".") & " ," & vbCrLf & _
                   "" & dVlrFcp.ToString.Replace(",", ".") & "," & vbCrLf & _
                   "" & dPerReducao.ToString.Replace(",", ".") & ", " & vbCrLf & _
                   "" & dBaseRet.ToString.Replace(",", ".") & ", " & vbCrLf & _
                   "" & dIcmsRet.ToString.Replace(",", ".") & ", " & vbCrLf & _
                   "" & dIcmsSubstituto.ToString.Replace(",", ".") & ") " & vbCrLf

        Catch ex As Exception

            sCmd = String.Empty

        End Try

        Return sCmd

    End Function

    ''' <summary>
    ''' Upserts an order item keyed by product, order ID, order number, store and CFOP. When the key
    ''' is absent the INSERT runs; otherwise the ELSE updates every non-key column. Running the
    ''' batch twice with the same arguments therefore leaves one row.
    ''' </summary>
    Public Shared Function InsertPedidoProduto(ByVal sCodProd As String, ByVal sDscProd As String, ByVal sNroLindT As String, ByVal sIdePed As String, ByVal sStsPed As String, ByVal sNroPed As String, ByVal sCodLoja As String, ByVal sNroCFOP As String, ByVal dQtaAten As Decimal, ByVal dQtaEmb As Decimal, ByVal dQtaPed As Decimal, ByVal dQtaPend As Decimal, ByVal dVlrDesc1 As Decimal, ByVal dVlrDesc2 As Decimal, ByVal dVlrDesc3 As Decimal, ByVal dVlrVenda As Decimal) As String

        Dim sCmd As String

        Try

            sCmd = "IF Not EXISTS (SELECT COD_PRODUTO FROM TB_PEDIDO_PRODUTO " & _
                   " WHERE COD_PRODUTO = '" & sCodProd & "' AND " & _
                   " IDE_PEDIDO = '" & sIdePed & "' AND " & _
                   " NRO_PEDIDO = '" & sNroPed & "' AND " & _
                   " COD_LOJA = '" & sCodLoja & "' AND " & _
                   " NRO_CFOP ='" & sNroCFOP & "') " & vbCrLf & _
                   "BEGIN " & vbCrLf

            sCmd += " INSERT INTO TB_PEDIDO_PRODUTO (" & vbCrLf & _
                    " COD_PRODUTO, " & vbCrLf & _
                    " DSC_PRODUTO, " & vbCrLf & _
                    " NRO_LINDT, " & vbCrLf & _
                    " IDE_PEDIDO, " & vbCrLf & _
                    " QTA_ATENDIDA, " & vbCrLf & _
                    " QTA_EMBALAGEM, " & vbCrLf & _
                    " QTA_PEDIDA, " & vbCrLf & _
                    " QTA_PENDENTE, " & vbCrLf & _
                    " STATUS_PEDIDO_PRODUTO, " & vbCrLf & _
                    " VLR_DESC1, " & vbCrLf & _
                    " VLR_DESC2, " & vbCrLf & _
                    " VLR_DESC3, " & vbCrLf & _
                    " VLR_VENDA, " & vbCrLf & _
                    " NRO_PEDIDO, " & vbCrLf & _
                    " COD_LOJA, " & vbCrLf & _
                    " NRO_CFOP) " & vbCrLf & _
                    " VALUES ( " & vbCrLf & _
                    " '" & sCodProd & "', " & vbCrLf & _
                    " '" & sDscProd.ToString.Replace("'", " ") & "', " & vbCrLf & _
                    " '" & sNroLindT & "', " & vbCrLf & _
                    " '" & sIdePed & "', " & vbCrLf & _
                    "" & dQtaAten.ToString.Replace(",", ".") & ", " & vbCrLf & _
                    "" & dQtaEmb.ToString.Replace(",", ".") & ", " & vbCrLf & _
                    "" & dQtaPed.ToString.Replace(",", ".") & ", " & vbCrLf & _
                    "" & dQtaPend.ToString.Replace(",", ".") & ", " & vbCrLf & _
                    " '" & sStsPed & "', " & vbCrLf & _
                    "" & dVlrDesc1.ToString.Replace(",", ".") & ", " & vbCrLf & _
                    "" & dVlrDesc2.ToString.Replace(",", ".") & ", " & vbCrLf & _
                    "" & dVlrDesc3.ToString.Replace(",", ".") & ", " & vbCrLf & _
                    "" & dVlrVenda.ToString.Replace(",", ".") & ", " & vbCrLf & _
                    " '" & sNroPed & "', " & vbCrLf & _
                    " '" & sCodLoja & "', " & vbCrLf & _
                    " '" & sNroCFOP & "') " & vbCrLf & _
                    " END " & vbCrLf

            ' The ELSE is attached to the IF NOT EXISTS opened in the first part, so the three
            ' pieces only form valid SQL when concatenated in this order.
            sCmd += " ELSE" & vbCrLf & _
                    " BEGIN " & vbCrLf & _
                    " UPDATE TB_PEDIDO_PRODUTO SET " & vbCrLf & _
                    " DSC_PRODUTO = '" & sDscProd.ToString.Replace("'", " ") & "', " & vbCrLf & _
                    " NRO_LINDT = '" & sNroLindT & "', " & vbCrLf & _
                    " QTA_ATENDIDA = " & dQtaAten.ToString.Replace(",", ".") & ", " & vbCrLf & _
                    " QTA_EMBALAGEM = " & dQtaEmb.ToString.Replace(",", ".") & ", " & vbCrLf & _
                    " QTA_PEDIDA = " & dQtaPed.ToString.Replace(",", ".") & ", " & vbCrLf & _
                    " QTA_PENDENTE = " & dQtaPend.ToString.Replace(",", ".") & ", " & vbCrLf & _
                    " STATUS_PEDIDO_PRODUTO ='" & sStsPed & "', " & vbCrLf & _
                    " VLR_DESC1 = " & dVlrDesc1.ToString.Replace(",", ".") & ", " & vbCrLf & _
                    " VLR_DESC2 = " & dVlrDesc2.ToString.Replace(",", ".") & ", " & vbCrLf & _
                    " VLR_DESC3 = " & dVlrDesc3.ToString.Replace(",", ".") & ", " & vbCrLf & _
                    " VLR_VENDA = " & dVlrVenda.ToString.Replace(",", ".") & " " & vbCrLf & _
                    " WHERE " & vbCrLf & _
                    " COD_PRODUTO ='" & sCodProd & "' AND " & vbCrLf & _
                    " IDE_PEDIDO ='" & sIdePed & "' AND " & vbCrLf & _
                    " NRO_PEDIDO = '" & sNroPed & "' AND " & vbCrLf & _
                    " COD_LOJA = '" & sCodLoja & "' AND " & vbCrLf & _
                    " NRO_CFOP = '" & sNroCFOP & "'  " & vbCrLf & _
                    " END " & vbCrLf

        Catch ex As Exception

            sCmd = String.Empty

        End Try

        Return sCmd

    End Function

    ''' <summary>
    ''' Has no As clause and returns Object. It creates a product the first time its code is seen: a
    ''' TB_PRODUTO_BASICO row with fixed defaults (unit 'UN', 'N' flags, QTA_INFO 0), plus one
    ''' TB_PRODUTO_ESTOQUE row per store in dtLojas. Each stock row carries the given prices, zero
    ''' quantities and PER_CONVERSOR 1.
    ''' </summary>
    Public Shared Function InsertProduto(ByVal sCodPrd As String, ByVal sDscPrd As String, ByVal dVlrVenda As Decimal, ByVal dMargem As Decimal, ByVal dVlrCompra As Decimal, ByVal dEmbalagem As Decimal, ByVal sLoja As String, ByVal dtLojas As DataTable)

        Dim sCmd As Object
        Dim sFlag As String = String.Empty

        Try
            sCmd = " IF NOT EXISTS (SELECT COD_PRODUTO FROM TB_PRODUTO_BASICO WHERE COD_PRODUTO='" & sCodPrd & "')  " & vbCrLf &
                   "BEGIN" & vbCrLf &
                   "  INSERT INTO TB_PRODUTO_BASICO " & vbCrLf &
                   "  ( COD_PRODUTO," & vbCrLf &
				   "    DSC_PRODUTO," & vbCrLf &
				   "    DSC_TECNICO," & vbCrLf &
				   "    COD_UNIDADE," & vbCrLf &
				   "    COD_TIPO_PRODUTO, " & vbCrLf &
				   "    FLAG_ARREDONDAMENTO," & vbCrLf &
				   "    FLAG_PROPRIO," & vbCrLf &
				   "    FLG_REDUCAO," & vbCrLf &
				   "    QTA_INFO," & vbCrLf &
				   "    DTA_ULT_ALTERACAO, " & vbCrLf &
				   "    DTA_INCLUSAO)" & vbCrLf &
				   " VALUES" & vbCrLf &
				   "  ( '" & sCodPrd & "'," & vbCrLf &
				   "    '" & sDscPrd.Replace("'", "''") & "'," & vbCrLf &
				   "    '" & sDscPrd.Replace("'", "''") & "'," & vbCrLf &
				   "    'UN'," & vbCrLf &
				   "    'N'," & vbCrLf &
				   "    'N'," & vbCrLf &
				   "    'N'," & vbCrLf &
				   "    'N'," & vbCrLf &
				   "    0," & vbCrLf &
				   "    GETDATE(), " & vbCrLf &
				   "    GETDATE())" & vbCrLf

			' The stock INSERTs sit inside the same BEGIN ... END as the basic insert, so an
			' already existing product gets no new stock rows. An empty table yields only the
			' basic insert, and a Nothing table throws on Rows, which returns an empty string.
			For i As Integer = 0 To dtLojas.Rows.Count - 1
				' The store passed in sLoja gets status 'A' and every other store in the table
				' gets 'E'.
				If dtLojas.Rows(i).Item("COD_LOJA") = sLoja Then
					sFlag = "A"
				Else
					sFlag = "E"
				End If
				sCmd += " INSERT INTO TB_PRODUTO_ESTOQUE " & vbCrLf &
						"  ( COD_PRODUTO, " & vbCrLf &
						"    COD_LOJA," & vbCrLf &
						"    VALOR_VENDA," & vbCrLf &
						"    PER_MARGEM," & vbCrLf &
						"    VALOR_COMPRA," & vbCrLf &
						"    QTA_EMBALAGEM," & vbCrLf &
						"    FLAG_MAXIMO," & vbCrLf &
						"    PORCENTO_DESCONTO," & vbCrLf &
						"    DESCONTO_MAXIMO," & vbCrLf &
						"    VALOR_DESCONTO_1," & vbCrLf &
						"    DTA_ESTOQUE_ZERADO," & vbCrLf &
						"    QTA_FALTA," & vbCrLf &
						"    QTA_ESTOQUE," & vbCrLf &
						"    QTA_ESTOQUE_MINIMO," & vbCrLf &
						"    QTA_PENDENTE," & vbCrLf &
						"    VALOR_PMU," & vbCrLf &
						"    DTA_ULT_ALTERACAO," & vbCrLf &
						"    PER_CONVERSOR," & vbCrLf &
						"    STATUS_PRODUTO," & vbCrLf &
						"    FLAG_CONTROLE," & vbCrLf &
						"    FLAG_ETIQUETA," & vbCrLf &
						"    FLAG_KIT, " & vbCrLf &
						"    FLG_MARGEM)" & vbCrLf &
						" VALUES" & vbCrLf &
						"  ( '" & sCodPrd & "', " & vbCrLf &
						"    '" & dtLojas.Rows(i).Item("COD_LOJA") & "'," & vbCrLf &
						"    " & Convert.ToString(dVlrVenda).Replace(",", ".") & "," & vbCrLf &
						"    " & Convert.ToString(dMargem).Replace(",", ".") & "," & vbCrLf &
						"    " & Convert.ToString(dVlrCompra).Replace(",", ".") & "," & vbCrLf &
						"    " & Convert.ToString(dEmbalagem).Replace(",", ".") & "," & vbCrLf &
						"    'N'," & vbCrLf &
						"    0," & vbCrLf &
						"    0," & vbCrLf &
						"    0," & vbCrLf &
						"    GETDATE()," & vbCrLf &
						"    0," & vbCrLf &
						"    0," & vbCrLf &
						"    0," & vbCrLf &
						"    0," & vbCrLf &
						"    0," & vbCrLf &
						"    GETDATE()," & vbCrLf &
						"    1," & vbCrLf &
						"    '" & sFlag & " '," & vbCrLf &
						"    'N'," & vbCrLf &
						"    'N'," & vbCrLf &
						"    'N'," & vbCrLf &
						"    'N')" & vbCrLf
			Next
			' Closes the block opened by IF NOT EXISTS. It must come after the loop so all store
			' inserts are guarded.
			sCmd += "END" & vbCrLf
        Catch ex As Exception

            sCmd = String.Empty

        End Try

        Return sCmd

    End Function

	''' <summary>
	''' Accumulates a stock-information quantity per product, flag and store within the same second.
	''' The guard compares DTA_INFO_ESTOQUE and GETDATE() formatted as yyyymmdd hh:mi:ss, so two
	''' calls in the same second add into one row and calls in different seconds create separate
	''' rows.
	''' </summary>
	Public Shared Function Inserir_Info_Estoque(ByVal sCodProd As String, ByVal sFlgMov As String, ByVal dQtaInfo As Decimal, ByVal sflgInfo As String, ByVal sFlgSts As String, ByVal sCodLoja As String, ByVal sCodUser As String) As String

		Dim sCmd As String

		Try

			' Only rows with DTA_DOWN still NULL count as existing for the insert decision.
			sCmd = " IF NOT EXISTS( SELECT COD_PRODUTO FROM TB_INFO_ESTOQUE " & _
				   " WHERE " & _
				   " COD_PRODUTO = '" & sCodProd & "' AND " & _
				   " FLG_INFO_ESTOQUE = '" & sflgInfo & "' AND " & _
				   " COD_LOJA = '" & sCodLoja & "' AND " & _
				   " CONVERT(VARCHAR,DTA_INFO_ESTOQUE,112) + ' ' + CONVERT(VARCHAR,DTA_INFO_ESTOQUE,108) = CONVERT(VARCHAR,GETDATE(),112) + ' ' + CONVERT(VARCHAR,GETDATE(),108) AND " & _
				   " DTA_DOWN IS NULL) " & vbCrLf & _
				   " BEGIN " & vbCrLf

			sCmd += " INSERT INTO TB_INFO_ESTOQUE ( " & vbCrLf & _
					" COD_PRODUTO," & vbCrLf
			sCmd += " FLG_MOVIMENTACAO," & vbCrLf & _
					" QTA_INFO_ESTOQUE," & vbCrLf & _
					" FLG_INFO_ESTOQUE," & vbCrLf & _
					" FLG_STATUS," & vbCrLf & _
					" COD_LOJA," & vbCrLf & _
					" DTA_INFO_ESTOQUE," & vbCrLf & _
					" COD_USUARIO)" & vbCrLf & _
					" VALUES ( " & vbCrLf & _
					" '" & sCodProd & "', " & vbCrLf
			sCmd += " '" & sFlgMov & "', " & vbCrLf & _
					"" & dQtaInfo.ToString.Replace(",", ".") & ", " & vbCrLf & _
					" '" & sflgInfo & "', " & vbCrLf & _
					" '" & sFlgSts & "', " & vbCrLf & _
					" '" & sCodLoja & "', " & vbCrLf & _
					" GETDATE() ," & vbCrLf & _
					" '" & sCodUser & "' ) " & vbCrLf
			sCmd += " END " & vbCrLf & _
			   " ELSE " & vbCrLf & _
			   " BEGIN " & vbCrLf

			' Adds to the existing quantity instead of replacing it: 2 already stored plus 3 gives
			' 5. This UPDATE filters on product, flag, store and the same second, without the
			' DTA_DOWN condition.
			sCmd += " UPDATE TB_INFO_ESTOQUE SET " & vbCrLf & _
					" QTA_INFO_ESTOQUE = QTA_INFO_ESTOQUE + " & dQtaInfo.ToString.Replace(",", ".") & vbCrLf & _
					" WHERE " & vbCrLf & _
					" COD_PRODUTO = '" & sCodProd & "' AND " & vbCrLf & _
					" FLG_INFO_ESTOQUE = '" & sflgInfo & "' AND " & vbCrLf & _
					" COD_LOJA = '" & sCodLoja & "' AND " & vbCrLf & _
					" CONVERT(VARCHAR,DTA_INFO_ESTOQUE,112) + ' ' + CONVERT(VARCHAR,DTA_INFO_ESTOQUE,108) = CONVERT(VARCHAR,GETDATE(),112) + ' ' + CONVERT(VARCHAR,GETDATE(),108) " & vbCrLf
			sCmd += " END " & vbCrLf


		Catch ex As Exception

			sCmd = String.Empty

		End Try

		Return sCmd

	End Function

	''' <summary>
	''' Records a controlled-product movement. COD_MS is filled by a subquery on TB_CONTROLADO for
	''' the same store and product. No match inserts NULL, and more than one match makes the scalar
	''' subquery fail at execution. There is no Try here, so exceptions reach the caller.
	''' </summary>
	Public Shared Function InserirMovControlado(ByVal sNroMov As String, ByVal sCodProd As String, ByVal sCodLoja As String, ByVal sDtMov As String,
												ByVal sFlgMov As String, ByVal iIdeSeq As Integer, ByVal sLote As String) As String

		Dim sComando As String

		sComando = " INSERT INTO TB_ITENS_CONTROLADO( " & vbCrLf &
				   " COD_LOJA, " & vbCrLf &
				   " COD_PRODUTO, " & vbCrLf &
				   " COD_MS, " & vbCrLf &
				   " NRO_MOVIMENTACAO, " & vbCrLf &
				   " FLG_MOVIMENTACAO, " & vbCrLf &
				   " DTA_MOVIMENTACAO, " & vbCrLf &
				   " IDE_SEQFIS, " & vbCrLf &
				   " NRO_LOTE) " & vbCrLf &
				   " VALUES( " & vbCrLf &
				   " '" & sCodLoja & "', " & vbCrLf &
				   " '" & sCodProd & "', " & vbCrLf &
				   " (SELECT COD_MS FROM TB_CONTROLADO WHERE COD_LOJA = '" & sCodLoja & "' AND COD_PRODUTO = '" & sCodProd & "'), " & vbCrLf &
				   " '" & sNroMov & "', " & vbCrLf &
				   " '" & sFlgMov & "', " & vbCrLf &
				   " '" & sDtMov & "', " & vbCrLf &
				   " " & iIdeSeq & ", " & vbCrLf &
				   " '" & sLote & "') " & vbCrLf

		Return sComando

	End Function

	''' <summary>
	''' Inserts one invoice header with about fifty positional values. Free-text fields (additional
	''' description, carrier data, transport number, plate) have apostrophes doubled; codes, keys,
	''' CNPJs and dates are quoted as given. Numbers are normalised to period decimals.
	''' </summary>
	Public Shared Function InserirNota(ByVal sCodLoja As String, ByVal sCodRela As String, ByVal sCodFrete As String, ByVal sDscAdic As String, ByVal sDscEndTrans As String,
			ByVal sDscFantTrans As String, ByVal sDscInscTrans As String, ByVal sDscMarcaTrans As String, ByVal sDscMunicTrans As String, ByVal sDtaEmissao As String,
			ByVal sDtaHraNota As String, ByVal sDtaVenc As String, ByVal sFlagSit As String, ByVal sIdePed As String, ByVal sKeyElet As String, ByVal sKeyVal As String,
			ByVal sNroCfop As String, ByVal sNroCnpj As String, ByVal sNroCnpjTrans As String, ByVal sNroModelo As String, ByVal sNroNota As String, ByVal sNroSerie As String,
			ByVal sNroTrans As String, ByVal sPlcVeiculo As String, ByVal dQtaProd As Decimal, ByVal dQtaItens As Decimal, ByVal dQtaParc As Decimal, ByVal dQtaTrans As Decimal,
			ByVal dQtaPesoLiq As Decimal, ByVal dQtaPesoBruto As Decimal, ByVal sUfNota As String, ByVal sUfTrans As String, ByVal sUfEnd As String,
			ByVal dVlrBase As Decimal, ByVal dVlrBaseR As Decimal, ByVal dVlrBruto As Decimal, ByVal dVlrDesc As Decimal, ByVal dVlrFrete As Decimal, ByVal dVlrFreteTrans As Decimal,
			ByVal dVlrLiq As Decimal, ByVal dVlrIcms As Decimal, ByVal dVlrNota As Decimal, ByVal dVlrOut As Decimal, ByVal dVlrParc As Decimal, ByVal dVlrRepas As Decimal, ByVal dVlrSubstcao As Decimal, dVlrSubst As Decimal, ByVal dVlrIsento As Decimal, ByVal sFlagRela As String, ByVal sCodUser As String, ByVal dVlpIpi As Decimal, ByVal dVlrDescGeral As Decimal, ByVal dVlrFcp As Decimal) As String

		Dim sCmd As String

		Try

			' An empty state becomes the unquoted keyword Null, so the column stores NULL rather
			' than ''. "SP" becomes 'SP'. The three UF values are therefore concatenated without
			' quotes further down.
			If sUfNota = String.Empty Then sUfNota = "Null" Else sUfNota = "'" & sUfNota & "'"
			If sUfTrans = String.Empty Then sUfTrans = "Null" Else sUfTrans = "'" & sUfTrans & "'"
			If sUfEnd = String.Empty Then sUfEnd = "Null" Else sUfEnd = "'" & sUfEnd & "'"

			' The tail of the column list (date, general discount, IPI, FCP) matches the last
			' VALUES line, where GETDATE() is followed by dVlrDescGeral, dVlpIpi and dVlrFcp in
			' that order.
			sCmd = " INSERT INTO TB_NOTA ( COD_LOJA, " &
					" COD_RELACIONA, " &
					" COD_FRETE, " &
					" DSC_ADICIONAL, " &
					" DSC_ENDERECO_TRANS, " &
					" DSC_FANTASIA_TRANS, " &
					" DSC_INSCRICAO_TRANS, " &
					" DSC_MARCA_TRANS, " &
					" DSC_MUNICIPIO_TRANS, " &
					" DTA_EMISSAO, " &
					" DTA_HRA_NOTA, " &
					" DTA_VENCIMENTO, " &
					" FLAG_SITUACAO, " &
					" IDE_PEDIDO, " &
					" KEY_ELETRONICA, " &
					" KEY_VALIDACAO, " &
					" NRO_CFOP, " &
					" NRO_CNPJ, " &
					" NRO_CNPJ_TRANS, " &
					" NRO_MODELO, " &
					" NRO_NOTA, " &
					" NRO_SERIE, " &
					" NRO_TRANS, " &
					" PLC_VEICULO, " &
					" QTA_PRODUTO, " &
					" QTA_ITENS, " &
					" QTA_PARCELA, " &
					" QTA_TRANS, " &
					" QTA_PESO_LIQUIDO, " &
					" QTA_PESO_BRUTO, " &
					" UF_NOTA, " &
					" UF_TRANS, " &
					" UF_ENDERECO, " &
					" VLR_BASE, " &
					" VLR_BASE_RETIDA, " &
					" VLR_BRUTO, " &
					" VLR_DESCONTO, " &
					" VLR_FRETE, " &
					" VLR_FRETE_TRANS, " &
					" VLR_LIQUIDO, " &
					" VLR_ICMS, " &
					" VLR_ISENTO, " &
					" VLR_NOTA, " &
					" VLR_OUTROS, " &
					" VLR_PARCELA, " &
					" VLR_REPASSE, " &
					" VLR_SUBSTITUICAO, " &
					" VLR_SUBSTITUIDO, " &
					" FLAG_RELACIONA, " &
					" COD_USUARIO_SISTEMA, " &
					" DTA_ULT_ALTERACAO, " &
					" VLR_DESCONTO_GERAL, " &
					" VLR_IPI, " &
					" VLR_FCP) " &
					" Values ( " &
					"'" & sCodLoja & "', " & vbCrLf &
					"'" & sCodRela & "', " & vbCrLf &
					"'" & sCodFrete & "', " & vbCrLf &
					"'" & sDscAdic.Replace("'", "''") & "', " & vbCrLf &
					"'" & sDscEndTrans.Replace("'", "''") & "', " & vbCrLf &
					"'" & sDscFantTrans.Replace("'", "''") & "', " & vbCrLf &
					"'" & sDscInscTrans.Replace("'", "''") & "', " & vbCrLf &
					"'" & sDscMarcaTrans.Replace("'", "''") & "', " & vbCrLf &
					"'" & sDscMunicTrans.Replace("'", "''") & "', " & vbCrLf &
					"'" & sDtaEmissao & "', " & vbCrLf &
					"'" & sDtaHraNota & "', " & vbCrLf &
					"'" & sDtaVenc & "', " & vbCrLf &
					"'" & sFlagSit & "', " & vbCrLf &
					"'" & sIdePed & "', " & vbCrLf &
					"'" & sKeyElet & "', " & vbCrLf &
					"'" & sKeyVal & "', " & vbCrLf &
					"'" & sNroCfop & "', " & vbCrLf &
					"'" & sNroCnpj & "', " & vbCrLf &
					"'" & sNroCnpjTrans & "', " & vbCrLf &
					"'" & sNroModelo & "', " & vbCrLf &
					"'" & sNroNota & "', " & vbCrLf &
					"'" & sNroSerie & "', " & vbCrLf &
					"'" & sNroTrans.Replace("'", "''") & "', " & vbCrLf &
					"'" & sPlcVeiculo.Replace("'", "''") & "', " & vbCrLf &
					" " & dQtaProd.ToString.Replace(",", ".") & "," & vbCrLf &
					" " & dQtaItens.ToString.Replace(",", ".") & "," & vbCrLf &
					" " & dQtaParc.ToString.Replace(",", ".") & "," & vbCrLf &
					" " & dQtaTrans.ToString.Replace(",", ".") & "," & vbCrLf &
					" " & dQtaPesoLiq.ToString.Replace(",", ".") & "," & vbCrLf &
					" " & dQtaPesoBruto.ToString.Replace(",", ".") & "," & vbCrLf &
					"" & sUfNota & ", " & vbCrLf &
					"" & sUfTrans & ", " & vbCrLf &
					"" & sUfEnd & ", " & vbCrLf &
					" " & dVlrBase.ToString.Replace(",", ".") & "," & vbCrLf &
					" " & dVlrBaseR.ToString.Replace(",", ".") & "," & vbCrLf &
					" " & dVlrBruto.ToString.Replace(",", ".") & "," & vbCrLf &
					" " & dVlrDesc.ToString.Replace(",", ".") & "," & vbCrLf &
					" " & dVlrFrete.ToString.Replace(",", ".") & "," & vbCrLf &
					" " & dVlrFreteTrans.ToString.Replace(",", ".") & "," & vbCrLf &
					" " & dVlrLiq.ToString.Replace(",", ".") & "," & vbCrLf &
					" " & dVlrIcms.ToString.Replace(",", ".") & "," & vbCrLf &
					" " & dVlrIsento.ToString.Replace(",", ".") & "," & vbCrLf &
					" " & dVlrNota.ToString.Replace(",", ".") & "," & vbCrLf &
					" " & dVlrOut.ToString.Replace(",", ".") & "," & vbCrLf &
					" " & dVlrParc.ToString.Replace(",", ".") & "," & vbCrLf &
					" " & dVlrRepas.ToString.Replace(",", ".") & "," & vbCrLf &
					" " & dVlrSubstcao.ToString.Replace(",", ".") & "," & vbCrLf &
					" " & dVlrSubst.ToString.Replace(",", ".") & "," & vbCrLf &
					"'" & sFlagRela & "', " & vbCrLf &
					"'" & sCodUser & "', " & vbCrLf &
					" GETDATE(), " & dVlrDescGeral.ToString.Replace(",", ".") & ", " & vbCrLf &
					" " & dVlpIpi.ToString.Replace(",", ".") & "," & vbCrLf &
					" " & dVlrFcp.ToString.Replace(",", ".") & " ) "

		Catch ex As Exception

			sCmd = String.Empty

		End Try

		Return sCmd

	End Function

	''' <summary>
	''' Has no As clause and returns Object. It registers a fiscal operation for a classification in
	''' two steps: first it creates the CFOP if missing, then it inserts the operation, resolving
	''' IDE_CFOP by a subquery on that CFOP. The CFOP block must stay first, or the subquery finds
	''' no row and IDE_CFOP is NULL. No check is made for an existing operation row.
	''' </summary>
	Public Shared Function InserirOperacao(ByVal sNcm As String, ByVal sCfop As String, ByVal sTrib As String, ByVal sSit As String, ByVal dTrib As Decimal,
										   ByVal sCpf As String, ByVal dIpi As Decimal, ByVal sPis As String, ByVal sCofins As String, ByVal sCodloja As String)

        Dim sComando As Object
        Dim sFlgPis As String = "NULL"

        Try

            ' A single flag serves both PIS and COFINS. If either code is given, both flag columns
            ' get 'E'; if both are empty, both get NULL.
            If sCofins <> String.Empty OrElse sPis <> String.Empty Then sFlgPis = "'E'"

            ' Empty optional codes become bare NULL and others are quoted. For example, sPis "01"
            ' with sCofins "" writes COD_PIS '01', COD_COFINS NULL and 'E' in both flags.
            If sCofins = String.Empty Then sCofins = "NULL" Else sCofins = "'" & sCofins & "'"
            If sPis = String.Empty Then sPis = "NULL" Else sPis = "'" & sPis & "'"
            If sTrib = String.Empty Then sTrib = "NULL" Else sTrib = "'" & sTrib & "'"
            If sSit = String.Empty Then sSit = "NULL" Else sSit = "'" & sSit & "'"

            sComando = " IF NOT EXISTS(SELECT TOP 1 IDE_CFOP FROM TB_CFOP WHERE COD_CFOP = '" & sCfop & "') " & vbCrLf &
                       " BEGIN " & vbCrLf &
                       "        INSERT INTO TB_CFOP( " & vbCrLf &
                       " COD_CFOP, " &
                       " DSC_CFOP, " &
                       " TIP_CFOP, " &
                       " FLAG_CFOP, " &
                       " DTA_ULT_ALTERACAO) " &
                       " VALUES ( " &
                       "'" & sCfop & "', " &
                       "'COMPRA REC', " &
                       "'C', " &
                       " 'E', " &
                       " GETDATE()) " & vbCrLf &
                       " END " & vbCrLf

            ' Fixed values: type 'B', operation 'E', principal 'N', state flag 'D'. The first
            ' Operacao overload filters on type 'B' and operation 'E', so it finds these rows when
            ' called with estado 'D' and the same CGCPF flag and store.
            sComando += " INSERT INTO TB_OPERACAO_FISCAL( " & vbCrLf &
                        " COD_CLASSIFICACAO, " & vbCrLf &
                        " IDE_CFOP, " & vbCrLf &
                        " COD_TRIBUTACAO, " & vbCrLf &
                        " COD_SITUACAO, " & vbCrLf &
                        " FLG_TIPO_OPERACAO, " & vbCrLf &
                        " FLG_OPERACAO, " & vbCrLf &
                        " PER_TRIBUTACAO, " & vbCrLf &
                        " FLG_CGCPF, " & vbCrLf &
                        " FLG_PRINCIPAL, " & vbCrLf &
                        " FLG_ESTADO, " & vbCrLf &
                        " VLR_IPI, " & vbCrLf &
                        " DSC_OPERACAO, " & vbCrLf &
                        " COD_PIS, " & vbCrLf &
                        " FLG_PIS, " & vbCrLf &
                        " COD_COFINS, " & vbCrLf &
                        " FLG_COFINS, " & vbCrLf &
                        " COD_LOJA, " & vbCrLf &
                        " DTA_ULT_ALTERACAO) " & vbCrLf &
                        " VALUES( " & vbCrLf &
                        " '" & sNcm & "', " & vbCrLf &
                        " (SELECT TOP 1 IDE_CFOP FROM TB_CFOP WHERE COD_CFOP = '" & sCfop & "') , " & vbCrLf &
                        " " & sTrib & ", " & vbCrLf &
                        " " & sSit & ", " & vbCrLf &
                        " 'B', " & vbCrLf &
                        " 'E', " & vbCrLf &
                        "" & dTrib.ToString.Replace(",", ".") & ", " & vbCrLf &
                        " '" & sCpf & "', " & vbCrLf &
                        " 'N', " & vbCrLf &
                        " 'D', " & vbCrLf &
                        "" & dIpi.ToString.Replace(",", ".") & "," & vbCrLf &
                        " 'COMPRA RECEPÇÃO', " & vbCrLf &
                        " " & sPis & ", " & vbCrLf &
                        " " & sFlgPis & ", " & vbCrLf &
                        " " & sCofins & ", " & vbCrLf &
                        " " & sFlgPis & ", " & vbCrLf &
                        " '" & sCodloja & "', " & vbCrLf &
                        " GETDATE()) " & vbCrLf

        Catch ex As Exception
            sComando = String.Empty
        End Try

        Return sComando

    End Function

    ''' <summary>
    ''' Lists the components of a kit in a store with ordered quantity and PMU. A component without
    ''' a stock row in that store still appears, with VALOR_PMU 0 through ISNULL.
    ''' </summary>
    Public Shared Function Kit(ByVal sCodKit As String, ByVal sCodLoja As String) As String

        Dim sCmd As String

        Try

            sCmd = " SELECT " & vbCrLf & _
                   " TB_KIT.COD_KIT, " & vbCrLf & _
                   " TB_KIT.COD_PRODUTO, " & vbCrLf & _
                   " ISNULL(TB_KIT.QTA_PEDIDO,0) AS QTA_PEDIDO, " & vbCrLf & _
                   " ISNULL(TB_PRODUTO_ESTOQUE.VALOR_PMU,0) AS VALOR_PMU " & vbCrLf & _
                   " FROM TB_KIT " & vbCrLf & _
                   " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE ON " & vbCrLf & _
                   " TB_PRODUTO_ESTOQUE.COD_PRODUTO = TB_KIT.COD_PRODUTO AND " & vbCrLf & _
                   " TB_PRODUTO_ESTOQUE.COD_LOJA = TB_KIT.COD_LOJA " & vbCrLf & _
                   " WHERE " & vbCrLf & _
                   " TB_KIT.COD_KIT = '" & sCodKit & "' AND " & vbCrLf & _
                   " TB_KIT.COD_LOJA = '" & sCodLoja & "' " & vbCrLf

        Catch ex As Exception

            sCmd = String.Empty

        End Try

        Return sCmd

    End Function

    ''' <summary>
    ''' Fetches the full receiving fiscal operation (type 'B', operation 'E') for a store,
    ''' classification, CGCPF flag and state, with its CFOP data. NULL rates and IPI are returned as
    ''' 0. The LEFT JOIN keeps the operation even when its IDE_CFOP has no CFOP row.
    ''' </summary>
    Public Shared Function Operacao(ByVal sCodloja As String, ByVal sCnpj As String, ByVal sEstado As String, ByVal sNcm As String) As String

        Dim sCmd As String

        Try


            sCmd = " SELECT TOP 1 " & vbCrLf & _
                   " TB_OPERACAO_FISCAL.COD_CLASSIFICACAO, " & vbCrLf & _
                   " TB_OPERACAO_FISCAL.IDE_CFOP, " & vbCrLf & _
                   " TB_OPERACAO_FISCAL.COD_TRIBUTACAO, " & vbCrLf & _
                   " TB_OPERACAO_FISCAL.COD_SITUACAO, " & vbCrLf & _
                   " TB_OPERACAO_FISCAL.COD_ORIGEM, " & vbCrLf & _
                   " TB_OPERACAO_FISCAL.COD_MVA, " & vbCrLf & _
                   " ISNULL(TB_OPERACAO_FISCAL.PER_TRIBUTACAO,0) AS PER_TRIBUTACAO, " & vbCrLf & _
                   " ISNULL(TB_OPERACAO_FISCAL.PER_SITUACAO,0) AS PER_SITUACAO, " & vbCrLf & _
                   " ISNULL(TB_OPERACAO_FISCAL.VLR_IPI,0) AS VLR_IPI, " & vbCrLf & _
                   " TB_OPERACAO_FISCAL.DSC_OPERACAO, " & vbCrLf & _
                   " TB_OPERACAO_FISCAL.COD_PIS, " & vbCrLf & _
                   " TB_OPERACAO_FISCAL.COD_COFINS, " & vbCrLf & _
                   " TB_OPERACAO_FISCAL.COD_LOJA, " & vbCrLf & _
                   " TB_OPERACAO_FISCAL.DTA_ULT_ALTERACAO, " & vbCrLf & _
                   " TB_OPERACAO_FISCAL.FLG_TIPO_OPERACAO, " & vbCrLf & _
                   " TB_OPERACAO_FISCAL.FLG_OPERACAO, " & vbCrLf & _
                   " TB_OPERACAO_FISCAL.COD_MVA, " & vbCrLf & _
                   " TB_OPERACAO_FISCAL.FLG_CGCPF, " & vbCrLf & _
                   " TB_OPERACAO_FISCAL.FLG_PRINCIPAL, " & vbCrLf & _
                   " TB_OPERACAO_FISCAL.FLG_ESTADO, " & vbCrLf & _
                   " TB_OPERACAO_FISCAL.FLG_DEFAULT, " & vbCrLf & _
                   " TB_OPERACAO_FISCAL.FLG_PIS, " & vbCrLf & _
                   " TB_OPERACAO_FISCAL.FLG_COFINS, " & vbCrLf & _
                   " TB_CFOP.COD_CFOP, " & vbCrLf & _
                   " TB_CFOP.DSC_CFOP, " & vbCrLf & _
                   " TB_CFOP.FLAG_CFOP, " & vbCrLf & _
                   " TB_CFOP.TIP_CFOP " & vbCrLf & _
                   " FROM TB_OPERACAO_FISCAL (NOLOCK)" & vbCrLf & _
                   " LEFT OUTER JOIN TB_CFOP (NOLOCK) ON " & vbCrLf & _
                   " TB_CFOP.IDE_CFOP = TB_OPERACAO_FISCAL.IDE_CFOP " & vbCrLf & _
                   " WHERE  " & vbCrLf & _
                   " TB_OPERACAO_FISCAL.COD_LOJA = '" & sCodloja & "' AND  " & vbCrLf & _
                   " TB_OPERACAO_FISCAL.COD_CLASSIFICACAO = '" & sNcm & "' AND " & vbCrLf & _
                   " TB_OPERACAO_FISCAL.FLG_OPERACAO = 'E' AND " & vbCrLf & _
                   " TB_OPERACAO_FISCAL.FLG_TIPO_OPERACAO = 'B' AND " & vbCrLf & _
                   " TB_OPERACAO_FISCAL.FLG_CGCPF = '" & sCnpj & "' AND " & vbCrLf & _
                   " TB_OPERACAO_FISCAL.FLG_ESTADO = '" & sEstado & "' " & vbCrLf

        Catch ex As Exception

            sCmd = String.Empty

        End Try

        Return sCmd

    End Function

    ''' <summary>
    ''' Has no As clause and returns Object. It is a lighter existence probe that returns only the
    ''' classification code, with the operation and type flags supplied by the caller instead of
    ''' fixed to 'E' and 'B'. A returned row means a matching operation exists for that store.
    ''' </summary>
    Public Shared Function Operacao(ByVal sCodloja As String, ByVal sCnpj As String, ByVal sOper As String, ByVal sTipoOper As String, ByVal sNcm As String, ByVal sEstado As String)

        Dim sCmd As Object

        sCmd = " SELECT " & vbCrLf & _
               " TOP 1 COD_CLASSIFICACAO " & vbCrLf & _
               " FROM TB_OPERACAO_FISCAL (NOLOCK) " & vbCrLf & _
               " WHERE " & vbCrLf & _
               " COD_CLASSIFICACAO = '" & sNcm & "' AND " & vbCrLf & _
               " FLG_TIPO_OPERACAO = '" & sTipoOper & "' AND " & vbCrLf & _
               " FLG_OPERACAO = '" & sOper & "' AND " & vbCrLf & _
               " FLG_CGCPF = '" & sCnpj & "' AND " & vbCrLf & _
               " FLG_ESTADO = '" & sEstado & "' AND " & vbCrLf & _
               " COD_LOJA = '" & sCodloja & "' " & vbCrLf

        Return sCmd

    End Function

    ''' <summary>
    ''' Lists the supplier price entries of one store with the manufacturer's trade name, ordered by
    ''' that name. The LEFT JOIN keeps entries whose manufacturer is missing, and these carry a NULL
    ''' name.
    ''' </summary>
    Public Shared Function Preco_Fornecedor(ByVal sCodLoja As String) As String

        Dim sCmd As String

        Try


            sCmd = " SELECT " & _
                   " TB_PRECO_FORNECEDOR.COD_FABRICANTE, " & vbCrLf & _
                   " TB_PRECO_FORNECEDOR.COD_LOJA , " & vbCrLf & _
                   " TB_PRECO_FORNECEDOR.COD_USUARIO, " & vbCrLf & _
                   " TB_PRECO_FORNECEDOR.DTA_ULT_ALTERACAO, " & vbCrLf & _
                   " TB_FABRICANTE.DSC_FANTASIA " & vbCrLf & _
                   " FROM TB_PRECO_FORNECEDOR " & vbCrLf & _
                   " LEFT OUTER JOIN TB_FABRICANTE ON " & vbCrLf & _
                   " TB_FABRICANTE.COD_FABRICANTE = TB_PRECO_FORNECEDOR.COD_FABRICANTE " & vbCrLf & _
                   " WHERE " & vbCrLf & _
                   " TB_PRECO_FORNECEDOR.COD_LOJA ='" & sCodLoja & "' " & vbCrLf & _
                   " ORDER BY DSC_FANTASIA " & vbCrLf

        Catch ex As Exception

            sCmd = String.Empty

        End Try

        Return sCmd

    End Function

    ''' <summary>
    ''' Counts active ('A') supplier links for a product in a store. COUNT(*) returns exactly one
    ''' row, holding 0 when nothing matches, so the caller reads the number instead of testing for
    ''' rows.
    ''' </summary>
    Public Shared Function Produto_Fornecedor(ByVal sCodLoja As String, ByVal sCodProd As String) As String

        Dim sCmd As String

        Try

            sCmd = " SELECT " & _
                    " COUNT(*) AS FORNECEDOR" & _
                    " FROM TB_PRODUTO_FORNECEDOR " & _
                    " WHERE " & _
                    " COD_LOJA = '" & sCodLoja & "' AND " & _
                    " COD_PRODUTO = '" & sCodProd & "' AND " & _
                    " STATUS_PROFAB = 'A' "

        Catch ex As Exception

            sCmd = String.Empty

        End Try

        Return sCmd

    End Function

    ''' <summary>
    ''' Has no As clause and returns Object. It expands a kit into its component products with
    ''' price, stock, fiscal data and classification for one store. All joins are LEFT, so every
    ''' TB_KIT row survives. Missing values fall back to 0, '' or 'N' where ISNULL is applied.
    ''' </summary>
    Public Shared Function ProdutoKit(ByVal sCodProd As String, ByVal sCodLoja As String, ByVal sFlgCnpj As String, ByVal sFlgEstado As String, ByVal sFlgOperacao As String)

        Dim sCmd As Object

        ' The fiscal operation is joined through PE.COD_LOJA, so a component without a stock row
        ' in the store gets no operation either: COD_TRIBUTACAO and COD_SITUACAO are NULL,
        ' PER_TRIBUTACAO is 0 and COD_CFOP is ''.
        sCmd = " SELECT " & vbCrLf & _
               " PB.COD_PRODUTO, " & vbCrLf & _
               " PB.DSC_PRODUTO, " & vbCrLf & _
               " ISNULL(CF.COD_CFOP,'') AS COD_CFOP, " & vbCrLf & _
               " ISNULL(K.QTA_PEDIDO,0) AS QTA_PEDIDO, " & vbCrLf & _
               " ISNULL(PE.VALOR_VENDA,0) AS VALOR_VENDA, " & vbCrLf & _
               " OP.COD_TRIBUTACAO, " & vbCrLf & _
               " ISNULL(OP.PER_TRIBUTACAO,0) AS PER_TRIBUTACAO, " & vbCrLf & _
               " OP.COD_SITUACAO, " & vbCrLf & _
               " PB.COD_UNIDADE, " & vbCrLf & _
               " ISNULL(PE.QTA_ESTOQUE,0) AS QTA_ESTOQUE, " & vbCrLf & _
               " ISNULL(PE.QTA_EMBALAGEM,0) AS QTA_EMBALAGEM, " & vbCrLf & _
               " ISNULL(PE.FLAG_CONTROLE,'N') AS FLAG_CONTROLE, " & vbCrLf & _
               " ISNULL(PE.VALOR_PMU,0) AS VALOR_PMU, " & vbCrLf & _
               " ISNULL(C.DSC_CLASSIFICACAO,'') AS DSC_CLASSIFICACAO " & vbCrLf & _
               " FROM TB_KIT K " & vbCrLf & _
               " LEFT OUTER JOIN TB_PRODUTO_BASICO PB ON " & vbCrLf & _
               " PB.COD_PRODUTO = K.COD_PRODUTO " & vbCrLf & _
               " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE PE ON " & vbCrLf & _
               " PE.COD_PRODUTO = PB.COD_PRODUTO AND " & vbCrLf & _
               " PE.COD_LOJA = K.COD_LOJA " & vbCrLf & _
               " LEFT OUTER JOIN TB_OPERACAO_FISCAL OP ON " & vbCrLf & _
               " OP.COD_CLASSIFICACAO = PB.COD_CLASSIFICACAO AND " & vbCrLf & _
               " OP.COD_LOJA = PE.COD_LOJA AND " & vbCrLf & _
               " OP.FLG_TIPO_OPERACAO = 'B' AND " & vbCrLf & _
               " OP.FLG_OPERACAO = '" & sFlgOperacao & "' AND " & vbCrLf & _
               " OP.FLG_CGCPF = '" & sFlgCnpj & "' AND " & vbCrLf & _
               " OP.FLG_ESTADO = '" & sFlgEstado & "' " & vbCrLf & _
               " LEFT OUTER JOIN TB_CFOP CF ON " & vbCrLf & _
               " CF.IDE_CFOP = OP.IDE_CFOP " & vbCrLf & _
               " LEFT OUTER JOIN TB_CLASSIFICACAO C ON " & vbCrLf & _
               " C.COD_CLASSIFICACAO = PB.COD_CLASSIFICACAO " & vbCrLf & _
               " WHERE " & vbCrLf & _
               " K.COD_KIT = '" & sCodProd & "' AND " & vbCrLf & _
               " K.COD_LOJA = '" & sCodLoja & "' " & vbCrLf

        Return sCmd

    End Function

    Public Shared Function Nota() As String

        Dim sCmd As String

        Try


            ' Invoices whose order has status 'E' are excluded. Invoices with no order, or an
            ' order with a NULL status, are kept because ISNULL turns the status into ''.
            sCmd = " SELECT " & vbCrLf & _
                   " N.NRO_NOTA, " & vbCrLf & _
                   " N.COD_LOJA, " & vbCrLf & _
                   " N.COD_RELACIONA, " & vbCrLf & _
                   " N.DTA_EMISSAO, " & vbCrLf & _
                   " N.DTA_HRA_NOTA " & vbCrLf & _
                   " FROM TB_NOTA N " & vbCrLf & _
                   " LEFT OUTER JOIN TB_PEDIDO P ON " & vbCrLf & _
                   " P.IDE_PEDIDO = N.IDE_PEDIDO " & vbCrLf & _
                   " WHERE " & vbCrLf & _
                   " N.NRO_NOTA = @NRONOTA AND " & vbCrLf & _
                   " N.NRO_CNPJ = @NROCNPJ AND " & vbCrLf & _
                   " N.COD_RELACIONA = @CODRELACIONA AND " & vbCrLf & _
                   " N.FLAG_RELACIONA = @FLAGRELACIONA AND " & vbCrLf & _
                   " N.COD_LOJA = @CODLOJA AND " & vbCrLf & _
                   " ISNULL(P.STATUS_PEDIDO,'') <> 'E' " & vbCrLf

        Catch ex As Exception

            sCmd = String.Empty

        End Try

        Return sCmd

    End Function

	''' <summary>
	''' The parameters have no types, so they are Object and are concatenated as text. Both date
	''' bounds are inclusive and compared as quoted literals, so their format must be one the server
	''' reads as dates. Ordering by product and then sequence gives each product's movements in
	''' sequence, the order in which stock before and after can be recalculated and written back
	''' with Concilia.
	''' </summary>
	Public Shared Function SelMovimentacao(ByVal sCodLoja, ByVal sNota, ByVal sDtaInicial, ByVal sDtaFinal) As String

		Try

			Return " SELECT                  " & vbCrLf &
				   "  COD_LOJA,              " & vbCrLf &
				   "  COD_PRODUTO,           " & vbCrLf &
				   "  NRO_MOVIMENTACAO,      " & vbCrLf &
				   "  DTA_MOVIMENTACAO,      " & vbCrLf &
				   "  IDE_SEQFIS,            " & vbCrLf &
				   "  QTD_ESTOQUE_ANTERIOR," & vbCrLf &
				   "  QTD_PEDIDO,            " & vbCrLf &
				   "  QTD_ESTOQUE            " & vbCrLf &
				   " FROM TB_ITENS_MOVIMENTACAO " & vbCrLf &
				   "  WHERE                  " & vbCrLf &
				   "  COD_LOJA ='" & sCodLoja & "' AND " & vbCrLf &
				   "  NRO_MOVIMENTACAO ='" & sNota & "' AND" & vbCrLf &
				   "  DTA_MOVIMENTACAO >='" & sDtaInicial & "' AND" & vbCrLf &
				   "  DTA_MOVIMENTACAO <='" & sDtaFinal & "'" & vbCrLf &
				   "ORDER BY COD_PRODUTO,IDE_SEQFIS ASC" & vbCrLf

		Catch ex As Exception
			' Failure is rethrown with a prefixed message instead of being turned into an empty
			' string.
			Throw New Exception("Erro SelMovimentacao" & vbCrLf & ex.Message)
		End Try

	End Function

	''' <summary>
	''' Sets the classification on TB_PRODUTO_BASICO for one product code in every store, since that
	''' table has no store column here. AtuNcm writes the same column on TB_PRODUTOS.
	''' </summary>
	Public Shared Function UpdateClassificacao(ByVal sCodClassificacao As String, ByVal sCodProd As String) As String

        Dim sCmd As String

        Try

            sCmd = " UPDATE TB_PRODUTO_BASICO SET " & _
                   " COD_CLASSIFICACAO ='" & sCodClassificacao & "' " & _
                   " WHERE " & _
                   " COD_PRODUTO = '" & sCodProd & "' "

        Catch ex As Exception

            sCmd = String.Empty

        End Try

        Return sCmd

    End Function

    ''' <summary>
    ''' Records a purchase entry on one product/store row. The quantity is added (NULL stock counts
    ''' as 0, so 10 plus 4 gives 14), while PMU is replaced by the value the caller computed. The
    ''' last-purchase date is stored as the text passed in.
    ''' </summary>
    Public Shared Function UpdateEstoque(ByVal dEntrada As Decimal, ByVal dVlrPMU As Decimal, ByVal sDtaUltCmp As String, ByVal sCodloja As String, ByVal sCodPrd As String) As String

        Dim sCmd As String

        Try


            sCmd = " UPDATE  TB_PRODUTO_ESTOQUE SET " & _
                   " QTA_ESTOQUE = ISNULL(QTA_ESTOQUE,0) + " & dEntrada.ToString.Replace(",", ".") & "," & _
                   " DTA_ULTIMA_COMPRA ='" & sDtaUltCmp & "', " & _
                   " DTA_ULT_ALTERACAO = GETDATE(), " & _
                   " VALOR_PMU = " & dVlrPMU.ToString.Replace(",", ".") & _
                   " WHERE " & _
                   " COD_LOJA = '" & sCodloja & "'AND " & _
                   " COD_PRODUTO = '" & sCodPrd & "'" & vbCrLf


        Catch ex As Exception

            sCmd = String.Empty

        End Try

        Return sCmd

    End Function

    ''' <summary>
    ''' Creates a store once. An existing code is left untouched, including its description.
    ''' </summary>
    Public Shared Function InsertLoja(ByVal sCodLoja As String, ByVal sDscLoja As String) As String

        Dim sCmd As String

        sCmd = " IF NOT EXISTS(SELECT COD_LOJA FROM TB_LOJAS WHERE COD_LOJA = '" & sCodLoja & "') " & vbCrLf & _
               " BEGIN " & vbCrLf

        sCmd += " INSERT INTO TB_LOJAS(COD_LOJA, DSC_LOJA) VALUES ('" & sCodLoja & "','" & sDscLoja.Replace("'", "''") & "') " & vbCrLf

        sCmd += " END " & vbCrLf
        Return sCmd

    End Function

    ''' <summary>
    ''' The guard checks only the CNPJ. A CNPJ already registered under any code or store is not
    ''' inserted again, and the existing row's store is kept.
    ''' </summary>
    Public Shared Function InsertFornecedor(ByVal sCodFor As String, ByVal sDscFor As String, ByVal sNroCnpj As String, ByVal sCodLoja As String) As String

        Dim sCmd As String

        sCmd = " IF NOT EXISTS(SELECT NRO_CNPJ FROM TB_FORNECEDORES WHERE NRO_CNPJ = '" & sNroCnpj & "') " & vbCrLf & _
               " BEGIN " & vbCrLf


		sCmd += " INSERT INTO TB_FORNECEDORES(COD_FORNECEDOR, DSC_FORNECEDOR, NRO_CNPJ, COD_LOJA) VALUES " & vbCrLf & _
				"('" & sCodFor & "','" & sDscFor.Replace("'", "''") & "','" & sNroCnpj & "','" & sCodLoja & "') " & vbCrLf

		sCmd += " END " & vbCrLf

        Return sCmd

    End Function

    ''' <summary>
    ''' Writes a simplified purchase line into TB_ITENS_MOVIMENTACAO, the same table
    ''' InsertNotaProduto fills, using NRO_CNPJ and DTA_COMPRA instead of the invoice columns. A
    ''' second call for the same product, store, CNPJ and purchase date inserts nothing.
    ''' </summary>
    Public Shared Function InsertMovimentacao(ByVal sCodLoja As String, ByVal sCodProd As String, ByVal sDscProd As String, ByVal dQtd As Decimal,
                                              ByVal dDesc As Decimal, ByVal dValor As Decimal, ByVal sDtaCompra As String, ByVal sCodForn As String, ByVal sCnpj As String, ByVal dLiquido As Decimal) As String


        Dim sCmd As String


		sCmd = " IF NOT EXISTS(SELECT COD_PRODUTO FROM TB_ITENS_MOVIMENTACAO " &
			   " WHERE " &
			   " COD_PRODUTO = '" & sCodProd & "' AND " &
			   " COD_LOJA = '" & sCodLoja & "' AND " &
			   " NRO_CNPJ = '" & sCnpj & "' AND " &
			   " DTA_COMPRA = '" & sDtaCompra & "') " & vbCrLf &
			   " BEGIN " & vbCrLf

		sCmd += " INSERT INTO TB_ITENS_MOVIMENTACAO( " & vbCrLf &
				" COD_PRODUTO, " & vbCrLf &
				" DSC_PRODUTO, " & vbCrLf &
				" DTA_COMPRA, " & vbCrLf &
				" QTD_COMPRA, " & vbCrLf &
				" VLR_ITEM, " & vbCrLf &
				" VLR_LIQUIDO, " & vbCrLf &
				" VLR_DESCONTO, " & vbCrLf &
				" NRO_CNPJ, " & vbCrLf &
				" COD_LOJA) " & vbCrLf &
				" VALUES ( " & vbCrLf &
				"'" & sCodProd & "', " & vbCrLf &
				"'" & sDscProd.Replace("'", "''") & "', " & vbCrLf &
				"'" & sDtaCompra & "', " & vbCrLf &
				"" & dQtd.ToString.Replace(",", ".") & ", " & vbCrLf &
				"" & dValor.ToString.Replace(",", ".") & ", " & vbCrLf &
				"" & dLiquido.ToString.Replace(",", ".") & ", " & vbCrLf &
				"" & dDesc.ToString.Replace(",", ".") & ", " & vbCrLf &
				"'" & sCnpj & "', " & vbCrLf &
				"'" & sCodLoja & "') " & vbCrLf

		sCmd += " END " & vbCrLf

        Return sCmd

    End Function


    ''' <summary>
    ''' Creates a TB_PRODUTOS row once per code with apostrophes doubled in the description. It is
    ''' the row that AtuNcm later updates, and AtuNcm does nothing until this has run.
    ''' </summary>
    Public Shared Function InsertProduto(ByVal sCodProd As String, ByVal sDscProd As String) As String

        Dim sCmd As String

        sCmd = " IF NOT EXISTS(SELECT COD_PRODUTO FROM TB_PRODUTOS WHERE COD_PRODUTO = '" & sCodProd & "') " & vbCrLf & _
               " BEGIN " & vbCrLf


		sCmd += " INSERT INTO TB_PRODUTOS(COD_PRODUTO, DSC_PRODUTO) VALUES " & vbCrLf & _
				"('" & sCodProd & "','" & sDscProd.Replace("'", "''") & "') " & vbCrLf

		sCmd += " END " & vbCrLf

        Return sCmd

    End Function

End Class
