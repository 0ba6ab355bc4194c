' Builds SQL command text for sale items, financial titles, settlements, sale deletion,
' classification lookup and dependent lookup, and returns it as a string for the caller to
' execute. Some functions place caller values directly into the text as quoted literals, after
' DobraAspas doubles any apostrophes. Others leave @-named placeholders that the caller must bind
' before running the command. Every public function catches any exception and returns
' String.Empty, and Atualiza_Titulo(stipo) also returns String.Empty for an unknown type, so
' callers should treat an empty string as "no command".
Partial Public Class ComandoTxt


#Region "Retorna Atualização de Status do Item"
    ''' <summary>
    ''' Função retorna o comando de atualização do status do Item TB_ITENS_MOVIMENTACAO
    ''' </summary>
    Public Shared Function Atualiza_Itens(ByVal sStatus As String, ByVal sNroMovimentacao As String, ByVal sCodloja As String, ByVal sDtaMovimentacao As String) As String
        Try

            Dim sSELECT As String

            ' Writes all four values as quoted literals and fixes FLG_MOVIMENTACAO to 'V', so only
            ' rows with that flag change. For example, status A, movement 123, store 5 and date d
            ' give STS_ITEM_MOVIMENTACAO='A' and NRO_MOVIMENTACAO= '123' AND COD_LOJA= '5' AND
            ' DTA_MOVIMENTACAO = 'd'. The date text goes to the server exactly as passed, so its
            ' format must be one the database can compare against the column.
            sSELECT = " Update TB_ITENS_MOVIMENTACAO set " & vbCrLf &
                      " STS_ITEM_MOVIMENTACAO='" & DobraAspas(sStatus) & "' " & vbCrLf &
                      " WHERE " & vbCrLf &
                      " FLG_MOVIMENTACAO = 'V' AND " & vbCrLf &
                      " NRO_MOVIMENTACAO= '" & DobraAspas(sNroMovimentacao) & "' AND " & vbCrLf &
                      " COD_LOJA= '" & DobraAspas(sCodloja) & "' AND " & vbCrLf &
                      " DTA_MOVIMENTACAO = '" & DobraAspas(sDtaMovimentacao) & "'  " & vbCrLf

            Return sSELECT
        Catch ex As Exception
            ' An empty return is the only failure signal here; nothing is logged or rethrown, so a
            ' caller that executes the result without checking runs an empty command.
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Doubles each apostrophe so the value stays inside the single-quoted SQL literal the callers
    ''' wrap around it, e.g. a'b becomes a''b and is written as 'a''b'.
    ''' </summary>
    Private Shared Function DobraAspas(ByVal sValor As String) As String
        ' A Nothing value is passed back unchanged. Concatenating Nothing with & in VB yields an
        ' empty string, so callers end up writing '' rather than SQL NULL.
        If sValor Is Nothing Then
            Return sValor
        End If
        Return sValor.Replace("'", "''")
    End Function
#End Region


#Region "Retorna Atualização de Status do Titulo - Passar o Status da Baixa"
    ''' <summary>
    ''' FUNÇÃO RETORNA O COMANDO DE ATUALIZAÇÃO DO STATUS DO TITULO TB_TITULO_FINANCEIRO OBS: STATUS DA BAIXA
    ''' </summary>
    ''' <param name="stipo">Status da Baixa: A ou B</param>
    Public Shared Function Atualiza_Titulo(ByVal stipo As String) As String
        Try
            Dim sSELECT As String
            ' The case is normalised, so a and b are accepted as well. A Nothing stipo throws
            ' here, and the Catch turns that into String.Empty.
            Select Case stipo.ToUpper
                Case "A"

                    ' Type A changes COD_ESTADO_TITULO for one title number and related code
                    ' across an inclusive date range. The caller must bind both
                    ' @DTATITULOFINANCEIRO (lower bound) and @DTATITULOFINANCEIRO2 (upper bound),
                    ' plus @CODESTADOTITULO, @NROTITULOFINANCEIRO and @CODRELACIONADO.
                    sSELECT = " UPDATE TB_TITULO_FINANCEIRO SET " & vbCrLf &
                              " COD_ESTADO_TITULO=@CODESTADOTITULO " & vbCrLf &
                              " WHERE " & vbCrLf &
                              " NRO_TITULO_FINANCEIRO=@NROTITULOFINANCEIRO AND " & vbCrLf &
                              " COD_RELACIONADO=@CODRELACIONADO AND " & vbCrLf &
                              " DTA_TITULO_FINANCEIRO >= @DTATITULOFINANCEIRO AND " & vbCrLf &
                              " DTA_TITULO_FINANCEIRO<=@DTATITULOFINANCEIRO2 "

                Case "B"

                    ' Type B changes STS_TITULO_FINANCEIRO instead, matching one exact
                    ' DTA_TITULO_FINANCEIRO rather than a range. The caller binds
                    ' @STSTITULOFINANCEIRO, @NROTITULOFINANCEIRO, @DTATITULOFINANCEIRO and
                    ' @CODRELACIONADO.
                    sSELECT = " UPDATE TB_TITULO_FINANCEIRO SET " & vbCrLf &
                      " STS_TITULO_FINANCEIRO=@STSTITULOFINANCEIRO " & vbCrLf &
                      " WHERE " & vbCrLf &
                      " NRO_TITULO_FINANCEIRO=@NROTITULOFINANCEIRO AND " & vbCrLf &
                      " DTA_TITULO_FINANCEIRO=@DTATITULOFINANCEIRO AND " & vbCrLf &
                      " COD_RELACIONADO=@CODRELACIONADO"

                ' Any other type gives the same empty string as an exception, so the caller cannot
                ' tell a bad type from a failure.
                Case Else
                    sSELECT = String.Empty
            End Select

            Return sSELECT
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function
#End Region

#Region "Retorna Atualização do Status do Titulo"


    ''' <summary>
    ''' FUNÇÃO RETORNA O COMANDO DE ATUALIZAÇÃO DO STATUS DO TITULO TB_TITULO_FINANCEIRO
    ''' </summary>
    Public Shared Function Atualiza_Titulo(ByVal sNroTituloGerado As String, ByVal sObs As String, ByVal sNroTitulo As String, ByVal sCodRelacionado As String, ByVal sDtVencimento As String, ByVal sCodLoja As String) As String
        Try

            Dim sSELECT As String

            ' This overload always sets the status to the fixed value 'T' and records the
            ' generated title number and the observation. Rows are matched on title number,
            ' related code, store and due date, all as quoted literals. It takes no status
            ' argument, unlike the A/B overload, which sets status from a parameter.
            sSELECT = " UPDATE TB_TITULO_FINANCEIRO SET " & vbCrLf &
                       " STS_TITULO_FINANCEIRO = 'T'," & vbCrLf &
                       " NRO_TITULO_GERADO= '" & DobraAspas(sNroTituloGerado) & "' , " & vbCrLf &
                       " DSC_OBSERVACAO='" & DobraAspas(sObs) & "' " & vbCrLf &
                       " WHERE " & vbCrLf &
                       " NRO_TITULO_FINANCEIRO = '" & DobraAspas(sNroTitulo) & "' AND " & vbCrLf &
                       " COD_RELACIONADO = '" & DobraAspas(sCodRelacionado) & "' AND " & vbCrLf &
                       " COD_LOJA = '" & DobraAspas(sCodLoja) & "' AND " & vbCrLf &
                       " DTA_VENCIMENTO = '" & DobraAspas(sDtVencimento) & "' " & vbCrLf

            Return sSELECT
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function
#End Region

