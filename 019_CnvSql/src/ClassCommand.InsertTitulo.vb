' Builds T-SQL batch text for SQL Server for financial titles, title-to-sale links, sales and a
' monthly inventory, and returns it as a string without touching a database. Each builder turns
' Nothing fields into empty strings and escapes text through the private Txt helper. It then
' concatenates the values straight into the statement. Three of the four builders wrap their
' INSERT in IF NOT EXISTS over a set of key columns, so running the same batch again adds no
' second row. Any exception while building makes the method return String.Empty, which callers
' must read as "no statement".
Partial Public Class ClassCommand

    ''' <summary>
    ''' Returns one IF NOT EXISTS ... BEGIN INSERT ... END batch for TB_TITULO_FINANCEIRO. The batch
    ''' is String.Empty if any step throws. The method writes the normalized or pre-quoted values
    ''' back into the fields of strTitulo before using them.
    ''' </summary>
    Public Shared Function InsertTitulo(ByVal strTitulo As ClassEstrutura.TB_TITULO_FINANCEIRO) As String
        Dim strInsert As String

        Try
            ' Each of these checks swaps Nothing for an empty string, so the string is later
            ' written as '' and never as a missing value. For sDTA_HRA_MOVIMENTACAO it also
            ' decides what Substring sees below.
            If strTitulo.sCOD_BAIXA Is Nothing Then
                strTitulo.sCOD_BAIXA = String.Empty
            End If

            If strTitulo.sCOD_BANCO Is Nothing Then
                strTitulo.sCOD_BANCO = String.Empty
            End If

            If strTitulo.sCOD_CAIXA Is Nothing Then
                strTitulo.sCOD_CAIXA = String.Empty
            End If

            If strTitulo.sCOD_ESTADO_TITULO Is Nothing Then
                strTitulo.sCOD_ESTADO_TITULO = String.Empty
            End If

            If strTitulo.sCOD_LOJA Is Nothing Then
                strTitulo.sCOD_LOJA = String.Empty
            End If

            ' COD_MOTIVO_ESTORNO and DTA_PAGAMENTO hold ready-made SQL fragments after this block,
            ' not raw data: either the bare keyword NULL or an escaped value already wrapped in
            ' quotes. That is why the VALUES list concatenates them without adding quotes or
            ' calling Txt again.
            If strTitulo.sCOD_MOTIVO_ESTORNO Is Nothing OrElse
                strTitulo.sCOD_MOTIVO_ESTORNO = String.Empty Then
                strTitulo.sCOD_MOTIVO_ESTORNO = "NULL"
            Else
                ' Example: "A1" becomes 'A1' with the quotes included. A value that already
                ' contains a quote is doubled by Txt first.
                strTitulo.sCOD_MOTIVO_ESTORNO = "'" & Txt(strTitulo.sCOD_MOTIVO_ESTORNO) & "'"
            End If

            If strTitulo.sCOD_PLANO_CONTAS Is Nothing Then
                strTitulo.sCOD_PLANO_CONTAS = String.Empty
            End If

            If strTitulo.sCOD_RELACIONADO Is Nothing Then
                strTitulo.sCOD_RELACIONADO = String.Empty
            End If

            If strTitulo.sCOD_SALDO Is Nothing Then
                strTitulo.sCOD_SALDO = String.Empty
            End If

            If strTitulo.sCOD_TIPO_DOCUMENTO Is Nothing Then
                strTitulo.sCOD_TIPO_DOCUMENTO = String.Empty
            End If

            If strTitulo.sDDD_TELEFONE Is Nothing Then
                strTitulo.sDDD_TELEFONE = String.Empty
            End If

            If strTitulo.sDSC_CARTAO Is Nothing Then
                strTitulo.sDSC_CARTAO = String.Empty
            End If

            If strTitulo.sDSC_OBSERVACAO Is Nothing Then
                strTitulo.sDSC_OBSERVACAO = String.Empty
            End If

            If strTitulo.sDTA_EMISSAO Is Nothing Then
                strTitulo.sDTA_EMISSAO = String.Empty
            End If

            If strTitulo.sDTA_HRA_MOVIMENTACAO Is Nothing Then
                strTitulo.sDTA_HRA_MOVIMENTACAO = String.Empty
            End If

            ' An empty or Nothing payment date becomes the keyword Null, which SQL Server accepts
            ' in any case, so the column is stored as NULL rather than ''. Any other value is
            ' quoted here, once.
            If strTitulo.sDTA_PAGAMENTO Is Nothing OrElse strTitulo.sDTA_PAGAMENTO = String.Empty Then
                strTitulo.sDTA_PAGAMENTO = "Null"
            Else
                strTitulo.sDTA_PAGAMENTO = "'" & Txt(strTitulo.sDTA_PAGAMENTO) & "'"
            End If

            If strTitulo.sDTA_PAGAMENTO_ANTERIOR Is Nothing Then
                strTitulo.sDTA_PAGAMENTO_ANTERIOR = String.Empty
            End If

            If strTitulo.sDTA_TITULO_FINANCEIRO Is Nothing Then
                strTitulo.sDTA_TITULO_FINANCEIRO = String.Empty
            End If

            If strTitulo.sDTA_VENCIMENTO Is Nothing Then
                strTitulo.sDTA_VENCIMENTO = String.Empty
            End If

            If strTitulo.sFLG_CTA Is Nothing Then
                strTitulo.sFLG_CTA = String.Empty
            End If

            If strTitulo.sFLG_DATA_FIXA Is Nothing Then
                strTitulo.sFLG_DATA_FIXA = String.Empty
            End If

            If strTitulo.sFLG_PAGAMENTO Is Nothing Then
                strTitulo.sFLG_PAGAMENTO = String.Empty
            End If

            If strTitulo.sFLG_SERVICO Is Nothing Then
                strTitulo.sFLG_SERVICO = String.Empty
            End If

            If strTitulo.sFLG_TITULO_FINANCEIRO Is Nothing Then
                strTitulo.sFLG_TITULO_FINANCEIRO = String.Empty
            End If

            If strTitulo.sNRO_AGENCIA Is Nothing Then
                strTitulo.sNRO_AGENCIA = String.Empty
            End If

            If strTitulo.sNRO_AUTORIZACAO Is Nothing Then
                strTitulo.sNRO_AUTORIZACAO = String.Empty
            End If

            If strTitulo.sNRO_CGCPF Is Nothing Then
                strTitulo.sNRO_CGCPF = String.Empty
            End If

            If strTitulo.sNRO_CHEQUE Is Nothing Then
                strTitulo.sNRO_CHEQUE = String.Empty
            End If

            If strTitulo.sNRO_CONTA Is Nothing Then
                strTitulo.sNRO_CONTA = String.Empty
            End If

            If strTitulo.sNRO_CONTROLE Is Nothing Then
                strTitulo.sNRO_CONTROLE = String.Empty
            End If

            If strTitulo.sNRO_DOCUMENTO Is Nothing Then
                strTitulo.sNRO_DOCUMENTO = String.Empty
            End If

            If strTitulo.sNRO_DOCUMENTO_PAGO Is Nothing Then
                strTitulo.sNRO_DOCUMENTO_PAGO = String.Empty
            End If

            If strTitulo.sNRO_PAGAMENTO Is Nothing Then
                strTitulo.sNRO_PAGAMENTO = String.Empty
            End If

            If strTitulo.sNRO_PEDIDO Is Nothing Then
                strTitulo.sNRO_PEDIDO = String.Empty
            End If

            If strTitulo.sNRO_PRACA Is Nothing Then
                strTitulo.sNRO_PRACA = String.Empty
            End If

            If strTitulo.sNRO_TELEFONE Is Nothing Then
                strTitulo.sNRO_TELEFONE = String.Empty
            End If

            If strTitulo.sNRO_TITULO_BANCARIO Is Nothing Then
                strTitulo.sNRO_TITULO_BANCARIO = String.Empty
            End If

            If strTitulo.sNRO_TITULO_FINANCEIRO Is Nothing Then
                strTitulo.sNRO_TITULO_FINANCEIRO = String.Empty
            End If

            If strTitulo.sNRO_TITULO_GERADO Is Nothing Then
                strTitulo.sNRO_TITULO_GERADO = String.Empty
            End If

            If strTitulo.sSTS_TITULO_FINANCEIRO Is Nothing Then
                strTitulo.sSTS_TITULO_FINANCEIRO = String.Empty
            End If

            ' The duplicate check compares the movement day, store, related code, title flag,
            ' payment number and IDE_SEQFIS. The day is built with CONVERT style 112, which gives
            ' yyyyMMdd and matches the first eight characters of sDTA_HRA_MOVIMENTACAO. For
            ' "yyyyMMdd HH:mm:ss" that is "yyyyMMdd". A value shorter than eight characters,
            ' including the empty string set above, makes Substring throw, so the method returns
            ' String.Empty. Decimal fields pass through ToString and then have commas replaced by
            ' periods, so 1234,56 under a comma culture is written as 1234.56. The VALUES list is
            ' positional and must keep the same order as the column list.
            strInsert = " IF NOT EXISTS(SELECT NRO_TITULO_FINANCEIRO FROM TB_TITULO_FINANCEIRO (NOLOCK) " & _
                        "										   WHERE " & _
                        "										   CONVERT(VARCHAR,DTA_HRA_MOVIMENTACAO,112) = '" & Txt(strTitulo.sDTA_HRA_MOVIMENTACAO.Substring(0, 8)) & "' AND " & _
                        "										   COD_LOJA = '" & Txt(strTitulo.sCOD_LOJA) & "' AND " & _
                        "										   COD_RELACIONADO = '" & Txt(strTitulo.sCOD_RELACIONADO) & "' AND " & _
                        "										   FLG_TITULO_FINANCEIRO = '" & Txt(strTitulo.sFLG_TITULO_FINANCEIRO) & "' AND " & _
                        "                                NRO_PAGAMENTO = '" & Txt(strTitulo.sNRO_PAGAMENTO) & "' AND " & vbCrLf &
                        "                                IDE_SEQFIS = '" & strTitulo.iIDE_SEQFIS & "') " & vbCrLf &
                        " BEGIN " & vbCrLf &
                        "		INSERT INTO TB_TITULO_FINANCEIRO( " & vbCrLf &
                        "					NRO_TITULO_FINANCEIRO, " & vbCrLf &
                        "					COD_RELACIONADO, " & vbCrLf &
                        "					COD_LOJA, " & vbCrLf &
                        "					DTA_TITULO_FINANCEIRO, " & vbCrLf &
                        "					DTA_VENCIMENTO, " & vbCrLf &
                        "					DTA_PAGAMENTO, " & vbCrLf &
                        "					STS_TITULO_FINANCEIRO, " & vbCrLf &
                        "					COD_CAIXA, " & vbCrLf &
                        "					DSC_OBSERVACAO, " & vbCrLf &
                        "					VLR_PAGAMENTO, " & vbCrLf &
                        "					VLR_DESCONTO, " & vbCrLf &
                        "					COD_PLANO_CONTAS, " & vbCrLf &
                        "					NRO_TITULO_GERADO, " & vbCrLf &
                        "					VLR_TITULO, " & vbCrLf &
                        "					VLR_JUROS, " & vbCrLf &
                        "					VLR_ACRESCIMO, " & vbCrLf &
                        "					VLR_ENCARGOS, " & vbCrLf &
                        "					COD_ESTADO_TITULO, " & vbCrLf &
                        "					NRO_TITULO_BANCARIO, " & vbCrLf &
                        "					NRO_PEDIDO, " & vbCrLf &
                        "					VLR_PEDIDO, " & vbCrLf &
                        "					FLG_DATA_FIXA, " & vbCrLf &
                        "					DTA_PAGAMENTO_ANTERIOR, " & vbCrLf &
                        "					DTA_EMISSAO, " & vbCrLf &
                        "					NRO_CGCPF, " & vbCrLf &
                        "					COD_BANCO, " & vbCrLf &
                        "					NRO_DOCUMENTO_PAGO, " & vbCrLf &
                        "					NRO_PARCELA, " & vbCrLf &
                        "					NRO_PARCELA_ATUAL, " & vbCrLf &
                        "					NRO_PERIODO, " & vbCrLf &
                        "					FLG_CTA, " & vbCrLf &
                        "					FLG_SERVICO, " & vbCrLf &
                        "					COD_SALDO, " & vbCrLf &
                        "					COD_BAIXA, " & vbCrLf &
                        "					NRO_PAGAMENTO, " & vbCrLf &
                        "					DTA_HRA_MOVIMENTACAO, " & vbCrLf &
                        "					IDE_SEQFIS, " & vbCrLf &
                        "					FLG_TITULO_FINANCEIRO, " & vbCrLf &
                        "					NRO_AGENCIA, " & vbCrLf &
                        "					NRO_CHEQUE, " & vbCrLf &
                        "					NRO_CONTA, " & vbCrLf &
                        "					NRO_AUTORIZACAO, " & vbCrLf &
                        "					NRO_PRACA, " & vbCrLf &
                        "					COD_TIPO_DOCUMENTO, " & vbCrLf &
                        "					NRO_DOCUMENTO, " & vbCrLf &
                        "					DDD_TELEFONE, " & vbCrLf &
                        "					NRO_TELEFONE, " & vbCrLf &
                        "					DSC_CARTAO, " & vbCrLf &
                        "					NRO_CONTROLE, " & vbCrLf &
                        "					COD_MOTIVO_ESTORNO, " & vbCrLf &
                        "					FLG_PAGAMENTO) " & vbCrLf &
                        "						VALUES( " & vbCrLf &
                        "					'" & Txt(strTitulo.sNRO_TITULO_FINANCEIRO) & "' , " & vbCrLf &
                        "					'" & Txt(strTitulo.sCOD_RELACIONADO) & "', " & vbCrLf &
                        "					'" & Txt(strTitulo.sCOD_LOJA) & "', " & vbCrLf &
                        "					'" & Txt(strTitulo.sDTA_TITULO_FINANCEIRO) & "', " & vbCrLf &
                        "					'" & Txt(strTitulo.sDTA_VENCIMENTO) & "', " & vbCrLf &
                        "					" & strTitulo.sDTA_PAGAMENTO & ", " & vbCrLf &
                        "					'" & Txt(strTitulo.sSTS_TITULO_FINANCEIRO) & "', " & vbCrLf &
                        "					'" & Txt(strTitulo.sCOD_CAIXA) & "', " & vbCrLf &
                        "					'" & Txt(strTitulo.sDSC_OBSERVACAO) & "', " & vbCrLf &
                        "					" & strTitulo.dVLR_PAGAMENTO.ToString.Replace(",", ".") & ", " & vbCrLf &
                        "					" & strTitulo.dVLR_DESCONTO.ToString.Replace(",", ".") & ", " & vbCrLf &
                        "					'" & Txt(strTitulo.sCOD_PLANO_CONTAS) & "', " & vbCrLf &
                        "					'" & Txt(strTitulo.sNRO_TITULO_GERADO) & "', " & vbCrLf &
                        "					" & strTitulo.dVLR_TITULO.ToString.Replace(",", ".") & ", " & vbCrLf &
                        "					" & strTitulo.dVLR_JUROS.ToString.Replace(",", ".") & ", " & vbCrLf &
                        "					" & strTitulo.dVLR_ACRESCIMO.ToString.Replace(",", ".") & ", " & vbCrLf &
                        "					" & strTitulo.dVLR_ENCARGOS.ToString.Replace(",", ".") & ", " & vbCrLf &
                        "					'" & Txt(strTitulo.sCOD_ESTADO_TITULO) & "', " & vbCrLf &
                        "					'" & Txt(strTitulo.sNRO_TITULO_BANCARIO) & "', " & vbCrLf &
                        "					'" & Txt(strTitulo.sNRO_PEDIDO) & "', " & vbCrLf &
                        "					" & strTitulo.dVLR_PEDIDO.ToString.Replace(",", ".") & ", " & vbCrLf &
                        "					'" & Txt(strTitulo.sFLG_DATA_FIXA) & "', " & vbCrLf &
                        "					'" & Txt(strTitulo.sDTA_PAGAMENTO_ANTERIOR) & "', " & vbCrLf &
                        "					'" & Txt(strTitulo.sDTA_EMISSAO) & "', " & vbCrLf &
                        "					'" & Txt(strTitulo.sNRO_CGCPF) & "', " & vbCrLf &
                        "					'" & Txt(strTitulo.sCOD_BANCO) & "', " & vbCrLf &
                        "					'" & Txt(strTitulo.sNRO_DOCUMENTO_PAGO) & "', " & vbCrLf &
                        "					" & strTitulo.iNRO_PARCELA & ", " & vbCrLf &
                        "					" & strTitulo.iNRO_PARCELA_ATUAL & ", " & vbCrLf &
                        "					" & strTitulo.iNRO_PERIODO & ", " & vbCrLf &
                        "					'" & Txt(strTitulo.sFLG_CTA) & "', " & vbCrLf &
                        "					'" & Txt(strTitulo.sFLG_SERVICO) & "', " & vbCrLf &
                        "					'" & Txt(strTitulo.sCOD_SALDO) & "', " & vbCrLf &
                        "					'" & Txt(strTitulo.sCOD_BAIXA) & "', " & vbCrLf &
                        "					'" & Txt(strTitulo.sNRO_PAGAMENTO) & "', " & vbCrLf &
                        "					'" & Txt(strTitulo.sDTA_HRA_MOVIMENTACAO) & "', " & vbCrLf &
                        "					'" & strTitulo.iIDE_SEQFIS & "', " & vbCrLf &
                        "					'" & Txt(strTitulo.sFLG_TITULO_FINANCEIRO) & "', " & vbCrLf &
                        "					'" & Txt(strTitulo.sNRO_AGENCIA) & "', " & vbCrLf &
                        "					'" & Txt(strTitulo.sNRO_CHEQUE) & "', " & vbCrLf &
                        "					'" & Txt(strTitulo.sNRO_CONTA) & "', " & vbCrLf &
                        "					'" & Txt(strTitulo.sNRO_AUTORIZACAO) & "', " & vbCrLf &
                        "					'" & Txt(strTitulo.sNRO_PRACA) & "', " & vbCrLf &
                        "					'" & Txt(strTitulo.sCOD_TIPO_DOCUMENTO) & "', " & vbCrLf &
                        "					'" & Txt(strTitulo.sNRO_DOCUMENTO) & "', " & vbCrLf &
                        "					'" & Txt(strTitulo.sDDD_TELEFONE) & "', " & vbCrLf &
                        "					'" & Txt(strTitulo.sNRO_TELEFONE) & "', " & vbCrLf &
                        "					'" & Txt(strTitulo.sDSC_CARTAO) & "', " & vbCrLf &
                        "					'" & Txt(strTitulo.sNRO_CONTROLE) & "', " & vbCrLf &
                        "					" & strTitulo.sCOD_MOTIVO_ESTORNO & ", " & vbCrLf &
                        "					'" & Txt(strTitulo.sFLG_PAGAMENTO) & "' ) " & vbCrLf
            ' Closes the BEGIN block opened after the IF NOT EXISTS test. Without it, the batch
            ' would not parse.
            strInsert &= " END " & vbCrLf
        Catch ex As Exception
            ' Any failure, such as the Substring on a short movement date, discards the partial
            ' text so that no half-built statement is returned.
            strInsert = String.Empty
        End Try

        ' Callers receive either a complete batch or String.Empty, never a fragment.
        Return strInsert
    End Function

    ''' <summary>
    ''' Returns an IF NOT EXISTS ... INSERT batch for TB_TITULO_VENDA that links a title to a sale.
    ''' The batch is String.Empty on any exception.
    ''' </summary>
    Public Shared Function InsertTituloVenda(ByVal strTitVda As ClassEstrutura.TB_TITULO_VENDA) As String
        Dim strInsertTituloVenda As String

        Try
            ' Nothing values become empty strings here. The escaping pass below would give the
            ' same result for Nothing.
            If strTitVda.sCOD_CLIENTE Is Nothing Then
                strTitVda.sCOD_CLIENTE = String.Empty
            End If
            If strTitVda.sCOD_CONSUMIDOR Is Nothing Then
                strTitVda.sCOD_CONSUMIDOR = String.Empty
            End If
            If strTitVda.sCOD_LOJA Is Nothing Then
                strTitVda.sCOD_LOJA = String.Empty
            End If
            If strTitVda.sDTA_GERACAO_TITULO Is Nothing Then
                strTitVda.sDTA_GERACAO_TITULO = String.Empty
            End If
            If strTitVda.sDTA_HRA_VENDA Is Nothing Then
                strTitVda.sDTA_HRA_VENDA = String.Empty
            End If
            If strTitVda.sNRO_TITULO Is Nothing Then
                strTitVda.sNRO_TITULO = String.Empty
            End If
            If strTitVda.sNRO_VENDA Is Nothing Then
                strTitVda.sNRO_VENDA = String.Empty
            End If

            ' All seven fields are escaped once, in place, before the SQL is built. The text below
            ' inserts them without Txt, so wrapping them again would double every quote a second
            ' time. For example, a'b would become a''''b.
            strTitVda.sNRO_TITULO = Txt(strTitVda.sNRO_TITULO)
            strTitVda.sDTA_GERACAO_TITULO = Txt(strTitVda.sDTA_GERACAO_TITULO)
            strTitVda.sCOD_CLIENTE = Txt(strTitVda.sCOD_CLIENTE)
            strTitVda.sCOD_CONSUMIDOR = Txt(strTitVda.sCOD_CONSUMIDOR)
            strTitVda.sNRO_VENDA = Txt(strTitVda.sNRO_VENDA)
            strTitVda.sDTA_HRA_VENDA = Txt(strTitVda.sDTA_HRA_VENDA)
            strTitVda.sCOD_LOJA = Txt(strTitVda.sCOD_LOJA)

            ' The duplicate check requires exact equality on all seven inserted columns, including
            ' the full DTA_HRA_VENDA text, with no CONVERT to a day. The line breaks and tabs
            ' inside this multi-line literal become part of the SQL and only add whitespace.
            strInsertTituloVenda = " IF NOT EXISTS(SELECT NRO_TITULO FROM TB_TITULO_VENDA (NOLOCK) 
								where 
								NRO_TITULO = '" & strTitVda.sNRO_TITULO & "' AND 
								DTA_GERACAO_TITULO = '" & strTitVda.sDTA_GERACAO_TITULO & "' AND 
								COD_CLIENTE = '" & strTitVda.sCOD_CLIENTE & "' AND 
								COD_CONSUMIDOR = '" & strTitVda.sCOD_CONSUMIDOR & "' AND 
								NRO_VENDA = '" & strTitVda.sNRO_VENDA & "' AND 
								DTA_HRA_VENDA = '" & strTitVda.sDTA_HRA_VENDA & "' AND 
								COD_LOJA = '" & strTitVda.sCOD_LOJA & "' ) " & vbCrLf &
                " BEGIN " & vbCrLf &
                "		INSERT INTO TB_TITULO_VENDA( " & vbCrLf &
                "					NRO_TITULO, " & vbCrLf &
                "					DTA_GERACAO_TITULO, " & vbCrLf &
                "					COD_CLIENTE, " & vbCrLf &
                "					COD_CONSUMIDOR, " & vbCrLf &
                "					NRO_VENDA, " & vbCrLf &
                "					DTA_HRA_VENDA, " & vbCrLf &
                "					COD_LOJA) " & vbCrLf &
                "					VALUES( " & vbCrLf &
                "					'" & strTitVda.sNRO_TITULO & "', " & vbCrLf &
                "					'" & strTitVda.sDTA_GERACAO_TITULO & "', " & vbCrLf &
                "					'" & strTitVda.sCOD_CLIENTE & "', " & vbCrLf &
                "					'" & strTitVda.sCOD_CONSUMIDOR & "', " & vbCrLf &
                "					'" & strTitVda.sNRO_VENDA & "', " & vbCrLf &
                "					'" & strTitVda.sDTA_HRA_VENDA & "', " & vbCrLf &
                "					'" & strTitVda.sCOD_LOJA & "' ) " & vbCrLf
            ' Ends the conditional block. The INSERT runs only when no row matches all seven
            ' values.
            strInsertTituloVenda &= " END " & vbCrLf
        Catch ex As Exception
            ' An exception yields String.Empty rather than partial SQL.
            strInsertTituloVenda = String.Empty
        End Try
        Return strInsertTituloVenda
    End Function

    ''' <summary>
    ''' Builds the TB_VENDAS insert. IDE_NOTA is looked up in TB_NOTA only when sNota is given.
    ''' sDtEmis is the note's date, and the code appends the midnight time to it.
    ''' </summary>
    Public Shared Function InsertVenda(ByVal strVda As ClassEstrutura.TB_VENDAS,
                                       ByVal sNota As String,
                                       ByVal sDtEmis As String) As String
        Dim strInsertVenda As String

        Try
            ' sSTS_VENDA and sCOD_ENTREGADOR are not normalized here. Txt turns Nothing into an
            ' empty string, so those columns get '' in that case.
            If strVda.sCOD_CAIXA Is Nothing Then
                strVda.sCOD_CAIXA = String.Empty
            End If
            If strVda.sCOD_LOJA Is Nothing Then
                strVda.sCOD_LOJA = String.Empty
            End If
            If strVda.sDTA_HRA_VENDA Is Nothing Then
                strVda.sDTA_HRA_VENDA = String.Empty
            End If
            If strVda.sFLG_COMISSAO Is Nothing Then
                strVda.sFLG_COMISSAO = String.Empty
            End If
            If strVda.sFLG_NOTA Is Nothing Then
                strVda.sFLG_NOTA = String.Empty
            End If
            If strVda.sNRO_VENDA Is Nothing Then
                strVda.sNRO_VENDA = String.Empty
            End If

            ' The duplicate check uses the sale number, the store and the sale day. The day comes
            ' from CONVERT style 112 against the first eight characters of sDTA_HRA_VENDA, which
            ' must therefore start with yyyyMMdd. A value shorter than eight characters throws, so
            ' the method returns String.Empty.
            strInsertVenda = " IF NOT EXISTS(SELECT NRO_VENDA FROM TB_VENDAS (NOLOCK) " &
                " WHERE " &
                " NRO_VENDA = '" & Txt(strVda.sNRO_VENDA) & "' AND " &
                " CONVERT(VARCHAR,DTA_HRA_VENDA,112) = '" & Txt(strVda.sDTA_HRA_VENDA.Substring(0, 8)) & "' AND " &
                " COD_LOJA = '" & Txt(strVda.sCOD_LOJA) & "' ) " & vbCrLf &
                " BEGIN " & vbCrLf
            ' The VALUES list is deliberately left open after COD_ENTREGADOR. The final value,
            ' IDE_NOTA, and the closing parenthesis are appended by the branch below. Numeric
            ' fields get their decimal comma replaced by a period. For example, 10,5 is written as
            ' 10.5. iCOO and iCCF are written without quotes.
            strInsertVenda &= " INSERT INTO TB_VENDAS ( " & vbCrLf &
                " NRO_VENDA, " & vbCrLf &
                " DTA_HRA_VENDA, " & vbCrLf &
                " COD_LOJA, " & vbCrLf &
                " STS_VENDA, " & vbCrLf &
                " COD_CAIXA, " & vbCrLf &
                " FLG_COMISSAO, " & vbCrLf &
                " COO, " & vbCrLf &
                " CCF, " & vbCrLf &
                " PER_FATURA, " & vbCrLf &
                " PER_DSC_CAIXA, " & vbCrLf &
                " VLR_VENDA, " & vbCrLf &
                " FLG_NOTA, " & vbCrLf &
                " VLR_TROCA, " & vbCrLf &
                " VLR_TROCO, " & vbCrLf &
                " COD_ENTREGADOR, " & vbCrLf &
                " IDE_NOTA) " & vbCrLf &
                " VALUES( " & vbCrLf &
                "'" & Txt(strVda.sNRO_VENDA) & "', " & vbCrLf &
                "'" & Txt(strVda.sDTA_HRA_VENDA) & "', " & vbCrLf &
                "'" & Txt(strVda.sCOD_LOJA) & "', " & vbCrLf &
                "'" & Txt(strVda.sSTS_VENDA) & "', " & vbCrLf &
                "'" & Txt(strVda.sCOD_CAIXA) & "', " & vbCrLf &
                "'" & Txt(strVda.sFLG_COMISSAO) & "', " & vbCrLf &
                "" & strVda.iCOO & ", " & vbCrLf &
                "" & strVda.iCCF & ", " & vbCrLf &
                "" & strVda.dPER_FATURA.ToString.Replace(",", ".") & ", " & vbCrLf &
                "" & strVda.dPER_DSC_CAIXA.ToString.Replace(",", ".") & ", " & vbCrLf &
                "" & strVda.dVLR_VENDA.ToString.Replace(",", ".") & ", '" & Txt(strVda.sFLG_NOTA) & "', " & vbCrLf &
                "" & strVda.dVLR_TROCA.ToString.Replace(",", ".") & ", " & vbCrLf &
                "" & strVda.dVLR_TROCO.ToString.Replace(",", ".") & ", " & vbCrLf &
                "'" & Txt(strVda.sCOD_ENTREGADOR) & "', " & vbCrLf

            ' In Visual Basic, comparing strings with <> treats Nothing as equal to an empty
            ' string. A Nothing sNota therefore takes the NULL branch and cannot throw here.
            If sNota <> String.Empty Then
                ' The subquery matches DTA_HRA_NOTA exactly at midnight of sDtEmis. For example,
                ' sDtEmis "yyyy-MM-dd" becomes 'yyyy-MM-dd 00:00:00'. TOP 1 keeps the result to a
                ' single value, and no matching note gives NULL. The doubled parenthesis closes
                ' both the subquery and the VALUES list.
                strInsertVenda &= " (SELECT TOP 1 IDE_NOTA FROM TB_NOTA (NOLOCK) " &
                    " WHERE " &
                    " COD_LOJA = '" & Txt(strVda.sCOD_LOJA) & "' AND " &
                    " NRO_NOTA = '" & Txt(sNota) & "' AND " &
                    " DTA_HRA_NOTA = '" & Txt(sDtEmis) & " 00:00:00')) " & vbCrLf
            Else
                ' This supplies the last value and closes the VALUES list that was left open
                ' above.
                strInsertVenda &= " NULL ) " & vbCrLf
            End If
            ' Closes the BEGIN of the IF NOT EXISTS guard in both branches.
            strInsertVenda &= " END " & vbCrLf
        Catch ex As Exception
            ' An exception, for example from Substring on a short sale date, discards the partial
            ' text.
            strInsertVenda = String.Empty
        End Try

        Return strInsertVenda
    End Function

    ''' <summary>
    ''' Builds three plain INSERT statements for a monthly inventory: a header, one row per stocked
    ''' product, and one movement row per stocked product. There is no existence guard, so running
    ''' the batch twice inserts everything twice.
    ''' </summary>
    Public Shared Function InvMensal(ByVal sNroInv As String,
                                     ByVal sDtaInv As String,
                                     ByVal sCodLoja As String) As String
        Dim stInsert As String

        Try
            ' The three parameters are escaped once here and then concatenated without Txt in
            ' every statement below. sDtaInv is also combined with " 00:00:00" and " 23:59:59" for
            ' a day range.
            sNroInv = Txt(sNroInv)
            sDtaInv = Txt(sDtaInv)
            sCodLoja = Txt(sCodLoja)

            ' The header row uses fixed literals for status, type and user code. It sets both
            ' stock values to 0 and uses the server clock for the last-change time.
            stInsert = " INSERT INTO TB_INVENTARIO( " & vbCrLf &
                "  NRO_INVENTARIO, " & vbCrLf &
                "  STATUS_INVENTARIO, " & vbCrLf &
                "  TIP_INVENTARIO, " & vbCrLf &
                "  DTA_MOVIMENTACAO, " & vbCrLf &
                "  COD_USUARIO, " & vbCrLf &
                "  VLR_ESTOQUE, " & vbCrLf &
                "  VLR_INFORMADO, " & vbCrLf &
                "  COD_LOJA, " & vbCrLf &
                "  DTA_ULT_ALTERACAO) " & vbCrLf &
                "  VALUES ( " & vbCrLf &
                "  '" & sNroInv & "' , " & vbCrLf &
                "  'F', " & vbCrLf &
                "  'F', " & vbCrLf &
                "  '" & sDtaInv & "', " & vbCrLf &
                "  'VALNEVIK', " & vbCrLf &
                "  0, " & vbCrLf &
                "  0, " & vbCrLf &
                "  '" & sCodLoja & "', " & vbCrLf &
                "  GETDATE()) " & vbCrLf

            ' The join is LEFT OUTER, but the WHERE clause on E.COD_LOJA drops products that have
            ' no stock row for the store, because their E columns are NULL. So this inserts
            ' exactly one row per product stocked in sCodLoja. The informed quantity and sequence
            ' are 0, and the page is 1.
            stInsert &= " INSERT INTO TB_INVENTARIO_PRODUTO( " & vbCrLf &
                "  NRO_INVENTARIO, " & vbCrLf &
                "  COD_LOJA, " & vbCrLf &
                "  COD_PRODUTO, " & vbCrLf &
                "  DSC_PRODUTO, " & vbCrLf &
                "  QTD_ESTOQUE, " & vbCrLf &
                "  QTD_INFORMADO, " & vbCrLf &
                "  NRO_SEQ, " & vbCrLf &
                "  STATUS_INVENTARIO_PRODUTO, " & vbCrLf &
                "  QTA_ESTOQUE_MINIMO, " & vbCrLf &
                "  NRO_PAGINA, " & vbCrLf &
                "  DTA_ULT_ALTERACAO) " & vbCrLf &
                "  ((SELECT  " & vbCrLf &
                "  '" & sNroInv & "', " & vbCrLf &
                "  E.COD_LOJA, " & vbCrLf &
                "  B.COD_PRODUTO, " & vbCrLf &
                "  B.DSC_PRODUTO, " & vbCrLf &
                "  E.QTA_ESTOQUE, " & vbCrLf &
                "  0, " & vbCrLf &
                "  0, " & vbCrLf &
                "  'A', " & vbCrLf &
                "  E.QTA_ESTOQUE_MINIMO, " & vbCrLf &
                "  1, " & vbCrLf &
                "  GETDATE() " & vbCrLf &
                "  FROM TB_PRODUTO_BASICO B (NOLOCK) " & vbCrLf &
                "  LEFT OUTER JOIN TB_PRODUTO_ESTOQUE E ON " & vbCrLf &
                "  E.COD_PRODUTO = B.COD_PRODUTO " & vbCrLf &
                "  WHERE  " & vbCrLf &
                "  E.COD_LOJA = '" & sCodLoja & "' " & vbCrLf &
                "  )) " & vbCrLf

            ' The SELECT feeds the 50 columns by position, so any column added or removed needs a
            ' matching value at the same place. Missing stock figures default to 0 through ISNULL.
            ' The CASE near the end writes 'S' when the store has no movement rows between
            ' 00:00:00 and 23:59:59 on sDtaInv, and 'N' otherwise. As with the product rows, only
            ' products that have a stock row for sCodLoja are included.
            stInsert &= " INSERT INTO TB_ITENS_MOVIMENTACAO (  " & vbCrLf &
                "  NRO_MOVIMENTACAO,  " & vbCrLf &
                "  COD_LOJA, " & vbCrLf &
                "  COD_PRODUTO, " & vbCrLf &
                "  FLG_MOVIMENTACAO, " & vbCrLf &
                "  DTA_MOVIMENTACAO, " & vbCrLf &
                "  IDE_SEQFIS, " & vbCrLf &
                "  DSC_PRODUTO, " & vbCrLf &
                "  PER_DESC_1, " & vbCrLf &
                "  PER_DESC_2, " & vbCrLf &
                "  PER_DESC_3, " & vbCrLf &
                "  VLR_DESC_1, " & vbCrLf &
                "  VLR_DESC_2, " & vbCrLf &
                "  VLR_DESC_3, " & vbCrLf &
                "  VLR_DESC_CAIXA, " & vbCrLf &
                "  VLR_DESC_TOTAL, " & vbCrLf &
                "  COD_VENDEDOR, " & vbCrLf &
                "  VLR_ITEM, " & vbCrLf &
                "  VLR_LIQUIDO, " & vbCrLf &
                "  QTD_ESTOQUE, " & vbCrLf &
                "  QTD_ESTOQUE_ANTERIOR, " & vbCrLf &
                "  STS_ITEM_MOVIMENTACAO, " & vbCrLf &
                "  DIA_DURACAO, " & vbCrLf &
                "  VLR_PMU, " & vbCrLf &
                "  VLR_COMPRA,  " & vbCrLf &
                "  QTD_EMBALAGEM,  " & vbCrLf &
                "  DSC_CLASSIFICACAO,  " & vbCrLf &
                "  NRO_CFOP,  " & vbCrLf &
                "  VLR_IPI,  " & vbCrLf &
                "  COD_TRIBUTACAO, " & vbCrLf &
                "  COD_UNIDADE, " & vbCrLf &
                "  COD_SITUACAO, " & vbCrLf &
                "  PER_TRIBUTACAO, " & vbCrLf &
                "  PER_SITUACAO, " & vbCrLf &
                "  COD_MVA, " & vbCrLf &
                "  QTD_PEDIDO, " & vbCrLf &
                "  COD_ORIGEM, " & vbCrLf &
                "  DSC_OPERACAO, " & vbCrLf &
                "  COD_PIS, " & vbCrLf &
                "  COD_COFINS, " & vbCrLf &
                "  FLG_PIS, " & vbCrLf &
                "  FLG_COFINS, " & vbCrLf &
                "  FLG_OPERACAO, " & vbCrLf &
                "  VLR_BASE,  " & vbCrLf &
                "  FLG_CONTROLE,  " & vbCrLf &
                "  FLG_PRIMEIRO,  " & vbCrLf &
                "  DTA_ULT_ALTERACAO, " & vbCrLf &
                "  CURVA_ABCQ, " & vbCrLf &
                "  CURVA_ABCV, " & vbCrLf &
                "  CURVA_RANKQ, " & vbCrLf &
                "  CURVA_RANKV) " & vbCrLf &
                "  (( SELECT " & vbCrLf &
                "  '" & sNroInv & "',  " & vbCrLf &
                "  E.COD_LOJA, " & vbCrLf &
                "  B.COD_PRODUTO, " & vbCrLf &
                "  'I', " & vbCrLf &
                "  '" & sDtaInv & "', " & vbCrLf &
                "  0, " & vbCrLf &
                "  B.DSC_PRODUTO, " & vbCrLf &
                "  0, " & vbCrLf &
                "  0, " & vbCrLf &
                "  0, " & vbCrLf &
                "  0, " & vbCrLf &
                "  0, " & vbCrLf &
                "  0, " & vbCrLf &
                "  0, " & vbCrLf &
                "  0, " & vbCrLf &
                "  'XXXX', " & vbCrLf &
                "  ISNULL(E.VALOR_COMPRA,0), " & vbCrLf &
                "  ISNULL(E.QTA_EMBALAGEM,0), " & vbCrLf &
                "  ISNULL(E.QTA_ESTOQUE,0), " & vbCrLf &
                "  ISNULL(E.QTA_ESTOQUE,0), " & vbCrLf &
                "  'Q', " & vbCrLf &
                "  0, " & vbCrLf &
                "  ISNULL(E.VALOR_PMU,0), " & vbCrLf &
                "  ISNULL(E.VALOR_COMPRA,0), " & vbCrLf &
                "  NULL, " & vbCrLf &
                "  NULL, " & vbCrLf &
                "  NULL, " & vbCrLf &
                "  NULL, " & vbCrLf &
                "  NULL, " & vbCrLf &
                "  NULL, " & vbCrLf &
                "  NULL, " & vbCrLf &
                "  NULL, " & vbCrLf &
                "  NULL, " & vbCrLf &
                "  NULL, " & vbCrLf &
                "  0, " & vbCrLf &
                "  NULL, " & vbCrLf &
                "  'INVENTARIO MENSAL', " & vbCrLf &
                "  NULL, " & vbCrLf &
                "  NULL, " & vbCrLf &
                "  NULL, " & vbCrLf &
                "  NULL, " & vbCrLf &
                "  'E', " & vbCrLf &
                "  0, " & vbCrLf &
                "  NULL, " & vbCrLf &
                "  (CASE WHEN (SELECT COUNT(*) FROM TB_ITENS_MOVIMENTACAO (NOLOCK) " &
                " WHERE " &
                " COD_LOJA = '" & sCodLoja & "' AND " &
                " DTA_MOVIMENTACAO >= '" & sDtaInv & " 00:00:00' AND " &
                " DTA_MOVIMENTACAO <= '" & sDtaInv & " 23:59:59') = 0 THEN " &
                "'S' " &
                "ELSE 'N' " &
                "END), " & vbCrLf &
                "  GETDATE(), " & vbCrLf &
                "  E.CURVA_ABCQ, " & vbCrLf &
                "  E.CURVA_ABCV, " & vbCrLf &
                "  E.CURVA_RANKQ, " & vbCrLf &
                "  E.CURVA_RANKV " & vbCrLf &
                "  FROM TB_PRODUTO_BASICO B (NOLOCK) " & vbCrLf &
                "  LEFT OUTER JOIN TB_PRODUTO_ESTOQUE E ON " & vbCrLf &
                "  E.COD_PRODUTO = B.COD_PRODUTO " & vbCrLf &
                "  WHERE  " & vbCrLf &
                "  E.COD_LOJA = '" & sCodLoja & "' )) " & vbCrLf
        Catch ex As Exception
            ' The three inserts are all returned or none is: on an exception the caller gets
            ' String.Empty.
            stInsert = String.Empty
        End Try

        Return stInsert
    End Function

    ''' <summary>
    ''' Makes a value safe to place between single quotes in the generated SQL by doubling each
    ''' quote. It turns Nothing into an empty string, so callers can pass fields that were never
    ''' normalized.
    ''' </summary>
    Private Shared Function Txt(ByVal sValor As String) As String
        If sValor Is Nothing Then
            Return String.Empty
        End If
        ' Example: D'AGUA becomes D''AGUA, which SQL Server reads back as D'AGUA. Callers must
        ' apply this exactly once per value.
        Return sValor.Replace("'", "''")
    End Function

End Class
