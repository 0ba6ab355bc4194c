' Builds the text of one T-SQL batch that inserts or refreshes a row of TB_TITULO_FINANCEIRO, and
' returns that text without running it. Each loosely typed argument is first rewritten in place
' into a SQL literal. Text values are wrapped in single quotes with embedded quotes doubled.
' Decimal values have their comma turned into a dot, and integer values are left as given. DBNull
' or empty input becomes the bare word NULL, with two exceptions noted below. The literals are
' then spliced into an IF NOT EXISTS test on a five-column key, an INSERT of every argument's
' column, and an ELSE branch that rewrites only the status column.
Partial Public Class CommandCnvsql

#Region "Insert Financeiro"
    ''' <summary>
    ''' Comando de Inserção em Financeiro
    ''' Tabela de Origem: TB_TITULO_FINANCEIRO
    ''' </summary>
    Public Shared Function InsertFinanceiro(ByVal sNRO_TITULO_FINANCEIRO, ByVal sCOD_RELACIONADO, ByVal sCOD_LOJA, ByVal sDTA_TITULO_FINANCEIRO, _
                                            ByVal sDTA_VENCIMENTO, ByVal sDTA_PAGAMENTO, ByVal sSTS_TITULO_FINANCEIRO, ByVal sCOD_CAIXA, _
                                            ByVal sDSC_OBSERVACAO, ByVal dVLR_PAGAMENTO, ByVal dVLR_DESCONTO, ByVal sCOD_PLANO_CONTAS, _
                                            ByVal sNRO_TITULO_GERADO, ByVal dVLR_TITULO, ByVal dVLR_JUROS, ByVal dVLR_ACRESCIMO, _
                                            ByVal dVLR_ENCARGOS, ByVal sCOD_ESTADO_TITULO, ByVal sNRO_TITULO_BANCARIO, ByVal sNRO_PEDIDO, _
                                            ByVal dVLR_PEDIDO, ByVal sFLG_DATA_FIXA, ByVal sDTA_PAGAMENTO_ANTERIOR, ByVal sDTA_EMISSAO, _
                                            ByVal sNRO_CGCPF, ByVal sCOD_BANCO, ByVal sNRO_DOCUMENTO_PAGO, ByVal iNRO_PARCELA, ByVal iNRO_PARCELA_ATUAL, _
                                            ByVal iNRO_PERIODO, ByVal sFLG_CTA, ByVal sFLG_SERVICO, ByVal sCOD_SALDO, ByVal sCOD_BAIXA, _
                                            ByVal sNRO_PAGAMENTO, ByVal sDTA_HRA_MOVIMENTACAO, ByVal iIDE_SEQFIS, ByVal sFLG_TITULO_FINANCEIRO, _
                                            ByVal sNRO_AGENCIA, ByVal sNRO_CHEQUE, ByVal sNRO_CONTA, ByVal sNRO_AUTORIZACAO, ByVal sNRO_PRACA, ByVal sCOD_TIPO_DOCUMENTO, _
                                            ByVal sNRO_DOCUMENTO, ByVal sDDD_TELEFONE, ByVal sNRO_TELEFONE, ByVal sDSC_CARTAO, ByVal sNRO_CONTROLE, _
                                            ByVal sCOD_MOTIVO_ESTORNO) As String

        ' Accumulates the batch in several appends: the key test plus INSERT, the END/ELSE, then
        ' the UPDATE. The method only returns this text, so the caller is the one that must
        ' execute it on a connection.
        Dim StrSql As String

        ' The parameters have no declared type, so every conversion below works on Object values.
        ' A Nothing argument is not DBNull, so it passes the first test and then throws on
        ' ToString. That exception lands in the Catch, and the whole result becomes an empty
        ' string rather than a partial statement.
        Try
            'Verifica se os parametros nao estão nulos, vazios ou com valor NULL
            If sNRO_TITULO_FINANCEIRO Is DBNull.Value OrElse sNRO_TITULO_FINANCEIRO.ToString = String.Empty Then
                ' NULL is written without quotes so SQL receives a real null, not the four-letter
                ' text. Every other NULL replacement below relies on the same rule.
                sNRO_TITULO_FINANCEIRO = "NULL"
            Else
                ' Quote doubling keeps an embedded apostrophe inside the literal. For example, the
                ' input TIT'01 becomes 'TIT''01', which SQL reads back as TIT'01. The same
                ' wrap-and-double pattern is used for every text, code, flag and date argument in
                ' this method.
                sNRO_TITULO_FINANCEIRO = "'" & sNRO_TITULO_FINANCEIRO.ToString.Replace("'", "''") & "'"
            End If

            ' This key column follows a different rule from the other text arguments.
            If sCOD_RELACIONADO Is DBNull.Value OrElse sCOD_RELACIONADO.ToString = String.Empty Then
                ' DBNull or empty becomes the empty string literal '' instead of NULL. Both the
                ' existence test and the INSERT therefore compare against, and store, an empty
                ' string for this column.
                sCOD_RELACIONADO = "''"
            Else
                sCOD_RELACIONADO = "'" & sCOD_RELACIONADO.ToString.Replace("'", "''") & "'"
            End If

            ' COD_LOJA is one of the five key columns reused in the IF NOT EXISTS filter and in
            ' the UPDATE filter. The literal built here therefore appears three times in the final
            ' text.
            If sCOD_LOJA Is DBNull.Value OrElse sCOD_LOJA.ToString = String.Empty Then
                sCOD_LOJA = "NULL"
            Else
                sCOD_LOJA = "'" & sCOD_LOJA.ToString.Replace("'", "''") & "'"
            End If

            ' Dates are not parsed or reformatted here. They are quoted as whatever text ToString
            ' produces. A DateTime argument is rendered in the current culture's format, and the
            ' server has to accept that string. Passing a preformatted string puts the exact
            ' format in the caller's hands.
            If sDTA_TITULO_FINANCEIRO Is DBNull.Value OrElse sDTA_TITULO_FINANCEIRO.ToString = String.Empty Then
                sDTA_TITULO_FINANCEIRO = "NULL"
            Else
                sDTA_TITULO_FINANCEIRO = "'" & sDTA_TITULO_FINANCEIRO.ToString.Replace("'", "''") & "'"
            End If

            If sDTA_VENCIMENTO Is DBNull.Value OrElse sDTA_VENCIMENTO.ToString = String.Empty Then
                sDTA_VENCIMENTO = "NULL"
            Else
                sDTA_VENCIMENTO = "'" & sDTA_VENCIMENTO.ToString.Replace("'", "''") & "'"
            End If

            ' An empty payment date becomes NULL. The generic rule applies, so no default date is
            ' supplied.
            If sDTA_PAGAMENTO Is DBNull.Value OrElse sDTA_PAGAMENTO.ToString = String.Empty Then
                sDTA_PAGAMENTO = "NULL"
            Else
                sDTA_PAGAMENTO = "'" & sDTA_PAGAMENTO.ToString.Replace("'", "''") & "'"
            End If

            ' The status literal built here is used twice: once in the INSERT values and again as
            ' the only column set by the UPDATE branch.
            If sSTS_TITULO_FINANCEIRO Is DBNull.Value OrElse sSTS_TITULO_FINANCEIRO.ToString = String.Empty Then
                sSTS_TITULO_FINANCEIRO = "NULL"
            Else
                sSTS_TITULO_FINANCEIRO = "'" & sSTS_TITULO_FINANCEIRO.ToString.Replace("'", "''") & "'"
            End If

            If sCOD_CAIXA Is DBNull.Value OrElse sCOD_CAIXA.ToString = String.Empty Then
                sCOD_CAIXA = "NULL"
            Else
                sCOD_CAIXA = "'" & sCOD_CAIXA.ToString.Replace("'", "''") & "'"
            End If

            If sDSC_OBSERVACAO Is DBNull.Value OrElse sDSC_OBSERVACAO.ToString = String.Empty Then
                sDSC_OBSERVACAO = "NULL"
            Else
                sDSC_OBSERVACAO = "'" & sDSC_OBSERVACAO.ToString.Replace("'", "''") & "'"
            End If

            ' Monetary values are written unquoted, so SQL receives them as numeric literals.
            If dVLR_PAGAMENTO Is DBNull.Value OrElse dVLR_PAGAMENTO.ToString = String.Empty Then
                dVLR_PAGAMENTO = "NULL"
            Else
                ' Only the first comma-to-dot swap matters for a plain decimal. For example,
                ' 150,75 becomes 150.75, and 150.75 is left unchanged. No quotes are added, so
                ' whatever text remains must already be a valid SQL number.
                dVLR_PAGAMENTO = dVLR_PAGAMENTO.ToString.Replace(",", ".")
            End If

            ' The same numeric rule applies here and to every d-prefixed argument that follows.
            ' Empty input gives NULL, never 0.
            If dVLR_DESCONTO Is DBNull.Value OrElse dVLR_DESCONTO.ToString = String.Empty Then
                dVLR_DESCONTO = "NULL"
            Else
                dVLR_DESCONTO = dVLR_DESCONTO.ToString.Replace(",", ".")
            End If

            If sCOD_PLANO_CONTAS Is DBNull.Value OrElse sCOD_PLANO_CONTAS.ToString = String.Empty Then
                sCOD_PLANO_CONTAS = "NULL"
            Else
                sCOD_PLANO_CONTAS = "'" & sCOD_PLANO_CONTAS.ToString.Replace("'", "''") & "'"
            End If

            If sNRO_TITULO_GERADO Is DBNull.Value OrElse sNRO_TITULO_GERADO.ToString = String.Empty Then
                sNRO_TITULO_GERADO = "NULL"
            Else
                sNRO_TITULO_GERADO = "'" & sNRO_TITULO_GERADO.ToString.Replace("'", "''") & "'"
            End If

            ' The title value follows the generic numeric rule. An empty argument stores NULL
            ' rather than zero.
            If dVLR_TITULO Is DBNull.Value OrElse dVLR_TITULO.ToString = String.Empty Then
                dVLR_TITULO = "NULL"
            Else
                dVLR_TITULO = dVLR_TITULO.ToString.Replace(",", ".")
            End If

            If dVLR_JUROS Is DBNull.Value OrElse dVLR_JUROS.ToString = String.Empty Then
                dVLR_JUROS = "NULL"
            Else
                dVLR_JUROS = dVLR_JUROS.ToString.Replace(",", ".")
            End If

            If dVLR_ACRESCIMO Is DBNull.Value OrElse dVLR_ACRESCIMO.ToString = String.Empty Then
                dVLR_ACRESCIMO = "NULL"
            Else
                dVLR_ACRESCIMO = dVLR_ACRESCIMO.ToString.Replace(",", ".")
            End If

            If dVLR_ENCARGOS Is DBNull.Value OrElse dVLR_ENCARGOS.ToString = String.Empty Then
                dVLR_ENCARGOS = "NULL"
            Else
                dVLR_ENCARGOS = dVLR_ENCARGOS.ToString.Replace(",", ".")
            End If

            ' Text codes such as this one are quoted even if they look numeric. The column type on
            ' the server decides any implicit conversion.
            If sCOD_ESTADO_TITULO Is DBNull.Value OrElse sCOD_ESTADO_TITULO.ToString = String.Empty Then
                sCOD_ESTADO_TITULO = "NULL"
            Else
                sCOD_ESTADO_TITULO = "'" & sCOD_ESTADO_TITULO.ToString.Replace("'", "''") & "'"
            End If

            If sNRO_TITULO_BANCARIO Is DBNull.Value OrElse sNRO_TITULO_BANCARIO.ToString = String.Empty Then
                sNRO_TITULO_BANCARIO = "NULL"
            Else
                sNRO_TITULO_BANCARIO = "'" & sNRO_TITULO_BANCARIO.ToString.Replace("'", "''") & "'"
            End If

            If sNRO_PEDIDO Is DBNull.Value OrElse sNRO_PEDIDO.ToString = String.Empty Then
                sNRO_PEDIDO = "NULL"
            Else
                sNRO_PEDIDO = "'" & sNRO_PEDIDO.ToString.Replace("'", "''") & "'"
            End If

            ' The order value uses the same comma-to-dot numeric rule as the other monetary
            ' fields.
            If dVLR_PEDIDO Is DBNull.Value OrElse dVLR_PEDIDO.ToString = String.Empty Then
                dVLR_PEDIDO = "NULL"
            Else
                dVLR_PEDIDO = dVLR_PEDIDO.ToString.Replace(",", ".")
            End If

            If sFLG_DATA_FIXA Is DBNull.Value OrElse sFLG_DATA_FIXA.ToString = String.Empty Then
                sFLG_DATA_FIXA = "NULL"
            Else
                sFLG_DATA_FIXA = "'" & sFLG_DATA_FIXA.ToString.Replace("'", "''") & "'"
            End If

            If sDTA_PAGAMENTO_ANTERIOR Is DBNull.Value OrElse sDTA_PAGAMENTO_ANTERIOR.ToString = String.Empty Then
                sDTA_PAGAMENTO_ANTERIOR = "NULL"
            Else
                sDTA_PAGAMENTO_ANTERIOR = "'" & sDTA_PAGAMENTO_ANTERIOR.ToString.Replace("'", "''") & "'"
            End If

            If sDTA_EMISSAO Is DBNull.Value OrElse sDTA_EMISSAO.ToString = String.Empty Then
                sDTA_EMISSAO = "NULL"
            Else
                sDTA_EMISSAO = "'" & sDTA_EMISSAO.ToString.Replace("'", "''") & "'"
            End If

            ' The document number is kept as quoted text. Leading zeros and any punctuation the
            ' caller passes survive unchanged.
            If sNRO_CGCPF Is DBNull.Value OrElse sNRO_CGCPF.ToString = String.Empty Then
                sNRO_CGCPF = "NULL"
            Else
                sNRO_CGCPF = "'" & sNRO_CGCPF.ToString.Replace("'", "''") & "'"
            End If

            If sCOD_BANCO Is DBNull.Value OrElse sCOD_BANCO.ToString = String.Empty Then
                sCOD_BANCO = "NULL"
            Else
                sCOD_BANCO = "'" & sCOD_BANCO.ToString.Replace("'", "''") & "'"
            End If

            If sNRO_DOCUMENTO_PAGO Is DBNull.Value OrElse sNRO_DOCUMENTO_PAGO.ToString = String.Empty Then
                sNRO_DOCUMENTO_PAGO = "NULL"
            Else
                sNRO_DOCUMENTO_PAGO = "'" & sNRO_DOCUMENTO_PAGO.ToString.Replace("'", "''") & "'"
            End If

            ' Integer arguments have no Else branch. A value such as 3 is concatenated exactly as
            ' its ToString yields it, with no quoting or escaping. Only DBNull or empty input is
            ' replaced.
            If iNRO_PARCELA Is DBNull.Value OrElse iNRO_PARCELA.ToString = String.Empty Then
                iNRO_PARCELA = "NULL"
            End If

            ' The current installment number is the fifth key column. Its literal is spliced
            ' unquoted into both filters and the INSERT.
            If iNRO_PARCELA_ATUAL Is DBNull.Value OrElse iNRO_PARCELA_ATUAL.ToString = String.Empty Then
                ' A missing current installment defaults to 1 instead of NULL. An empty argument
                ' therefore both looks for and creates installment 1 of the title.
                iNRO_PARCELA_ATUAL = "1"
            End If

            ' The period is handled like the other integer arguments: NULL when empty, otherwise
            ' passed through untouched.
            If iNRO_PERIODO Is DBNull.Value OrElse iNRO_PERIODO.ToString = String.Empty Then
                iNRO_PERIODO = "NULL"
            End If

            ' Flags are quoted like any text. Single-character values such as S become 'S'.
            If sFLG_CTA Is DBNull.Value OrElse sFLG_CTA.ToString = String.Empty Then
                sFLG_CTA = "NULL"
            Else
                sFLG_CTA = "'" & sFLG_CTA.ToString.Replace("'", "''") & "'"
            End If

            If sFLG_SERVICO Is DBNull.Value OrElse sFLG_SERVICO.ToString = String.Empty Then
                sFLG_SERVICO = "NULL"
            Else
                sFLG_SERVICO = "'" & sFLG_SERVICO.ToString.Replace("'", "''") & "'"
            End If

            If sCOD_SALDO Is DBNull.Value OrElse sCOD_SALDO.ToString = String.Empty Then
                sCOD_SALDO = "NULL"
            Else
                sCOD_SALDO = "'" & sCOD_SALDO.ToString.Replace("'", "''") & "'"
            End If

            If sCOD_BAIXA Is DBNull.Value OrElse sCOD_BAIXA.ToString = String.Empty Then
                sCOD_BAIXA = "NULL"
            Else
                sCOD_BAIXA = "'" & sCOD_BAIXA.ToString.Replace("'", "''") & "'"
            End If

            If sNRO_PAGAMENTO Is DBNull.Value OrElse sNRO_PAGAMENTO.ToString = String.Empty Then
                sNRO_PAGAMENTO = "NULL"
            Else
                sNRO_PAGAMENTO = "'" & sNRO_PAGAMENTO.ToString.Replace("'", "''") & "'"
            End If

            ' The movement timestamp is quoted as text, the same way as the other date arguments.
            ' Its format comes from the argument's own ToString.
            If sDTA_HRA_MOVIMENTACAO Is DBNull.Value OrElse sDTA_HRA_MOVIMENTACAO.ToString = String.Empty Then
                sDTA_HRA_MOVIMENTACAO = "NULL"
            Else
                sDTA_HRA_MOVIMENTACAO = "'" & sDTA_HRA_MOVIMENTACAO.ToString.Replace("'", "''") & "'"
            End If

            ' The IDE_SEQFIS value is handled like the other integer arguments, unquoted when
            ' present and NULL when missing.
            If iIDE_SEQFIS Is DBNull.Value OrElse iIDE_SEQFIS.ToString = String.Empty Then
                iIDE_SEQFIS = "NULL"
            End If

            If sFLG_TITULO_FINANCEIRO Is DBNull.Value OrElse sFLG_TITULO_FINANCEIRO.ToString = String.Empty Then
                sFLG_TITULO_FINANCEIRO = "NULL"
            Else
                sFLG_TITULO_FINANCEIRO = "'" & sFLG_TITULO_FINANCEIRO.ToString.Replace("'", "''") & "'"
            End If

            If sNRO_AGENCIA Is DBNull.Value OrElse sNRO_AGENCIA.ToString = String.Empty Then
                sNRO_AGENCIA = "NULL"
            Else
                sNRO_AGENCIA = "'" & sNRO_AGENCIA.ToString.Replace("'", "''") & "'"
            End If

            If sNRO_CHEQUE Is DBNull.Value OrElse sNRO_CHEQUE.ToString = String.Empty Then
                sNRO_CHEQUE = "NULL"
            Else
                sNRO_CHEQUE = "'" & sNRO_CHEQUE.ToString.Replace("'", "''") & "'"
            End If

            If sNRO_CONTA Is DBNull.Value OrElse sNRO_CONTA.ToString = String.Empty Then
                sNRO_CONTA = "NULL"
            Else
                sNRO_CONTA = "'" & sNRO_CONTA.ToString.Replace("'", "''") & "'"
            End If

            If sNRO_AUTORIZACAO Is DBNull.Value OrElse sNRO_AUTORIZACAO.ToString = String.Empty Then
                sNRO_AUTORIZACAO = "NULL"
            Else
                sNRO_AUTORIZACAO = "'" & sNRO_AUTORIZACAO.ToString.Replace("'", "''") & "'"
            End If

            If sNRO_PRACA Is DBNull.Value OrElse sNRO_PRACA.ToString = String.Empty Then
                sNRO_PRACA = "NULL"
            Else
                sNRO_PRACA = "'" & sNRO_PRACA.ToString.Replace("'", "''") & "'"
            End If

            If sCOD_TIPO_DOCUMENTO Is DBNull.Value OrElse sCOD_TIPO_DOCUMENTO.ToString = String.Empty Then
                sCOD_TIPO_DOCUMENTO = "NULL"
            Else
                sCOD_TIPO_DOCUMENTO = "'" & sCOD_TIPO_DOCUMENTO.ToString.Replace("'", "''") & "'"
            End If


            ' The remaining payment-detail fields all follow the generic quoted-text rule.
            If sNRO_DOCUMENTO Is DBNull.Value OrElse sNRO_DOCUMENTO.ToString = String.Empty Then
                sNRO_DOCUMENTO = "NULL"
            Else
                sNRO_DOCUMENTO = "'" & sNRO_DOCUMENTO.ToString.Replace("'", "''") & "'"
            End If

            If sDDD_TELEFONE Is DBNull.Value OrElse sDDD_TELEFONE.ToString = String.Empty Then
                sDDD_TELEFONE = "NULL"
            Else
                sDDD_TELEFONE = "'" & sDDD_TELEFONE.ToString.Replace("'", "''") & "'"
            End If

            If sNRO_TELEFONE Is DBNull.Value OrElse sNRO_TELEFONE.ToString = String.Empty Then
                sNRO_TELEFONE = "NULL"
            Else
                sNRO_TELEFONE = "'" & sNRO_TELEFONE.ToString.Replace("'", "''") & "'"
            End If

            If sDSC_CARTAO Is DBNull.Value OrElse sDSC_CARTAO.ToString = String.Empty Then
                sDSC_CARTAO = "NULL"
            Else
                sDSC_CARTAO = "'" & sDSC_CARTAO.ToString.Replace("'", "''") & "'"
            End If

            If sNRO_CONTROLE Is DBNull.Value OrElse sNRO_CONTROLE.ToString = String.Empty Then
                sNRO_CONTROLE = "NULL"
            Else
                sNRO_CONTROLE = "'" & sNRO_CONTROLE.ToString.Replace("'", "''") & "'"
            End If

            ' After this last conversion, every parameter variable holds SQL literal text rather
            ' than its original value. From here on, the parameters are used only for
            ' concatenation.
            If sCOD_MOTIVO_ESTORNO Is DBNull.Value OrElse sCOD_MOTIVO_ESTORNO.ToString = String.Empty Then
                sCOD_MOTIVO_ESTORNO = "NULL"
            Else
                sCOD_MOTIVO_ESTORNO = "'" & sCOD_MOTIVO_ESTORNO.ToString.Replace("'", "''") & "'"
            End If


            ' Builds the existence test on five columns. For example, title 'T1', related '' ,
            ' store '01', date '20240101' and installment 1 yield WHERE NRO_TITULO_FINANCEIRO =
            ' 'T1' AND COD_RELACIONADO = '' AND COD_LOJA = '01' AND DTA_TITULO_FINANCEIRO =
            ' '20240101' AND NRO_PARCELA_ATUAL = 1. The BEGIN opens the insert block that runs
            ' when no such row is found.
            StrSql = "IF NOT EXISTS (SELECT NRO_TITULO_FINANCEIRO FROM TB_TITULO_FINANCEIRO " & _
                    " WHERE " & _
                            " NRO_TITULO_FINANCEIRO = " & sNRO_TITULO_FINANCEIRO & _
                          " AND " & _
                            " COD_RELACIONADO = " & sCOD_RELACIONADO & _
                          " AND " & _
                            " COD_LOJA = " & sCOD_LOJA & _
                          " AND " & _
                            " DTA_TITULO_FINANCEIRO = " & sDTA_TITULO_FINANCEIRO & _
                          " AND " & _
                            " NRO_PARCELA_ATUAL = " & iNRO_PARCELA_ATUAL & ") " & vbCrLf & _
                          " BEGIN " & vbCrLf

            ' The column list and the VALUES list are matched by position only. Adding, removing
            ' or reordering a column requires the same change in both lists, or values land in the
            ' wrong columns. The CRLFs only make the generated text readable and do not affect
            ' SQL.
            StrSql = StrSql & _
                    " INSERT INTO TB_TITULO_FINANCEIRO( " & vbCrLf & _
                    " NRO_TITULO_FINANCEIRO, " & vbCrLf & _
                    " COD_RELACIONADO, " & vbCrLf & _
                    " COD_LOJA, " & vbCrLf & _
                    " DTA_TITULO_FINANCEIRO, " & vbCrLf & _
                    " DTA_VENCIMENTO, " & vbCrLf & _
                    " DTA_PAGAMENTO, " & vbCrLf & _
                    " STS_TITULO_FINANCEIRO, " & vbCrLf & _
                    " COD_CAIXA, " & vbCrLf & _
                    " DSC_OBSERVACAO, " & vbCrLf & _
                    " VLR_PAGAMENTO, " & vbCrLf & _
                    " VLR_DESCONTO, " & vbCrLf & _
                    " COD_PLANO_CONTAS, " & vbCrLf & _
                    " NRO_TITULO_GERADO, " & vbCrLf & _
                    " VLR_TITULO, " & vbCrLf & _
                    " VLR_JUROS, " & vbCrLf & _
                    " VLR_ACRESCIMO, " & vbCrLf & _
                    " VLR_ENCARGOS, " & vbCrLf & _
                    " COD_ESTADO_TITULO, " & vbCrLf & _
                    " NRO_TITULO_BANCARIO, " & vbCrLf & _
                    " NRO_PEDIDO, " & vbCrLf & _
                    " VLR_PEDIDO, " & vbCrLf & _
                    " FLG_DATA_FIXA, " & vbCrLf & _
                    " DTA_PAGAMENTO_ANTERIOR, " & vbCrLf & _
                    " DTA_EMISSAO, " & vbCrLf & _
                    " NRO_CGCPF, " & vbCrLf & _
                    " COD_BANCO, " & vbCrLf & _
                    " NRO_DOCUMENTO_PAGO, " & vbCrLf & _
                    " NRO_PARCELA, " & vbCrLf & _
                    " NRO_PARCELA_ATUAL, " & vbCrLf & _
                    " NRO_PERIODO, " & vbCrLf & _
                    " FLG_CTA, " & vbCrLf & _
                    " FLG_SERVICO, " & vbCrLf & _
                    " COD_SALDO, " & vbCrLf & _
                    " COD_BAIXA, " & vbCrLf & _
                    " NRO_PAGAMENTO, " & vbCrLf & _
                    " DTA_HRA_MOVIMENTACAO, " & vbCrLf & _
                    " IDE_SEQFIS, " & vbCrLf & _
                    " FLG_TITULO_FINANCEIRO, " & vbCrLf & _
                    " NRO_AGENCIA, " & vbCrLf & _
                    " NRO_CHEQUE, " & vbCrLf & _
                    " NRO_CONTA, " & vbCrLf & _
                    " NRO_AUTORIZACAO, " & vbCrLf & _
                    " NRO_PRACA, " & vbCrLf & _
                    " COD_TIPO_DOCUMENTO, " & vbCrLf & _
                    " NRO_DOCUMENTO, " & vbCrLf & _
                    " DDD_TELEFONE, " & vbCrLf & _
                    " NRO_TELEFONE, " & vbCrLf & _
                    " DSC_CARTAO, " & vbCrLf & _
                    " NRO_CONTROLE, " & vbCrLf & _
                    " COD_MOTIVO_ESTORNO) " & vbCrLf & _
                    " VALUES( " & vbCrLf & _
                    sNRO_TITULO_FINANCEIRO & " , " & vbCrLf & _
                    sCOD_RELACIONADO & " , " & vbCrLf & _
                    sCOD_LOJA & " , " & vbCrLf & _
                    sDTA_TITULO_FINANCEIRO & " , " & vbCrLf & _
                    sDTA_VENCIMENTO & " , " & vbCrLf & _
                    sDTA_PAGAMENTO & " , " & vbCrLf & _
                    sSTS_TITULO_FINANCEIRO & " , " & vbCrLf & _
                    sCOD_CAIXA & " , " & vbCrLf & _
                    sDSC_OBSERVACAO & " , " & vbCrLf & _
                    dVLR_PAGAMENTO & " , " & vbCrLf & _
                    dVLR_DESCONTO & " , " & vbCrLf & _
                    sCOD_PLANO_CONTAS & " , " & vbCrLf & _
                    sNRO_TITULO_GERADO & " , " & vbCrLf & _
                    dVLR_TITULO & " , " & vbCrLf & _
                    dVLR_JUROS & " , " & vbCrLf & _
                    dVLR_ACRESCIMO & " , " & vbCrLf & _
                    dVLR_ENCARGOS & " , " & vbCrLf & _
                    sCOD_ESTADO_TITULO & " , " & vbCrLf & _
                    sNRO_TITULO_BANCARIO & " , " & vbCrLf & _
                    sNRO_PEDIDO & " , " & vbCrLf & _
                    dVLR_PEDIDO & " , " & vbCrLf & _
                    sFLG_DATA_FIXA & " , " & vbCrLf & _
                    sDTA_PAGAMENTO_ANTERIOR & " , " & vbCrLf & _
                    sDTA_EMISSAO & " , " & vbCrLf & _
                    sNRO_CGCPF & " , " & vbCrLf & _
                    sCOD_BANCO & " , " & vbCrLf & _
                    sNRO_DOCUMENTO_PAGO & " , " & vbCrLf & _
                    iNRO_PARCELA & " , " & vbCrLf & _
                    iNRO_PARCELA_ATUAL & " , " & vbCrLf & _
                    iNRO_PERIODO & " , " & vbCrLf & _
                    sFLG_CTA & " , " & vbCrLf & _
                    sFLG_SERVICO & " , " & vbCrLf & _
                    sCOD_SALDO & " , " & vbCrLf & _
                    sCOD_BAIXA & " , " & vbCrLf & _
                    sNRO_PAGAMENTO & " , " & vbCrLf & _
                    sDTA_HRA_MOVIMENTACAO & " , " & vbCrLf & _
                    iIDE_SEQFIS & " , " & vbCrLf & _
                    sFLG_TITULO_FINANCEIRO & " , " & vbCrLf & _
                    sNRO_AGENCIA & " , " & vbCrLf & _
                    sNRO_CHEQUE & " , " & vbCrLf & _
                    sNRO_CONTA & " , " & vbCrLf & _
                    sNRO_AUTORIZACAO & " , " & vbCrLf & _
                    sNRO_PRACA & " , " & vbCrLf & _
                    sCOD_TIPO_DOCUMENTO & " , " & vbCrLf & _
                    sNRO_DOCUMENTO & " , " & vbCrLf & _
                    sDDD_TELEFONE & " , " & vbCrLf & _
                    sNRO_TELEFONE & " , " & vbCrLf & _
                    sDSC_CARTAO & " , " & vbCrLf & _
                    sNRO_CONTROLE & " , " & vbCrLf & _
                    sCOD_MOTIVO_ESTORNO & " ) " & vbCrLf
            ' Closes the BEGIN block opened after the IF NOT EXISTS test. The ELSE appended next
            ' must follow directly for the batch to parse as one IF/ELSE statement.
            StrSql = StrSql & " END " & vbCrLf

            ' The ELSE branch runs when a row with the same five-column key already exists.
            StrSql = StrSql & " ELSE " & vbCrLf & " BEGIN " & vbCrLf
            ' Only STS_TITULO_FINANCEIRO is rewritten. Every other column in the existing row
            ' keeps its stored value, even if the arguments now carry different amounts or dates.
            ' The WHERE clause repeats the exact key literals from the existence test, so it
            ' targets the same row or rows.
            StrSql = StrSql & _
                    " UPDATE TB_TITULO_FINANCEIRO SET " & vbCrLf & _
                    " STS_TITULO_FINANCEIRO = " & sSTS_TITULO_FINANCEIRO & " " & vbCrLf & _
                    " WHERE " & _
                            " NRO_TITULO_FINANCEIRO = " & sNRO_TITULO_FINANCEIRO & _
                          " AND " & _
                            " COD_RELACIONADO = " & sCOD_RELACIONADO & _
                          " AND " & _
                            " COD_LOJA = " & sCOD_LOJA & _
                          " AND " & _
                            " DTA_TITULO_FINANCEIRO = " & sDTA_TITULO_FINANCEIRO & _
                          " AND " & vbCrLf & _
                            " NRO_PARCELA_ATUAL = " & iNRO_PARCELA_ATUAL & vbCrLf
            ' Closes the update block, which completes the IF/ELSE batch.
            StrSql = StrSql & " END " & vbCrLf

        Catch ex As Exception
            ' Any failure while building, such as a Nothing argument, discards all partial text.
            ' The caller has to treat String.Empty as a failure signal and not execute it.
            StrSql = String.Empty

        End Try

        ' Returns either the complete IF NOT EXISTS/INSERT/ELSE/UPDATE batch with CRLF separators,
        ' or an empty string if an exception occurred.
        Return StrSql

    End Function
#End Region

End Class
