' Moves payment and financial rows from the source tables PAGAMENTOS, TB_FORMAS_PAGTO and
' TB_FINANCEIRO into TB_PAGAMENTOS and TB_TITULO_FINANCEIRO. Before moving payments, it adds any
' missing store, bank and document-type codes so the later rows find them in the lookup tables.
' Each step writes new SQL into the shared oComando, reads candidate rows through
' _sqlAdapter.GenericReadSql into a DataTable, and sends one batch through GenericExecSqlNonQuery.
' Because every step overwrites oComando.CommandText, the steps must run one after another. Errors
' are shown in a message box, and the two functions report success as a Boolean.
Imports Conexao.ADOSeven
Imports Conexao
Imports Auxiliares

Partial Public Class frmEnviar
	Inherits System.Windows.Forms.Form

#Region "PAGAMENTO"

		''' <summary>
		''' Runs four steps in order: stores, then banks, then document types, then payments. The
		''' first three steps fill the lookup tables before the payment inserts run.
		''' </summary>
		Private Sub Pagamento()
			Dim oExc As Exception = Nothing
			Dim ODTB As New DataTable
			Dim ODTBajust As New DataTable
			Try
				' The correlated subquery returns NULL when no TB_EMPRESAS row has the trimmed
				' store code, so only unknown stores are selected, each once.
				oComando.CommandText = " SELECT " & _
							" DISTINCT RTRIM(LTRIM(COD_LOJA)) AS COD_LOJA " & _
							" FROM PAGAMENTOS " & _
							" WHERE  " & _
							" (SELECT " & _
							" COD_LOJA " & _
							" FROM TB_EMPRESAS " & _
							" WHERE " & _
							" COD_LOJA = RTRIM(LTRIM(PAGAMENTOS.COD_LOJA))) IS NULL"

				' The batch runs only when the read succeeds and returns rows, so an empty
				' CommandText is never executed.
				If _sqlAdapter.GenericReadSql(ODTB, oComando, "Itens", oExc) AndAlso ODTB.Rows.Count > 0 Then

					' Cleared because the loop below appends one INSERT per store and the whole
					' set goes to the server in one call.
					oComando.CommandText = String.Empty
					For ct As Integer = 0 To ODTB.Rows.Count - 1
						With oComando
							.CommandText += "INSERT INTO TB_EMPRESAS " & _
								" ( " & _
								" COD_LOJA " & _
								" ) " & _
								" VALUES " & _
								" ( '" & TextoSql(ODTB.Rows(ct).Item("COD_LOJA")) & "' )"
						End With
					Next
					_sqlAdapter.GenericExecSqlNonQuery(oComando, True, False, True, True)
				End If

				' Selects bank codes not yet in TB_BANCO, skipping blank and NULL codes. The
				' description is built as 'BANCO ' plus the trimmed code, so ' 12 ' gives code
				' '12' and description 'BANCO 12'. DISTINCT covers the payment-method column too,
				' so one bank code can appear in several rows.
				oComando.CommandText = " SELECT DISTINCT " & _
						" RTRIM(LTRIM(NR_BANCO)) AS NR_BANCO, " & _
						" COD_MEIO_PAGTO AS FLG_TIPO_BANCO, " & _
						" 'BANCO ' + RTRIM(LTRIM(NR_BANCO)) AS DSC_BANCO " & _
						" FROM PAGAMENTOS " & _
						" LEFT OUTER JOIN TB_MEIOS_PAGTO ON " & _
						" TB_MEIOS_PAGTO.COD_WEB = RTRIM(LTRIM(ID_PAGAMENTO))" & _
						" WHERE " & _
						" (SELECT COD_BANCO " & _
						" FROM TB_BANCO " & _
						" WHERE " & _
						" COD_BANCO = RTRIM(LTRIM(PAGAMENTOS.NR_BANCO))) IS NULL " & _
						" AND RTRIM(LTRIM(NR_BANCO)) <> '' AND NR_BANCO IS NOT NULL"

				' A fresh table, so the bank columns and rows don't mix with the store result read
				' earlier.
				ODTB = New DataTable
				If _sqlAdapter.GenericReadSql(ODTB, oComando, "BANCO", oExc) AndAlso ODTB.Rows.Count > 0 Then
					oComando.CommandText = String.Empty
					For ct As Integer = 0 To ODTB.Rows.Count - 1
						With oComando
							' The IF NOT EXISTS guard is needed because the same bank code can
							' repeat across rows with different payment methods. Without it, the
							' second INSERT of a code would add a duplicate. vbNewLine keeps each
							' guarded statement separate.
							.CommandText += " IF NOT EXISTS(SELECT COD_BANCO FROM TB_BANCO WHERE COD_BANCO = '" & TextoSql(ODTB.Rows(ct).Item("NR_BANCO")) & "')" & vbNewLine & _
								" INSERT INTO TB_BANCO(" & _
								" COD_BANCO, " & _
								" DSC_BANCO " & _
								" ) " & _
								" VALUES " & _
								" ( '" & TextoSql(ODTB.Rows(ct).Item("NR_BANCO")) & "'," & _
								"'" & TextoSql(ODTB.Rows(ct).Item("DSC_BANCO")) & "')" & vbNewLine
						End With
					Next
					_sqlAdapter.GenericExecSqlNonQuery(oComando, True, False, True, True)
				End If

				' A NULL NR_TPDOC fails the <> '' test, since a comparison with NULL is not true,
				' so only non-blank, unknown codes are returned.
				oComando.CommandText = " SELECT " & _
						" DISTINCT RTRIM(LTRIM(NR_TPDOC)) AS NR_TPDOC " & _
						" FROM PAGAMENTOS " & _
						" WHERE " & _
						" (SELECT COD_TIPO_DOCUMENTO " & _
						" FROM TB_TIPO_DOCUMENTO" & _
						" WHERE " & _
						" COD_TIPO_DOCUMENTO = " & _
						" RTRIM(LTRIM(NR_TPDOC))) IS NULL AND " & _
						" RTRIM(LTRIM(NR_TPDOC)) <> '' "

				ODTB = New DataTable
				If _sqlAdapter.GenericReadSql(ODTB, oComando, "TPDOC", oExc) AndAlso ODTB.Rows.Count > 0 Then
					oComando.CommandText = String.Empty
					For ct As Integer = 0 To ODTB.Rows.Count - 1
						With oComando
							' No existence guard is needed here because DISTINCT runs over this
							' single code column. The description is computed in SQL, so '05'
							' becomes 'DOCUMENTO 05'.
							.CommandText += " INSERT INTO TB_TIPO_DOCUMENTO(" & _
								" COD_TIPO_DOCUMENTO, " & _
								" DSC_TIPO_DOCUMENTO, " & _
								" DTA_ULT_ALTERACAO " & _
								" ) " & _
								" VALUES " & _
								" ( '" & TextoSql(ODTB.Rows(ct).Item("NR_TPDOC")) & "'," & _
								" 'DOCUMENTO ' + " & _
								"'" & TextoSql(ODTB.Rows(ct).Item("NR_TPDOC")) & "'," & _
								" GETDATE())" & vbNewLine
						End With
					Next
					_sqlAdapter.GenericExecSqlNonQuery(oComando, True, False, True, True)
				End If

				' Set-based copy of payments whose key (trimmed sale number, sale date/time,
				' trimmed store, sequence and payment method resolved through
				' TB_MEIOS_PAGTO.COD_WEB) is absent from TB_PAGAMENTOS and occurs exactly once in
				' PAGAMENTOS. When the join finds no method, the method comparisons are never
				' true, so the count is 0 and the row is inserted neither here nor in the >1 step
				' below.
				oComando.CommandText = " INSERT INTO TB_PAGAMENTOS( " & _
						" VLR_PAGAMENTO, " & _
						" COD_LOJA, " & _
						" DTA_HRA_MOVIMENTACAO, " & _
						" NRO_PAGAMENTO, " & _
						" IDE_SEQFIS, " & _
						" STS_PAGAMENTO, " & _
						" COD_MEIO_PAGAMENTO, " & _
						" QTD_PARCELAS) " & _
						" ( " & _
						"(SELECT " & _
						" VL_PAGAMENTO, " & _
						" RTRIM(LTRIM(COD_LOJA)), " & _
						" DTA_HRA_VENDA, " & _
						" RTRIM(LTRIM(NRO_VENDA)), " & _
						" ID_SEQFIS, " & _
						" RTRIM(LTRIM(ST_PAGAMENTO)), " & _
						" RTRIM(LTRIM(COD_MEIO_PAGTO)), " & _
						" NR_PARCELAS " & _
						" FROM PAGAMENTOS P " & _
						" LEFT OUTER JOIN TB_MEIOS_PAGTO ON " & _
						" TB_MEIOS_PAGTO.COD_WEB = RTRIM(LTRIM(P.ID_PAGAMENTO)) " & _
						"  WHERE " & _
						" (SELECT NRO_PAGAMENTO" & _
						" FROM TB_PAGAMENTOS " & _
						" WHERE " & _
						" NRO_PAGAMENTO = RTRIM(LTRIM(P.NRO_VENDA)) AND " & _
						" DTA_HRA_MOVIMENTACAO = P.DTA_HRA_VENDA AND  " & _
						" COD_LOJA = RTRIM(LTRIM(P.COD_LOJA)) AND " & _
						" IDE_SEQFIS = RTRIM(LTRIM(P.ID_SEQFIS)) AND " & _
						" COD_MEIO_PAGAMENTO = TB_MEIOS_PAGTO.COD_MEIO_PAGTO) IS NULL AND " & _
						" (SELECT COUNT(*) FROM PAGAMENTOS " & _
						" WHERE " & _
						" NRO_VENDA = P.NRO_VENDA AND " & _
						" DTA_HRA_VENDA = P.DTA_HRA_VENDA AND  " & _
						" COD_LOJA = P.COD_LOJA AND " & _
						" ID_SEQFIS = P.ID_SEQFIS AND " & _
						" COD_MEIO_PAGTO = TB_MEIOS_PAGTO.COD_MEIO_PAGTO)  = 1 )) "

				' The result is not checked; the duplicate-key step runs either way.
				_sqlAdapter.GenericExecSqlNonQuery(oComando, True, False, False, True)

				ODTBajust = New DataTable
				' Same candidate filter as the insert above, but for keys that occur more than
				' once in PAGAMENTOS. These are handled row by row so the duplicates land on a
				' single TB_PAGAMENTOS row.
				oComando.CommandText = " SELECT " & _
						" VL_PAGAMENTO," & _
						" RTRIM(LTRIM(COD_LOJA)) AS COD_LOJA," & _
						" DTA_HRA_VENDA," & _
						" RTRIM(LTRIM(NRO_VENDA)) AS NRO_VENDA," & _
						" ID_SEQFIS," & _
						" RTRIM(LTRIM(ST_PAGAMENTO)) AS ST_PAGAMENTO," & _
						" RTRIM(LTRIM(COD_MEIO_PAGTO)) AS COD_MEIO_PAGAMENTO," & _
						" RTRIM(LTRIM(NR_CONTROLE)) AS NR_CONTROLE ," & _
						" NR_PARCELAS " & _
						" FROM PAGAMENTOS P" & _
						" LEFT OUTER JOIN TB_MEIOS_PAGTO ON " & _
						" TB_MEIOS_PAGTO.COD_WEB = RTRIM(LTRIM(P.ID_PAGAMENTO)) " & _
						"  WHERE " & _
						" (SELECT NRO_PAGAMENTO" & _
						" FROM TB_PAGAMENTOS " & _
						" WHERE " & _
						" NRO_PAGAMENTO = RTRIM(LTRIM(P.NRO_VENDA)) AND " & _
						" DTA_HRA_MOVIMENTACAO = P.DTA_HRA_VENDA AND  " & _
						" COD_LOJA = RTRIM(LTRIM(P.COD_LOJA)) AND " & _
						" IDE_SEQFIS = RTRIM(LTRIM(P.ID_SEQFIS)) AND " & _
						" COD_MEIO_PAGAMENTO = TB_MEIOS_PAGTO.COD_MEIO_PAGTO) IS NULL AND " & _
						" (SELECT COUNT(*) FROM PAGAMENTOS " & _
						" WHERE " & _
						" NRO_VENDA = P.NRO_VENDA AND " & _
						" DTA_HRA_VENDA = P.DTA_HRA_VENDA AND  " & _
						" COD_LOJA = P.COD_LOJA AND " & _
						" ID_SEQFIS = P.ID_SEQFIS AND " & _
						" COD_MEIO_PAGTO = TB_MEIOS_PAGTO.COD_MEIO_PAGTO)  > 1  "

				' Reads with the extra True argument, unlike the earlier reads; rows are processed
				' only when the read succeeds and returns data.
				If _sqlAdapter.GenericReadSql(ODTBajust, oComando, "Pagamento", oExc, True) AndAlso ODTBajust.Rows.Count > 0 Then
					oComando.CommandText = String.Empty
					For ct As Integer = 0 To ODTBajust.Rows.Count - 1
						With ODTBajust.Rows(ct)
							' Each row gets an IF NOT EXISTS block keyed on the five key columns.
							' Within one batch, the first row of a key inserts and each later row
							' of that key takes the ELSE update. The final values are therefore
							' those of the last duplicate in result order.
							oComando.CommandText += " IF NOT EXISTS(" & _
									"SELECT NRO_PAGAMENTO" & _
									" FROM TB_PAGAMENTOS " & _
									" WHERE " & _
									" NRO_PAGAMENTO = '" & TextoSql(.Item("NRO_VENDA")) & "' AND " & _
									" DTA_HRA_MOVIMENTACAO = '" & _
									oData.DToST(CDate(.Item("DTA_HRA_VENDA")), False) & "' AND " & _
										" IDE_SEQFIS = '" & TextoSql(.Item("ID_SEQFIS")) & "' AND " & _
										" COD_LOJA = '" & TextoSql(.Item("COD_LOJA")) & "' AND " & _
						" COD_MEIO_PAGAMENTO = '" & TextoSql(.Item("COD_MEIO_PAGAMENTO")) & "' ) " & vbNewLine & " BEGIN " & vbNewLine

							'Pagamento Principal
							oComando.CommandText += " INSERT INTO TB_PAGAMENTOS( " & _
									" VLR_PAGAMENTO," & _
									" COD_LOJA," & _
									" DTA_HRA_MOVIMENTACAO," & _
									" NRO_PAGAMENTO," & _
									" IDE_SEQFIS," & _
									" STS_PAGAMENTO," & _
									" COD_MEIO_PAGAMENTO," & _
									" QTD_PARCELAS) " & _
									" VALUES " & _
									" ( " & .Item("VL_PAGAMENTO").ToString.Replace(",", ".") & _
									", '" & TextoSql(.Item("COD_LOJA")) & "', " & _
									"'" & oData.DToST(CDate(.Item("DTA_HRA_VENDA")), False) & "', " & _
									"'" & TextoSql(.Item("NRO_VENDA")) & "', " & _
									"'" & TextoSql(.Item("ID_SEQFIS")) & "', " & _
									"'" & TextoSql(.Item("ST_PAGAMENTO")) & "', " & _
									"'" & TextoSql(.Item("COD_MEIO_PAGAMENTO")) & "', " & _
									"" & .Item("NR_PARCELAS") & ") " & vbNewLine
						End With

						' Closes the insert block and opens the branch taken when the key already
						' exists.
						oComando.CommandText += " END " & vbNewLine & " ELSE " & vbNewLine & " BEGIN " & vbNewLine
						'Update Pagamento Principal
						With ODTBajust.Rows(ct)
							' Updates only value, status and installment count; the key columns
							' stay as they are.
							oComando.CommandText += " UPDATE TB_PAGAMENTOS " & _
									"SET " & _
									" VLR_PAGAMENTO = " & .Item("VL_PAGAMENTO").ToString.Replace(",", ".") & _
									", " & _
									" STS_PAGAMENTO =  " & _
									"'" & TextoSql(.Item("ST_PAGAMENTO")) & "', " & _
									" QTD_PARCELAS = " & _
									.Item("NR_PARCELAS") & _
									" WHERE " & _
									" NRO_PAGAMENTO = '" & TextoSql(.Item("NRO_VENDA")) & "' AND " & _
									" DTA_HRA_MOVIMENTACAO = '" & _
									oData.DToST(CDate(.Item("DTA_HRA_VENDA")), False) & "' AND " & _
										" IDE_SEQFIS = '" & TextoSql(.Item("ID_SEQFIS")) & "' AND " & _
										" COD_LOJA = '" & TextoSql(.Item("COD_LOJA")) & "' AND " & _
						" COD_MEIO_PAGAMENTO = '" & TextoSql(.Item("COD_MEIO_PAGAMENTO")) & "' " & vbNewLine
						End With
						' Ends this row's block; all blocks go to the server together in one call.
						oComando.CommandText += " END " & vbNewLine
					Next
					_sqlAdapter.GenericExecSqlNonQuery(oComando, True, False, False, True)
				End If

			Catch ex As Exception
				' Any exception stops the steps that remain. Pagamento returns nothing, so its
				' caller cannot tell that it failed.
				MessageBox.Show(Me, ex.Message, "Erro Pagamento", MessageBoxButtons.OK, MessageBoxIcon.Error)
			End Try
		End Sub

