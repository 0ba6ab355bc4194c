' Builds SQL Server statement text for inserting financial titles, title-and-sale rows, sales and
' commission items, and returns the text rather than running it. Each public method first
' normalises the fields of its ClassEstrutura record, then joins a fixed column list to a
' positional VALUES list. InserirTitulo, InserirTituloVenda and InserirVenda mostly turn Nothing
' into empty strings, so those columns receive ''; InsertComissao and two fields of InserirTitulo
' instead become the bare word NULL or an already quoted literal. Every text value passes through
' EscaparTexto, which doubles apostrophes, and decimals are written with a period as the
' separator. The methods share no state, and each rethrows any error as a new exception whose
' message starts with the method name.
Partial Public Class ClassCommand
    ''' <summary>
    ''' Returns one INSERT for TB_TITULO_FINANCEIRO. Most text fields are only forced non-null, but
    ''' DTA_PAGAMENTO and COD_MOTIVO_ESTORNO are turned into finished SQL fragments, so an empty
    ''' payment date or reversal reason is stored as NULL rather than ''. The fields are rewritten
    ''' on the ByVal parameter: a structure argument is a copy, while a class instance passed in
    ''' keeps the rewritten values afterwards.
    ''' </summary>
    Public Shared Function InserirTitulo(strTitulo As ClassEstrutura.TB_TITULO_FINANCEIRO) As String
        Try

            ' Turning Nothing into String.Empty means this column receives '' rather than NULL;
            ' the same pattern repeats for each plain text field below.
            If (strTitulo.sCOD_BAIXA Is Nothing) Then
                strTitulo.sCOD_BAIXA = String.Empty
            End If

            If (strTitulo.sCOD_BANCO Is Nothing) Then
                strTitulo.sCOD_BANCO = String.Empty
            End If

            If (strTitulo.sCOD_CAIXA Is Nothing) Then
                strTitulo.sCOD_CAIXA = String.Empty
            End If

            If (strTitulo.sCOD_ESTADO_TITULO Is Nothing) Then
                strTitulo.sCOD_ESTADO_TITULO = String.Empty
            End If

            If (strTitulo.sCOD_LOJA Is Nothing) Then
                strTitulo.sCOD_LOJA = String.Empty
            End If

            ' Null or empty gives the bare keyword NULL; otherwise the escaped text is wrapped in
            ' quotes here, which is why the VALUES list later inserts this field without adding
            ' quotes or escaping it again. For example, abc becomes 'abc' and an empty string
            ' becomes NULL.
            If (strTitulo.sCOD_MOTIVO_ESTORNO Is Nothing) OrElse (strTitulo.sCOD_MOTIVO_ESTORNO = String.Empty) Then
                strTitulo.sCOD_MOTIVO_ESTORNO = "NULL"
            Else
                strTitulo.sCOD_MOTIVO_ESTORNO = "'" + EscaparTexto(strTitulo.sCOD_MOTIVO_ESTORNO) + "'"
            End If

            If (strTitulo.sCOD_PLANO_CONTAS Is Nothing) Then
                strTitulo.sCOD_PLANO_CONTAS = String.Empty
            End If

            If (strTitulo.sCOD_RELACIONADO Is Nothing) Then
                strTitulo.sCOD_RELACIONADO = String.Empty
            End If

            If (strTitulo.sCOD_SALDO Is Nothing) Then
                strTitulo.sCOD_SALDO = String.Empty
            End If

            If (strTitulo.sCOD_TIPO_DOCUMENTO Is Nothing) Then
                strTitulo.sCOD_TIPO_DOCUMENTO = String.Empty
            End If

            If (strTitulo.sDDD_TELEFONE Is Nothing) Then
                strTitulo.sDDD_TELEFONE = String.Empty
            End If

            If (strTitulo.sDSC_CARTAO Is Nothing) Then
                strTitulo.sDSC_CARTAO = String.Empty
            End If

            If (strTitulo.sDSC_OBSERVACAO Is Nothing) Then
                strTitulo.sDSC_OBSERVACAO = String.Empty
            End If

            ' Dates are carried as caller-supplied text and go into quoted literals, so the server
            ' has to convert that text to the column type; its format has to be one the server
            ' accepts.
            If (strTitulo.sDTA_EMISSAO Is Nothing) Then
                strTitulo.sDTA_EMISSAO = String.Empty
            End If

            If (strTitulo.sDTA_HRA_MOVIMENTACAO Is Nothing) Then
                strTitulo.sDTA_HRA_MOVIMENTACAO = String.Empty
            End If

            ' Same NULL-or-quoted conversion as the reversal reason, so a title with no payment
            ' date gets NULL in DTA_PAGAMENTO. The keyword is spelled Null here, which SQL accepts
            ' because keywords ignore letter case.
            If (strTitulo.sDTA_PAGAMENTO Is Nothing) OrElse (strTitulo.sDTA_PAGAMENTO = String.Empty) Then
                strTitulo.sDTA_PAGAMENTO = "Null"
            Else
                strTitulo.sDTA_PAGAMENTO = "'" + EscaparTexto(strTitulo.sDTA_PAGAMENTO) + "'"
            End If

            If (strTitulo.sDTA_PAGAMENTO_ANTERIOR Is Nothing) Then
                strTitulo.sDTA_PAGAMENTO_ANTERIOR = String.Empty
            End If

            If (strTitulo.sDTA_TITULO_FINANCEIRO Is Nothing) Then
                strTitulo.sDTA_TITULO_FINANCEIRO = String.Empty
            End If

            If (strTitulo.sDTA_VENCIMENTO Is Nothing) Then
                strTitulo.sDTA_VENCIMENTO = String.Empty
            End If

            If (strTitulo.sFLG_CTA Is Nothing) Then
                strTitulo.sFLG_CTA = String.Empty
            End If

            If (strTitulo.sFLG_DATA_FIXA Is Nothing) Then
                strTitulo.sFLG_DATA_FIXA = String.Empty
            End If

            If (strTitulo.sFLG_PAGAMENTO Is Nothing) Then
                strTitulo.sFLG_PAGAMENTO = String.Empty
            End If

            If (strTitulo.sFLG_SERVICO Is Nothing) Then
                strTitulo.sFLG_SERVICO = String.Empty
            End If

            If (strTitulo.sFLG_TITULO_FINANCEIRO Is Nothing) Then
                strTitulo.sFLG_TITULO_FINANCEIRO = String.Empty
            End If

            If (strTitulo.sNRO_AGENCIA Is Nothing) Then
                strTitulo.sNRO_AGENCIA = String.Empty
            End If

            If (strTitulo.sNRO_AUTORIZACAO Is Nothing) Then
                strTitulo.sNRO_AUTORIZACAO = String.Empty
            End If

            If (strTitulo.sNRO_CGCPF Is Nothing) Then
                strTitulo.sNRO_CGCPF = String.Empty
            End If

            If (strTitulo.sNRO_CHEQUE Is Nothing) Then
                strTitulo.sNRO_CHEQUE = String.Empty
            End If

            If (strTitulo.sNRO_CONTA Is Nothing) Then
                strTitulo.sNRO_CONTA = String.Empty
            End If

            If (strTitulo.sNRO_CONTROLE Is Nothing) Then
                strTitulo.sNRO_CONTROLE = String.Empty
            End If

            If (strTitulo.sNRO_DOCUMENTO Is Nothing) Then
                strTitulo.sNRO_DOCUMENTO = String.Empty
            End If

            If (strTitulo.sNRO_DOCUMENTO_PAGO Is Nothing) Then
                strTitulo.sNRO_DOCUMENTO_PAGO = String.Empty
            End If

            If (strTitulo.sNRO_PAGAMENTO Is Nothing) Then
                strTitulo.sNRO_PAGAMENTO = String.Empty
            End If

            If (strTitulo.sNRO_PEDIDO Is Nothing) Then
                strTitulo.sNRO_PEDIDO = String.Empty
            End If

            If (strTitulo.sNRO_PRACA Is Nothing) Then
                strTitulo.sNRO_PRACA = String.Empty
            End If

            If (strTitulo.sNRO_TELEFONE Is Nothing) Then
                strTitulo.sNRO_TELEFONE = String.Empty
            End If

            If (strTitulo.sNRO_TITULO_BANCARIO Is Nothing) Then
                strTitulo.sNRO_TITULO_BANCARIO = String.Empty
            End If

            If (strTitulo.sNRO_TITULO_FINANCEIRO Is Nothing) Then
                strTitulo.sNRO_TITULO_FINANCEIRO = String.Empty
            End If

            If (strTitulo.sNRO_TITULO_GERADO Is Nothing) Then
                strTitulo.sNRO_TITULO_GERADO = String.Empty
            End If

            If (strTitulo.sSTS_TITULO_FINANCEIRO Is Nothing) Then
                strTitulo.sSTS_TITULO_FINANCEIRO = String.Empty
            End If

            If (strTitulo.sFLG_CARTAO Is Nothing) Then
                strTitulo.sFLG_CARTAO = String.Empty
            End If

            ' Columns and values are matched purely by position, so adding or moving a column
            ' means editing both lists at the same place. Text goes in quoted and escaped.
            ' Decimals use ToString, which follows the current culture, so Replace turns a comma
            ' separator into the period SQL expects (12,5 becomes 12.5). Integer counters go
            ' through CStr unquoted, except IDE_SEQFIS, which is written as a quoted literal.
            Return "" + _
                "		INSERT INTO TB_TITULO_FINANCEIRO( " + vbNewLine + _
                "					NRO_TITULO_FINANCEIRO, " + vbNewLine + _
                "					COD_RELACIONADO, " + vbNewLine + _
                "					COD_LOJA, " + vbNewLine + _
                "					DTA_TITULO_FINANCEIRO, " + vbNewLine + _
                "					DTA_VENCIMENTO, " + vbNewLine + _
                "					DTA_PAGAMENTO, " + vbNewLine + _
                "					STS_TITULO_FINANCEIRO, " + vbNewLine + _
                "					COD_CAIXA, " + vbNewLine + _
                "					DSC_OBSERVACAO, " + vbNewLine + _
                "					VLR_PAGAMENTO, " + vbNewLine + _
                "					VLR_DESCONTO, " + vbNewLine + _
                "					COD_PLANO_CONTAS, " + vbNewLine + _
                "					NRO_TITULO_GERADO, " + vbNewLine + _
                "					VLR_TITULO, " + vbNewLine + _
                "					VLR_JUROS, " + vbNewLine + _
                "					VLR_ACRESCIMO, " + vbNewLine + _
                "					VLR_ENCARGOS, " + vbNewLine + _
                "					COD_ESTADO_TITULO, " + vbNewLine + _
                "					NRO_TITULO_BANCARIO, " + vbNewLine + _
                "					NRO_PEDIDO, " + vbNewLine + _
                "					VLR_PEDIDO, " + vbNewLine + _
                "					FLG_DATA_FIXA, " + vbNewLine + _
                "					DTA_PAGAMENTO_ANTERIOR, " + vbNewLine + _
                "					DTA_EMISSAO, " + vbNewLine + _
                "					NRO_CGCPF, " + vbNewLine + _
                "					COD_BANCO, " + vbNewLine + _
                "					NRO_DOCUMENTO_PAGO, " + vbNewLine + _
                "					NRO_PARCELA, " + vbNewLine + _
                "					NRO_PARCELA_ATUAL, " + vbNewLine + _
                "					NRO_PERIODO, " + vbNewLine + _
                "					FLG_CTA, " + vbNewLine + _
                "					FLG_SERVICO, " + vbNewLine + _
                "					COD_SALDO, " + vbNewLine + _
                "					COD_BAIXA, " + vbNewLine + _
                "					NRO_PAGAMENTO, " + vbNewLine + _
                "					DTA_HRA_MOVIMENTACAO, " + vbNewLine + _
                "					IDE_SEQFIS, " + vbNewLine + _
                "					FLG_TITULO_FINANCEIRO, " + vbNewLine + _
                "					NRO_AGENCIA, " + vbNewLine + _
                "					NRO_CHEQUE, " + vbNewLine + _
                "					NRO_CONTA, " + vbNewLine + _
                "					NRO_AUTORIZACAO, " + vbNewLine + _
                "					NRO_PRACA, " + vbNewLine + _
                "					COD_TIPO_DOCUMENTO, " + vbNewLine + _
                "					NRO_DOCUMENTO, " + vbNewLine + _
                "					DDD_TELEFONE, " + vbNewLine + _
                "					NRO_TELEFONE, " + vbNewLine + _
                "					DSC_CARTAO, " + vbNewLine + _
                "					NRO_CONTROLE, " + vbNewLine + _
                "					COD_MOTIVO_ESTORNO, " + vbNewLine + _
                "					FLG_PAGAMENTO, " + vbNewLine + _
                "              FLG_CARTAO ) " + vbNewLine + _
                "						VALUES( " + vbNewLine + _
                "					'" + EscaparTexto(strTitulo.sNRO_TITULO_FINANCEIRO) + "' , " + vbNewLine + _
                "					'" + EscaparTexto(strTitulo.sCOD_RELACIONADO) + "', " + vbNewLine + _
                "					'" + EscaparTexto(strTitulo.sCOD_LOJA) + "', " + vbNewLine + _
                "					'" + EscaparTexto(strTitulo.sDTA_TITULO_FINANCEIRO) + "', " + vbNewLine + _
                "					'" + EscaparTexto(strTitulo.sDTA_VENCIMENTO) + "', " + vbNewLine + _
                "					" + strTitulo.sDTA_PAGAMENTO + ", " + vbNewLine + _
                "					'" + EscaparTexto(strTitulo.sSTS_TITULO_FINANCEIRO) + "', " + vbNewLine + _
                "					'" + EscaparTexto(strTitulo.sCOD_CAIXA) + "', " + vbNewLine + _
                "					'" + EscaparTexto(strTitulo.sDSC_OBSERVACAO) + "', " + vbNewLine + _
                "					" + strTitulo.dVLR_PAGAMENTO.ToString.Replace(",", ".") + ", " + vbNewLine + _
                "					" + strTitulo.dVLR_DESCONTO.ToString.Replace(",", ".") + ", " + vbNewLine + _
                "					'" + EscaparTexto(strTitulo.sCOD_PLANO_CONTAS) + "', " + vbNewLine + _
                "					'" + EscaparTexto(strTitulo.sNRO_TITULO_GERADO) + "', " + vbNewLine + _
                "					" + strTitulo.dVLR_TITULO.ToString.Replace(",", ".") + ", " + vbNewLine + _
                "					" + strTitulo.dVLR_JUROS.ToString.Replace(",", ".") + ", " + vbNewLine + _
                "					" + strTitulo.dVLR_ACRESCIMO.ToString.Replace(",", ".") + ", " + vbNewLine + _
                "					" + strTitulo.dVLR_ENCARGOS.ToString.Replace(",", ".") + ", " + vbNewLine + _
                "					'" + EscaparTexto(strTitulo.sCOD_ESTADO_TITULO) + "', " + vbNewLine + _
                "					'" + EscaparTexto(strTitulo.sNRO_TITULO_BANCARIO) + "', " + vbNewLine + _
                "					'" + EscaparTexto(strTitulo.sNRO_PEDIDO) + "', " + vbNewLine + _
                "					" + strTitulo.dVLR_PEDIDO.ToString.Replace(",", ".") + ", " + vbNewLine + _
                "					'" + EscaparTexto(strTitulo.sFLG_DATA_FIXA) + "', " + vbNewLine + _
                "					'" + EscaparTexto(strTitulo.sDTA_PAGAMENTO_ANTERIOR) + "', " + vbNewLine + _
                "					'" + EscaparTexto(strTitulo.sDTA_EMISSAO) + "', " + vbNewLine + _
                "					'" + EscaparTexto(strTitulo.sNRO_CGCPF) + "', " + vbNewLine + _
                "					'" + EscaparTexto(strTitulo.sCOD_BANCO) + "', " + vbNewLine + _
                "					'" + EscaparTexto(strTitulo.sNRO_DOCUMENTO_PAGO) + "', " + vbNewLine + _
                "					" + CStr(strTitulo.iNRO_PARCELA) + ", " + vbNewLine + _
                "					" + CStr(strTitulo.iNRO_PARCELA_ATUAL) + ", " + vbNewLine + _
                "					" + CStr(strTitulo.iNRO_PERIODO) + ", " + vbNewLine + _
                "					'" + EscaparTexto(strTitulo.sFLG_CTA) + "', " + vbNewLine + _
                "					'" + EscaparTexto(strTitulo.sFLG_SERVICO) + "', " + vbNewLine + _
                "					'" + EscaparTexto(strTitulo.sCOD_SALDO) + "', " + vbNewLine + _
                "					'" + EscaparTexto(strTitulo.sCOD_BAIXA) + "', " + vbNewLine + _
                "					'" + EscaparTexto(strTitulo.sNRO_PAGAMENTO) + "', " + vbNewLine + _
                "					'" + EscaparTexto(strTitulo.sDTA_HRA_MOVIMENTACAO) + "', " + vbNewLine + _
                "					'" + CStr(strTitulo.iIDE_SEQFIS) + "', " + vbNewLine + _
                "					'" + EscaparTexto(strTitulo.sFLG_TITULO_FINANCEIRO) + "', " + vbNewLine + _
                "					'" + EscaparTexto(strTitulo.sNRO_AGENCIA) + "', " + vbNewLine + _
                "					'" + EscaparTexto(strTitulo.sNRO_CHEQUE) + "', " + vbNewLine + _
                "					'" + EscaparTexto(strTitulo.sNRO_CONTA) + "', " + vbNewLine + _
                "					'" + EscaparTexto(strTitulo.sNRO_AUTORIZACAO) + "', " + vbNewLine + _
                "					'" + EscaparTexto(strTitulo.sNRO_PRACA) + "', " + vbNewLine + _
                "					'" + EscaparTexto(strTitulo.sCOD_TIPO_DOCUMENTO) + "', " + vbNewLine + _
                "					'" + EscaparTexto(strTitulo.sNRO_DOCUMENTO) + "', " + vbNewLine + _
                "					'" + EscaparTexto(strTitulo.sDDD_TELEFONE) + "', " + vbNewLine + _
                "					'" + EscaparTexto(strTitulo.sNRO_TELEFONE) + "', " + vbNewLine + _
                "					'" + EscaparTexto(strTitulo.sDSC_CARTAO) + "', " + vbNewLine + _
                "					'" + EscaparTexto(strTitulo.sNRO_CONTROLE) + "', " + vbNewLine + _
                "					" + strTitulo.sCOD_MOTIVO_ESTORNO + ", " + vbNewLine + _
                "					'" + EscaparTexto(strTitulo.sFLG_PAGAMENTO) + "', " + vbNewLine + "              '" + EscaparTexto(strTitulo.sFLG_CARTAO) + "') " + vbNewLine


        Catch ex As Exception
            ' The new exception carries the method name and the original message as text only; the
            ' original exception object and its stack trace are not attached.
            Throw New Exception("InserirTitulo - " + vbNewLine + ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Builds the INSERT for TB_TITULO_VENDA, a row holding a title number together with a sale
    ''' number, store, client and consumer codes. Every field is text: nulls become '' and all
    ''' values are quoted and escaped, so no column of this row is written as SQL NULL.
    ''' </summary>
    Public Shared Function InserirTituloVenda(strTitVda As ClassEstrutura.TB_TITULO_VENDA) As String
        Try
            If (strTitVda.sCOD_CLIENTE Is Nothing) Then
                strTitVda.sCOD_CLIENTE = String.Empty
            End If

            If (strTitVda.sCOD_CONSUMIDOR Is Nothing) Then
                strTitVda.sCOD_CONSUMIDOR = String.Empty
            End If

            If (strTitVda.sCOD_LOJA Is Nothing) Then
                strTitVda.sCOD_LOJA = String.Empty
            End If

            If (strTitVda.sDTA_GERACAO_TITULO Is Nothing) Then
                strTitVda.sDTA_GERACAO_TITULO = String.Empty
            End If

            If (strTitVda.sDTA_HRA_VENDA Is Nothing) Then
                strTitVda.sDTA_HRA_VENDA = String.Empty
            End If

            If (strTitVda.sNRO_TITULO Is Nothing) Then
                strTitVda.sNRO_TITULO = String.Empty
            End If

            If (strTitVda.sNRO_VENDA Is Nothing) Then
                strTitVda.sNRO_VENDA = String.Empty
            End If

            ' Seven columns and seven values, matched by position; the statement ends in a
            ' newline, so several returned statements can be joined into one batch.
            Return "" + _
                    "		INSERT INTO TB_TITULO_VENDA( " + vbNewLine + _
                    "					NRO_TITULO, " + vbNewLine + _
                    "					DTA_GERACAO_TITULO, " + vbNewLine + _
                    "					COD_CLIENTE, " + vbNewLine + _
                    "					COD_CONSUMIDOR, " + vbNewLine + _
                    "					NRO_VENDA, " + vbNewLine + _
                    "					DTA_HRA_VENDA, " + vbNewLine + _
                    "					COD_LOJA) " + vbNewLine + _
                    "					VALUES( " + vbNewLine + _
                    "					'" + EscaparTexto(strTitVda.sNRO_TITULO) + "', " + vbNewLine + _
                    "					'" + EscaparTexto(strTitVda.sDTA_GERACAO_TITULO) + "', " + vbNewLine + _
                    "					'" + EscaparTexto(strTitVda.sCOD_CLIENTE) + "', " + vbNewLine + _
                    "					'" + EscaparTexto(strTitVda.sCOD_CONSUMIDOR) + "', " + vbNewLine + _
                    "					'" + EscaparTexto(strTitVda.sNRO_VENDA) + "', " + vbNewLine + _
                    "					'" + EscaparTexto(strTitVda.sDTA_HRA_VENDA) + "', " + vbNewLine + _
                    "					'" + EscaparTexto(strTitVda.sCOD_LOJA) + "' ) " + vbNewLine


        Catch ex As Exception
            Throw New Exception("InserirTituloVenda - " + vbNewLine + ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Builds the INSERT for TB_VENDAS. sNota and sDtEmis are not stored themselves. When sNota is
    ''' given, they drive a subquery that looks up IDE_NOTA in TB_NOTA for the same store, note
    ''' number and emission date; otherwise IDE_NOTA is NULL. The text is built in two steps in the
    ''' function's own return variable, so the tail chosen below has to close the VALUES list.
    ''' </summary>
    Public Shared Function InserirVenda(strVda As ClassEstrutura.TB_VENDAS, sNota As String, sDtEmis As String) As String
        Try
            ' sSTS_VENDA and sCOD_ENTREGADOR are not normalised here. If either is Nothing,
            ' EscaparTexto returns Nothing and string concatenation treats it as empty, so the
            ' column still receives ''.
            If (strVda.sCOD_CAIXA Is Nothing) Then
                strVda.sCOD_CAIXA = String.Empty
            End If

            If (strVda.sCOD_LOJA Is Nothing) Then
                strVda.sCOD_LOJA = String.Empty
            End If

            If (strVda.sDTA_HRA_VENDA Is Nothing) Then
                strVda.sDTA_HRA_VENDA = String.Empty
            End If

            If (strVda.sFLG_COMISSAO Is Nothing) Then
                strVda.sFLG_COMISSAO = String.Empty
            End If

            If (strVda.sFLG_NOTA Is Nothing) Then
                strVda.sFLG_NOTA = String.Empty
            End If

            If (strVda.sNRO_VENDA Is Nothing) Then
                strVda.sNRO_VENDA = String.Empty
            End If

            ' The VALUES list is left open after COD_ENTREGADOR, with a trailing comma; the If
            ' below supplies the last value, IDE_NOTA, and the closing parenthesis. COO and CCF go
            ' in as bare integers, and the decimal fields get the comma-to-period swap.
            InserirVenda = " INSERT INTO TB_VENDAS ( " + vbNewLine + _
                    " NRO_VENDA, " + vbNewLine + _
                    " DTA_HRA_VENDA, " + vbNewLine + _
                    " COD_LOJA, " + vbNewLine + _
                    " STS_VENDA, " + vbNewLine + _
                    " COD_CAIXA, " + vbNewLine + _
                    " FLG_COMISSAO, " + vbNewLine + _
                    " COO, " + vbNewLine + _
                    " CCF, " + vbNewLine + _
                    " PER_FATURA, " + vbNewLine + _
                    " PER_DSC_CAIXA, " + vbNewLine + _
                    " VLR_VENDA, " + vbNewLine + _
                    " FLG_NOTA, " + vbNewLine + _
                    " VLR_TROCA, " + vbNewLine + _
                    " VLR_TROCO, " + vbNewLine + _
                    " COD_ENTREGADOR, " + vbNewLine + _
                    " IDE_NOTA) " + vbNewLine + _
                    " VALUES( " + vbNewLine + _
                    "'" + EscaparTexto(strVda.sNRO_VENDA) + "', " + vbNewLine + _
                    "'" + EscaparTexto(strVda.sDTA_HRA_VENDA) + "', " + vbNewLine + _
                    "'" + EscaparTexto(strVda.sCOD_LOJA) + "', " + vbNewLine + _
                    "'" + EscaparTexto(strVda.sSTS_VENDA) + "', " + vbNewLine + _
                    "'" + EscaparTexto(strVda.sCOD_CAIXA) + "', " + vbNewLine + _
                    "'" + EscaparTexto(strVda.sFLG_COMISSAO) + "', " + vbNewLine + _
                    "" + CStr(strVda.iCOO) + ", " + vbNewLine + _
                    "" + CStr(strVda.iCCF) + ", " + vbNewLine + _
                    "" + strVda.dPER_FATURA.ToString.Replace(",", ".") + ", " + vbNewLine + _
                    "" + strVda.dPER_DSC_CAIXA.ToString.Replace(",", ".") + ", " + vbNewLine + _
                    "" + strVda.dVLR_VENDA.ToString.Replace(",", ".") + ", '" + EscaparTexto(strVda.sFLG_NOTA) + "', " + vbNewLine + _
                    "" + strVda.dVLR_TROCA.ToString.Replace(",", ".") + ", " + vbNewLine + _
                    "" + strVda.dVLR_TROCO.ToString.Replace(",", ".") + ", " + vbNewLine + _
                    "'" + EscaparTexto(strVda.sCOD_ENTREGADOR) + "', " + vbNewLine

            ' In VB a Nothing string compares equal to String.Empty, so a null sNota also takes
            ' the NULL branch. Otherwise a scalar subquery fills IDE_NOTA: its first closing
            ' parenthesis ends the subquery and the second ends VALUES. Because ' 00:00:00' is
            ' appended, sDtEmis has to be date-only text, and the equality then matches only notes
            ' stamped at midnight of that day. If no note matches, the subquery yields NULL. If
            ' several match, TOP 1 with no ORDER BY takes whichever row the server returns first.
            ' NOLOCK lets the lookup read TB_NOTA without waiting on locks.
            If sNota <> String.Empty Then
                InserirVenda = InserirVenda + _
                   " (SELECT TOP 1 IDE_NOTA FROM TB_NOTA (NOLOCK) " + _
                   " WHERE  " + _
                   "COD_LOJA = '" + EscaparTexto(strVda.sCOD_LOJA) + "' AND  " + _
                   "NRO_NOTA = '" + EscaparTexto(sNota) + "' AND  " + _
                   "DTA_HRA_NOTA = '" + EscaparTexto(sDtEmis) + " 00:00:00')) " + vbNewLine

            Else
                ' Supplies NULL for IDE_NOTA and closes the VALUES list opened above.
                InserirVenda = InserirVenda + _
                " NULL ) " + vbNewLine

            End If

        Catch ex As Exception
            Throw New Exception("InserirVenda - " + vbNewLine + ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Builds one T-SQL batch that inserts into TB_ITENS_COMISSAO only if no row exists with the
    ''' same product, store, movement number, movement flag, IDE_SEQFIS and movement date, so
    ''' running the same batch twice adds the item once. Each text field is first converted into
    ''' either NULL or an escaped, quoted literal, and that prepared fragment is reused in both the
    ''' WHERE clause and VALUES. The result is declared As Object but is always the built String.
    ''' </summary>
    Public Shared Function InsertComissao(strComissao As ClassEstrutura.TB_ITENS_COMISSAO) As Object
        Try
            ' Null or empty gives the bare word NULL; otherwise the value is escaped and quoted,
            ' so 01 becomes '01'. Since the field now holds SQL text, passing the same class
            ' instance in again would quote it a second time.
            If (strComissao.sCOD_LOJA Is Nothing) OrElse (strComissao.sCOD_LOJA = String.Empty) Then
                strComissao.sCOD_LOJA = "NULL"
            Else
                strComissao.sCOD_LOJA = "'" + EscaparTexto(strComissao.sCOD_LOJA) + "'"
            End If

            If (strComissao.sCOD_PRODUTO Is Nothing) OrElse (strComissao.sCOD_PRODUTO = String.Empty) Then
                strComissao.sCOD_PRODUTO = "NULL"
            Else
                strComissao.sCOD_PRODUTO = "'" + EscaparTexto(strComissao.sCOD_PRODUTO) + "'"
            End If

            If (strComissao.sCOD_RESPONSAVEL Is Nothing) OrElse (strComissao.sCOD_RESPONSAVEL = String.Empty) Then
                strComissao.sCOD_RESPONSAVEL = "NULL"
            Else
                strComissao.sCOD_RESPONSAVEL = "'" + EscaparTexto(strComissao.sCOD_RESPONSAVEL) + "'"
            End If

            If (strComissao.sDSC_FORMA_PAGTO Is Nothing) OrElse (strComissao.sDSC_FORMA_PAGTO = String.Empty) Then
                strComissao.sDSC_FORMA_PAGTO = "NULL"
            Else
                strComissao.sDSC_FORMA_PAGTO = "'" + EscaparTexto(strComissao.sDSC_FORMA_PAGTO) + "'"
            End If

            If (strComissao.sDTA_MOVIMENTACAO Is Nothing) OrElse (strComissao.sDTA_MOVIMENTACAO = String.Empty) Then
                strComissao.sDTA_MOVIMENTACAO = "NULL"
            Else
                strComissao.sDTA_MOVIMENTACAO = "'" + EscaparTexto(strComissao.sDTA_MOVIMENTACAO) + "'"
            End If

            If (strComissao.sFLG_CARTAO Is Nothing) OrElse (strComissao.sFLG_CARTAO = String.Empty) Then
                strComissao.sFLG_CARTAO = "NULL"
            Else
                strComissao.sFLG_CARTAO = "'" + EscaparTexto(strComissao.sFLG_CARTAO) + "'"
            End If

            If (strComissao.sFLG_MOVIMENTACAO Is Nothing) OrElse (strComissao.sFLG_MOVIMENTACAO = String.Empty) Then
                strComissao.sFLG_MOVIMENTACAO = "NULL"
            Else
                strComissao.sFLG_MOVIMENTACAO = "'" + EscaparTexto(strComissao.sFLG_MOVIMENTACAO) + "'"
            End If

            If (strComissao.sFLG_PRODUTO_QUANTIDADE Is Nothing) OrElse (strComissao.sFLG_PRODUTO_QUANTIDADE = String.Empty) Then
                strComissao.sFLG_PRODUTO_QUANTIDADE = "NULL"
            Else
                strComissao.sFLG_PRODUTO_QUANTIDADE = "'" + EscaparTexto(strComissao.sFLG_PRODUTO_QUANTIDADE) + "'"
            End If

            If (strComissao.sFLG_SOBRE_PROMOCAO Is Nothing) OrElse (strComissao.sFLG_SOBRE_PROMOCAO = String.Empty) Then
                strComissao.sFLG_SOBRE_PROMOCAO = "NULL"
            Else
                strComissao.sFLG_SOBRE_PROMOCAO = "'" + EscaparTexto(strComissao.sFLG_SOBRE_PROMOCAO) + "'"
            End If

            If (strComissao.sFLG_TAXA_CARTAO Is Nothing) OrElse (strComissao.sFLG_TAXA_CARTAO = String.Empty) Then
                strComissao.sFLG_TAXA_CARTAO = "NULL"
            Else
                strComissao.sFLG_TAXA_CARTAO = "'" + EscaparTexto(strComissao.sFLG_TAXA_CARTAO) + "'"
            End If

            If (strComissao.sNRO_MOVIMENTACAO Is Nothing) OrElse (strComissao.sNRO_MOVIMENTACAO = String.Empty) Then
                strComissao.sNRO_MOVIMENTACAO = "NULL"
            Else
                strComissao.sNRO_MOVIMENTACAO = "'" + EscaparTexto(strComissao.sNRO_MOVIMENTACAO) + "'"
            End If

            ' STS_COMISSAO is the one field with a default: null or empty becomes the literal 'A'
            ' instead of NULL.
            If (strComissao.sSTS_COMISSAO Is Nothing) OrElse (strComissao.sSTS_COMISSAO = String.Empty) Then
                strComissao.sSTS_COMISSAO = "'A'"
            Else
                strComissao.sSTS_COMISSAO = "'" + EscaparTexto(strComissao.sSTS_COMISSAO) + "'"
            End If

            ' IF NOT EXISTS ... BEGIN ... END makes the insert conditional on the key columns.
            ' When a key field was empty and became NULL, the test reads col = NULL, which is
            ' never true under SQL Server's default ANSI_NULLS setting, so the check finds nothing
            ' and the insert runs every time for such rows. DTA_ULT_ALTERACAO takes the server's
            ' GETDATE(), not the client clock, and the percentage fields get the comma-to-period
            ' swap.
            Return " IF NOT EXISTS(SELECT NRO_MOVIMENTACAO FROM TB_ITENS_COMISSAO (NOLOCK) " + vbNewLine + _
                    " 									  WHERE  " + vbNewLine + _
                    " 									  COD_PRODUTO = " + strComissao.sCOD_PRODUTO + " AND  " + vbNewLine + _
                    " 									  COD_LOJA = " + strComissao.sCOD_LOJA + " AND  " + vbNewLine + _
                    " 									  NRO_MOVIMENTACAO = " + strComissao.sNRO_MOVIMENTACAO + " AND  " + vbNewLine + _
                    " 									  FLG_MOVIMENTACAO = " + strComissao.sFLG_MOVIMENTACAO + " AND  " + vbNewLine + _
                    " 									  IDE_SEQFIS = " + CStr(strComissao.iIDE_SEQFIS) + " AND  " + vbNewLine + _
                    " 									  DTA_MOVIMENTACAO = " + strComissao.sDTA_MOVIMENTACAO + ") " + vbNewLine + _
                    " BEGIN " + vbNewLine + _
                    " 			INSERT INTO TB_ITENS_COMISSAO( " + vbNewLine + _
                    " 						COD_LOJA, " + vbNewLine + _
                    " 						NRO_MOVIMENTACAO, " + vbNewLine + _
                    " 						DTA_MOVIMENTACAO, " + vbNewLine + _
                    " 						COD_PRODUTO, " + vbNewLine + _
                    " 						FLG_MOVIMENTACAO, " + vbNewLine + _
                    " 						IDE_SEQFIS, " + vbNewLine + _
                    " 						FLG_PRODUTO_QUANTIDADE, " + vbNewLine + _
                    " 						FLG_TAXA_CARTAO, " + vbNewLine + _
                    " 						FLG_CARTAO, " + vbNewLine + _
                    " 						NRO_DIAS_CARTAO, " + vbNewLine + _
                    " 						COD_RESPONSAVEL, " + vbNewLine + _
                    " 						PER_RESPONSAVEL, " + vbNewLine + _
                    " 						FLG_SOBRE_PROMOCAO, " + vbNewLine + _
                    " 						DSC_FORMA_PAGTO, " + vbNewLine + _
                    " 						PER_MARGEM, " + vbNewLine + _
                    " 						PER_DESCONTO, " + vbNewLine + _
                    " 						PER_ENDERECO, " + vbNewLine + _
                    " 						DTA_ULT_ALTERACAO, " + vbNewLine + _
                    " 						STS_COMISSAO) " + vbNewLine + _
                    " 			VALUES( " + vbNewLine + _
                    " 						" + strComissao.sCOD_LOJA + ", " + vbNewLine + _
                    " 						" + strComissao.sNRO_MOVIMENTACAO + ", " + vbNewLine + _
                    " 						" + strComissao.sDTA_MOVIMENTACAO + ", " + vbNewLine + _
                    " 						" + strComissao.sCOD_PRODUTO + ", " + vbNewLine + _
                    " 						" + strComissao.sFLG_MOVIMENTACAO + ", " + vbNewLine + _
                    " 						" + CStr(strComissao.iIDE_SEQFIS) + ", " + vbNewLine + _
                    " 						" + strComissao.sFLG_PRODUTO_QUANTIDADE + ", " + vbNewLine + _
                    " 						" + strComissao.sFLG_TAXA_CARTAO + ", " + vbNewLine + _
                    " 						" + strComissao.sFLG_CARTAO + ", " + vbNewLine + _
                    " 						" + CStr(strComissao.iNRO_DIAS_CARTAO) + ", " + vbNewLine + _
                    " 						" + strComissao.sCOD_RESPONSAVEL + ", " + vbNewLine + _
                    " 						" + strComissao.dPER_RESPONSAVEL.ToString.Replace(",", ".") + ", " + vbNewLine + _
                    " 						" + strComissao.sFLG_SOBRE_PROMOCAO + ", " + vbNewLine + _
                    " 						" + strComissao.sDSC_FORMA_PAGTO + ", " + vbNewLine + _
                    " 						" + strComissao.dPER_MARGEM.ToString.Replace(",", ".") + ", " + vbNewLine + _
                    " 						" + strComissao.dPER_DESCONTO.ToString.Replace(",", ".") + ", " + vbNewLine + _
                    " 						" + strComissao.dPER_ENDERECO.ToString.Replace(",", ".") + ", " + vbNewLine + _
                    " 						GETDATE(), " + vbNewLine + _
                    " 						" + strComissao.sSTS_COMISSAO + ") " + vbNewLine + _
                    " END " + vbNewLine

        Catch ex As Exception
            Throw New Exception("InsertComissao" + vbNewLine + ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Doubles each single quote so the value can sit inside a '...' SQL literal: d'agua becomes
    ''' d''agua, which the server reads back as d'agua. This is the only escaping these builders
    ''' apply.
    ''' </summary>
    Private Shared Function EscaparTexto(sValor As String) As String
        ' Returning Nothing rather than calling Replace on it avoids a NullReferenceException;
        ' callers that concatenate the result then get an empty string in its place.
        If sValor Is Nothing Then
            Return sValor
        End If
        Return sValor.Replace("'", "''")
    End Function

End Class
