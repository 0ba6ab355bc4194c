' Builds SQL Server batch text that writes rows of TB_TITULO_FINANCEIRO and returns it as a
' string; neither method opens a connection or runs anything. Each method first rewrites its text
' inputs through SqlTexto. It then concatenates them into one IF NOT EXISTS … INSERT … ELSE …
' UPDATE batch, so a single execution either creates the title or changes the row that matches the
' same key columns. InsertTitulo takes a whole TB_TITULO_FINANCEIRO record and rewrites nearly
' every column of an existing row. InsertTituloSangria takes loose parameters, inserts a smaller
' column set and, when the row exists, sets status 'Q' and appends a note built from the caixa and
' loja values.
Partial Public Class ClassCommand
    ''' <summary>
    ''' The lookup key is DTA_HRA_MOVIMENTACAO, the day of DTA_TITULO_FINANCEIRO, COD_LOJA,
    ''' COD_RELACIONADO, FLG_TITULO_FINANCEIRO, NRO_PAGAMENTO, NRO_PARCELA_ATUAL and IDE_SEQFIS.
    ''' That key is written out again in the existence test, in the status subquery (in a looser
    ''' form) and in the UPDATE's WHERE, so a change to it must be made in all three places. On any
    ''' exception while building, the function returns String.Empty, so callers must treat an empty
    ''' result as failure and not execute it.
    ''' </summary>
    Public Shared Function InsertTitulo(ByVal strTitulo As ClassEstrutura.TB_TITULO_FINANCEIRO) As String
        'carrega o comando
        Dim strCOMMAND As String

        ' Everything below runs inside the Try, so a failure anywhere ends in the Catch instead of
        ' propagating. One example is a date shorter than eight characters reaching Substring.
        Try
            ' Text fields are overwritten on strTitulo before any SQL is built, and every
            ' concatenation below reads the rewritten values. Most of them get their surrounding
            ' single quotes at the point of use in the SQL text, not here.
            strTitulo.sCOD_BAIXA = SqlTexto(strTitulo.sCOD_BAIXA)
            strTitulo.sCOD_BANCO = SqlTexto(strTitulo.sCOD_BANCO)
            strTitulo.sCOD_CAIXA = SqlTexto(strTitulo.sCOD_CAIXA)
            strTitulo.sCOD_ESTADO_TITULO = SqlTexto(strTitulo.sCOD_ESTADO_TITULO)
            ' sCOD_LOJA is a key column. Its prepared form appears in the existence test, the
            ' status subquery and the UPDATE's WHERE, so it must equal the stored value for the
            ' row to be found.
            strTitulo.sCOD_LOJA = SqlTexto(strTitulo.sCOD_LOJA)
            ' sCOD_MOTIVO_ESTORNO is one of three fields that may be absent. Nothing or an empty
            ' string becomes the bare keyword NULL, and any other value gets its quotes here. That
            ' is why the INSERT and UPDATE embed it without quotes. Example: an empty value puts
            ' NULL in the VALUES list, while a code 12 puts '12'.
            If strTitulo.sCOD_MOTIVO_ESTORNO Is Nothing OrElse strTitulo.sCOD_MOTIVO_ESTORNO = String.Empty Then
                strTitulo.sCOD_MOTIVO_ESTORNO = "NULL"
            Else
                strTitulo.sCOD_MOTIVO_ESTORNO = "'" & strTitulo.sCOD_MOTIVO_ESTORNO & "'"
            End If
            strTitulo.sCOD_PLANO_CONTAS = SqlTexto(strTitulo.sCOD_PLANO_CONTAS)
            ' sCOD_RELACIONADO is also part of every row lookup in this method. It is written by
            ' the INSERT but never by the UPDATE, so an existing row keeps its stored value.
            strTitulo.sCOD_RELACIONADO = SqlTexto(strTitulo.sCOD_RELACIONADO)
            strTitulo.sCOD_SALDO = SqlTexto(strTitulo.sCOD_SALDO)
            strTitulo.sCOD_TIPO_DOCUMENTO = SqlTexto(strTitulo.sCOD_TIPO_DOCUMENTO)
            strTitulo.sDDD_TELEFONE = SqlTexto(strTitulo.sDDD_TELEFONE)
            strTitulo.sDSC_CARTAO = SqlTexto(strTitulo.sDSC_CARTAO)
            strTitulo.sDSC_OBSERVACAO = SqlTexto(strTitulo.sDSC_OBSERVACAO)
            ' Unlike sDTA_PAGAMENTO and sDTA_PAGAMENTO_ANTERIOR, this date and the other SqlTexto
            ' dates are always emitted between quotes, so this code never writes NULL into those
            ' columns.
            strTitulo.sDTA_EMISSAO = SqlTexto(strTitulo.sDTA_EMISSAO)
            ' sDTA_HRA_MOVIMENTACAO is used at two precisions. The existence test and the UPDATE's
            ' WHERE compare it whole. The status subquery cuts it to its first eight characters,
            ' so the value must begin with the date in the yyyyMMdd form that CONVERT style 112
            ' produces.
            strTitulo.sDTA_HRA_MOVIMENTACAO = SqlTexto(strTitulo.sDTA_HRA_MOVIMENTACAO)
            ' Same NULL rule as sCOD_MOTIVO_ESTORNO. An empty payment date stores NULL in
            ' DTA_PAGAMENTO on insert, and on update it clears any payment date already stored in
            ' the row.
            If strTitulo.sDTA_PAGAMENTO Is Nothing OrElse strTitulo.sDTA_PAGAMENTO = String.Empty Then
                strTitulo.sDTA_PAGAMENTO = "NULL"
            Else
                strTitulo.sDTA_PAGAMENTO = "'" & strTitulo.sDTA_PAGAMENTO & "'"
            End If
            ' DTA_PAGAMENTO_ANTERIOR follows the same rule: an empty value sets the column to NULL
            ' on both the insert and the update paths.
            If strTitulo.sDTA_PAGAMENTO_ANTERIOR Is Nothing OrElse strTitulo.sDTA_PAGAMENTO_ANTERIOR = String.Empty Then
                strTitulo.sDTA_PAGAMENTO_ANTERIOR = "NULL"
            Else
                strTitulo.sDTA_PAGAMENTO_ANTERIOR = "'" & strTitulo.sDTA_PAGAMENTO_ANTERIOR & "'"
            End If
            ' sDTA_TITULO_FINANCEIRO is later cut with Substring(0, 8) and compared with
            ' CONVERT(VARCHAR, DTA_TITULO_FINANCEIRO, 112), which yields yyyyMMdd. The value must
            ' therefore start with those eight digits, or the row is never matched. With fewer
            ' than eight characters, Substring throws and the function returns String.Empty.
            strTitulo.sDTA_TITULO_FINANCEIRO = SqlTexto(strTitulo.sDTA_TITULO_FINANCEIRO)
            strTitulo.sDTA_VENCIMENTO = SqlTexto(strTitulo.sDTA_VENCIMENTO)
            strTitulo.sFLG_CTA = SqlTexto(strTitulo.sFLG_CTA)
            strTitulo.sFLG_DATA_FIXA = SqlTexto(strTitulo.sFLG_DATA_FIXA)
            strTitulo.sFLG_PAGAMENTO = SqlTexto(strTitulo.sFLG_PAGAMENTO)
            strTitulo.sFLG_SERVICO = SqlTexto(strTitulo.sFLG_SERVICO)
            ' sFLG_TITULO_FINANCEIRO is a key column that the UPDATE also writes. The value it
            ' writes is the same one used in the WHERE, so the stored value does not change.
            strTitulo.sFLG_TITULO_FINANCEIRO = SqlTexto(strTitulo.sFLG_TITULO_FINANCEIRO)
            strTitulo.sNRO_AGENCIA = SqlTexto(strTitulo.sNRO_AGENCIA)
            strTitulo.sNRO_AUTORIZACAO = SqlTexto(strTitulo.sNRO_AUTORIZACAO)
            strTitulo.sNRO_CGCPF = SqlTexto(strTitulo.sNRO_CGCPF)
            strTitulo.sNRO_CHEQUE = SqlTexto(strTitulo.sNRO_CHEQUE)
            strTitulo.sNRO_CONTA = SqlTexto(strTitulo.sNRO_CONTA)
            strTitulo.sNRO_CONTROLE = SqlTexto(strTitulo.sNRO_CONTROLE)
            strTitulo.sNRO_DOCUMENTO = SqlTexto(strTitulo.sNRO_DOCUMENTO)
            strTitulo.sNRO_DOCUMENTO_PAGO = SqlTexto(strTitulo.sNRO_DOCUMENTO_PAGO)
            ' sNRO_PAGAMENTO is likewise both a lookup key and a SET target, so the UPDATE can
            ' only write back the value that found the row.
            strTitulo.sNRO_PAGAMENTO = SqlTexto(strTitulo.sNRO_PAGAMENTO)
            strTitulo.sNRO_PEDIDO = SqlTexto(strTitulo.sNRO_PEDIDO)
            strTitulo.sNRO_PRACA = SqlTexto(strTitulo.sNRO_PRACA)
            strTitulo.sNRO_TELEFONE = SqlTexto(strTitulo.sNRO_TELEFONE)
            strTitulo.sNRO_TITULO_BANCARIO = SqlTexto(strTitulo.sNRO_TITULO_BANCARIO)
            ' sNRO_TITULO_FINANCEIRO is written only by the INSERT. The UPDATE's SET list leaves
            ' out NRO_TITULO_FINANCEIRO, COD_RELACIONADO, COD_LOJA and DTA_TITULO_FINANCEIRO, so
            ' those keep their stored values.
            strTitulo.sNRO_TITULO_FINANCEIRO = SqlTexto(strTitulo.sNRO_TITULO_FINANCEIRO)
            strTitulo.sNRO_TITULO_GERADO = SqlTexto(strTitulo.sNRO_TITULO_GERADO)
            ' The status is prepared before the "X" test further down, so that comparison sees the
            ' SqlTexto result rather than the caller's raw value.
            strTitulo.sSTS_TITULO_FINANCEIRO = SqlTexto(strTitulo.sSTS_TITULO_FINANCEIRO)
            ' sFLG_BOLETO fills the last column of both the INSERT and the UPDATE, whose final
            ' entry carries no trailing comma. A column added after it must move that comma rule.
            strTitulo.sFLG_BOLETO = SqlTexto(strTitulo.sFLG_BOLETO)

            ' This is the existence test: the INSERT runs only when no row matches all eight key
            ' conditions. The two date columns are compared differently. DTA_HRA_MOVIMENTACAO must
            ' match exactly, while DTA_TITULO_FINANCEIRO only has to fall on the same calendar
            ' day. The NOLOCK hint reads the table without taking shared locks.
            strCOMMAND = " IF NOT EXISTS(SELECT NRO_TITULO_FINANCEIRO FROM TB_TITULO_FINANCEIRO (NOLOCK) " & vbNewLine & _
                                        "										   WHERE " & vbNewLine & _
                                        "										   DTA_HRA_MOVIMENTACAO = '" & strTitulo.sDTA_HRA_MOVIMENTACAO & "' AND " & vbNewLine & _
                                        "										   CONVERT(VARCHAR,DTA_TITULO_FINANCEIRO,112) = '" & strTitulo.sDTA_TITULO_FINANCEIRO.Substring(0, 8) & "' AND " & vbNewLine & _
                                        "										   COD_LOJA = '" & strTitulo.sCOD_LOJA & "' AND " & vbNewLine & _
                                        "										   COD_RELACIONADO = '" & strTitulo.sCOD_RELACIONADO & "' AND " & vbNewLine & _
                                        "										   FLG_TITULO_FINANCEIRO = '" & strTitulo.sFLG_TITULO_FINANCEIRO & "' AND " & vbNewLine & _
                                        "                                NRO_PAGAMENTO = '" & strTitulo.sNRO_PAGAMENTO & "' AND " & vbNewLine & _
                                        "                                NRO_PARCELA_ATUAL = '" & strTitulo.iNRO_PARCELA_ATUAL & "' AND " & vbNewLine & _
                                        "                                IDE_SEQFIS = " & strTitulo.iIDE_SEQFIS & ") " & vbNewLine

            ' The column list and VALUES list are matched by position, so an entry added or
            ' removed in one must be mirrored at the same place in the other. Text fields are
            ' quoted here, while the three NULL-capable fields and the integers iNRO_PARCELA,
            ' iNRO_PARCELA_ATUAL, iNRO_PERIODO and iIDE_SEQFIS are emitted bare. Decimals go
            ' through ToString().Replace(",", "."), because under a comma-decimal culture 1234.5D
            ' prints as 1234,5. SQL would read that as two VALUES items and shift every later
            ' column; the replace turns it into 1234.5.
            strCOMMAND = strCOMMAND & " BEGIN " & vbNewLine & _
                                        "		INSERT INTO TB_TITULO_FINANCEIRO( " & vbNewLine & _
                                        "					NRO_TITULO_FINANCEIRO, " & vbNewLine & _
                                        "					COD_RELACIONADO, " & vbNewLine & _
                                        "					COD_LOJA, " & vbNewLine & _
                                        "					DTA_TITULO_FINANCEIRO, " & vbNewLine & _
                                        "					DTA_VENCIMENTO, " & vbNewLine & _
                                        "					DTA_PAGAMENTO, " & vbNewLine & _
                                        "					STS_TITULO_FINANCEIRO, " & vbNewLine & _
                                        "					COD_CAIXA, " & vbNewLine & _
                                        "					DSC_OBSERVACAO, " & vbNewLine & _
                                        "					VLR_PAGAMENTO, " & vbNewLine & _
                                        "					VLR_DESCONTO, " & vbNewLine & _
                                        "					COD_PLANO_CONTAS, " & vbNewLine & _
                                        "					NRO_TITULO_GERADO, " & vbNewLine & _
                                        "					VLR_TITULO, " & vbNewLine & _
                                        "					VLR_JUROS, " & vbNewLine & _
                                        "					VLR_ACRESCIMO, " & vbNewLine & _
                                        "					VLR_ENCARGOS, " & vbNewLine & _
                                        "					COD_ESTADO_TITULO, " & vbNewLine & _
                                        "					NRO_TITULO_BANCARIO, " & vbNewLine & _
                                        "					NRO_PEDIDO, " & vbNewLine & _
                                        "					VLR_PEDIDO, " & vbNewLine & _
                                        "					FLG_DATA_FIXA, " & vbNewLine & _
                                        "					DTA_PAGAMENTO_ANTERIOR, " & vbNewLine & _
                                        "					DTA_EMISSAO, " & vbNewLine & _
                                        "					NRO_CGCPF, " & vbNewLine & _
                                        "					COD_BANCO, " & vbNewLine & _
                                        "					NRO_DOCUMENTO_PAGO, " & vbNewLine & _
                                        "					NRO_PARCELA, " & vbNewLine & _
                                        "					NRO_PARCELA_ATUAL, " & vbNewLine & _
                                        "					NRO_PERIODO, " & vbNewLine & _
                                        "					FLG_CTA, " & vbNewLine & _
                                        "					FLG_SERVICO, " & vbNewLine & _
                                        "					COD_SALDO, " & vbNewLine & _
                                        "					COD_BAIXA, " & vbNewLine & _
                                        "					NRO_PAGAMENTO, " & vbNewLine & _
                                        "					DTA_HRA_MOVIMENTACAO, " & vbNewLine & _
                                        "					IDE_SEQFIS, " & vbNewLine & _
                                        "					FLG_TITULO_FINANCEIRO, " & vbNewLine & _
                                        "					NRO_AGENCIA, " & vbNewLine & _
                                        "					NRO_CHEQUE, " & vbNewLine & _
                                        "					NRO_CONTA, " & vbNewLine & _
                                        "					NRO_AUTORIZACAO, " & vbNewLine & _
                                        "					NRO_PRACA, " & vbNewLine & _
                                        "					COD_TIPO_DOCUMENTO, " & vbNewLine & _
                                        "					NRO_DOCUMENTO, " & vbNewLine & _
                                        "					DDD_TELEFONE, " & vbNewLine & _
                                        "					NRO_TELEFONE, " & vbNewLine & _
                                        "					DSC_CARTAO, " & vbNewLine & _
                                        "					NRO_CONTROLE, " & vbNewLine & _
                                        "					COD_MOTIVO_ESTORNO, " & vbNewLine & _
                                        "					FLG_PAGAMENTO, " & vbNewLine & _
                                        "              FLG_BOLETO) " & vbNewLine & _
                                        "						VALUES( " & vbNewLine & _
                                        "					'" & strTitulo.sNRO_TITULO_FINANCEIRO & "' , " & vbNewLine & _
                                        "					'" & strTitulo.sCOD_RELACIONADO & "', " & vbNewLine & _
                                        "					'" & strTitulo.sCOD_LOJA & "', " & vbNewLine & _
                                        "					'" & strTitulo.sDTA_TITULO_FINANCEIRO & "', " & vbNewLine & _
                                        "					'" & strTitulo.sDTA_VENCIMENTO & "', " & vbNewLine & _
                                        "					" & strTitulo.sDTA_PAGAMENTO & ", " & vbNewLine & _
                                        "					'" & strTitulo.sSTS_TITULO_FINANCEIRO & "', " & vbNewLine & _
                                        "					'" & strTitulo.sCOD_CAIXA & "', " & vbNewLine & _
                                        "					'" & strTitulo.sDSC_OBSERVACAO & "', " & vbNewLine & _
                                        "					" & strTitulo.dVLR_PAGAMENTO.ToString().Replace(",", ".") & ", " & vbNewLine & _
                                        "					" & strTitulo.dVLR_DESCONTO.ToString().Replace(",", ".") & ", " & vbNewLine & _
                                        "					'" & strTitulo.sCOD_PLANO_CONTAS & "', " & vbNewLine & _
                                        "					'" & strTitulo.sNRO_TITULO_GERADO & "', " & vbNewLine & _
                                        "					" & strTitulo.dVLR_TITULO.ToString().Replace(",", ".") & ", " & vbNewLine & _
                                        "					" & strTitulo.dVLR_JUROS.ToString().Replace(",", ".") & ", " & vbNewLine & _
                                        "					" & strTitulo.dVLR_ACRESCIMO.ToString().Replace(",", ".") & ", " & vbNewLine & _
                                        "					" & strTitulo.dVLR_ENCARGOS.ToString().Replace(",", ".") & ", " & vbNewLine & _
                                        "					'" & strTitulo.sCOD_ESTADO_TITULO & "', " & vbNewLine & _
                                        "					'" & strTitulo.sNRO_TITULO_BANCARIO & "', " & vbNewLine & _
                                        "					'" & strTitulo.sNRO_PEDIDO & "', " & vbNewLine & _
                                        "					" & strTitulo.dVLR_PEDIDO.ToString().Replace(",", ".") & ", " & vbNewLine & _
                                        "					'" & strTitulo.sFLG_DATA_FIXA & "', " & vbNewLine & _
                                        "					" & strTitulo.sDTA_PAGAMENTO_ANTERIOR & ", " & vbNewLine & _
                                        "					'" & strTitulo.sDTA_EMISSAO & "', " & vbNewLine & _
                                        "					'" & strTitulo.sNRO_CGCPF & "', " & vbNewLine & _
                                        "					'" & strTitulo.sCOD_BANCO & "', " & vbNewLine & _
                                        "					'" & strTitulo.sNRO_DOCUMENTO_PAGO & "', " & vbNewLine & _
                                        "					" & strTitulo.iNRO_PARCELA & ", " & vbNewLine & _
                                        "					" & strTitulo.iNRO_PARCELA_ATUAL & ", " & vbNewLine & _
                                        "					" & strTitulo.iNRO_PERIODO & ", " & vbNewLine & _
                                        "					'" & strTitulo.sFLG_CTA & "', " & vbNewLine & _
                                        "					'" & strTitulo.sFLG_SERVICO & "', " & vbNewLine & _
                                        "					'" & strTitulo.sCOD_SALDO & "', " & vbNewLine & _
                                        "					'" & strTitulo.sCOD_BAIXA & "', " & vbNewLine & _
                                        "					'" & strTitulo.sNRO_PAGAMENTO & "', " & vbNewLine & _
                                        "					'" & strTitulo.sDTA_HRA_MOVIMENTACAO & "', " & vbNewLine & _
                                        "					" & strTitulo.iIDE_SEQFIS & ", " & vbNewLine & _
                                        "					'" & strTitulo.sFLG_TITULO_FINANCEIRO & "', " & vbNewLine & _
                                        "					'" & strTitulo.sNRO_AGENCIA & "', " & vbNewLine & _
                                        "					'" & strTitulo.sNRO_CHEQUE & "', " & vbNewLine & _
                                        "					'" & strTitulo.sNRO_CONTA & "', " & vbNewLine & _
                                        "					'" & strTitulo.sNRO_AUTORIZACAO & "', " & vbNewLine & _
                                        "					'" & strTitulo.sNRO_PRACA & "', " & vbNewLine & _
                                        "					'" & strTitulo.sCOD_TIPO_DOCUMENTO & "', " & vbNewLine & _
                                        "					'" & strTitulo.sNRO_DOCUMENTO & "', " & vbNewLine & _
                                        "					'" & strTitulo.sDDD_TELEFONE & "', " & vbNewLine & _
                                        "					'" & strTitulo.sNRO_TELEFONE & "', " & vbNewLine & _
                                        "					'" & strTitulo.sDSC_CARTAO & "', " & vbNewLine & _
                                        "					'" & strTitulo.sNRO_CONTROLE & "', " & vbNewLine & _
                                        "					" & strTitulo.sCOD_MOTIVO_ESTORNO & ", " & vbNewLine & _
                                        "					'" & strTitulo.sFLG_PAGAMENTO & "', " & vbNewLine & _
                                        "					'" & strTitulo.sFLG_BOLETO & "') " & vbNewLine
            ' This closes the INSERT block. What follows is the ELSE branch, which is reached only
            ' when a row with the full key already exists.
            strCOMMAND = strCOMMAND & " END " & vbNewLine
            ' This test chooses how the existing row may be overwritten. For any status other than
            ' X, the UPDATE is guarded by a check that the stored status equals the incoming one;
            ' with X it runs unconditionally. Example: incoming A over a stored A updates the row.
            ' Incoming A over a stored B fails the guard, so neither block runs and the batch
            ' changes nothing.
            If strTitulo.sSTS_TITULO_FINANCEIRO <> "X" Then
                ' This subquery finds the row more loosely than the existence test. It compares
                ' only the day of DTA_HRA_MOVIMENTACAO (first eight characters against CONVERT
                ' style 112) and drops the DTA_TITULO_FINANCEIRO condition. Its single returned
                ' value is compared with the incoming status, and if nothing matches the
                ' comparison is not true and no update runs.
                strCOMMAND = strCOMMAND & " ELSE IF (SELECT STS_TITULO_FINANCEIRO FROM TB_TITULO_FINANCEIRO (NOLOCK) " & vbNewLine & _
                        "										   WHERE " & vbNewLine & _
                        "										   CONVERT(VARCHAR,DTA_HRA_MOVIMENTACAO,112) = '" & strTitulo.sDTA_HRA_MOVIMENTACAO.Substring(0, 8) & "' AND " & vbNewLine & _
                        "										   COD_LOJA = '" & strTitulo.sCOD_LOJA & "' AND " & vbNewLine & _
                        "										   COD_RELACIONADO = '" & strTitulo.sCOD_RELACIONADO & "' AND " & vbNewLine & _
                        "										   FLG_TITULO_FINANCEIRO = '" & strTitulo.sFLG_TITULO_FINANCEIRO & "' AND " & vbNewLine & _
                        "                               NRO_PAGAMENTO = '" & strTitulo.sNRO_PAGAMENTO & "' AND " & vbNewLine & _
                        "                               NRO_PARCELA_ATUAL = '" & strTitulo.iNRO_PARCELA_ATUAL & "' AND " & vbNewLine & _
                        "                               IDE_SEQFIS = " & strTitulo.iIDE_SEQFIS & ") = '" & strTitulo.sSTS_TITULO_FINANCEIRO & "' " & vbNewLine
            Else
                ' With status X there is no comparison, so the plain ELSE sends every existing-row
                ' case to the UPDATE.
                strCOMMAND = strCOMMAND & " ELSE " & vbNewLine
            End If

            ' The WHERE repeats the existence-test key exactly, so the UPDATE targets the same
            ' rows that made NOT EXISTS false. Key columns listed in SET get the values used to
            ' find the row, so they stay unchanged. Decimals use the same comma-to-point
            ' replacement as the INSERT. VLR_ENCARGOS, NRO_PARCELA, NRO_PARCELA_ATUAL, NRO_PERIODO
            ' and IDE_SEQFIS are written as quoted literals here, leaving their conversion to SQL
            ' Server.
            strCOMMAND = strCOMMAND & " BEGIN " & vbNewLine & _
           "    UPDATE TB_TITULO_FINANCEIRO SET " & vbNewLine & _
                                          "			DTA_VENCIMENTO = '" & strTitulo.sDTA_VENCIMENTO & "', " & vbNewLine & _
                                                "			DTA_PAGAMENTO = " & strTitulo.sDTA_PAGAMENTO & ", " & vbNewLine & _
                                                "			STS_TITULO_FINANCEIRO = '" & strTitulo.sSTS_TITULO_FINANCEIRO & "', " & vbNewLine & _
                                                "			COD_CAIXA = '" & strTitulo.sCOD_CAIXA & "', " & vbNewLine & _
                                                "			DSC_OBSERVACAO = '" & strTitulo.sDSC_OBSERVACAO & "', " & vbNewLine & _
                                                "			VLR_PAGAMENTO = " & strTitulo.dVLR_PAGAMENTO.ToString().Replace(",", ".") & ", " & vbNewLine & _
                                                "			VLR_DESCONTO = " & strTitulo.dVLR_DESCONTO.ToString().Replace(",", ".") & ", " & vbNewLine & _
                                                "			COD_PLANO_CONTAS = '" & strTitulo.sCOD_PLANO_CONTAS & "', " & vbNewLine & _
                                                "			NRO_TITULO_GERADO = '" & strTitulo.sNRO_TITULO_GERADO & "', " & vbNewLine & _
                                                "			VLR_TITULO = " & strTitulo.dVLR_TITULO.ToString().Replace(",", ".") & ", " & vbNewLine & _
                                                "			VLR_JUROS = " & strTitulo.dVLR_JUROS.ToString().Replace(",", ".") & ", " & vbNewLine & _
                                                "			VLR_ACRESCIMO = " & strTitulo.dVLR_ACRESCIMO.ToString().Replace(",", ".") & ", " & vbNewLine & _
                                                "			VLR_ENCARGOS = '" & strTitulo.dVLR_ENCARGOS.ToString().Replace(",", ".") & "', " & vbNewLine & _
                                                "			COD_ESTADO_TITULO = '" & strTitulo.sCOD_ESTADO_TITULO & "', " & vbNewLine & _
                                                "			NRO_TITULO_BANCARIO = '" & strTitulo.sNRO_TITULO_BANCARIO & "', " & vbNewLine & _
                                                "			NRO_PEDIDO = '" & strTitulo.sNRO_PEDIDO & "', " & vbNewLine & _
                                                "			VLR_PEDIDO = " & strTitulo.dVLR_PEDIDO.ToString().Replace(",", ".") & ", " & vbNewLine & _
                                                "			FLG_DATA_FIXA = '" & strTitulo.sFLG_DATA_FIXA & "', " & vbNewLine & _
                                                "			DTA_PAGAMENTO_ANTERIOR = " & strTitulo.sDTA_PAGAMENTO_ANTERIOR & ", " & vbNewLine & _
                                                "			DTA_EMISSAO = '" & strTitulo.sDTA_EMISSAO & "', " & vbNewLine & _
                                                "			NRO_CGCPF = '" & strTitulo.sNRO_CGCPF & "', " & vbNewLine & _
                                                "			COD_BANCO = '" & strTitulo.sCOD_BANCO & "', " & vbNewLine & _
                                                "			NRO_DOCUMENTO_PAGO = '" & strTitulo.sNRO_DOCUMENTO_PAGO & "', " & vbNewLine & _
                                                "			NRO_PARCELA = '" & strTitulo.iNRO_PARCELA & "', " & vbNewLine & _
                                                "			NRO_PARCELA_ATUAL = '" & strTitulo.iNRO_PARCELA_ATUAL & "', " & vbNewLine & _
                                                "			NRO_PERIODO = '" & strTitulo.iNRO_PERIODO & "', " & vbNewLine & _
                                                "			FLG_CTA = '" & strTitulo.sFLG_CTA & "', " & vbNewLine & _
                                                "			FLG_SERVICO = '" & strTitulo.sFLG_SERVICO & "', " & vbNewLine & _
                                                "			COD_SALDO = '" & strTitulo.sCOD_SALDO & "', " & vbNewLine & _
                                                "			COD_BAIXA = '" & strTitulo.sCOD_BAIXA & "', " & vbNewLine & _
                                                "			NRO_PAGAMENTO = '" & strTitulo.sNRO_PAGAMENTO & "', " & vbNewLine & _
                                                "			DTA_HRA_MOVIMENTACAO = '" & strTitulo.sDTA_HRA_MOVIMENTACAO & "', " & vbNewLine & _
                                                "			IDE_SEQFIS = '" & strTitulo.iIDE_SEQFIS & "', " & vbNewLine & _
                                                "			FLG_TITULO_FINANCEIRO = '" & strTitulo.sFLG_TITULO_FINANCEIRO & "', " & vbNewLine & _
                                                "			NRO_AGENCIA = '" & strTitulo.sNRO_AGENCIA & "', " & vbNewLine & _
                                                "			NRO_CHEQUE = '" & strTitulo.sNRO_CHEQUE & "', " & vbNewLine & _
                                                "			NRO_CONTA = '" & strTitulo.sNRO_CONTA & "', " & vbNewLine & _
                                                "			NRO_AUTORIZACAO = '" & strTitulo.sNRO_AUTORIZACAO & "', " & vbNewLine & _
                                                "			NRO_PRACA = '" & strTitulo.sNRO_PRACA & "', " & vbNewLine & _
                                                "			COD_TIPO_DOCUMENTO = '" & strTitulo.sCOD_TIPO_DOCUMENTO & "', " & vbNewLine & _
                                                "			NRO_DOCUMENTO = '" & strTitulo.sNRO_DOCUMENTO & "', " & vbNewLine & _
                                                "			DDD_TELEFONE = '" & strTitulo.sDDD_TELEFONE & "', " & vbNewLine & _
                                                "			NRO_TELEFONE = '" & strTitulo.sNRO_TELEFONE & "', " & vbNewLine & _
                                                "			DSC_CARTAO = '" & strTitulo.sDSC_CARTAO & "', " & vbNewLine & _
                                                "			NRO_CONTROLE = '" & strTitulo.sNRO_CONTROLE & "', " & vbNewLine & _
                                                "			COD_MOTIVO_ESTORNO = " & strTitulo.sCOD_MOTIVO_ESTORNO & ", " & vbNewLine & _
                                                "			FLG_PAGAMENTO = '" & strTitulo.sFLG_PAGAMENTO & "', " & vbNewLine & _
                                                "       FLG_BOLETO = '" & strTitulo.sFLG_BOLETO & "' " & vbNewLine & _
                                                "			WHERE " & vbNewLine & _
                                                "			FLG_TITULO_FINANCEIRO = '" & strTitulo.sFLG_TITULO_FINANCEIRO & "' AND " & vbNewLine & _
                                                "			COD_RELACIONADO = '" & strTitulo.sCOD_RELACIONADO & "' AND " & vbNewLine & _
                                                "			COD_LOJA = '" & strTitulo.sCOD_LOJA & "' AND " & vbNewLine & _
                                                "			DTA_HRA_MOVIMENTACAO = '" & strTitulo.sDTA_HRA_MOVIMENTACAO & "'  AND " & vbNewLine & _
                                                "			CONVERT(VARCHAR,DTA_TITULO_FINANCEIRO,112) = '" & strTitulo.sDTA_TITULO_FINANCEIRO.Substring(0, 8) & "' AND " & vbNewLine & _
                                                "       NRO_PAGAMENTO = '" & strTitulo.sNRO_PAGAMENTO & "' AND " & vbNewLine & _
                                                "       NRO_PARCELA_ATUAL = '" & strTitulo.iNRO_PARCELA_ATUAL & "' AND " & vbNewLine & _
                                                "       IDE_SEQFIS = " & strTitulo.iIDE_SEQFIS & vbNewLine
            ' This closes the ELSE block. When the status guard fails, neither block writes
            ' anything and the batch finishes without changing any rows.
            strCOMMAND = strCOMMAND & " END " & vbNewLine
        Catch ex As Exception
            ' Any exception during building yields an empty command rather than a partial batch.
            ' The exception itself is discarded, so the caller sees only the empty string.
            strCOMMAND = String.Empty
        End Try

        'retorna o command
        Return strCOMMAND
    End Function

    ''' <summary>
    ''' The batch is keyed on COD_RELACIONADO, DTA_VENCIMENTO, NRO_TITULO_BANCARIO,
    ''' FLG_TITULO_FINANCEIRO and FLG_SERVICO. With no match it inserts a row with 21 columns taken
    ''' from the parameters. With a match it does not apply the parameters as a whole: every
    ''' matching row gets status Q, an appended observation, the new DTA_PAGAMENTO and a
    ''' VLR_PAGAMENTO equal to dVLRTITULO. There is no Try here, so an exception while building
    ''' reaches the caller instead of becoming an empty string.
    ''' </summary>
    Public Shared Function InsertTituloSangria(ByVal sCODRELACIONADO As String, ByVal sCODLOJA As String, _
                                               ByVal sDTATITULOFINANCEIRO As String, ByVal sDTAPAGAMENTO As String, _
                                               ByVal sNROPARCELA As String, ByVal sNROPARCELAATUAL As String, _
                                               ByVal sNROTITULOBANCARIO As String, ByVal sFLGTITULOFINANCEIRO As String, _
                                               ByVal sSTSTITULOFINANCEIRO As String, ByVal sDTAVENCIMENTO As String, _
                                               ByVal dVLRTITULO As Decimal, ByVal dVLRJUROS As Decimal, _
                                               ByVal dVLRDESCONTO As Decimal, ByVal sDTAEMISSAO As String, _
                                               ByVal sNRODOCUMENTO As String, ByVal sCODPLANOCONTAS As String, _
                                               ByVal sNROCGCPF As String, ByVal sFLGCTA As String, ByVal sFLGSERVICO As String, _
                                           ByVal sCaixa As String, ByVal sNROTITULOFINANCEIRO As String) As String
        'carrega o comando
        Dim strCOMMAND As String

        ' The ByVal parameters are reassigned with their SqlTexto results. The caller's variables
        ' keep their values, while the concatenation below reads the prepared ones.
        sCODRELACIONADO = SqlTexto(sCODRELACIONADO)
        sCODLOJA = SqlTexto(sCODLOJA)
        sDTATITULOFINANCEIRO = SqlTexto(sDTATITULOFINANCEIRO)
        sDTAPAGAMENTO = SqlTexto(sDTAPAGAMENTO)
        sNROTITULOBANCARIO = SqlTexto(sNROTITULOBANCARIO)
        sFLGTITULOFINANCEIRO = SqlTexto(sFLGTITULOFINANCEIRO)
        sSTSTITULOFINANCEIRO = SqlTexto(sSTSTITULOFINANCEIRO)
        ' sDTAVENCIMENTO is a key column compared exactly, so its format must match the stored
        ' value. A different format or time part means no match, and the batch takes the INSERT
        ' path instead of settling the existing row.
        sDTAVENCIMENTO = SqlTexto(sDTAVENCIMENTO)
        sDTAEMISSAO = SqlTexto(sDTAEMISSAO)
        sNRODOCUMENTO = SqlTexto(sNRODOCUMENTO)
        sCODPLANOCONTAS = SqlTexto(sCODPLANOCONTAS)
        sNROCGCPF = SqlTexto(sNROCGCPF)
        sFLGCTA = SqlTexto(sFLGCTA)
        sFLGSERVICO = SqlTexto(sFLGSERVICO)
        ' sCaixa is prepared once but used twice. It is quoted into COD_CAIXA on insert and
        ' inlined, together with sCODLOJA, inside the observation text that the update appends.
        sCaixa = SqlTexto(sCaixa)
        sNROTITULOFINANCEIRO = SqlTexto(sNROTITULOFINANCEIRO)

        ' In VALUES, the three decimals are embedded as quoted strings after the comma-to-point
        ' replacement; under a comma culture, 150,25 becomes '150.25'. The INSERT sets neither
        ' DSC_OBSERVACAO nor VLR_PAGAMENTO, so the settlement note and the paid amount appear only
        ' on the UPDATE path. The UPDATE writes VLR_PAGAMENTO unquoted from dVLRTITULO, so juros
        ' and desconto are not applied to it. Its WHERE repeats the five-column existence key, so
        ' it touches the same rows the test found.
        strCOMMAND = " IF NOT EXISTS (SELECT NRO_TITULO_FINANCEIRO FROM TB_TITULO_FINANCEIRO (NOLOCK) " & vbNewLine & _
                                    "										    WHERE " & vbNewLine & _
                                    "											 COD_RELACIONADO = '" & sCODRELACIONADO & "' AND " & vbNewLine & _
                                    "											 DTA_VENCIMENTO = '" & sDTAVENCIMENTO & "' AND " & vbNewLine & _
                                    "											 NRO_TITULO_BANCARIO = '" & sNROTITULOBANCARIO & "' AND " & vbNewLine & _
                                    "											 FLG_TITULO_FINANCEIRO = '" & sFLGTITULOFINANCEIRO & "' AND " & vbNewLine & _
                                    "											 FLG_SERVICO = '" & sFLGSERVICO & "')" & vbNewLine & _
                                " BEGIN" & vbNewLine & _
                                "		INSERT INTO TB_TITULO_FINANCEIRO(" & vbNewLine & _
                                "		NRO_TITULO_FINANCEIRO," & vbNewLine & _
                                "		COD_RELACIONADO," & vbNewLine & _
                                "		COD_LOJA," & vbNewLine & _
                                "		DTA_TITULO_FINANCEIRO," & vbNewLine & _
                                "    DTA_PAGAMENTO, " & vbNewLine & _
                                "		NRO_PARCELA," & vbNewLine & _
                                "		NRO_PARCELA_ATUAL," & vbNewLine & _
                                "		NRO_TITULO_BANCARIO," & vbNewLine & _
                                "		FLG_TITULO_FINANCEIRO," & vbNewLine & _
                                "		STS_TITULO_FINANCEIRO," & vbNewLine & _
                                "		DTA_VENCIMENTO," & vbNewLine & _
                                "		VLR_TITULO," & vbNewLine & _
                                "		VLR_JUROS," & vbNewLine & _
                                "		VLR_DESCONTO," & vbNewLine & _
                                "		DTA_EMISSAO," & vbNewLine & _
                                "		NRO_DOCUMENTO," & vbNewLine & _
                                "		COD_PLANO_CONTAS," & vbNewLine & _
                                "		NRO_CGCPF," & vbNewLine & _
                                "		FLG_CTA," & vbNewLine & _
                                "		FLG_SERVICO, " & vbNewLine & _
                                "     COD_CAIXA)" & vbNewLine & _
                                "		VALUES(" & vbNewLine & _
                                "		'" & sNROTITULOFINANCEIRO & "'," & vbNewLine & _
                                "		'" & sCODRELACIONADO & "'," & vbNewLine & _
                                "		'" & sCODLOJA & "'," & vbNewLine & _
                                "		'" & sDTATITULOFINANCEIRO & "'," & vbNewLine & _
                                "    '" & sDTAPAGAMENTO & "', " & vbNewLine & _
                                "		'" & sNROPARCELA & "'," & vbNewLine & _
                                "		'" & sNROPARCELAATUAL & "'," & vbNewLine & _
                                "		'" & sNROTITULOBANCARIO & "'," & vbNewLine & _
                                "		'" & sFLGTITULOFINANCEIRO & "'," & vbNewLine & _
                                "		'" & sSTSTITULOFINANCEIRO & "'," & vbNewLine & _
                                "		'" & sDTAVENCIMENTO & "'," & vbNewLine & _
                                "		'" & dVLRTITULO.ToString().Replace(",", ".") & "'," & vbNewLine & _
                                "		'" & dVLRJUROS.ToString().Replace(",", ".") & "'," & vbNewLine & _
                                "		'" & dVLRDESCONTO.ToString().Replace(",", ".") & "'," & vbNewLine & _
                                "		'" & sDTAEMISSAO & "'," & vbNewLine & _
                                "		'" & sNRODOCUMENTO & "'," & vbNewLine & _
                                "		'" & sCODPLANOCONTAS & "'," & vbNewLine & _
                                "		'" & sNROCGCPF & "'," & vbNewLine & _
                                "		'" & sFLGCTA & "'," & vbNewLine & _
                                "		'" & sFLGSERVICO & "', " & vbNewLine & _
                                "    '" & sCaixa & "')" & vbNewLine & _
                                " END" & vbNewLine & _
                                " ELSE" & vbNewLine & _
                                " BEGIN" & vbNewLine & _
                                "		UPDATE TB_TITULO_FINANCEIRO SET" & vbNewLine & _
                                "		STS_TITULO_FINANCEIRO = 'Q'," & vbNewLine & _
                                "		DSC_OBSERVACAO = DSC_OBSERVACAO + ' Quitado No CX " & sCaixa & " Na Loja " & sCODLOJA & "'," & vbNewLine & _
                                "		DTA_PAGAMENTO = '" & sDTAPAGAMENTO & "', " & vbNewLine & _
                                "    VLR_PAGAMENTO = " & dVLRTITULO.ToString().Replace(",", ".") & " " & vbNewLine & _
                                "		WHERE " & vbNewLine & _
                                "		COD_RELACIONADO = '" & sCODRELACIONADO & "' AND " & vbNewLine & _
                                "		DTA_VENCIMENTO = '" & sDTAVENCIMENTO & "' AND " & vbNewLine & _
                                "		NRO_TITULO_BANCARIO = '" & sNROTITULOBANCARIO & "' AND " & vbNewLine & _
                                "		FLG_TITULO_FINANCEIRO = '" & sFLGTITULOFINANCEIRO & "' AND " & vbNewLine & _
                                "		FLG_SERVICO = '" & sFLGSERVICO & "'" & vbNewLine & _
                                " END " & vbNewLine

        'retorna o command
        Return strCOMMAND
    End Function

End Class