#Region "Retorna Query de Busca Classificação"


    ''' <summary>
    ''' Função com a query da cependia do CFOP de Classificação da TB_CLASSIFICAÇÃO
    ''' </summary>
    Public Shared Function Classificacao() As String
        Try

            Dim sSELECT As String

            ' Returns the description of one classification together with the CFOP code and
            ' description reached through TB_OPERACAO_FISCAL. Because the WHERE clause tests
            ' TB_OPERACAO_FISCAL.FLG_TIPO_OPERACAO, only classifications that have a
            ' fiscal-operation row of the bound type come back. The CFOP columns can still be NULL
            ' when no TB_CFOP row matches IDE_CFOP. The caller binds @FLGTIPOOPERACAO and
            ' @CODCLASSIFICACAO.
            sSELECT = " SELECT  " & vbCrLf &
                      " TB_CLASSIFICACAO.DSC_CLASSIFICACAO, " & vbCrLf &
                      " TB_CFOP.COD_CFOP, " & vbCrLf &
                      " TB_CFOP.DSC_CFOP " & vbCrLf &
                      " FROM TB_CLASSIFICACAO  " & vbCrLf &
                      " LEFT OUTER JOIN TB_OPERACAO_FISCAL ON " & vbCrLf &
                      " TB_OPERACAO_FISCAL.COD_CLASSIFICACAO = TB_CLASSIFICACAO.COD_CLASSIFICACAO " & vbCrLf &
                      " LEFT OUTER JOIN TB_CFOP ON " & vbCrLf &
                      " TB_CFOP.IDE_CFOP = TB_OPERACAO_FISCAL.IDE_CFOP " & vbCrLf &
                      " WHERE  " & vbCrLf &
                      " TB_OPERACAO_FISCAL.FLG_TIPO_OPERACAO = @FLGTIPOOPERACAO AND " & vbCrLf &
                      " TB_CLASSIFICACAO.COD_CLASSIFICACAO = @CODCLASSIFICACAO " & vbCrLf

            Return sSELECT
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

#End Region

#Region "RetorNa comando para Deletar Vendas"


    ''' <summary>
    ''' Função retorna os comandos para deletar as tabelas de Vendas
    ''' </summary>
    Public Shared Function Deletar_Vendas() As String
        Try

            ' Builds one batch of five DELETE statements: three movement-item tables keyed by
            ' movement number, date, store and flag, then TB_DADOS_VENDAS and TB_VENDAS keyed by
            ' sale number, sale date-time and store. Each placeholder name is shared across
            ' statements, so the caller binds @NROMOVIMENTACAO, @DTAMOVIMENTACAO, @CODLOJA,
            ' @FLGMOVIMENTACAO, @NROVENDA and @DTAHRAVENDA once each. @CODLOJA serves both halves.
            Dim sSELECT As String

            '====================Deleta Itens======================'
            'Obs:sempre existir esses dados a mais os comandos sempre nescessitaram ser separados para serem executados durante o bloco try catch do banco
            sSELECT = " DELETE TB_ITENS_CONTROLADO " & vbCrLf &
                      " WHERE " & vbCrLf &
                      " NRO_MOVIMENTACAO = @NROMOVIMENTACAO AND " & vbCrLf &
                      " DTA_MOVIMENTACAO = @DTAMOVIMENTACAO AND " & vbCrLf &
                      " COD_LOJA = @CODLOJA AND " & vbCrLf &
                      " FLG_MOVIMENTACAO = @FLGMOVIMENTACAO" & vbCrLf

            ' Each appended fragment starts with a space. The last two fragments end without
            ' vbCrLf, so that space is all that separates one DELETE from the next in the batch
            ' text.
            sSELECT &= " DELETE TB_ITENS_COMISSAO " & vbCrLf &
                      " WHERE " & vbCrLf &
                      " NRO_MOVIMENTACAO = @NROMOVIMENTACAO AND " & vbCrLf &
                      " DTA_MOVIMENTACAO = @DTAMOVIMENTACAO AND " & vbCrLf &
                      " COD_LOJA = @CODLOJA AND " & vbCrLf &
                      " FLG_MOVIMENTACAO = @FLGMOVIMENTACAO" & vbCrLf

            ' TB_ITENS_MOVIMENTACAO is cleared after the controlled-item and commission rows and
            ' before the two sale tables. Keep this statement order if more statements are added.
            sSELECT &= " DELETE TB_ITENS_MOVIMENTACAO " & vbCrLf &
                 " WHERE " & vbCrLf &
                 " NRO_MOVIMENTACAO = @NROMOVIMENTACAO AND " & vbCrLf &
                 " DTA_MOVIMENTACAO = @DTAMOVIMENTACAO AND " & vbCrLf &
                 " COD_LOJA = @CODLOJA AND " & vbCrLf &
                 " FLG_MOVIMENTACAO = @FLGMOVIMENTACAO" & vbCrLf

            '====================Deleta Dados Vendas================'
            sSELECT &= " DELETE TB_DADOS_VENDAS " & vbCrLf &
                   " WHERE " & vbCrLf &
                   " NRO_VENDA = @NROVENDA AND " & vbCrLf &
                   " DTA_HRA_VENDA = @DTAHRAVENDA AND " & vbCrLf &
                   " COD_LOJA = @CODLOJA "

            '====================Deleta Vendas===================='
            sSELECT &= " DELETE TB_VENDAS " & vbCrLf &
                    " WHERE " & vbCrLf &
                    " NRO_VENDA = @NROVENDA AND " & vbCrLf &
                    " DTA_HRA_VENDA = @DTAHRAVENDA AND " & vbCrLf &
                    " COD_LOJA = @CODLOJA "

            ' The full five-statement batch comes back as one string, so it is sent and executed
            ' as a single command.
            Return sSELECT
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function
#End Region

