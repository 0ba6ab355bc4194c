' Builds SQL query text and runs none of it. Reg1600 totals card sales per bank into credit and
' debit columns. PsqNroSat lists terminals, and the caller must bind the @CODLOJA parameter before
' running it.
Imports Conexao

Partial Public Class Comandos_ICMS_IPI


	''' <summary>
	''' Each argument goes through SqlTexto and is then placed inside a quoted literal. The dates
	''' must be date-only text, because ' 00:00:00' and ' 23:59:59' are appended to them. The ByRef
	''' arguments are only read here.
	''' </summary>
	Public Shared Function Reg1600(ByRef sDtaInicial As String,
								   ByRef sDtaFinal As String,
								   ByRef sCodLoja As String) As String
		' Only string concatenation runs inside the Try. On any failure the caller gets
		' String.Empty instead of an exception.
		Try
			' A row with bank IDE_TRANSACAO 1 and card flag '10' meets both CASE tests, so a net
			' value of 50 adds 50 to TOT_CREDITO and 50 to TOT_DEBITO. The test on TF.FLG_SERVICO
			' in the WHERE drops rows with no title, so that join acts as an inner join.
			' STS_ITEM_MOVIMENTACAO has no ISNULL here, so items with a NULL status are also
			' excluded by NOT IN.
			Return " SELECT                                                             " & vbCrLf &
				   " '1600' AS REG_1600,                                                " & vbCrLf &
				   " BC.COD_BANCO,                                                      " & vbCrLf &
				   " BC.IDE_TRANSACAO,                                                  " & vbCrLf &
				   " SUM(CASE WHEN (BC.IDE_TRANSACAO = 1 OR  TF.FLG_CARTAO ='20') THEN  " & vbCrLf &
				   " IM.VLR_LIQUIDO ELSE 0 END) AS  TOT_CREDITO," & vbCrLf &
				   " SUM(CASE WHEN (BC.IDE_TRANSACAO = 0 OR  TF.FLG_CARTAO ='10') THEN  " & vbCrLf &
				   " IM.VLR_LIQUIDO  ELSE 0 END) AS  TOT_DEBITO  " & vbCrLf &
				   " FROM TB_ITENS_MOVIMENTACAO IM                                      " & vbCrLf &
				   " LEFT OUTER JOIN TB_VENDAS VD ON                                    " & vbCrLf &
				   "         VD.COD_LOJA = IM.COD_LOJA And                              " & vbCrLf &
				   "         VD.NRO_VENDA = IM.NRO_MOVIMENTACAO And                     " & vbCrLf &
				   "         VD.DTA_HRA_VENDA = IM.DTA_MOVIMENTACAO                     " & vbCrLf &
				   " LEFT OUTER JOIN TB_PAGAMENTOS PA ON                                " & vbCrLf &
				   "         PA.COD_LOJA = VD.COD_LOJA And                              " & vbCrLf &
				   "         PA.DTA_HRA_MOVIMENTACAO = VD.DTA_HRA_VENDA And             " & vbCrLf &
				   "         PA.NRO_PAGAMENTO = VD.NRO_VENDA                            " & vbCrLf &
				   " LEFT OUTER JOIN TB_TITULO_FINANCEIRO TF ON                         " & vbCrLf &
				   "         TF.COD_LOJA = PA.COD_LOJA And                              " & vbCrLf &
				   "         TF.NRO_PAGAMENTO = PA.NRO_PAGAMENTO                        " & vbCrLf &
				   " LEFT OUTER JOIN TB_BANCO BC ON                                     " & vbCrLf &
				   "         BC.COD_BANCO = TF.COD_BANCO                                " & vbCrLf &
				   " WHERE                                                              " & vbCrLf &
				   " IM.COD_LOJA ='" & SqlTexto(sCodLoja) & "' AND                                " & vbCrLf &
				   " IM.FLG_MOVIMENTACAO ='V' AND                                       " & vbCrLf &
				   " IM.DTA_MOVIMENTACAO >= '" & SqlTexto(sDtaInicial) & " 00:00:00' AND          " & vbCrLf &
				   " IM.DTA_MOVIMENTACAO <= '" & SqlTexto(sDtaFinal) & " 23:59:59' AND            " & vbCrLf &
				   " IM.STS_ITEM_MOVIMENTACAO NOT IN ('C') AND                          " & vbCrLf &
				   " TF.FLG_SERVICO ='CA'                                               " & vbCrLf &
				   " GROUP BY                                                           " & vbCrLf &
				   " BC.COD_BANCO,                                                      " & vbCrLf &
				   " BC.IDE_TRANSACAO                                                   " & vbCrLf
		Catch ex As Exception
			Return String.Empty
		End Try
	End Function


	''' <summary>
	''' No return type is declared, so the String is returned as Object. Only terminals with model
	''' '59' and COD_IMPRESSORA_FISCAL '0' are listed, sorted by description.
	''' </summary>
	Public Shared Function PsqNroSat()
		Try
			Return " SELECT                        " & vbCrLf &
				   " T.COD_TERMINAL,               " & vbCrLf &
				   " T.DSC_TERMINAL,               " & vbCrLf &
				   " T.NRO_SERIE,                  " & vbCrLf &
				   " T.NRO_MODELO                  " & vbCrLf &
				   " FROM TB_TERMINAL T            " & vbCrLf &
				   " WHERE                         " & vbCrLf &
				   " T.COD_LOJA =@CODLOJA AND      " & vbCrLf &
				   " T.NRO_MODELO ='59' AND        " & vbCrLf &
				   " T.COD_IMPRESSORA_FISCAL ='0'  " & vbCrLf &
				   " ORDER BY T.DSC_TERMINAL ASC   " & vbCrLf
		Catch ex As Exception
			Return String.Empty
		End Try
	End Function


End Class
