' Builds the text of a T-SQL batch that inserts one row into TB_TITULO_FINANCEIRO, but only if no
' row already matches it on day, store, related code, title flag and IDE_SEQFIS. First each string
' field of the passed record goes through Txt and is written back. Then two nullable columns get
' their SQL literal chosen here. Last, everything is concatenated into one IF NOT EXISTS ... BEGIN
' INSERT ... END string. The caller gets that text to run, or an empty string if any step throws.
' If TB_TITULO_FINANCEIRO is a reference type, the caller's object keeps these rewritten values,
' so passing the same object a second time applies Txt again and quotes COD_MOTIVO_ESTORNO twice.
Imports CnvSql.ClassEstrutura

Partial Public Class ClassCommand

	''' <summary>
	''' Takes one financial title record and returns SQL text without running it. An empty result
	''' means building the text failed.
	''' </summary>
	Public Shared Function InsertFinanceiro(strTitulo As TB_TITULO_FINANCEIRO) As String
		' Set either to the full batch or, in the Catch branch, to String.Empty, so the Return
		' always has a value.
		Dim strCommand As String
		Try
			' Each string field is replaced by what Txt returns before it is placed between single
			' quotes in the SQL text. The later checks and the VALUES list read these processed
			' values.
			strTitulo.sCOD_BAIXA = Txt(strTitulo.sCOD_BAIXA)
			strTitulo.sCOD_BANCO = Txt(strTitulo.sCOD_BANCO)
			strTitulo.sCOD_CAIXA = Txt(strTitulo.sCOD_CAIXA)
			strTitulo.sCOD_ESTADO_TITULO = Txt(strTitulo.sCOD_ESTADO_TITULO)
			strTitulo.sCOD_LOJA = Txt(strTitulo.sCOD_LOJA)
			' COD_MOTIVO_ESTORNO takes its own quotes here. Nothing or "" becomes the bare word
			' NULL, and any other value becomes Txt(value) wrapped in single quotes. That is why
			' the VALUES list inserts this field without adding quotes around it, so the column
			' gets a real NULL rather than an empty string.
			If strTitulo.sCOD_MOTIVO_ESTORNO Is Nothing OrElse strTitulo.sCOD_MOTIVO_ESTORNO = String.Empty Then strTitulo.sCOD_MOTIVO_ESTORNO = "NULL" Else strTitulo.sCOD_MOTIVO_ESTORNO = "'" & Txt(strTitulo.sCOD_MOTIVO_ESTORNO) & "'"
			strTitulo.sCOD_PLANO_CONTAS = Txt(strTitulo.sCOD_PLANO_CONTAS)
			strTitulo.sCOD_RELACIONADO = Txt(strTitulo.sCOD_RELACIONADO)
			strTitulo.sCOD_SALDO = Txt(strTitulo.sCOD_SALDO)
			strTitulo.sCOD_TIPO_DOCUMENTO = Txt(strTitulo.sCOD_TIPO_DOCUMENTO)
			strTitulo.sDDD_TELEFONE = Txt(strTitulo.sDDD_TELEFONE)
			strTitulo.sDSC_CARTAO = Txt(strTitulo.sDSC_CARTAO)
			strTitulo.sDSC_OBSERVACAO = Txt(strTitulo.sDSC_OBSERVACAO)
			strTitulo.sDTA_EMISSAO = Txt(strTitulo.sDTA_EMISSAO)
			strTitulo.sDTA_HRA_MOVIMENTACAO = Txt(strTitulo.sDTA_HRA_MOVIMENTACAO)
			' DTA_PAGAMENTO follows the same pattern. An empty value becomes an unquoted Null
			' keyword (SQL keywords are case-insensitive), and anything else becomes a quoted
			' literal. The VALUES list therefore also embeds it unquoted.
			If strTitulo.sDTA_PAGAMENTO Is Nothing OrElse strTitulo.sDTA_PAGAMENTO = String.Empty Then strTitulo.sDTA_PAGAMENTO = "Null" Else strTitulo.sDTA_PAGAMENTO = "'" & Txt(strTitulo.sDTA_PAGAMENTO) & "'"
			strTitulo.sDTA_PAGAMENTO_ANTERIOR = Txt(strTitulo.sDTA_PAGAMENTO_ANTERIOR)
			strTitulo.sDTA_TITULO_FINANCEIRO = Txt(strTitulo.sDTA_TITULO_FINANCEIRO)
			strTitulo.sDTA_VENCIMENTO = Txt(strTitulo.sDTA_VENCIMENTO)
			strTitulo.sFLG_CTA = Txt(strTitulo.sFLG_CTA)
			strTitulo.sFLG_DATA_FIXA = Txt(strTitulo.sFLG_DATA_FIXA)
			strTitulo.sFLG_PAGAMENTO = Txt(strTitulo.sFLG_PAGAMENTO)
			strTitulo.sFLG_SERVICO = Txt(strTitulo.sFLG_SERVICO)
			strTitulo.sFLG_TITULO_FINANCEIRO = Txt(strTitulo.sFLG_TITULO_FINANCEIRO)
			strTitulo.sNRO_AGENCIA = Txt(strTitulo.sNRO_AGENCIA)
			strTitulo.sNRO_AUTORIZACAO = Txt(strTitulo.sNRO_AUTORIZACAO)
			strTitulo.sNRO_CGCPF = Txt(strTitulo.sNRO_CGCPF)
			strTitulo.sNRO_CHEQUE = Txt(strTitulo.sNRO_CHEQUE)
			strTitulo.sNRO_CONTA = Txt(strTitulo.sNRO_CONTA)
			strTitulo.sNRO_CONTROLE = Txt(strTitulo.sNRO_CONTROLE)
			strTitulo.sNRO_DOCUMENTO = Txt(strTitulo.sNRO_DOCUMENTO)
			strTitulo.sNRO_DOCUMENTO_PAGO = Txt(strTitulo.sNRO_DOCUMENTO_PAGO)
			strTitulo.sNRO_PAGAMENTO = Txt(strTitulo.sNRO_PAGAMENTO)
			strTitulo.sNRO_PEDIDO = Txt(strTitulo.sNRO_PEDIDO)
			strTitulo.sNRO_PRACA = Txt(strTitulo.sNRO_PRACA)
			strTitulo.sNRO_TELEFONE = Txt(strTitulo.sNRO_TELEFONE)
			strTitulo.sNRO_TITULO_BANCARIO = Txt(strTitulo.sNRO_TITULO_BANCARIO)
			strTitulo.sNRO_TITULO_FINANCEIRO = Txt(strTitulo.sNRO_TITULO_FINANCEIRO)
			strTitulo.sNRO_TITULO_GERADO = Txt(strTitulo.sNRO_TITULO_GERADO)
			strTitulo.sSTS_TITULO_FINANCEIRO = Txt(strTitulo.sSTS_TITULO_FINANCEIRO)

			' This test runs after Txt, so it compares the processed flag. Only the exact values
			' PD, IN and IV match.
			If strTitulo.sFLG_SERVICO = "PD" OrElse strTitulo.sFLG_SERVICO = "IN" OrElse strTitulo.sFLG_SERVICO = "IV" Then
				' For those three flags the plan-of-accounts code is overwritten with the flag
				' itself, whatever the caller supplied. The INSERT then stores the flag in both
				' FLG_SERVICO and COD_PLANO_CONTAS.
				strTitulo.sCOD_PLANO_CONTAS = strTitulo.sFLG_SERVICO
			End If

			strCommand =
				" IF NOT EXISTS(SELECT NRO_TITULO_FINANCEIRO FROM TB_TITULO_FINANCEIRO (NOLOCK) " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "   WHERE " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "   CONVERT(VARCHAR,DTA_TITULO_FINANCEIRO,112) = '" & strTitulo.sDTA_TITULO_FINANCEIRO.Substring(0, 8) & "' AND " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "   COD_LOJA = '" & strTitulo.sCOD_LOJA & "' AND " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "   COD_RELACIONADO = '" & strTitulo.sCOD_RELACIONADO & "' AND " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "   FLG_TITULO_FINANCEIRO = '" & strTitulo.sFLG_TITULO_FINANCEIRO & "' AND                                 IDE_SEQFIS = '" & strTitulo.iIDE_SEQFIS & "') " & vbCrLf &
						" BEGIN " & vbCrLf &
						vbTab & vbTab & "INSERT INTO TB_TITULO_FINANCEIRO( " & vbCrLf &
						vbTab & vbTab & vbTab & vbTab & vbTab & "NRO_TITULO_FINANCEIRO, " & vbCrLf &
						vbTab & vbTab & vbTab & vbTab & vbTab & "COD_RELACIONADO, " & vbCrLf &
						vbTab & vbTab & vbTab & vbTab & vbTab & "COD_LOJA, " & vbCrLf &
						vbTab & vbTab & vbTab & vbTab & vbTab & "DTA_TITULO_FINANCEIRO, " & vbCrLf &
						vbTab & vbTab & vbTab & vbTab & vbTab & "DTA_VENCIMENTO, " & vbCrLf &
						vbTab & vbTab & vbTab & vbTab & vbTab & "DTA_PAGAMENTO, " & vbCrLf &
						vbTab & vbTab & vbTab & vbTab & vbTab & "STS_TITULO_FINANCEIRO, " & vbCrLf &
						vbTab & vbTab & vbTab & vbTab & vbTab & "COD_CAIXA, " & vbCrLf &
						vbTab & vbTab & vbTab & vbTab & vbTab & "DSC_OBSERVACAO, " & vbCrLf &
						vbTab & vbTab & vbTab & vbTab & vbTab & "VLR_PAGAMENTO, " & vbCrLf &
						vbTab & vbTab & vbTab & vbTab & vbTab & "VLR_DESCONTO, " & vbCrLf &
						vbTab & vbTab & vbTab & vbTab & vbTab & "COD_PLANO_CONTAS, " & vbCrLf &
						vbTab & vbTab & vbTab & vbTab & vbTab & "NRO_TITULO_GERADO, " & vbCrLf &
						vbTab & vbTab & vbTab & vbTab & vbTab & "VLR_TITULO, " & vbCrLf &
						vbTab & vbTab & vbTab & vbTab & vbTab & "VLR_JUROS, " & vbCrLf &
						vbTab & vbTab & vbTab & vbTab & vbTab & "VLR_ACRESCIMO, " & vbCrLf &
						vbTab & vbTab & vbTab & vbTab & vbTab & "VLR_ENCARGOS, " & vbCrLf &
						vbTab & vbTab & vbTab & vbTab & vbTab & "COD_ESTADO_TITULO, " & vbCrLf &
						vbTab & vbTab & vbTab & vbTab & vbTab & "NRO_TITULO_BANCARIO, " & vbCrLf &
						vbTab & vbTab & vbTab & vbTab & vbTab & "NRO_PEDIDO, " & vbCrLf &
						vbTab & vbTab & vbTab & vbTab & vbTab & "VLR_PEDIDO, " & vbCrLf &
						vbTab & vbTab & vbTab & vbTab & vbTab & "FLG_DATA_FIXA, " & vbCrLf &
						vbTab & vbTab & vbTab & vbTab & vbTab & "DTA_PAGAMENTO_ANTERIOR, " & vbCrLf &
						vbTab & vbTab & vbTab & vbTab & vbTab & "DTA_EMISSAO, " & vbCrLf &
						vbTab & vbTab & vbTab & vbTab & vbTab & "NRO_CGCPF, " & vbCrLf &
						vbTab & vbTab & vbTab & vbTab & vbTab & "COD_BANCO, " & vbCrLf &
						vbTab & vbTab & vbTab & vbTab & vbTab & "NRO_DOCUMENTO_PAGO, " & vbCrLf &
						vbTab & vbTab & vbTab & vbTab & vbTab & "NRO_PARCELA, " & vbCrLf &
						vbTab & vbTab & vbTab & vbTab & vbTab & "NRO_PARCELA_ATUAL, " & vbCrLf &
						vbTab & vbTab & vbTab & vbTab & vbTab & "NRO_PERIODO, " & vbCrLf &
						vbTab & vbTab & vbTab & vbTab & vbTab & "FLG_CTA, " & vbCrLf &
						vbTab & vbTab & vbTab & vbTab & vbTab & "FLG_SERVICO, " & vbCrLf &
						vbTab & vbTab & vbTab & vbTab & vbTab & "COD_SALDO, " & vbCrLf &
						vbTab & vbTab & vbTab & vbTab & vbTab & "COD_BAIXA, " & vbCrLf &
						vbTab & vbTab & vbTab & vbTab & vbTab & "NRO_PAGAMENTO, " & vbCrLf &
						vbTab & vbTab & vbTab & vbTab & vbTab & "DTA_HRA_MOVIMENTACAO, " & vbCrLf &
						vbTab & vbTab & vbTab & vbTab & vbTab & "IDE_SEQFIS, " & vbCrLf &
						vbTab & vbTab & vbTab & vbTab & vbTab & "FLG_TITULO_FINANCEIRO, " & vbCrLf &
						vbTab & vbTab & vbTab & vbTab & vbTab & "NRO_AGENCIA, " & vbCrLf &
						vbTab & vbTab & vbTab & vbTab & vbTab & "NRO_CHEQUE, " & vbCrLf &
						vbTab & vbTab & vbTab & vbTab & vbTab & "NRO_CONTA, " & vbCrLf &
						vbTab & vbTab & vbTab & vbTab & vbTab & "NRO_AUTORIZACAO, " & vbCrLf &
						vbTab & vbTab & vbTab & vbTab & vbTab & "NRO_PRACA, " & vbCrLf &
						vbTab & vbTab & vbTab & vbTab & vbTab & "COD_TIPO_DOCUMENTO, " & vbCrLf &
						vbTab & vbTab & vbTab & vbTab & vbTab & "NRO_DOCUMENTO, " & vbCrLf &
						vbTab & vbTab & vbTab & vbTab & vbTab & "DDD_TELEFONE, " & vbCrLf &
						vbTab & vbTab & vbTab & vbTab & vbTab & "NRO_TELEFONE, " & vbCrLf &
						vbTab & vbTab & vbTab & vbTab & vbTab & "DSC_CARTAO, " & vbCrLf &
						vbTab & vbTab & vbTab & vbTab & vbTab & "NRO_CONTROLE, " & vbCrLf &
						vbTab & vbTab & vbTab & vbTab & vbTab & "COD_MOTIVO_ESTORNO, " & vbCrLf &
						vbTab & vbTab & vbTab & vbTab & vbTab & "FLG_PAGAMENTO) " & vbCrLf &
						vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "VALUES( " & vbCrLf &
						vbTab & vbTab & vbTab & vbTab & vbTab & "'" & strTitulo.sNRO_TITULO_FINANCEIRO & "' , " & vbCrLf &
						vbTab & vbTab & vbTab & vbTab & vbTab & "'" & strTitulo.sCOD_RELACIONADO & "', " & vbCrLf &
						vbTab & vbTab & vbTab & vbTab & vbTab & "'" & strTitulo.sCOD_LOJA & "', " & vbCrLf &
						vbTab & vbTab & vbTab & vbTab & vbTab & "'" & strTitulo.sDTA_TITULO_FINANCEIRO & "', " & vbCrLf &
						vbTab & vbTab & vbTab & vbTab & vbTab & "'" & strTitulo.sDTA_VENCIMENTO & "', " & vbCrLf &
						vbTab & vbTab & vbTab & vbTab & vbTab & strTitulo.sDTA_PAGAMENTO & ", " & vbCrLf &
						vbTab & vbTab & vbTab & vbTab & vbTab & "'" & strTitulo.sSTS_TITULO_FINANCEIRO & "', " & vbCrLf &
						vbTab & vbTab & vbTab & vbTab & vbTab & "'" & strTitulo.sCOD_CAIXA & "', " & vbCrLf &
						vbTab & vbTab & vbTab & vbTab & vbTab & "'" & strTitulo.sDSC_OBSERVACAO & "', " & vbCrLf &
						vbTab & vbTab & vbTab & vbTab & vbTab & strTitulo.dVLR_PAGAMENTO.ToString().Replace(",", ".") & ", " & vbCrLf &
						vbTab & vbTab & vbTab & vbTab & vbTab & strTitulo.dVLR_DESCONTO.ToString().Replace(",", ".") & ", " & vbCrLf &
						vbTab & vbTab & vbTab & vbTab & vbTab & "'" & strTitulo.sCOD_PLANO_CONTAS & "', " & vbCrLf &
						vbTab & vbTab & vbTab & vbTab & vbTab & "'" & strTitulo.sNRO_TITULO_GERADO & "', " & vbCrLf &
						vbTab & vbTab & vbTab & vbTab & vbTab & strTitulo.dVLR_TITULO.ToString().Replace(",", ".") & ", " & vbCrLf &
						vbTab & vbTab & vbTab & vbTab & vbTab & strTitulo.dVLR_JUROS.ToString().Replace(",", ".") & ", " & vbCrLf &
						vbTab & vbTab & vbTab & vbTab & vbTab & strTitulo.dVLR_ACRESCIMO.ToString().Replace(",", ".") & ", " & vbCrLf &
						vbTab & vbTab & vbTab & vbTab & vbTab & strTitulo.dVLR_ENCARGOS.ToString().Replace(",", ".") & ", " & vbCrLf &
						vbTab & vbTab & vbTab & vbTab & vbTab & "'" & strTitulo.sCOD_ESTADO_TITULO & "', " & vbCrLf &
						vbTab & vbTab & vbTab & vbTab & vbTab & "'" & strTitulo.sNRO_TITULO_BANCARIO & "', " & vbCrLf &
						vbTab & vbTab & vbTab & vbTab & vbTab & "'" & strTitulo.sNRO_PEDIDO & "', " & vbCrLf &
						vbTab & vbTab & vbTab & vbTab & vbTab & strTitulo.dVLR_PEDIDO.ToString().Replace(",", ".") & ", " & vbCrLf &
						vbTab & vbTab & vbTab & vbTab & vbTab & "'" & strTitulo.sFLG_DATA_FIXA & "', " & vbCrLf &
						vbTab & vbTab & vbTab & vbTab & vbTab & "'" & strTitulo.sDTA_PAGAMENTO_ANTERIOR & "', " & vbCrLf &
						vbTab & vbTab & vbTab & vbTab & vbTab & "'" & strTitulo.sDTA_EMISSAO & "', " & vbCrLf &
						vbTab & vbTab & vbTab & vbTab & vbTab & "'" & strTitulo.sNRO_CGCPF & "', " & vbCrLf &
						vbTab & vbTab & vbTab & vbTab & vbTab & "'" & strTitulo.sCOD_BANCO & "', " & vbCrLf &
						vbTab & vbTab & vbTab & vbTab & vbTab & "'" & strTitulo.sNRO_DOCUMENTO_PAGO & "', " & vbCrLf &
						vbTab & vbTab & vbTab & vbTab & vbTab & strTitulo.iNRO_PARCELA & ", " & vbCrLf &
						vbTab & vbTab & vbTab & vbTab & vbTab & strTitulo.iNRO_PARCELA_ATUAL & ", " & vbCrLf &
						vbTab & vbTab & vbTab & vbTab & vbTab & strTitulo.iNRO_PERIODO & ", " & vbCrLf &
						vbTab & vbTab & vbTab & vbTab & vbTab & "'" & strTitulo.sFLG_CTA & "', " & vbCrLf &
						vbTab & vbTab & vbTab & vbTab & vbTab & "'" & strTitulo.sFLG_SERVICO & "', " & vbCrLf &
						vbTab & vbTab & vbTab & vbTab & vbTab & "'" & strTitulo.sCOD_SALDO & "', " & vbCrLf &
						vbTab & vbTab & vbTab & vbTab & vbTab & "'" & strTitulo.sCOD_BAIXA & "', " & vbCrLf &
						vbTab & vbTab & vbTab & vbTab & vbTab & "'" & strTitulo.sNRO_PAGAMENTO & "', " & vbCrLf &
						vbTab & vbTab & vbTab & vbTab & vbTab & "'" & strTitulo.sDTA_HRA_MOVIMENTACAO & "', " & vbCrLf &
						vbTab & vbTab & vbTab & vbTab & vbTab & "'" & strTitulo.iIDE_SEQFIS & "', " & vbCrLf &
						vbTab & vbTab & vbTab & vbTab & vbTab & "'" & strTitulo.sFLG_TITULO_FINANCEIRO & "', " & vbCrLf &
						vbTab & vbTab & vbTab & vbTab & vbTab & "'" & strTitulo.sNRO_AGENCIA & "', " & vbCrLf &
						vbTab & vbTab & vbTab & vbTab & vbTab & "'" & strTitulo.sNRO_CHEQUE & "', " & vbCrLf &
						vbTab & vbTab & vbTab & vbTab & vbTab & "'" & strTitulo.sNRO_CONTA & "', " & vbCrLf &
						vbTab & vbTab & vbTab & vbTab & vbTab & "'" & strTitulo.sNRO_AUTORIZACAO & "', " & vbCrLf &
						vbTab & vbTab & vbTab & vbTab & vbTab & "'" & strTitulo.sNRO_PRACA & "', " & vbCrLf &
						vbTab & vbTab & vbTab & vbTab & vbTab & "'" & strTitulo.sCOD_TIPO_DOCUMENTO & "', " & vbCrLf &
						vbTab & vbTab & vbTab & vbTab & vbTab & "'" & strTitulo.sNRO_DOCUMENTO & "', " & vbCrLf &
						vbTab & vbTab & vbTab & vbTab & vbTab & "'" & strTitulo.sDDD_TELEFONE & "', " & vbCrLf &
						vbTab & vbTab & vbTab & vbTab & vbTab & "'" & strTitulo.sNRO_TELEFONE & "', " & vbCrLf &
						vbTab & vbTab & vbTab & vbTab & vbTab & "'" & strTitulo.sDSC_CARTAO & "', " & vbCrLf &
						vbTab & vbTab & vbTab & vbTab & vbTab & "'" & strTitulo.sNRO_CONTROLE & "', " & vbCrLf &
						vbTab & vbTab & vbTab & vbTab & vbTab & strTitulo.sCOD_MOTIVO_ESTORNO & ", " & vbCrLf &
						vbTab & vbTab & vbTab & vbTab & vbTab & "'" & strTitulo.sFLG_PAGAMENTO & "' ) " & vbCrLf
			' Closes the BEGIN block opened after the IF NOT EXISTS test. The IF, BEGIN, INSERT
			' and END parts form one batch and must be sent together.
			strCommand +=
						" END " & vbCrLf
		Catch
			' Any exception raised while the fields are processed or the string is built is
			' swallowed. For example, a short title date makes Substring fail. The caller sees
			' only an empty string and has to test for it before executing.
			strCommand = String.Empty
		End Try

		' The text is returned unexecuted. When a matching row already exists, running it changes
		' nothing and raises no error.
		Return strCommand
	End Function

End Class
