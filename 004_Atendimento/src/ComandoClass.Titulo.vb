' Builds T-SQL batch text for recording sale titles and financial titles. It runs nothing itself:
' each method returns the SQL text, or an empty string if an exception occurs while building it.
' InsertTituloVenda produces a guarded insert that adds a TB_TITULO_VENDA row only when no row
' with the same seven key values exists. InsertTituloFinanceiro produces an insert into
' TB_TITULO_FINANCEIRO, sometimes preceded by a DECLARE/SELECT that works out the next title
' number. That text refers to @CODLOJA and, for service titles, to @NROVENDA and @DTAHRAVENDA, so
' the caller must declare and set these earlier in the same batch.
Imports Almevik

Partial Public Class ComandoClass

    ''' <summary>
    ''' Doubles single quotes in the seven key fields and splices them into an IF NOT EXISTS ...
    ''' INSERT pair that uses the same values for both the check and the insert. For example, an
    ''' sNRO_TITULO of 12'3 is emitted as '12''3'. Calling this again with identical values
    ''' therefore adds nothing.
    ''' </summary>
    Public Shared Function InsertTituloVenda(ByVal strTitVda As ClassEstrutura.TB_TITULO_VENDA) As String
        Dim sSql As String = Nothing
        Try
            ' A Nothing field becomes an empty string rather than SQL NULL, so both the check and
            ' the insert use ''. The equality test in the WHERE clause can then match rows this
            ' method wrote earlier, since a comparison against NULL never matches.
            If strTitVda.sCOD_CLIENTE Is Nothing Then strTitVda.sCOD_CLIENTE = String.Empty Else strTitVda.sCOD_CLIENTE = strTitVda.sCOD_CLIENTE.Replace("'", "''")
            If strTitVda.sCOD_CONSUMIDOR Is Nothing Then strTitVda.sCOD_CONSUMIDOR = String.Empty Else strTitVda.sCOD_CONSUMIDOR = strTitVda.sCOD_CONSUMIDOR.Replace("'", "''")
            If strTitVda.sCOD_LOJA Is Nothing Then strTitVda.sCOD_LOJA = String.Empty Else strTitVda.sCOD_LOJA = strTitVda.sCOD_LOJA.Replace("'", "''")
            If strTitVda.sDTA_GERACAO_TITULO Is Nothing Then strTitVda.sDTA_GERACAO_TITULO = String.Empty Else strTitVda.sDTA_GERACAO_TITULO = strTitVda.sDTA_GERACAO_TITULO.Replace("'", "''")
            If strTitVda.sDTA_HRA_VENDA Is Nothing Then strTitVda.sDTA_HRA_VENDA = String.Empty Else strTitVda.sDTA_HRA_VENDA = strTitVda.sDTA_HRA_VENDA.Replace("'", "''")
            If strTitVda.sNRO_TITULO Is Nothing Then strTitVda.sNRO_TITULO = String.Empty Else strTitVda.sNRO_TITULO = strTitVda.sNRO_TITULO.Replace("'", "''")
            If strTitVda.sNRO_VENDA Is Nothing Then strTitVda.sNRO_VENDA = String.Empty Else strTitVda.sNRO_VENDA = strTitVda.sNRO_VENDA.Replace("'", "''")

            ' The existence check compares all seven columns. A row that differs in any one of
            ' them, even only in DTA_HRA_VENDA, counts as new and is inserted.
            sSql = " IF NOT EXISTS(SELECT NRO_TITULO FROM TB_TITULO_VENDA (NOLOCK) 
								where 
								NRO_TITULO = '" & strTitVda.sNRO_TITULO & "' AND 
								DTA_GERACAO_TITULO = '" & strTitVda.sDTA_GERACAO_TITULO & "' AND 
								COD_CLIENTE = '" & strTitVda.sCOD_CLIENTE & "' AND 
								COD_CONSUMIDOR = '" & strTitVda.sCOD_CONSUMIDOR & "' AND 
								NRO_VENDA = '" & strTitVda.sNRO_VENDA & "' AND 
								DTA_HRA_VENDA = '" & strTitVda.sDTA_HRA_VENDA & "' AND 
								COD_LOJA = '" & strTitVda.sCOD_LOJA & "' ) 
 BEGIN 
		INSERT INTO TB_TITULO_VENDA( 
					NRO_TITULO, 
					DTA_GERACAO_TITULO, 
					COD_CLIENTE, 
					COD_CONSUMIDOR, 
					NRO_VENDA, 
					DTA_HRA_VENDA, 
					COD_LOJA) 
					VALUES( 
					'" & strTitVda.sNRO_TITULO & "', 
					'" & strTitVda.sDTA_GERACAO_TITULO & "', 
					'" & strTitVda.sCOD_CLIENTE & "', 
					'" & strTitVda.sCOD_CONSUMIDOR & "', 
					'" & strTitVda.sNRO_VENDA & "', 
					'" & strTitVda.sDTA_HRA_VENDA & "', 
					'" & strTitVda.sCOD_LOJA & "' ) 
 END 
