' Builds T-SQL command text for the partial CommandSql class and returns it as strings, which
' callers then execute. The commands cover an insert-or-update of a remote quote row, deletes for
' alternate codes, access rows, postal codes, classifications and client tables, and a select of
' pending deletion records chosen by kind. Most values are spliced in as literals, with single
' quotes doubled, wrapped in quotes, or written as NULL. DeletaAcessos is different: it returns
' text with @CODLOJA and @CODUSUARIOSISTEMA placeholders, so the caller must bind those parameters
' before running it.
Imports System.Text
Imports System.Linq
Imports Almevik
Imports Auxiliares
Imports Almevik.ProPublicas
Imports ObdaLin.ClassEstrutura
Imports Integracao.Publicacoes.Estruturas

Partial Public Class CommandSql
	''' <summary>
	''' Works in two passes. First it rewrites every string field of strOrc in place into a ready
	''' SQL literal: Nothing or empty becomes the bare word NULL, and anything else is quoted. Then
	''' it concatenates those fields into one IF NOT EXISTS … INSERT … ELSE UPDATE batch. Because
	''' the fields are rewritten in place, later code that reads them gets quoted text such as 'ABC'
	''' or NULL, not the raw values.
	''' </summary>
	Public Shared Function InsertOrcamentosRemoto(ByVal strOrc As Almevik.ClassEstrutura.TB_ORCAMENTOS_REMOTA) As String
		' Each block follows the same pattern. For example, O'Brien becomes 'O''Brien', which SQL
		' Server reads back as O'Brien.
		If (strOrc.sCOD_ATENDENTE = Nothing OrElse strOrc.sCOD_ATENDENTE = String.Empty) Then
			strOrc.sCOD_ATENDENTE = "NULL"
		Else
			strOrc.sCOD_ATENDENTE = "'" & strOrc.sCOD_ATENDENTE.Replace("'", "''") & "'"
		End If
		If (strOrc.sCOD_CLIENTE = Nothing OrElse strOrc.sCOD_CLIENTE = String.Empty) Then
			strOrc.sCOD_CLIENTE = "NULL"
		Else
			' Here apostrophes are removed rather than doubled, so a client code X'1 is stored as
			' 'X1'.
			strOrc.sCOD_CLIENTE = "'" & strOrc.sCOD_CLIENTE.Replace("'", "") & "'"
		End If
		If (strOrc.sCOD_DEPENDENTE = Nothing OrElse strOrc.sCOD_DEPENDENTE = String.Empty) Then
			strOrc.sCOD_DEPENDENTE = "NULL"
		Else
			strOrc.sCOD_DEPENDENTE = "'" & strOrc.sCOD_DEPENDENTE.Replace("'", "''") & "'"
		End If
		If (strOrc.sCOD_ENTREGADOR = Nothing OrElse strOrc.sCOD_ENTREGADOR = String.Empty) Then
			strOrc.sCOD_ENTREGADOR = "NULL"
		Else
			strOrc.sCOD_ENTREGADOR = "'" & strOrc.sCOD_ENTREGADOR.Replace("'", "''") & "'"
		End If
		If (strOrc.sCOD_LOJA = Nothing OrElse strOrc.sCOD_LOJA = String.Empty) Then
			strOrc.sCOD_LOJA = "NULL"
		Else
			strOrc.sCOD_LOJA = "'" & strOrc.sCOD_LOJA.Replace("'", "''") & "'"
		End If
		If (strOrc.sCOD_TERMINAL = Nothing OrElse strOrc.sCOD_TERMINAL = String.Empty) Then
			strOrc.sCOD_TERMINAL = "NULL"
		Else
			strOrc.sCOD_TERMINAL = "'" & strOrc.sCOD_TERMINAL.Replace("'", "''") & "'"
		End If
		' The date literal is reused below, where its first eight characters are compared to a
		' yyyymmdd key. The value must therefore start with a date in yyyyMMdd form. An empty date
		' turns into NULL, whose length of four makes Substring(0, 8) throw
		' ArgumentOutOfRangeException.
		If (strOrc.sDTA_ORCAMENTO = Nothing OrElse strOrc.sDTA_ORCAMENTO = String.Empty) Then
			strOrc.sDTA_ORCAMENTO = "NULL"
		Else
			strOrc.sDTA_ORCAMENTO = "'" & strOrc.sDTA_ORCAMENTO.Replace("'", "''") & "'"
		End If
		If (strOrc.sNRO_ORCAMENTO = Nothing OrElse strOrc.sNRO_ORCAMENTO = String.Empty) Then
			strOrc.sNRO_ORCAMENTO = "NULL"
		Else
			strOrc.sNRO_ORCAMENTO = "'" & strOrc.sNRO_ORCAMENTO.Replace("'", "''") & "'"
		End If
		If (strOrc.sSTS_ORCAMENTO = Nothing OrElse strOrc.sSTS_ORCAMENTO = String.Empty) Then
			strOrc.sSTS_ORCAMENTO = "NULL"
		Else
			strOrc.sSTS_ORCAMENTO = "'" & strOrc.sSTS_ORCAMENTO.Replace("'", "''") & "'"
		End If
		If (strOrc.sTIP_PAGAMENTO = Nothing OrElse strOrc.sTIP_PAGAMENTO = String.Empty) Then
			strOrc.sTIP_PAGAMENTO = "NULL"
		Else
			strOrc.sTIP_PAGAMENTO = "'" & strOrc.sTIP_PAGAMENTO.Replace("'", "''") & "'"
		End If
		If (strOrc.sCOD_TIPO_DESCONTO = Nothing OrElse strOrc.sCOD_TIPO_DESCONTO = String.Empty) Then
			strOrc.sCOD_TIPO_DESCONTO = "NULL"
		Else
			strOrc.sCOD_TIPO_DESCONTO = "'" & strOrc.sCOD_TIPO_DESCONTO.Replace("'", "''") & "'"
		End If
		If (strOrc.sDSC_ARQUIVO = Nothing OrElse strOrc.sDSC_ARQUIVO = String.Empty) Then
			strOrc.sDSC_ARQUIVO = "NULL"
		Else
			' Like COD_CLIENTE, the file description has its apostrophes stripped rather than
			' doubled.
			strOrc.sDSC_ARQUIVO = "'" & strOrc.sDSC_ARQUIVO.Replace("'", "") & "'"
		End If
		If (strOrc.sNRO_PEDIDO = Nothing OrElse strOrc.sNRO_PEDIDO = String.Empty) Then
			strOrc.sNRO_PEDIDO = "NULL"
		Else
			strOrc.sNRO_PEDIDO = "'" & strOrc.sNRO_PEDIDO.Replace("'", "''") & "'"
		End If
		If (strOrc.sCOD_PBM = Nothing OrElse strOrc.sCOD_PBM = String.Empty) Then
			strOrc.sCOD_PBM = "NULL"
		Else
			strOrc.sCOD_PBM = "'" & strOrc.sCOD_PBM.Replace("'", "''") & "'"
		End If

		If (strOrc.sDSC_COMPROVANTE = Nothing OrElse strOrc.sDSC_COMPROVANTE = String.Empty) Then
			strOrc.sDSC_COMPROVANTE = "NULL"
		Else
			strOrc.sDSC_COMPROVANTE = "'" & strOrc.sDSC_COMPROVANTE.Replace("'", "''") & "'"
		End If
		If (strOrc.sDSC_MAQUINA = Nothing OrElse strOrc.sDSC_MAQUINA = String.Empty) Then
			strOrc.sDSC_MAQUINA = "NULL"
		Else
			strOrc.sDSC_MAQUINA = "'" & strOrc.sDSC_MAQUINA.Replace("'", "''") & "'"
		End If
		If (strOrc.sDSC_OBSERVACAO = Nothing OrElse strOrc.sDSC_OBSERVACAO = String.Empty) Then
			strOrc.sDSC_OBSERVACAO = "NULL"
		Else
			strOrc.sDSC_OBSERVACAO = "'" & strOrc.sDSC_OBSERVACAO.Replace("'", "''") & "'"
		End If
		If (strOrc.sDSC_REFERENCIA = Nothing OrElse strOrc.sDSC_REFERENCIA = String.Empty) Then
			strOrc.sDSC_REFERENCIA = "NULL"
		Else
			strOrc.sDSC_REFERENCIA = "'" & strOrc.sDSC_REFERENCIA.Replace("'", "''") & "'"
		End If
		If (strOrc.sDSC_VEICULO = Nothing OrElse strOrc.sDSC_VEICULO = String.Empty) Then
			strOrc.sDSC_VEICULO = "NULL"
		Else
			strOrc.sDSC_VEICULO = "'" & strOrc.sDSC_VEICULO.Replace("'", "''") & "'"
		End If
		If (strOrc.sDTA_DOWN = Nothing OrElse strOrc.sDTA_DOWN = String.Empty) Then
			strOrc.sDTA_DOWN = "NULL"
		Else
			strOrc.sDTA_DOWN = "'" & strOrc.sDTA_DOWN.Replace("'", "''") & "'"
		End If
		If (strOrc.sFLG_EXPEDICAO = Nothing OrElse strOrc.sFLG_EXPEDICAO = String.Empty) Then
			strOrc.sFLG_EXPEDICAO = "NULL"
		Else
			strOrc.sFLG_EXPEDICAO = "'" & strOrc.sFLG_EXPEDICAO.Replace("'", "''") & "'"
		End If
		If (strOrc.sFLG_IMPRESSAO = Nothing OrElse strOrc.sFLG_IMPRESSAO = String.Empty) Then
			strOrc.sFLG_IMPRESSAO = "NULL"
		Else
			strOrc.sFLG_IMPRESSAO = "'" & strOrc.sFLG_IMPRESSAO.Replace("'", "''") & "'"
		End If
		If (strOrc.sNRO_AUTORIZACAO = Nothing OrElse strOrc.sNRO_AUTORIZACAO = String.Empty) Then
			strOrc.sNRO_AUTORIZACAO = "NULL"
		Else
			strOrc.sNRO_AUTORIZACAO = "'" & strOrc.sNRO_AUTORIZACAO.Replace("'", "''") & "'"
		End If
		If (strOrc.sNRO_CARTAO = Nothing OrElse strOrc.sNRO_CARTAO = String.Empty) Then
			strOrc.sNRO_CARTAO = "NULL"
		Else
			strOrc.sNRO_CARTAO = "'" & strOrc.sNRO_CARTAO.Replace("'", "''") & "'"
		End If
		If (strOrc.sNRO_DAV = Nothing OrElse strOrc.sNRO_DAV = String.Empty) Then
			strOrc.sNRO_DAV = "NULL"
		Else
			strOrc.sNRO_DAV = "'" & strOrc.sNRO_DAV.Replace("'", "''") & "'"
		End If
		If (strOrc.sNRO_GERADO = Nothing OrElse strOrc.sNRO_GERADO = String.Empty) Then
			strOrc.sNRO_GERADO = "NULL"
		Else
			strOrc.sNRO_GERADO = "'" & strOrc.sNRO_GERADO.Replace("'", "''") & "'"
		End If
		If (strOrc.sPBM_AUX1 = Nothing OrElse strOrc.sPBM_AUX1 = String.Empty) Then
			strOrc.sPBM_AUX1 = "NULL"
		Else
			strOrc.sPBM_AUX1 = "'" & strOrc.sPBM_AUX1.Replace("'", "''") & "'"
		End If
		If (strOrc.sPBM_AUX2 = Nothing OrElse strOrc.sPBM_AUX2 = String.Empty) Then
			strOrc.sPBM_AUX2 = "NULL"
		Else
			strOrc.sPBM_AUX2 = "'" & strOrc.sPBM_AUX2.Replace("'", "''") & "'"
		End If
		If (strOrc.sCOD_LOJA_ORIGEM = Nothing OrElse strOrc.sCOD_LOJA_ORIGEM = String.Empty) Then
			strOrc.sCOD_LOJA_ORIGEM = "NULL"
		Else
			strOrc.sCOD_LOJA_ORIGEM = "'" & strOrc.sCOD_LOJA_ORIGEM.Replace("'", "''") & "'"
		End If

		' An existing row is matched on three things: quote number, store, and the calendar day of
		' DTA_ORCAMENTO. CONVERT style 112 yields yyyymmdd, so the stored time of day is ignored.
		' Decimal fields go through the current culture's ToString with commas swapped for dots,
		' so 12,5 becomes 12.5 and SQL reads it as a number. The integers COO, CCF and the day
		' counts are written without quotes. DTA_ULT_ALTERACAO is always set by the server's
		' GETDATE(). The UPDATE branch leaves the key columns and COD_LOJA_ORIGEM untouched.
		Dim _sSql As String = " IF NOT EXISTS(SELECT NRO_ORCAMENTO FROM TB_ORCAMENTOS_REMOTO (NOLOCK) 
 								   WHERE  
 								   NRO_ORCAMENTO = " & strOrc.sNRO_ORCAMENTO & " AND  
 								   CONVERT(VARCHAR,DTA_ORCAMENTO,112) = '" & strOrc.sDTA_ORCAMENTO.Replace("'", "").Substring(0, 8) & "' AND  
 								   COD_LOJA = " & strOrc.sCOD_LOJA & ") 
 BEGIN 
 INSERT INTO TB_ORCAMENTOS_REMOTO(
 NRO_ORCAMENTO,
 DTA_ORCAMENTO,
 COD_LOJA,
 STS_ORCAMENTO,
 COD_ATENDENTE,
 VLR_ORCAMENTO,
 VLR_TROCA,
 PER_DESCONTO,
 PER_SERVICO,
 VLR_SERVICO,
 DTA_ULT_ALTERACAO,
 VLR_TROCO,
 COD_ENTREGADOR,
 COD_TERMINAL,
 TIP_PAGAMENTO,
 COD_CLIENTE,
 COD_DEPENDENTE,
 DTA_DOWN,
 COD_TIPO_DESCONTO,
 DSC_REFERENCIA,
 DSC_OBSERVACAO,
 DSC_ARQUIVO,
 NRO_PEDIDO,
 COD_PBM,
 NRO_AUTORIZACAO,
 NRO_GERADO,
 DSC_COMPROVANTE,
 DSC_MAQUINA,
 NRO_DAV,
 COO,
 CCF,
 FLG_IMPRESSAO,
 NRO_CARTAO,
 PBM_AUX1,
 PBM_AUX2,
 FLG_EXPEDICAO,
 DSC_VEICULO, 
 NRO_DIAS_PRAZO, 
 NRO_DIAS_ENTREGA, 
 COD_LOJA_ORIGEM)
 VALUES(
 " & strOrc.sNRO_ORCAMENTO & ",
 " & strOrc.sDTA_ORCAMENTO & ",
 " & strOrc.sCOD_LOJA & ",
 " & strOrc.sSTS_ORCAMENTO & ",
 " & strOrc.sCOD_ATENDENTE & ",
 " & strOrc.dVLR_ORCAMENTO.ToString.Replace(",", ".") & ",
 " & strOrc.dVLR_TROCA.ToString.Replace(",", ".") & ", 
 " & strOrc.dPER_DESCONTO.ToString.Replace(",", ".") & ",
 " & strOrc.dPER_SERVICO.ToString.Replace(",", ".") & ",
 " & strOrc.dVLR_SERVICO.ToString.Replace(",", ".") & ",
 GETDATE(),
 " & strOrc.dVLR_TROCO.ToString.Replace(",", ".") & ",
 " & strOrc.sCOD_ENTREGADOR & ",
 " & strOrc.sCOD_TERMINAL & ",
 " & strOrc.sTIP_PAGAMENTO & ",
 " & strOrc.sCOD_CLIENTE & ",
 " & strOrc.sCOD_DEPENDENTE & ",
 " & strOrc.sDTA_DOWN & ",
 " & strOrc.sCOD_TIPO_DESCONTO & ",
 " & strOrc.sDSC_REFERENCIA & ",
 " & strOrc.sDSC_OBSERVACAO & ",
 " & strOrc.sDSC_ARQUIVO & ",
 " & strOrc.sNRO_PEDIDO & ",
 " & strOrc.sCOD_PBM & ",
 " & strOrc.sNRO_AUTORIZACAO & ",
 " & strOrc.sNRO_GERADO & ",
 " & strOrc.sDSC_COMPROVANTE & ",
 " & strOrc.sDSC_MAQUINA & ",
 " & strOrc.sNRO_DAV & ",
 " & strOrc.iCOO & ",
 " & strOrc.iCCF & ",
 " & strOrc.sFLG_IMPRESSAO & ",
 " & strOrc.sNRO_CARTAO & ",
 " & strOrc.sPBM_AUX1 & ",
 " & strOrc.sPBM_AUX2 & ",
 " & strOrc.sFLG_EXPEDICAO & ",
 " & strOrc.sDSC_VEICULO & ", 
 " & strOrc.iNRO_DIAS_PRAZO & ", 
 " & strOrc.iNRO_DIAS_ENTREGA & ", 
 " & strOrc.sCOD_LOJA_ORIGEM & ")
 END 
 ELSE 
 BEGIN 
 		UPDATE TB_ORCAMENTOS_REMOTO SET 
 STS_ORCAMENTO =  " & strOrc.sSTS_ORCAMENTO & ",
 COD_ATENDENTE =  " & strOrc.sCOD_ATENDENTE & ",
 VLR_ORCAMENTO =  " & strOrc.dVLR_ORCAMENTO.ToString.Replace(",", ".") & ",
 VLR_TROCA =  " & strOrc.dVLR_TROCA.ToString.Replace(",", ".") & ",
 PER_DESCONTO =  " & strOrc.dPER_DESCONTO.ToString.Replace(",", ".") & ",
 PER_SERVICO =  " & strOrc.dPER_SERVICO.ToString.Replace(",", ".") & ",
 VLR_SERVICO =  " & strOrc.dVLR_SERVICO.ToString.Replace(",", ".") & ",
 DTA_ULT_ALTERACAO = GETDATE() ,
 VLR_TROCO =  " & strOrc.dVLR_TROCO.ToString.Replace(",", ".") & ",
 COD_ENTREGADOR =  " & strOrc.sCOD_ENTREGADOR & ",
 COD_TERMINAL =  " & strOrc.sCOD_TERMINAL & ",
 TIP_PAGAMENTO =  " & strOrc.sTIP_PAGAMENTO & ",
 COD_CLIENTE =  " & strOrc.sCOD_CLIENTE & ",
 COD_DEPENDENTE =  " & strOrc.sCOD_DEPENDENTE & ",
 DTA_DOWN =  " & strOrc.sDTA_DOWN & ",
 COD_TIPO_DESCONTO =  " & strOrc.sCOD_TIPO_DESCONTO & ",
 DSC_REFERENCIA =  " & strOrc.sDSC_REFERENCIA & ",
 DSC_OBSERVACAO =  " & strOrc.sDSC_OBSERVACAO & ",
 DSC_ARQUIVO =  " & strOrc.sDSC_ARQUIVO & ",
 NRO_PEDIDO =  " & strOrc.sNRO_PEDIDO & ",
 COD_PBM =  " & strOrc.sCOD_PBM & ",
 NRO_AUTORIZACAO =  " & strOrc.sNRO_AUTORIZACAO & ",
 NRO_GERADO =  " & strOrc.sNRO_GERADO & ",
 DSC_COMPROVANTE =  " & strOrc.sDSC_COMPROVANTE & ",
 DSC_MAQUINA =  " & strOrc.sDSC_MAQUINA & ",
 NRO_DAV =  " & strOrc.sNRO_DAV & ",
 COO =  " & strOrc.iCOO & ",
 CCF =  " & strOrc.iCCF & ",
 FLG_IMPRESSAO =  " & strOrc.sFLG_IMPRESSAO & ",
 NRO_CARTAO =  " & strOrc.sNRO_CARTAO & ",
 PBM_AUX1 = " & strOrc.sPBM_AUX1 & ",
 PBM_AUX2 =  " & strOrc.sPBM_AUX2 & ",
 FLG_EXPEDICAO =  " & strOrc.sFLG_EXPEDICAO & ",
 DSC_VEICULO= " & strOrc.sDSC_VEICULO & ", 
 NRO_DIAS_PRAZO = " & strOrc.iNRO_DIAS_PRAZO & ", 
 NRO_DIAS_ENTREGA = " & strOrc.iNRO_DIAS_ENTREGA & " 
 WHERE  
 NRO_ORCAMENTO = " & strOrc.sNRO_ORCAMENTO & " And  
 CONVERT(VARCHAR,DTA_ORCAMENTO,112) = '" & strOrc.sDTA_ORCAMENTO.Replace("'", "").Substring(0, 8) & "' AND  
 COD_LOJA = " & strOrc.sCOD_LOJA & " 
 END 
"


		' The caller gets the whole batch as one string. Nothing is executed here.
		Return _sSql
	End Function
	''' <summary>
	''' Deletes only the rows that match all four codes at once: product, alternate code,
	''' manufacturer and store. Each code has its apostrophes doubled before quoting.
	''' </summary>
	Public Shared Function DeletaCodAlternativo(ByVal sCodLoja As String, ByVal sCodProd As String,
															   ByVal sCodAlt As String, ByVal sCodFab As String) As String
		Dim _sSql As String = " DELETE TB_CODIGO_ALTERNATIVO 
 WHERE 
 COD_PRODUTO = '" & Replace(sCodProd, "'", "''") & "' AND 
 COD_ALTERNATIVO = '" & Replace(sCodAlt, "'", "''") & "' AND 
 COD_FABRICANTE = '" & Replace(sCodFab, "'", "''") & "' AND 
 COD_LOJA = '" & Replace(sCodLoja, "'", "''") & "' 
"

		Return _sSql
	End Function
	''' <summary>
	''' Selects pending deletion records from TB_DELETADO for one kind of record. Each kind maps to
	''' a single FLG_DELETADO letter. Every filtered case also requires the store to equal sCodLoja
	''' and DTA_DOWN to be NULL, so only records not yet marked as downloaded come back. If iTipo
	''' matches no Case, the query has no WHERE clause and returns every row.
	''' </summary>
	Public Shared Function DadosDeletado(iTipo As TipoDeletado, Optional bAuxiliar As Boolean = False) As String

		Dim _sSql As String
		Try

			_sSql = " SELECT " &
			" COD_DELETADO, " &
			" FLG_DELETADO, " &
			" DSC_DELETADO, " &
			" COD_AUXILIAR, " &
			" COD_AUXILIAR_1, " &
			" DTA_DELETADO, " &
			" IDE_SEQFIS, " &
			" COD_LOJA " &
			" FROM TB_DELETADO "

			' sCodLoja is not a parameter of this method. Its value from the enclosing scope
			' filters every case. If that value is Nothing, .Trim throws and the Catch below
			' returns an empty string.
			Select Case iTipo
				Case TipoDeletado.BANCO
					_sSql = _sSql & " WHERE " &
					" FLG_DELETADO = 'D' AND " &
					" COD_LOJA = '" & sCodLoja.Trim.Replace("'", "''") & "' " & " AND " &
					" DTA_DOWN IS NULL "

				Case TipoDeletado.CONFIGURACAO
					_sSql = _sSql & " WHERE " &
					" FLG_DELETADO = 'G' AND " &
					" COD_LOJA = '" & sCodLoja.Trim.Replace("'", "''") & "' " & " AND " &
					" DTA_DOWN IS NULL "

				' Credit records are returned only when COD_AUXILIAR holds a non-blank value.
				Case TipoDeletado.CREDIARIO
					_sSql = _sSql & " WHERE " &
					" FLG_DELETADO = 'C' AND " &
					" COD_LOJA = '" & sCodLoja.Trim.Replace("'", "''") & "' AND " &
					" (COD_AUXILIAR IS NOT NULL AND COD_AUXILIAR <> '') AND " &
					" DTA_DOWN IS NULL "

				Case TipoDeletado.FABRICANTE
					_sSql = _sSql & " WHERE " &
					" FLG_DELETADO = 'F' AND " &
					" COD_LOJA = '" & sCodLoja.Trim.Replace("'", "''") & "' AND " &
					" DTA_DOWN IS NULL "

				Case TipoDeletado.FCP
					_sSql = _sSql & " WHERE " &
					" FLG_DELETADO = 'H' AND " &
					" COD_LOJA = '" & sCodLoja.Trim.Replace("'", "''") & "' AND " &
					" DTA_DOWN IS NULL "

				Case TipoDeletado.Grupo_Comissao_Linha
					_sSql = _sSql & " WHERE " &
					" FLG_DELETADO = 'A' AND " &
					" COD_LOJA = '" & sCodLoja.Trim.Replace("'", "''") & "' AND " &
					" DTA_DOWN IS NULL "

				Case TipoDeletado.IMPRESSORA
					_sSql = _sSql & " WHERE 
 FLG_DELETADO = 'I' AND 
 COD_LOJA = '" & sCodLoja.Trim.Replace("'", "''") & "' AND 
 DTA_DOWN IS NULL 
"
				Case TipoDeletado.KIT
					_sSql = _sSql & " WHERE " &
					" FLG_DELETADO = 'K' AND " &
					" COD_LOJA = '" & sCodLoja.Trim.Replace("'", "''") & "' " & " AND " &
					" DTA_DOWN IS NULL "

				Case TipoDeletado.PLANO_DE_CONTA
					_sSql = _sSql & " WHERE " &
					" FLG_DELETADO = 'B' AND " &
					" COD_LOJA = '" & sCodLoja.Trim.Replace("'", "''") & "' " & " AND " &
					" DTA_DOWN IS NULL "

				' Product deletions share flag P and are split by COD_AUXILIAR. Without bAuxiliar,
				' only rows where it is NULL come back. With bAuxiliar, only rows where it is set
				' come back, and only that branch is ordered by DTA_DELETADO, oldest first.
				Case TipoDeletado.PRODUTO
					If bAuxiliar = False Then
						_sSql = _sSql & " WHERE " &
						" FLG_DELETADO = 'P' AND " &
						" COD_LOJA = '" & sCodLoja.Trim.Replace("'", "''") & "' " & " AND " &
						" COD_AUXILIAR IS NULL AND " &
						" DTA_DOWN IS NULL "
					Else
						_sSql = _sSql & " WHERE 
 FLG_DELETADO = 'P' AND 
 COD_LOJA = '" & sCodLoja.Trim.Replace("'", "''") & "' " & " AND 
 COD_AUXILIAR IS NOT NULL AND 
 DTA_DOWN IS NULL 
 ORDER BY DTA_DELETADO 
"
					End If

				' Promotion items and promotions share flag M. This case takes the rows with a
				' non-blank COD_AUXILIAR, and the PROMOCAO case takes the complement: NULL or
				' empty. Together the two cases cover every M row exactly once.
				Case TipoDeletado.PRODUTO_PROMOCAO
					_sSql = _sSql & " WHERE " &
					" FLG_DELETADO = 'M' AND " &
					" COD_LOJA = '" & sCodLoja.Trim.Replace("'", "''") & "' AND " &
					" (COD_AUXILIAR IS NOT NULL AND COD_AUXILIAR <> '') AND " &
					" DTA_DOWN IS NULL "

				Case TipoDeletado.PROMOCAO
					_sSql = _sSql & " WHERE " &
					" FLG_DELETADO = 'M' AND " &
					" COD_LOJA = '" & sCodLoja.Trim.Replace("'", "''") & "' AND " &
					" (COD_AUXILIAR IS NULL OR COD_AUXILIAR = '') AND " &
					" DTA_DOWN IS NULL "

				Case TipoDeletado.TABELAS_AUXILIARES
					_sSql = _sSql & " WHERE " &
					" FLG_DELETADO = 'T' AND " &
					" COD_LOJA = '" & sCodLoja.Trim.Replace("'", "''") & "' " & " AND " &
					" DTA_DOWN IS NULL "

				Case TipoDeletado.USUARIO
					_sSql = _sSql & " WHERE " &
					" FLG_DELETADO = 'U' AND " &
					" COD_LOJA = '" & sCodLoja.Trim.Replace("'", "''") & "' AND " &
					" DTA_DOWN IS NULL "

				Case TipoDeletado.CODIGO_ALTERNATIVO
					_sSql = _sSql & " WHERE " &
					" FLG_DELETADO = 'E' AND " &
					" COD_LOJA = '" & sCodLoja.Trim.Replace("'", "''") & "' AND " &
					" DTA_DOWN IS NULL "


			End Select

		Catch ex As Exception
			' Any failure yields an empty string instead of an exception, so callers must check
			' for empty text before executing it.
			_sSql = String.Empty
		End Try

		Return _sSql
	End Function
	Public Shared Function DeletaAcessos() As String

		Dim _sSql As String
		Try
			_sSql =
			"DELETE TB_ACESSOS  
  WHERE COD_LOJA=@CODLOJA AND COD_USUARIO_SISTEMA=@CODUSUARIOSISTEMA"
		Catch ex As Exception
			_sSql = String.Empty
		End Try

		Return _sSql
	End Function
	Public Shared Function DeletaCep() As String

		' There is no WHERE clause, so the whole postal-code table is emptied.
		Return " DELETE TB_CEP "

	End Function
	''' <summary>
	''' Removes only the classifications that no TB_PRODUTO_BASICO row references. The TOP 1
	''' subquery yields NULL when it finds no match, and that NULL is what selects a row for
	''' deletion.
	''' </summary>
	Public Shared Function DeletaClassificacao() As String

		Return " DELETE TB_CLASSIFICACAO  WHERE (SELECT TOP 1 COD_CLASSIFICACAO FROM TB_PRODUTO_BASICO WHERE COD_CLASSIFICACAO = TB_CLASSIFICACAO.COD_CLASSIFICACAO ) IS NULL"

	End Function
	''' <summary>
	''' Builds one DELETE whose WHERE clause is an OR of conditions, one per row of dtNcm. Each
	''' condition targets a stored classification with the same code but a different description. A
	''' classification whose description already matches is therefore kept. If dtNcm has no rows,
	''' the method returns an empty string instead of a statement.
	''' </summary>
	Public Shared Function DeletaClassificacao(ByVal dtNcm As DataTable) As String

		Dim _sSql As String
		Dim _sDados = New StringBuilder
		Try
			_sSql = String.Empty
			Dim drRow As DataRow
			If dtNcm.Rows.Count > 0 Then
				For i As Integer = 0 To dtNcm.Rows.Count - 1
					drRow = dtNcm.Rows(i)
					' OR goes in only once something has already been appended, so the first
					' condition has no leading operator. With two rows the result is (A) OR (B),
					' each condition on its own line.
					If _sDados.ToString <> String.Empty Then _sDados.Append(" OR ")
					' Both the code and the description come from the row's own columns, with
					' apostrophes doubled. A row lacking either column makes the indexer throw,
					' which the Catch wraps.
					_sDados.AppendLine("(COD_CLASSIFICACAO = '" & drRow("COD_CLASSIFICACAO").ToString.Replace("'", "''") & "' AND DSC_CLASSIFICACAO <> '" & drRow("DSC_CLASSIFICACAO").ToString.Replace("'", "''") & "')")
				Next

				' This check guards against emitting a bare DELETE with an empty WHERE.
				If _sDados.ToString.Trim <> String.Empty Then
					_sSql = " DELETE TB_CLASSIFICACAO 
 WHERE 
" & _sDados.ToString
				End If
			End If
		Catch ex As Exception
			' The original error is rethrown with the method name prepended, so unlike
			' DadosDeletado this overload never hides failures behind an empty string.
			Throw New Exception("Erro DeletaClassificacao(table)" & vbNewLine & ex.Message)
		End Try
		Return _sSql
	End Function
	Public Shared Function DeletaCliente() As String
		' Clears the related client tables first, one statement each and none with a WHERE, and
		' clears TB_CLIENTE last. The result is that every row in all eight tables is removed in a
		' single batch.
		Dim _sSql As String = " DELETE TB_CLI_OBS 
 DELETE TB_LINHA_BLOQUEADA 
 DELETE TB_CONTATO 
 DELETE TB_ENDERECOS 
 DELETE TB_BRINDE 
 DELETE TB_CONSUMIDOR_SEC 
 DELETE TB_CONSUMIDOR_PRINC 
 DELETE TB_CLIENTE 
"

		Return _sSql

	End Function
End Class