#End Region

#Region "Financeiro"

		''' <summary>
		''' Copies titles from TB_FINANCEIRO that are not yet in TB_TITULO_FINANCEIRO, matched by
		''' title number, store, due date and CPF/CNPJ. Returns the execution result, or False when
		''' an exception is raised.
		''' </summary>
		Private Function TB_FINANCEIRO() As Boolean
			Try
				' Preset so the function reports failure unless the execution below returns True.
				TB_FINANCEIRO = False

				' DTA_TITULO_FINANCEIRO takes the server time of the copy. COD_RELACIONADO takes
				' the client code, or the manufacturer code when the client is NULL.
				oComando.CommandText = " INSERT INTO TB_TITULO_FINANCEIRO" & _
								"( " & _
								" DTA_TITULO_FINANCEIRO, " & _
								" COD_BANCO, " & _
								" NRO_CGCPF, " & _
								" COD_LOJA, " & _
								" COD_BAIXA, " & _
								" FLG_DATA_FIXA, " & _
								" DTA_PAGAMENTO_ANTERIOR, " & _
								" DTA_PAGAMENTO, " & _
								" DTA_VENCIMENTO, " & _
								" DTA_EMISSAO, " & _
								" DSC_OBSERVACAO, " & _
								" NRO_DOCUMENTO_PAGO, " & _
								" NRO_TITULO_BANCARIO, " & _
								" NRO_TITULO_FINANCEIRO, " & _
								" NRO_PARCELA, " & _
								" NRO_PARCELA_ATUAL, " & _
								" NRO_PERIODO, " & _
								" STS_TITULO_FINANCEIRO, " & _
								" FLG_CTA, " & _
								" FLG_SERVICO, " & _
								" VLR_DESCONTO, " & _
								" VLR_JUROS, " & _
								" VLR_ACRESCIMO, " & _
								" VLR_TITULO, " & _
								" VLR_PAGAMENTO, " & _
								" COD_RELACIONADO, " & _
								" NRO_PEDIDO, " & _
								" VLR_PEDIDO, " & _
								" COD_SALDO" & _
								") " & _
								" (" & _
								"(SELECT " & _
								" getdate(), " & _
								" COD_BANCO, " & _
								" NRO_CPFCNPJ, " & _
								" COD_LOJA, " & _
								" COD_BAIXA, " & _
								" FLAG_DTFIX, " & _
								" DTA_PGANT, " & _
								" DTA_PGTIT, " & _
								" DTA_VENCIMENTO, " & _
								" DTA_EMISSAO, " & _
								" DSC_OBSERVACAO, " & _
								" NRO_DOCPG, " & _
								" NRO_TITULO_BANCARIO, " & _
								" NRO_TITULO, " & _
								" NRO_PARCELA, " & _
								" NRO_PARATU, " & _
								" NRO_PERIODO, " & _
								" STATUS_FINANCEIRO, " & _
								" FLAG_CTA, " & _
								" FLAG_SERVICO, " & _
								" VLR_DESC, " & _
								" VLR_NMMOR, " & _
								" VLR_NMMUL, " & _
								" VLR_TITULO, " & _
								" VALOR_PGT, " & _
								" CASE WHEN COD_CLIENTE IS NULL THEN COD_FABRICANTE" & _
								" ELSE COD_CLIENTE END, " & _
								" NRO_PEDIDO, " & _
								" VLR_PEDIDO, " & _
								" COD_SLD " & _
								" FROM TB_FINANCEIRO " & _
								" WHERE " & _
								" (SELECT NRO_TITULO_FINANCEIRO" & _
								" FROM TB_TITULO_FINANCEIRO " & _
								" WHERE " & _
								" NRO_TITULO_FINANCEIRO = TB_FINANCEIRO.NRO_TITULO AND " & _
								" COD_LOJA = TB_FINANCEIRO.COD_LOJA AND " & _
								" DTA_VENCIMENTO = TB_FINANCEIRO.DTA_VENCIMENTO AND " & _
								" NRO_CGCPF = TB_FINANCEIRO.NRO_CPFCNPJ) IS NULL)) " & vbNewLine

				' The return value passes through GenericExecSqlNonQuery's Boolean result
				' unchanged.
				TB_FINANCEIRO = _sqlAdapter.GenericExecSqlNonQuery(oComando, True, False, False, True)

			Catch ex As Exception
				TB_FINANCEIRO = False
				MessageBox.Show(Me, ex.Message, "Erro TB_FINANCEIRO", MessageBoxButtons.OK, MessageBoxIcon.Error)

			End Try
		End Function

		''' <summary>
		''' Adds missing stores to TB_EMPRESAS first, then copies payment forms into TB_PAGAMENTOS
		''' that lack a matching row.
		''' </summary>
		Private Function TB_FORMAS_PAGTO() As Boolean
			Dim ODTB2 As New DataTable
			Try
				oComando.CommandText = " SELECT " & _
						" DISTINCT RTRIM(LTRIM(COD_LOJA)) AS COD_LOJA" & _
						" FROM TB_FORMAS_PAGTO " & _
						" WHERE" & _
						"(SELECT " & _
						" COD_LOJA " & _
						" FROM TB_EMPRESAS " & _
						" WHERE " & _
						" COD_LOJA = RTRIM(LTRIM(TB_FORMAS_PAGTO.COD_LOJA))) IS NULL"

				' The Boolean result is ignored and no exception holder is passed; only the row
				' count below decides whether inserts run.
				_sqlAdapter.GenericReadSql(ODTB2, oComando, "Formas", Nothing)

				If ODTB2.Rows.Count > 0 Then
					oComando.CommandText = String.Empty
					For ctr As Integer = 0 To ODTB2.Rows.Count - 1
						With oComando
							.CommandText += " INSERT INTO TB_EMPRESAS(" & _
								" COD_LOJA" & _
								")" & _
								" VALUES (" & _
								"'" & TextoSql(ODTB2.Rows(ctr).Item("COD_LOJA")) & "') " & vbNewLine
						End With
					Next
					_sqlAdapter.GenericExecSqlNonQuery(oComando, True, False, True, True)
				End If

				' Unlike Pagamento, values are copied without trimming, and NS_FORMA_PAGTO fills
				' IDE_SEQFIS. TOP 1 keeps the existence subquery to a single value even when
				' TB_PAGAMENTOS already holds several matching rows. The check sees the table as
				' it was before this statement, so identical source rows are all inserted.
				oComando.CommandText = " INSERT INTO TB_PAGAMENTOS( " & _
						" COD_CONSUMIDOR," & _
						" COD_CLIENTE," & _
						" NRO_PAGAMENTO," & _
						" DTA_HRA_MOVIMENTACAO," & _
						" COD_LOJA," & _
						" IDE_SEQFIS," & _
						" COD_MEIO_PAGAMENTO," & _
						" VLR_PAGAMENTO )" & _
						" ( " & _
						"(SELECT " & _
						" COD_CONSUMIDOR," & _
						" COD_CLIENTE," & _
						" NRO_VENDA," & _
						" DTA_HRA_VENDA," & _
						" COD_LOJA," & _
						" NS_FORMA_PAGTO," & _
						" COD_MEIO_PAGTO," & _
						" VLR_PAGO" & _
						" FROM TB_FORMAS_PAGTO " & _
						" WHERE " & _
						"(SELECT TOP 1 NRO_PAGAMENTO " & _
						" FROM TB_PAGAMENTOS " & _
						" WHERE " & _
						" NRO_PAGAMENTO = TB_FORMAS_PAGTO.NRO_VENDA AND " & _
						" COD_LOJA = TB_FORMAS_PAGTO.COD_LOJA AND " & _
						" DTA_HRA_MOVIMENTACAO = TB_FORMAS_PAGTO.DTA_HRA_VENDA AND " & _
						" COD_MEIO_PAGAMENTO = TB_FORMAS_PAGTO.COD_MEIO_PAGTO AND " & _
						" IDE_SEQFIS = TB_FORMAS_PAGTO.NS_FORMA_PAGTO) IS NULL ))"

				' Returns the execution result; the store inserts above do not affect this value.
				TB_FORMAS_PAGTO = _sqlAdapter.GenericExecSqlNonQuery(oComando, True, False, True, True)

			Catch ex As Exception
				' An exception during either batch or the read yields False after the message is
				' shown.
				TB_FORMAS_PAGTO = False
				MessageBox.Show(Me, ex.Message, "Erro TB_FORMAS_PAGTO", MessageBoxButtons.OK, MessageBoxIcon.Error)
			End Try
		End Function

#End Region

End Class