"
        Catch ex As Exception
            ' An empty result is the failure signal, so callers must test for it before adding the
            ' text to a batch.
            sSql = String.Empty
        End Try
        Return sSql
    End Function

    ''' <summary>
    ''' Returns the text of an insert for one financial title. When no title number is supplied, the
    ''' text also computes the next free number per store and related code. icount keeps the
    ''' generated variable name distinct, so several results can be joined into one batch without
    ''' declaring the same variable twice.
    ''' </summary>
    Public Shared Function InsertTituloFinanceiro(ByVal strTitulo As ClassEstrutura.TB_TITULO_FINANCEIRO, ByVal icount As String) As String
        Dim sSql As String = Nothing
        Dim sSqlNroTitulo As String = "@NROTITULOFINANCEIRO" & icount & strTitulo.sFLG_TITULO_FINANCEIRO
        Try
            ' The DECLARE block is added only when a number must be generated. Starting from empty
            ' lets the later appends yield a bare INSERT in the other case.
            sSql = String.Empty

            ' Same pattern for every optional text field: Nothing or empty becomes the unquoted
            ' keyword NULL, and anything else is wrapped in quotes with inner quotes doubled. For
            ' example, O'Neil becomes 'O''Neil'. After this step each field can be dropped
            ' straight into VALUES without adding quotes.
            If strTitulo.sCOD_BAIXA Is Nothing OrElse strTitulo.sCOD_BAIXA = String.Empty Then strTitulo.sCOD_BAIXA = "NULL" Else strTitulo.sCOD_BAIXA = "'" & strTitulo.sCOD_BAIXA.Replace("'", "''") & "'"
            If strTitulo.sCOD_BANCO Is Nothing OrElse strTitulo.sCOD_BANCO = String.Empty Then strTitulo.sCOD_BANCO = "NULL" Else strTitulo.sCOD_BANCO = "'" & strTitulo.sCOD_BANCO.Replace("'", "''") & "'"
            If strTitulo.sCOD_CAIXA Is Nothing OrElse strTitulo.sCOD_CAIXA = String.Empty Then strTitulo.sCOD_CAIXA = "NULL" Else strTitulo.sCOD_CAIXA = "'" & strTitulo.sCOD_CAIXA.Replace("'", "''") & "'"
            If strTitulo.sCOD_ESTADO_TITULO Is Nothing OrElse strTitulo.sCOD_ESTADO_TITULO = String.Empty Then strTitulo.sCOD_ESTADO_TITULO = "NULL" Else strTitulo.sCOD_ESTADO_TITULO = "'" & strTitulo.sCOD_ESTADO_TITULO.Replace("'", "''") & "'"
            If strTitulo.sCOD_MOTIVO_ESTORNO Is Nothing OrElse strTitulo.sCOD_MOTIVO_ESTORNO = String.Empty Then strTitulo.sCOD_MOTIVO_ESTORNO = "NULL" Else strTitulo.sCOD_MOTIVO_ESTORNO = "'" & strTitulo.sCOD_MOTIVO_ESTORNO.Replace("'", "''") & "'"
            If strTitulo.sCOD_PLANO_CONTAS Is Nothing OrElse strTitulo.sCOD_PLANO_CONTAS = String.Empty Then strTitulo.sCOD_PLANO_CONTAS = "NULL" Else strTitulo.sCOD_PLANO_CONTAS = "'" & strTitulo.sCOD_PLANO_CONTAS.Replace("'", "''") & "'"
            ' COD_RELACIONADO never becomes NULL. Both Nothing and empty end up as '', because the
            ' value is also used in the WHERE equality of the numbering query, where NULL would
            ' match no rows.
            If strTitulo.sCOD_RELACIONADO Is Nothing Then strTitulo.sCOD_RELACIONADO = "''" Else strTitulo.sCOD_RELACIONADO = "'" & strTitulo.sCOD_RELACIONADO.Replace("'", "''") & "'"
            If strTitulo.sCOD_SALDO Is Nothing OrElse strTitulo.sCOD_SALDO = String.Empty Then strTitulo.sCOD_SALDO = "NULL" Else strTitulo.sCOD_SALDO = "'" & strTitulo.sCOD_SALDO.Replace("'", "''") & "'"
            If strTitulo.sCOD_TIPO_DOCUMENTO Is Nothing OrElse strTitulo.sCOD_TIPO_DOCUMENTO = String.Empty Then strTitulo.sCOD_TIPO_DOCUMENTO = "NULL" Else strTitulo.sCOD_TIPO_DOCUMENTO = "'" & strTitulo.sCOD_TIPO_DOCUMENTO.Replace("'", "''") & "'"
            If strTitulo.sDDD_TELEFONE Is Nothing OrElse strTitulo.sDDD_TELEFONE = String.Empty Then strTitulo.sDDD_TELEFONE = "NULL" Else strTitulo.sDDD_TELEFONE = "'" & strTitulo.sDDD_TELEFONE.Replace("'", "''") & "'"
            If strTitulo.sDSC_CARTAO Is Nothing OrElse strTitulo.sDSC_CARTAO = String.Empty Then strTitulo.sDSC_CARTAO = "NULL" Else strTitulo.sDSC_CARTAO = "'" & strTitulo.sDSC_CARTAO.Replace("'", "''") & "'"
            If strTitulo.sDSC_OBSERVACAO Is Nothing OrElse strTitulo.sDSC_OBSERVACAO = String.Empty Then strTitulo.sDSC_OBSERVACAO = "NULL" Else strTitulo.sDSC_OBSERVACAO = "'" & strTitulo.sDSC_OBSERVACAO.Replace("'", "''") & "'"
            If strTitulo.sDTA_EMISSAO Is Nothing OrElse strTitulo.sDTA_EMISSAO = String.Empty Then strTitulo.sDTA_EMISSAO = "NULL" Else strTitulo.sDTA_EMISSAO = "'" & strTitulo.sDTA_EMISSAO.Replace("'", "''") & "'"
            If strTitulo.sDTA_PAGAMENTO_ANTERIOR Is Nothing OrElse strTitulo.sDTA_PAGAMENTO_ANTERIOR = String.Empty Then strTitulo.sDTA_PAGAMENTO_ANTERIOR = "NULL" Else strTitulo.sDTA_PAGAMENTO_ANTERIOR = "'" & strTitulo.sDTA_PAGAMENTO_ANTERIOR.Replace("'", "''") & "'"
            If strTitulo.sDTA_TITULO_FINANCEIRO Is Nothing OrElse strTitulo.sDTA_TITULO_FINANCEIRO = String.Empty Then strTitulo.sDTA_TITULO_FINANCEIRO = "NULL" Else strTitulo.sDTA_TITULO_FINANCEIRO = "'" & strTitulo.sDTA_TITULO_FINANCEIRO.Replace("'", "''") & "'"
            If strTitulo.sDTA_VENCIMENTO Is Nothing OrElse strTitulo.sDTA_VENCIMENTO = String.Empty Then strTitulo.sDTA_VENCIMENTO = "NULL" Else strTitulo.sDTA_VENCIMENTO = "'" & strTitulo.sDTA_VENCIMENTO.Replace("'", "''") & "'"
            If strTitulo.sDTA_PAGAMENTO Is Nothing OrElse strTitulo.sDTA_PAGAMENTO = String.Empty Then strTitulo.sDTA_PAGAMENTO = "NULL" Else strTitulo.sDTA_PAGAMENTO = "'" & strTitulo.sDTA_PAGAMENTO.Replace("'", "''") & "'"
            If strTitulo.sFLG_CTA Is Nothing OrElse strTitulo.sFLG_CTA = String.Empty Then strTitulo.sFLG_CTA = "NULL" Else strTitulo.sFLG_CTA = "'" & strTitulo.sFLG_CTA.Replace("'", "''") & "'"
            If strTitulo.sFLG_DATA_FIXA Is Nothing OrElse strTitulo.sFLG_DATA_FIXA = String.Empty Then strTitulo.sFLG_DATA_FIXA = "NULL" Else strTitulo.sFLG_DATA_FIXA = "'" & strTitulo.sFLG_DATA_FIXA.Replace("'", "''") & "'"
            If strTitulo.sFLG_PAGAMENTO Is Nothing OrElse strTitulo.sFLG_PAGAMENTO = String.Empty Then strTitulo.sFLG_PAGAMENTO = "NULL" Else strTitulo.sFLG_PAGAMENTO = "'" & strTitulo.sFLG_PAGAMENTO.Replace("'", "''") & "'"
            If strTitulo.sFLG_SERVICO Is Nothing OrElse strTitulo.sFLG_SERVICO = String.Empty Then strTitulo.sFLG_SERVICO = "NULL" Else strTitulo.sFLG_SERVICO = "'" & strTitulo.sFLG_SERVICO.Replace("'", "''") & "'"
            If strTitulo.sFLG_TITULO_FINANCEIRO Is Nothing OrElse strTitulo.sFLG_TITULO_FINANCEIRO = String.Empty Then strTitulo.sFLG_TITULO_FINANCEIRO = "NULL" Else strTitulo.sFLG_TITULO_FINANCEIRO = "'" & strTitulo.sFLG_TITULO_FINANCEIRO.Replace("'", "''") & "'"
            If strTitulo.sNRO_AGENCIA Is Nothing OrElse strTitulo.sNRO_AGENCIA = String.Empty Then strTitulo.sNRO_AGENCIA = "NULL" Else strTitulo.sNRO_AGENCIA = "'" & strTitulo.sNRO_AGENCIA.Replace("'", "''") & "'"
            If strTitulo.sNRO_AUTORIZACAO Is Nothing OrElse strTitulo.sNRO_AUTORIZACAO = String.Empty Then strTitulo.sNRO_AUTORIZACAO = "NULL" Else strTitulo.sNRO_AUTORIZACAO = "'" & strTitulo.sNRO_AUTORIZACAO.Replace("'", "''") & "'"
            If strTitulo.sNRO_CHEQUE Is Nothing OrElse strTitulo.sNRO_CHEQUE = String.Empty Then strTitulo.sNRO_CHEQUE = "NULL" Else strTitulo.sNRO_CHEQUE = "'" & strTitulo.sNRO_CHEQUE.Replace("'", "''") & "'"
            If strTitulo.sNRO_CONTA Is Nothing OrElse strTitulo.sNRO_CONTA = String.Empty Then strTitulo.sNRO_CONTA = "NULL" Else strTitulo.sNRO_CONTA = "'" & strTitulo.sNRO_CONTA.Replace("'", "''") & "'"
            If strTitulo.sNRO_DOCUMENTO Is Nothing OrElse strTitulo.sNRO_DOCUMENTO = String.Empty Then strTitulo.sNRO_DOCUMENTO = "NULL" Else strTitulo.sNRO_DOCUMENTO = "'" & strTitulo.sNRO_DOCUMENTO.Replace("'", "''") & "'"
            If strTitulo.sNRO_DOCUMENTO_PAGO Is Nothing OrElse strTitulo.sNRO_DOCUMENTO_PAGO = String.Empty Then strTitulo.sNRO_DOCUMENTO_PAGO = "NULL" Else strTitulo.sNRO_DOCUMENTO_PAGO = "'" & strTitulo.sNRO_DOCUMENTO_PAGO.Replace("'", "''") & "'"
            If strTitulo.sNRO_CGCPF Is Nothing OrElse strTitulo.sNRO_CGCPF = String.Empty Then strTitulo.sNRO_CGCPF = "NULL" Else strTitulo.sNRO_CGCPF = "'" & strTitulo.sNRO_CGCPF.Replace("'", "''") & "'"
            If strTitulo.sNRO_CONTROLE Is Nothing OrElse strTitulo.sNRO_CONTROLE = String.Empty Then strTitulo.sNRO_CONTROLE = "NULL" Else strTitulo.sNRO_CONTROLE = "'" & strTitulo.sNRO_CONTROLE.Replace("'", "''") & "'"
            If strTitulo.sNRO_PEDIDO Is Nothing OrElse strTitulo.sNRO_PEDIDO = String.Empty Then strTitulo.sNRO_PEDIDO = "NULL" Else strTitulo.sNRO_PEDIDO = "'" & strTitulo.sNRO_PEDIDO.Replace("'", "''") & "'"
            If strTitulo.sNRO_PRACA Is Nothing OrElse strTitulo.sNRO_PRACA = String.Empty Then strTitulo.sNRO_PRACA = "NULL" Else strTitulo.sNRO_PRACA = "'" & strTitulo.sNRO_PRACA.Replace("'", "''") & "'"
            If strTitulo.sNRO_TELEFONE Is Nothing OrElse strTitulo.sNRO_TELEFONE = String.Empty Then strTitulo.sNRO_TELEFONE = "NULL" Else strTitulo.sNRO_TELEFONE = "'" & strTitulo.sNRO_TELEFONE.Replace("'", "''") & "'"
            If strTitulo.sNRO_TITULO_BANCARIO Is Nothing OrElse strTitulo.sNRO_TITULO_BANCARIO = String.Empty Then strTitulo.sNRO_TITULO_BANCARIO = "NULL" Else strTitulo.sNRO_TITULO_BANCARIO = "'" & strTitulo.sNRO_TITULO_BANCARIO.Replace("'", "''") & "'"
            If strTitulo.sNRO_TITULO_GERADO Is Nothing OrElse strTitulo.sNRO_TITULO_GERADO = String.Empty Then strTitulo.sNRO_TITULO_GERADO = "NULL" Else strTitulo.sNRO_TITULO_GERADO = "'" & strTitulo.sNRO_TITULO_GERADO.Replace("'", "''") & "'"
            If strTitulo.sSTS_TITULO_FINANCEIRO Is Nothing OrElse strTitulo.sSTS_TITULO_FINANCEIRO = String.Empty Then strTitulo.sSTS_TITULO_FINANCEIRO = "NULL" Else strTitulo.sSTS_TITULO_FINANCEIRO = "'" & strTitulo.sSTS_TITULO_FINANCEIRO.Replace("'", "''") & "'"

            ' With no number supplied, the emitted SQL takes the largest purely numeric
            ' NRO_TITULO_FINANCEIRO for this store and related code and adds one. The comma and
            ' dot filters keep values such as 1,5 or 2.0 away from CONVERT(BIGINT). For example,
            ' existing values 7, 12 and A3 give 13. With no matching rows, MAX is NULL, ISNULL
            ' turns it into 0, and the first title becomes 1.
            If strTitulo.sNRO_TITULO_FINANCEIRO Is Nothing OrElse strTitulo.sNRO_TITULO_FINANCEIRO = String.Empty Then
                sSql = "    DECLARE " & sSqlNroTitulo & " AS VARCHAR(15)
    SELECT " & sSqlNroTitulo & "=(SELECT ISNULL((SELECT ISNULL(MAX(CONVERT(BIGINT,NRO_TITULO_FINANCEIRO)),0) + 1 FROM TB_TITULO_FINANCEIRO
 WHERE 
 COD_LOJA=@CODLOJA AND 
 COD_RELACIONADO=" & strTitulo.sCOD_RELACIONADO & " AND 
 ISNUMERIC(NRO_TITULO_FINANCEIRO) = 1 AND 
 CHARINDEX(',',NRO_TITULO_FINANCEIRO,1) = 0 AND 
 CHARINDEX('.',NRO_TITULO_FINANCEIRO,1) = 0),0) AS NRO_TITULO_FINANCEIRO)
