Imports CnvSql.ClassEstrutura

Partial Public Class ClassCommand

	Public Shared Function InsertFinanceiro(strTitulo As TB_TITULO_FINANCEIRO) As String
		Dim strCommand As String
		Try
			If strTitulo.sCOD_BAIXA Is Nothing Then strTitulo.sCOD_BAIXA = String.Empty
			If strTitulo.sCOD_BANCO Is Nothing Then strTitulo.sCOD_BANCO = String.Empty
			If strTitulo.sCOD_CAIXA Is Nothing Then strTitulo.sCOD_CAIXA = String.Empty
			If strTitulo.sCOD_ESTADO_TITULO Is Nothing Then strTitulo.sCOD_ESTADO_TITULO = String.Empty
			If strTitulo.sCOD_LOJA Is Nothing Then strTitulo.sCOD_LOJA = String.Empty
			If strTitulo.sCOD_MOTIVO_ESTORNO Is Nothing OrElse strTitulo.sCOD_MOTIVO_ESTORNO = String.Empty Then strTitulo.sCOD_MOTIVO_ESTORNO = "NULL" Else strTitulo.sCOD_MOTIVO_ESTORNO = "'" & strTitulo.sCOD_MOTIVO_ESTORNO & "'"
			If strTitulo.sCOD_PLANO_CONTAS Is Nothing Then strTitulo.sCOD_PLANO_CONTAS = String.Empty
			If strTitulo.sCOD_RELACIONADO Is Nothing Then strTitulo.sCOD_RELACIONADO = String.Empty
			If strTitulo.sCOD_SALDO Is Nothing Then strTitulo.sCOD_SALDO = String.Empty
			If strTitulo.sCOD_TIPO_DOCUMENTO Is Nothing Then strTitulo.sCOD_TIPO_DOCUMENTO = String.Empty
			If strTitulo.sDDD_TELEFONE Is Nothing Then strTitulo.sDDD_TELEFONE = String.Empty
			If strTitulo.sDSC_CARTAO Is Nothing Then strTitulo.sDSC_CARTAO = String.Empty
			If strTitulo.sDSC_OBSERVACAO Is Nothing Then strTitulo.sDSC_OBSERVACAO = String.Empty
			If strTitulo.sDTA_EMISSAO Is Nothing Then strTitulo.sDTA_EMISSAO = String.Empty
			If strTitulo.sDTA_HRA_MOVIMENTACAO Is Nothing Then strTitulo.sDTA_HRA_MOVIMENTACAO = String.Empty
			If strTitulo.sDTA_PAGAMENTO Is Nothing OrElse strTitulo.sDTA_PAGAMENTO = String.Empty Then strTitulo.sDTA_PAGAMENTO = "Null" Else strTitulo.sDTA_PAGAMENTO = "'" & strTitulo.sDTA_PAGAMENTO & "'"
			If strTitulo.sDTA_PAGAMENTO_ANTERIOR Is Nothing Then strTitulo.sDTA_PAGAMENTO_ANTERIOR = String.Empty
			If strTitulo.sDTA_TITULO_FINANCEIRO Is Nothing Then strTitulo.sDTA_TITULO_FINANCEIRO = String.Empty
			If strTitulo.sDTA_VENCIMENTO Is Nothing Then strTitulo.sDTA_VENCIMENTO = String.Empty
			If strTitulo.sFLG_CTA Is Nothing Then strTitulo.sFLG_CTA = String.Empty
			If strTitulo.sFLG_DATA_FIXA Is Nothing Then strTitulo.sFLG_DATA_FIXA = String.Empty
			If strTitulo.sFLG_PAGAMENTO Is Nothing Then strTitulo.sFLG_PAGAMENTO = String.Empty
			If strTitulo.sFLG_SERVICO Is Nothing Then strTitulo.sFLG_SERVICO = String.Empty
			If strTitulo.sFLG_TITULO_FINANCEIRO Is Nothing Then strTitulo.sFLG_TITULO_FINANCEIRO = String.Empty
			If strTitulo.sNRO_AGENCIA Is Nothing Then strTitulo.sNRO_AGENCIA = String.Empty
			If strTitulo.sNRO_AUTORIZACAO Is Nothing Then strTitulo.sNRO_AUTORIZACAO = String.Empty
			If strTitulo.sNRO_CGCPF Is Nothing Then strTitulo.sNRO_CGCPF = String.Empty
			If strTitulo.sNRO_CHEQUE Is Nothing Then strTitulo.sNRO_CHEQUE = String.Empty
			If strTitulo.sNRO_CONTA Is Nothing Then strTitulo.sNRO_CONTA = String.Empty
			If strTitulo.sNRO_CONTROLE Is Nothing Then strTitulo.sNRO_CONTROLE = String.Empty
			If strTitulo.sNRO_DOCUMENTO Is Nothing Then strTitulo.sNRO_DOCUMENTO = String.Empty
			If strTitulo.sNRO_DOCUMENTO_PAGO Is Nothing Then strTitulo.sNRO_DOCUMENTO_PAGO = String.Empty
			If strTitulo.sNRO_PAGAMENTO Is Nothing Then strTitulo.sNRO_PAGAMENTO = String.Empty
			If strTitulo.sNRO_PEDIDO Is Nothing Then strTitulo.sNRO_PEDIDO = String.Empty
			If strTitulo.sNRO_PRACA Is Nothing Then strTitulo.sNRO_PRACA = String.Empty
			If strTitulo.sNRO_TELEFONE Is Nothing Then strTitulo.sNRO_TELEFONE = String.Empty
			If strTitulo.sNRO_TITULO_BANCARIO Is Nothing Then strTitulo.sNRO_TITULO_BANCARIO = String.Empty
			If strTitulo.sNRO_TITULO_FINANCEIRO Is Nothing Then strTitulo.sNRO_TITULO_FINANCEIRO = String.Empty
			If strTitulo.sNRO_TITULO_GERADO Is Nothing Then strTitulo.sNRO_TITULO_GERADO = String.Empty
			If strTitulo.sSTS_TITULO_FINANCEIRO Is Nothing Then strTitulo.sSTS_TITULO_FINANCEIRO = String.Empty

			If strTitulo.sFLG_SERVICO = "PD" OrElse strTitulo.sFLG_SERVICO = "IN" OrElse strTitulo.sFLG_SERVICO = "IV" Then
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
			strCommand +=
						" END " & vbCrLf
		Catch
			strCommand = String.Empty
		End Try

		Return strCommand
	End Function

End Class