#Region "Insere na Tabela TB_QUITACAO"


    ''' <summary>
    ''' RETORNA O COMANDO PARA INSERIR VÍNCULO DO PAGAMENTO DO TITULO NA TABELA TB_QUITACAO
    ''' </summary>
    Public Shared Function Inserir_Quitacao(ByVal sCodCliente As String, ByVal sNroVenda As String, ByVal sCodLoja As String, ByVal sDtVenda As String, ByVal sNroTitulo As String) As String

        Try

            Dim sSELECT As String

            ' Writes all five values as quoted literals. A Nothing argument becomes '' rather than
            ' NULL, so every column receives a string value. The sale date-time text is stored in
            ' DTA_HRA_VENDA exactly as passed.
            sSELECT = " INSERT INTO " & "TB_QUITACAO( " & vbCrLf &
                      " COD_CLIENTE, " & vbCrLf &
                      " NRO_VENDA, " & vbCrLf &
                      " COD_LOJA, " & vbCrLf &
                      " DTA_HRA_VENDA, " & vbCrLf &
                      " NRO_TITULO) " & vbCrLf &
                      " VALUES ( " & vbCrLf &
                      "'" & DobraAspas(sCodCliente) & "'," & vbCrLf &
                      "'" & DobraAspas(sNroVenda) & "'," & vbCrLf &
                      "'" & DobraAspas(sCodLoja) & "'," & vbCrLf &
                      "'" & DobraAspas(sDtVenda) & "', " & vbCrLf &
                      "'" & DobraAspas(sNroTitulo) & "')"

            Return sSELECT
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function


#End Region

#Region "Cria O Titulo"


    ''' <summary>
    ''' OBJETO (ESTRUTURA) TIPO TITULO E RETORNA A STRING COM OS VALORES DO OBJETO DESTINADA A GRAVAÇÃO
    ''' </summary>
    Public Shared Function Inserir_Titulo(ByVal strTitulo As TorneRia.Publicas.Titulo) As String
        Dim OData As New Auxiliares.Data

        ' Each field of strTitulo is overwritten with its SQL literal form before concatenation.
        ' Text and date fields become a quoted literal or the bare word NULL, and amounts become
        ' dot-decimal numbers. If Titulo is a reference type, the caller's object keeps these
        ' rewritten values, and a second call on the same instance would quote the already-quoted
        ' text again.
        Try

            '============================Caixa TB_FUNCIONARIO ====================================='

            If strTitulo.codCaixa Is Nothing OrElse strTitulo.codCaixa Is DBNull.Value Then
                ' Both Nothing and DBNull map to the unquoted keyword NULL, so the column receives
                ' SQL NULL instead of an empty string.
                strTitulo.codCaixa = "NULL"
            Else
                ' Any other value is converted with CStr, has its apostrophes doubled and is
                ' wrapped in quotes, e.g. 7 becomes '7'. The same pattern repeats for every text
                ' and date field below.
                strTitulo.codCaixa = "'" & DobraAspas(CStr(strTitulo.codCaixa)) & "'"
            End If

            '============================Cliente TB_CLIENTE_AUX ==========================================='

            If strTitulo.codCliente Is Nothing OrElse strTitulo.codCliente Is DBNull.Value Then
                strTitulo.codCliente = "NULL"
            Else
                strTitulo.codCliente = "'" & DobraAspas(CStr(strTitulo.codCliente)) & "'"
            End If

            '============================ Consumidor TB_CONSUMIDOR_AUX ====================================='
            If strTitulo.CodConsumidor Is Nothing OrElse strTitulo.CodConsumidor Is DBNull.Value Then
                strTitulo.CodConsumidor = "NULL"
            Else
                strTitulo.CodConsumidor = "'" & DobraAspas(CStr(strTitulo.CodConsumidor)) & "'"
            End If

            '============================ Código Estado do Titulo TB_ESTADO_TITULO ====================================='
            If strTitulo.codEstTit Is Nothing OrElse strTitulo.codEstTit Is DBNull.Value Then
                strTitulo.codEstTit = "NULL"
            Else
                strTitulo.codEstTit = "'" & DobraAspas(CStr(strTitulo.codEstTit)) & "'"
            End If
            '============================ Loja TB_LOJA ================================================================'

            If strTitulo.codLojaGeracao Is Nothing OrElse strTitulo.codLojaGeracao Is DBNull.Value Then
                strTitulo.codLojaGeracao = "NULL"
            Else
                strTitulo.codLojaGeracao = "'" & DobraAspas(CStr(strTitulo.codLojaGeracao)) & "'"
            End If

            '============================Data de Emissão TB_FNC ====================================='

            If strTitulo.dtaGeracao Is Nothing OrElse strTitulo.dtaGeracao Is DBNull.Value Then
                strTitulo.dtaGeracao = "NULL"
            Else
                strTitulo.dtaGeracao = "'" & DobraAspas(CStr(strTitulo.dtaGeracao)) & "'"
            End If

            '============================Data do Pagamento TB_FNC ====================================='
            If strTitulo.dtaPgt Is Nothing OrElse strTitulo.dtaPgt Is DBNull.Value Then
                strTitulo.dtaPgt = "NULL"
            Else
                strTitulo.dtaPgt = "'" & DobraAspas(CStr(strTitulo.dtaPgt)) & "'"
            End If

            '============================Data de  Vencimento TB_FNC ====================================='
            If strTitulo.dtaVenc Is Nothing OrElse strTitulo.dtaVenc Is DBNull.Value Then
                strTitulo.dtaVenc = "NULL"
            Else
                strTitulo.dtaVenc = "'" & DobraAspas(CStr(strTitulo.dtaVenc)) & "'"
            End If

            '============================Data de  Vencimento da Conta TB_FNC ====================================='
            If strTitulo.dtavencconta Is Nothing OrElse strTitulo.dtavencconta Is DBNull.Value Then
                strTitulo.dtavencconta = "NULL"
            Else
                strTitulo.dtavencconta = "'" & DobraAspas(CStr(strTitulo.dtavencconta)) & "'"
            End If


            '============================Flag de Atualização TB_FNC ====================================='
            If strTitulo.flagAtualizado Is Nothing OrElse strTitulo.flagAtualizado Is DBNull.Value Then
                strTitulo.flagAtualizado = "NULL"
            Else
                strTitulo.flagAtualizado = "'" & DobraAspas(CStr(strTitulo.flagAtualizado)) & "'"
            End If

            '=============================Numero de Titulo TB_FNC ========================================================================='

            If strTitulo.nroTitulo Is Nothing OrElse strTitulo.nroTitulo Is DBNull.Value Then
                strTitulo.nroTitulo = "NULL"
            Else
                strTitulo.nroTitulo = "'" & DobraAspas(CStr(strTitulo.nroTitulo)) & "'"
            End If

            '============================Numero de Titulo Gerado TB_FNC ====================================='

            If strTitulo.NroTituloGerado Is Nothing OrElse strTitulo.NroTituloGerado Is DBNull.Value Then
                strTitulo.NroTituloGerado = "NULL"
            Else
                strTitulo.NroTituloGerado = "'" & DobraAspas(CStr(strTitulo.NroTituloGerado)) & "'"
            End If

            '============================Observações TB_FNC ====================================='

            If strTitulo.observacao Is Nothing OrElse strTitulo.observacao Is DBNull.Value Then
                strTitulo.observacao = "NULL"
            Else
                ' A non-null observation is turned into a server-side expression rather than a
                ' plain literal. The quoted text is joined with GETDATE() in style 112 (yyyymmdd),
                ' a space and style 108 (hh:mi:ss). So Pago is stored as Pago followed directly by
                ' the eight-digit date, a space and the time, all taken from the database server's
                ' clock at insert.
                strTitulo.observacao = "'" & DobraAspas(CStr(strTitulo.observacao)) & "' + convert(varchar,GETDATE(), 112) + ' ' + convert(varchar,GETDATE(), 108) "
            End If

            '============================Status de Título TB_FNC ====================================='

            If strTitulo.Statustitulo Is Nothing OrElse strTitulo.Statustitulo Is DBNull.Value Then
                strTitulo.Statustitulo = "NULL"
            Else
                strTitulo.Statustitulo = "'" & DobraAspas(CStr(strTitulo.Statustitulo)) & "'"
            End If

            '============================Acrescimo TB_FNC ====================================='

            If strTitulo.ValorAcrescimo Is Nothing OrElse strTitulo.ValorAcrescimo Is DBNull.Value Then
                ' A missing amount becomes the number 0, which is written unquoted, so the column
                ' gets zero rather than NULL.
                strTitulo.ValorAcrescimo = 0
            Else
                ' The amount is written unquoted, so the decimal comma that a comma-decimal
                ' culture puts in ToString is swapped for a dot, e.g. 12,50 becomes 12.50. A value
                ' already formatted with a dot passes through unchanged.
                strTitulo.ValorAcrescimo = strTitulo.ValorAcrescimo.ToString.Replace(",", ".")
            End If

            '============================Desconto TB_FNC ====================================='

            If strTitulo.ValorDesconto Is Nothing OrElse strTitulo.ValorDesconto Is DBNull.Value Then
                strTitulo.ValorDesconto = 0
            Else
                strTitulo.ValorDesconto = strTitulo.ValorDesconto.ToString.Replace(",", ".")
            End If

            '============================Encargo TB_FNC ====================================='

            If strTitulo.valorEncargo Is Nothing OrElse strTitulo.valorEncargo Is DBNull.Value Then
                strTitulo.valorEncargo = 0
            Else
                strTitulo.valorEncargo = strTitulo.valorEncargo.ToString.Replace(",", ".")
            End If

            '============================Juros TB_FNC ====================================='

            If strTitulo.ValorJuros Is Nothing OrElse strTitulo.ValorJuros Is DBNull.Value Then
                strTitulo.ValorJuros = 0
            Else
                strTitulo.ValorJuros = strTitulo.ValorJuros.ToString.Replace(",", ".")
            End If

            '============================Valor Pagamento TB_FNC ====================================='

            If strTitulo.valorPgt Is Nothing OrElse strTitulo.valorPgt Is DBNull.Value Then
                strTitulo.valorPgt = 0
            Else
                strTitulo.valorPgt = strTitulo.valorPgt.ToString.Replace(",", ".")
            End If

            '============================Valor Total TB_FNC ====================================='

            If strTitulo.valorTotal Is Nothing OrElse strTitulo.valorTotal Is DBNull.Value Then
                strTitulo.valorTotal = 0
            Else
                strTitulo.valorTotal = strTitulo.valorTotal.ToString.Replace(",", ".")
            End If


            ' flagCta follows the same NULL-or-quoted rule as the other text fields and feeds
            ' FLG_CTA.
            If strTitulo.flagCta Is Nothing OrElse strTitulo.flagCta Is DBNull.Value Then
                strTitulo.flagCta = "NULL"
            Else
                strTitulo.flagCta = "'" & DobraAspas(CStr(strTitulo.flagCta)) & "'"
            End If

            ' The installment number defaults to 1 when absent. Otherwise it is used as is, with
            ' no quoting and no apostrophe doubling, so it must already be a valid numeric
            ' literal.
            If strTitulo.nroParcAtu Is Nothing OrElse strTitulo.nroParcAtu Is DBNull.Value Then
                strTitulo.nroParcAtu = 1
            End If

            ' The VALUES list must stay in the same order as the 21 columns. codCliente fills
            ' COD_RELACIONADO, flagAtualizado fills FLG_PAGAMENTO, codLojaGeracao fills COD_LOJA,
            ' and FLG_TITULO_FINANCEIRO is always the fixed 'C'. Adding a column means adding its
            ' value at the matching position.
            Return " INSERT INTO TB_TITULO_FINANCEIRO (" & vbCrLf &
                   " NRO_TITULO_FINANCEIRO, " & vbCrLf &
                   " DTA_TITULO_FINANCEIRO, " & vbCrLf &
                   " DTA_VENCIMENTO, " & vbCrLf &
                   " DTA_PAGAMENTO, " & vbCrLf &
                   " VLR_TITULO, " & vbCrLf &
                   " COD_RELACIONADO, " & vbCrLf &
                   " COD_CAIXA, " & vbCrLf &
                   " VLR_PAGAMENTO, " & vbCrLf &
                   " VLR_ENCARGOS, " & vbCrLf &
                   " VLR_ACRESCIMO, " & vbCrLf &
                   " VLR_DESCONTO, " & vbCrLf &
                   " FLG_PAGAMENTO, " & vbCrLf &
                   " DSC_OBSERVACAO, " & vbCrLf &
                   " COD_ESTADO_TITULO, " & vbCrLf &
                   " NRO_TITULO_GERADO, " & vbCrLf &
                   " STS_TITULO_FINANCEIRO, " & vbCrLf &
                   " VLR_JUROS, " & vbCrLf &
                   " COD_LOJA, " & vbCrLf &
                   " FLG_TITULO_FINANCEIRO, " & vbCrLf &
                   " FLG_CTA, " & vbCrLf &
                   " NRO_PARCELA_ATUAL" & vbCrLf &
                   " ) VALUES ( " & vbCrLf &
                   " " & strTitulo.nroTitulo & ", " & vbCrLf &
                   " " & strTitulo.dtaGeracao & ", " & vbCrLf &
                   " " & strTitulo.dtaVenc & ", " & vbCrLf &
                   " " & strTitulo.dtaPgt & ", " & vbCrLf &
                   " " & strTitulo.valorTotal & ", " & vbCrLf &
                   " " & strTitulo.codCliente & ", " & vbCrLf &
                   " " & strTitulo.codCaixa & ", " & vbCrLf &
                   " " & strTitulo.valorPgt & ", " & vbCrLf &
                   " " & strTitulo.valorEncargo & ", " & vbCrLf &
                   " " & strTitulo.ValorAcrescimo & ", " & vbCrLf &
                   " " & strTitulo.ValorDesconto & ", " & vbCrLf &
                   " " & strTitulo.flagAtualizado & ", " & vbCrLf &
                   " " & strTitulo.observacao & ", " & vbCrLf &
                   " " & strTitulo.codEstTit & ",  " & vbCrLf &
                   " " & strTitulo.NroTituloGerado & ", " & vbCrLf &
                   " " & strTitulo.Statustitulo & ", " & vbCrLf &
                   " " & strTitulo.ValorJuros & ", " & vbCrLf &
                   " " & strTitulo.codLojaGeracao & ", " & vbCrLf &
                   " 'C', " & vbCrLf &
                   " " & strTitulo.flagCta & ", " & vbCrLf &
                   " " & strTitulo.nroParcAtu & " " & vbCrLf &
                   " ) "

        Catch ex As Exception
            ' An exception while preparing the fields returns String.Empty. strTitulo may then be
            ' partly rewritten, with the fields before the failing one already converted to
            ' literals.
            Return String.Empty
        End Try

    End Function