"
            Else
                ' sSqlNroTitulo now holds a quoted literal instead of a variable name, so the
                ' VALUES list below uses it unchanged in both branches. sSql stays empty here, so
                ' no DECLARE is emitted.
                sSqlNroTitulo = "'" & strTitulo.sNRO_TITULO_FINANCEIRO.Replace("'", "''") & "'"
            End If

            ' The column list and the values must stay in the same order, including the three
            ' values added conditionally below. Decimal amounts go through ToString in the current
            ' culture, and commas are then swapped for dots so SQL reads them as decimal literals;
            ' for example, 1234,5 becomes 1234.5. Integer fields are spliced as they are.
            sSql = sSql & "      INSERT INTO TB_TITULO_FINANCEIRO (
            NRO_TITULO_FINANCEIRO,
            COD_RELACIONADO,
            COD_LOJA,
            DTA_TITULO_FINANCEIRO,
            DTA_VENCIMENTO,
            DTA_PAGAMENTO,
            STS_TITULO_FINANCEIRO,
            COD_CAIXA,
            DSC_OBSERVACAO,
            VLR_PAGAMENTO,
            VLR_DESCONTO,
            COD_PLANO_CONTAS,
            NRO_TITULO_GERADO,
            VLR_TITULO,
            VLR_JUROS,
            VLR_ACRESCIMO,
            VLR_ENCARGOS,
            COD_ESTADO_TITULO,
            NRO_TITULO_BANCARIO,
            NRO_PEDIDO,
            VLR_PEDIDO,
            FLG_DATA_FIXA,
            DTA_PAGAMENTO_ANTERIOR,
            DTA_EMISSAO,
            NRO_CGCPF,
            COD_BANCO,
            NRO_DOCUMENTO_PAGO,
            NRO_PARCELA,
            NRO_PARCELA_ATUAL,
            NRO_PERIODO,
            FLG_CTA,
            FLG_SERVICO,
            COD_SALDO,
            COD_BAIXA,
            NRO_PAGAMENTO,
            DTA_HRA_MOVIMENTACAO,
            NRO_DOCUMENTO,
            IDE_SEQFIS,
            FLG_TITULO_FINANCEIRO,
            NRO_AGENCIA,
            NRO_CHEQUE,
            NRO_CONTA,
            NRO_AUTORIZACAO,
            NRO_PRACA,
            COD_TIPO_DOCUMENTO,
            DDD_TELEFONE,
            NRO_TELEFONE,
            DSC_CARTAO,
            NRO_CONTROLE,
            COD_MOTIVO_ESTORNO,
            FLG_PAGAMENTO
         ) VALUES (
 				" & sSqlNroTitulo & ", 
 				" & strTitulo.sCOD_RELACIONADO & ",
 				@CODLOJA, 
 				" & strTitulo.sDTA_TITULO_FINANCEIRO & ", 
 				" & strTitulo.sDTA_VENCIMENTO & ", 
 				" & strTitulo.sDTA_PAGAMENTO & ", 
 				" & strTitulo.sSTS_TITULO_FINANCEIRO & ", 
 				" & strTitulo.sCOD_CAIXA & ", 
 				" & strTitulo.sDSC_OBSERVACAO & ", 
 				" & strTitulo.dVLR_PAGAMENTO.ToString.Replace(",", ".") & ", 
 				" & strTitulo.dVLR_DESCONTO.ToString.Replace(",", ".") & ", 
 				" & strTitulo.sCOD_PLANO_CONTAS & ", 
 				" & strTitulo.sNRO_TITULO_GERADO & ", 
 				" & strTitulo.dVLR_TITULO.ToString.Replace(",", ".") & ", 
 				" & strTitulo.dVLR_JUROS.ToString.Replace(",", ".") & ", 
 				" & strTitulo.dVLR_ACRESCIMO.ToString.Replace(",", ".") & ", 
 				" & strTitulo.dVLR_ENCARGOS.ToString.Replace(",", ".") & ", 
 				" & strTitulo.sCOD_ESTADO_TITULO & ", 
 				" & strTitulo.sNRO_TITULO_BANCARIO & ", 
 				" & strTitulo.sNRO_PEDIDO & ", 
 				" & strTitulo.dVLR_PEDIDO.ToString.Replace(",", ".") & ", 
 				" & strTitulo.sFLG_DATA_FIXA & ", 
 				" & strTitulo.sDTA_PAGAMENTO_ANTERIOR & ", 
 				" & strTitulo.sDTA_EMISSAO & ", 
 				" & strTitulo.sNRO_CGCPF & ", 
 				" & strTitulo.sCOD_BANCO & ", 
 				" & strTitulo.sNRO_DOCUMENTO_PAGO & ", 
 				" & strTitulo.iNRO_PARCELA & ", 
 				" & strTitulo.iNRO_PARCELA_ATUAL & ", 
 				" & strTitulo.iNRO_PERIODO & ", 
 				" & strTitulo.sFLG_CTA & ", 
 				" & strTitulo.sFLG_SERVICO & ", 
 				" & strTitulo.sCOD_SALDO & ", 
 				" & strTitulo.sCOD_BAIXA & ",
"
            If strTitulo.sFLG_SERVICO = "NULL" Then
                sSql &= "            NULL, NULL, NULL,"
            Else
                sSql = sSql & "            @NROVENDA, @DTAHRAVENDA," & strTitulo.sNRO_DOCUMENTO & ", 
"
            End If

            ' The last 14 values, IDE_SEQFIS through FLG_PAGAMENTO, match the final 14 columns of
            ' the list. Only iIDE_SEQFIS is spliced unquoted as a number.
            sSql = sSql & " 				" & strTitulo.iIDE_SEQFIS & ", 
 				" & strTitulo.sFLG_TITULO_FINANCEIRO & ", 
 				" & strTitulo.sNRO_AGENCIA & ", 
 				" & strTitulo.sNRO_CHEQUE & ", 
 				" & strTitulo.sNRO_CONTA & ", 
 				" & strTitulo.sNRO_AUTORIZACAO & ", 
 				" & strTitulo.sNRO_PRACA & ", 
 				" & strTitulo.sCOD_TIPO_DOCUMENTO & ", 
 				" & strTitulo.sDDD_TELEFONE & ", 
 				" & strTitulo.sNRO_TELEFONE & ", 
 				" & strTitulo.sDSC_CARTAO & ", 
 				" & strTitulo.sNRO_CONTROLE & ", 
 				" & strTitulo.sCOD_MOTIVO_ESTORNO & ", 
 				" & strTitulo.sFLG_PAGAMENTO & ")
"
        Catch ex As Exception
            ' Any partly built text, including a DECLARE that was already added, is discarded, so
            ' the caller receives either the whole statement or nothing.
            sSql = String.Empty
        End Try
        ' The result is either DECLARE, SELECT and INSERT together, or the INSERT alone. It cannot
        ' run without the caller's @CODLOJA, and for service titles it also needs @NROVENDA and
        ' @DTAHRAVENDA.
        Return sSql
    End Function

End Class