#End Region

#Region "Insere na Tabela TB_TITULO_VENDA"


    ''' <summary>
    ''' Função que gera o comando de inserção da Tabela TB_Titulo_Venda
    ''' </summary>
    Public Shared Function Inserir_Titulo_Venda(ByVal sCodConsumidor As String, ByVal sCodCliente As String, ByVal sNroTitulo As String, ByVal sDtTitulo As String, ByVal sCodLoja As String, ByVal sNroVenda As String, ByVal sDtVenda As String) As String
        Try

            Dim sSELECT As String

            ' Links a title to a sale by writing all seven values as quoted literals. Consumer and
            ' client codes are both written even when one is Nothing, in which case that column
            ' gets '' rather than NULL.
            sSELECT = " Insert Into TB_TITULO_VENDA (" & vbCrLf &
                      " COD_CONSUMIDOR, " & vbCrLf &
                      " COD_CLIENTE, " & vbCrLf &
                      " NRO_TITULO, " & vbCrLf &
                      " DTA_GERACAO_TITULO, " & vbCrLf &
                      " COD_LOJA, " & vbCrLf &
                      " NRO_VENDA, " & vbCrLf &
                      " DTA_HRA_VENDA " & vbCrLf &
                      " ) Values ( " & vbCrLf &
                      " '" & DobraAspas(sCodConsumidor) & "', " & vbCrLf &
                      " '" & DobraAspas(sCodCliente) & "', " & vbCrLf &
                      " '" & DobraAspas(sNroTitulo) & "', " & vbCrLf &
                      " '" & DobraAspas(sDtTitulo) & "', " & vbCrLf &
                      " '" & DobraAspas(sCodLoja) & "', " & vbCrLf &
                      " '" & DobraAspas(sNroVenda) & "', " & vbCrLf &
                      " '" & DobraAspas(sDtVenda) & "' ) " & vbCrLf

            Return sSELECT
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

#End Region

#Region "Retorna a Query com o Nome dos Dependentes"


    ''' <summary>
    ''' Função que retorna a QUERY com o nome dos dependentes
    ''' </summary>
    Public Shared Function Nome_Dependente() As String
        Try

            Dim sSELECT As String


            ' Lists the name and dependent code of each TB_CONSUMIDOR_SEC row for one consumer and
            ' client. The caller binds @CODCONSUMIDOR and @CODCLIENTE, and no order is imposed on
            ' the rows.
            sSELECT = " SELECT " & vbCrLf &
                      " NOME_CONSUMIDOR, " & vbCrLf &
                      " COD_DEPENDENTE " & vbCrLf &
                      " FROM TB_CONSUMIDOR_SEC " & vbCrLf &
                      " WHERE " & vbCrLf &
                      " COD_CONSUMIDOR=@CODCONSUMIDOR AND " & vbCrLf &
                      " COD_CLIENTE=@CODCLIENTE "
            Return sSELECT
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function
#End Region

End Class
