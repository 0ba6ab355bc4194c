' Saves one financial title record to the table tb_titulo_financeiro through a single T-SQL script
' built as text. IncluirAlterarWithNroTit trims and validates the key fields of the DTO passed in.
' It then takes the insert-or-update text from SQL_InsertUpdate, fills each @ placeholder through
' the Parametro string extension, and hands the finished text to ClassConexao.PutDadosBD. A record
' is identified by five columns: store, related code, title date, current installment and title
' number. Those same five columns drive both the existence check and the update filter.
' SQL_GetNumero returns a separate fragment that computes the next title number for the first four
' of those columns.
Imports Integracao.DTO
Imports Integracao.Integracoes
Imports Auxiliares
Namespace BLL
    ''' <summary>
    ''' Holds no fields, so every call builds its script from scratch and nothing carries over
    ''' between calls or instances.
    ''' </summary>
    Public Class TituloFinanceiroBLL
        Implements ITituloFinanceiro(Of TITULOFINANCEIRO)

        ''' <summary>
        ''' Returns the Boolean from PutDadosBD after one round trip. The DTO is changed in place:
        ''' the four key text fields are trimmed (Nothing becomes empty), and a non-positive current
        ''' installment becomes 1. The caller therefore sees the normalized values after the call,
        ''' whether it succeeds or fails.
        ''' </summary>
        Public Function IncluirAlterarWithNroTit(oTITULOFINANCEIRO As TITULOFINANCEIRO) As Boolean Implements ITituloFinanceiro(Of TITULOFINANCEIRO).IncluirAlterarWithNroTit

            Dim retorno As Boolean = False
            Try

                ' Trimming before the checks means a value made only of spaces counts as missing.
                ' For example, "  123 " is stored as "123", while Nothing becomes "" and is
                ' rejected just below. COD_RELACIONADO is trimmed but never required, so an empty
                ' related code is a legal part of the key.
                oTITULOFINANCEIRO.NRO_TITULO_FINANCEIRO = (If(oTITULOFINANCEIRO.NRO_TITULO_FINANCEIRO, "")).Trim
                oTITULOFINANCEIRO.COD_RELACIONADO = (If(oTITULOFINANCEIRO.COD_RELACIONADO, "")).Trim
                oTITULOFINANCEIRO.COD_LOJA = (If(oTITULOFINANCEIRO.COD_LOJA, "")).Trim
                oTITULOFINANCEIRO.DTA_TITULO_FINANCEIRO = (If(oTITULOFINANCEIRO.DTA_TITULO_FINANCEIRO, "")).Trim

                ' These validation messages reach the caller as the exception message through the
                ' rethrow in the Catch block.
                If oTITULOFINANCEIRO.NRO_TITULO_FINANCEIRO = "" Then Throw New Exception("Número do Título não Informado !")
                If oTITULOFINANCEIRO.COD_LOJA = "" Then Throw New Exception("Código da Loja não Informado !")
                ' The title date is held as text in the DTO. It is bound with False like the other
                ' text fields, and it is compared as part of the five-column key.
                If oTITULOFINANCEIRO.DTA_TITULO_FINANCEIRO = "" Then Throw New Exception("Data do Título não Informada !")
                ' The current installment is part of the record key, so a missing value is mapped
                ' to a fixed default: 0 or -2 becomes 1, while 3 stays 3. This happens before
                ' binding, so the existence check and the update filter never receive a value
                ' below 1.
                If oTITULOFINANCEIRO.NRO_PARCELA_ATUAL <= 0 Then oTITULOFINANCEIRO.NRO_PARCELA_ATUAL = 1
                ' At this point the upsert text still holds its @ placeholders. Each Parametro
                ' call below returns a new script string for one placeholder name, and that string
                ' is assigned back to script.
                Dim script As String = SQL_InsertUpdate()

                If oTITULOFINANCEIRO.NRO_TITULO_FINANCEIRO = "" Then
                    script = " begin transaction " & vbCrLf & SQL_GetNumero() & vbCrLf & script
                Else
                    script = script.Parametro("NROTITULOFINANCEIRO", oTITULOFINANCEIRO.NRO_TITULO_FINANCEIRO, False)
                End If

                ' Names passed here are the placeholder names without the @ sign and must match
                ' SQL_InsertUpdate exactly. A column added to the SQL needs a matching call here.
                ' The third argument is True for the amounts, installment numbers, period,
                ' movement timestamp and IDE_SEQFIS, and False for the rest. Keep the same choice
                ' when adding a field of a similar kind.
                script = script.Parametro("CODRELACIONADO", oTITULOFINANCEIRO.COD_RELACIONADO, False)
                script = script.Parametro("CODLOJA", oTITULOFINANCEIRO.COD_LOJA, False)
                script = script.Parametro("DTATITULOFINANCEIRO", oTITULOFINANCEIRO.DTA_TITULO_FINANCEIRO, False)
                ' Fields from here on are neither checked nor normalized. Whatever the DTO holds,
                ' including Nothing, is passed to Parametro as is.
                script = script.Parametro("DTAVENCIMENTO", oTITULOFINANCEIRO.DTA_VENCIMENTO, False)
                script = script.Parametro("STSTITULOFINANCEIRO", oTITULOFINANCEIRO.STS_TITULO_FINANCEIRO, False)
                script = script.Parametro("CODCAIXA", oTITULOFINANCEIRO.COD_CAIXA, False)
                script = script.Parametro("DSCOBSERVACAO", oTITULOFINANCEIRO.DSC_OBSERVACAO, False)
                script = script.Parametro("VLRPAGAMENTO", oTITULOFINANCEIRO.VLR_PAGAMENTO, True)
                script = script.Parametro("VLRDESCONTO", oTITULOFINANCEIRO.VLR_DESCONTO, True)
                script = script.Parametro("CODPLANOCONTAS", oTITULOFINANCEIRO.COD_PLANO_CONTAS, False)
                script = script.Parametro("NROTITULOGERADO", oTITULOFINANCEIRO.NRO_TITULO_GERADO, False)
                script = script.Parametro("VLRTITULO", oTITULOFINANCEIRO.VLR_TITULO, True)
                script = script.Parametro("VLRJUROS", oTITULOFINANCEIRO.VLR_JUROS, True)
                script = script.Parametro("VLRACRESCIMO", oTITULOFINANCEIRO.VLR_ACRESCIMO, True)
                script = script.Parametro("VLRENCARGOS", oTITULOFINANCEIRO.VLR_ENCARGOS, True)
                script = script.Parametro("CODESTADOTITULO", oTITULOFINANCEIRO.COD_ESTADO_TITULO, False)
                script = script.Parametro("NROTITULOBANCARIO", oTITULOFINANCEIRO.NRO_TITULO_BANCARIO, False)
                script = script.Parametro("NROPEDIDO", oTITULOFINANCEIRO.NRO_PEDIDO, False)
                script = script.Parametro("VLRPEDIDO", oTITULOFINANCEIRO.VLR_PEDIDO, True)
                script = script.Parametro("FLGDATAFIXA", oTITULOFINANCEIRO.FLG_DATA_FIXA, False)
                script = script.Parametro("DTAPAGAMENTOANTERIOR", oTITULOFINANCEIRO.DTA_PAGAMENTO_ANTERIOR, False)
                script = script.Parametro("DTAPAGAMENTO", oTITULOFINANCEIRO.DTA_PAGAMENTO, False)
                script = script.Parametro("DTAEMISSAO", oTITULOFINANCEIRO.DTA_EMISSAO, False)
                script = script.Parametro("NROCGCPF", oTITULOFINANCEIRO.NRO_CGCPF, False)
                script = script.Parametro("CODBANCO", oTITULOFINANCEIRO.COD_BANCO, False)
                script = script.Parametro("NRODOCUMENTOPAGO", oTITULOFINANCEIRO.NRO_DOCUMENTO_PAGO, False)
                ' This binds the installment value already defaulted above, so 1 is used whenever
                ' the caller sent 0 or less.
                script = script.Parametro("NROPARCELAATUAL", oTITULOFINANCEIRO.NRO_PARCELA_ATUAL, True)
                script = script.Parametro("NROPARCELA", oTITULOFINANCEIRO.NRO_PARCELA, True)
                script = script.Parametro("NROPERIODO", oTITULOFINANCEIRO.NRO_PERIODO, True)
                script = script.Parametro("FLGCTA", oTITULOFINANCEIRO.FLG_CTA, False)
                script = script.Parametro("FLGSERVICO", oTITULOFINANCEIRO.FLG_SERVICO, False)
                script = script.Parametro("CODSALDO", oTITULOFINANCEIRO.COD_SALDO, False)
                script = script.Parametro("CODBAIXA", oTITULOFINANCEIRO.COD_BAIXA, False)
                script = script.Parametro("NROPAGAMENTO", oTITULOFINANCEIRO.NRO_PAGAMENTO, False)
                ' DTA_HRA_MOVIMENTACAO is the only date field passed with True. Every other date
                ' is passed with False.
                script = script.Parametro("DTAHRAMOVIMENTACAO", oTITULOFINANCEIRO.DTA_HRA_MOVIMENTACAO, True)
                script = script.Parametro("IDESEQFIS", oTITULOFINANCEIRO.IDE_SEQFIS, True)
                script = script.Parametro("FLGTITULOFINANCEIRO", oTITULOFINANCEIRO.FLG_TITULO_FINANCEIRO, False)
                script = script.Parametro("NROAGENCIA", oTITULOFINANCEIRO.NRO_AGENCIA, False)
                script = script.Parametro("NROCHEQUE", oTITULOFINANCEIRO.NRO_CHEQUE, False)
                script = script.Parametro("NROCONTA", oTITULOFINANCEIRO.NRO_CONTA, False)
                script = script.Parametro("NROAUTORIZACAO", oTITULOFINANCEIRO.NRO_AUTORIZACAO, False)
                script = script.Parametro("NROPRACA", oTITULOFINANCEIRO.NRO_PRACA, False)
                script = script.Parametro("CODTIPODOCUMENTO", oTITULOFINANCEIRO.COD_TIPO_DOCUMENTO, False)
                script = script.Parametro("NRODOCUMENTO", oTITULOFINANCEIRO.NRO_DOCUMENTO, False)
                script = script.Parametro("DDDTELEFONE", oTITULOFINANCEIRO.DDD_TELEFONE, False)
                script = script.Parametro("NROTELEFONE", oTITULOFINANCEIRO.NRO_TELEFONE, False)
                script = script.Parametro("DSCCARTAO", oTITULOFINANCEIRO.DSC_CARTAO, False)
                script = script.Parametro("NROCONTROLE", oTITULOFINANCEIRO.NRO_CONTROLE, False)
                script = script.Parametro("CODMOTIVOESTORNO", oTITULOFINANCEIRO.COD_MOTIVO_ESTORNO, False)
                script = script.Parametro("FLGPAGAMENTO", oTITULOFINANCEIRO.FLG_PAGAMENTO, False)
                script = script.Parametro("FLGCARTAO", oTITULOFINANCEIRO.FLG_CARTAO, False)
                If oTITULOFINANCEIRO.NRO_TITULO_FINANCEIRO = "" Then script = " commit " & vbCrLf

                ' The whole script, including the existence check and either the insert or the
                ' update, is sent as one batch using the Retaguarda connection type. Its Boolean
                ' result becomes the method's result.
                retorno = ClassConexao.PutDadosBD(script, Auxiliar.TipoConexao.Retaguarda)
            Catch ex As Exception
                ' Validation and database errors reach the caller as exceptions rather than as a
                ' False return. A False result can therefore only come from PutDadosBD itself.
                retorno = False
                Throw ex
            End Try
            Return retorno

        End Function


        Public Function SQL_GetNumero() As String
            Dim retorno As String = ""

            ' Casting to bigint makes the maximum numeric rather than alphabetical. With existing
            ' numbers "7" and "12", the text maximum would be "7", but the cast gives 12, so the
            ' next number is 13. With no matching rows, max returns null, isnull turns it into 0,
            ' and the result is 1. Every title number under the key must convert to bigint, or the
            ' cast raises a conversion error. The updlock hint holds locks on the rows read until
            ' the surrounding transaction ends. The fragment therefore needs an open transaction
            ' to stop two callers from reading the same maximum.
            retorno &= " declare @nrotitulofinanceiro bigint " & vbCrLf & _
                  " " & vbCrLf & _
                  " select @nrotitulofinanceiro = " & vbCrLf & _
                  "       isnull(max(cast(nro_titulo_financeiro as bigint)), 0) + 1 " & vbCrLf & _
                  "    from tb_titulo_financeiro with (updlock) " & vbCrLf & _
                  "    where " & vbCrLf & _
                  "       cod_loja = @codloja and " & vbCrLf & _
                  "       cod_relacionado = @codrelacionado and " & vbCrLf & _
                  "       dta_titulo_financeiro = @dtatitulofinanceiro and " & vbCrLf & _
                  "       nro_parcela_atual = @nroparcelaatual " & vbCrLf & _
                  " " & vbCrLf
            Return retorno



        End Function

        ''' <summary>
        ''' Builds the parameterized upsert used by IncluirAlterarWithNroTit. An "if not exists"
        ''' test on the five key columns chooses between inserting every column and updating every
        ''' column of the rows filtered by those same five columns.
        ''' </summary>
        Public Function SQL_InsertUpdate() As String
            Dim retorno As String = ""

            ' The existence test and the update's where clause use the same five-column key. The
            ' update branch therefore runs only when at least one row matches, and it rewrites
            ' every matching row. The update also sets the key columns to the values they were
            ' matched on, which leaves them unchanged. The insert column list and its values list
            ' are paired by position. A new column must go at the same place in both lists, into
            ' the set list, and into a Parametro call.
            retorno &= " if ( " & vbCrLf & _
                  "       not exists(select top 1 1 from tb_titulo_financeiro " & vbCrLf & _
                  "          where " & vbCrLf & _
            "    COD_LOJA = @CODLOJA and " & vbCrLf & _
                                "    COD_RELACIONADO = @CODRELACIONADO and " & vbCrLf & _
                                "    DTA_TITULO_FINANCEIRO = @DTATITULOFINANCEIRO and " & vbCrLf & _
                                "    NRO_PARCELA_ATUAL = @NROPARCELAATUAL and " & vbCrLf & _
                                "    NRO_TITULO_FINANCEIRO = @NROTITULOFINANCEIRO " & vbCrLf & _
                                "       ) " & vbCrLf & _
                                "     )" & vbCrLf & _
                  " begin " & vbCrLf & _
                  " insert into " & vbCrLf & _
                  "       tb_titulo_financeiro " & vbCrLf & _
                  "       ( " & vbCrLf & _
                  "          NRO_TITULO_FINANCEIRO, " & vbCrLf & _
                  "          COD_RELACIONADO, " & vbCrLf & _
                  "          COD_LOJA, " & vbCrLf & _
                  "          DTA_TITULO_FINANCEIRO, " & vbCrLf & _
                  "          DTA_VENCIMENTO, " & vbCrLf & _
                  "          DTA_PAGAMENTO, " & vbCrLf & _
                  "          STS_TITULO_FINANCEIRO, " & vbCrLf & _
                  "          COD_CAIXA, " & vbCrLf & _
                  "          DSC_OBSERVACAO, " & vbCrLf & _
                  "          VLR_PAGAMENTO, " & vbCrLf & _
                  "          VLR_DESCONTO, " & vbCrLf & _
                  "          COD_PLANO_CONTAS, " & vbCrLf & _
                  "          NRO_TITULO_GERADO, " & vbCrLf & _
                  "          VLR_TITULO, " & vbCrLf & _
                  "          VLR_JUROS, " & vbCrLf & _
                  "          VLR_ACRESCIMO, " & vbCrLf & _
                  "          VLR_ENCARGOS, " & vbCrLf & _
                  "          COD_ESTADO_TITULO, " & vbCrLf & _
                  "          NRO_TITULO_BANCARIO, " & vbCrLf & _
                  "          NRO_PEDIDO, " & vbCrLf & _
                  "          VLR_PEDIDO, " & vbCrLf & _
                  "          FLG_DATA_FIXA, " & vbCrLf & _
                  "          DTA_PAGAMENTO_ANTERIOR, " & vbCrLf & _
                  "          DTA_EMISSAO, " & vbCrLf & _
                  "          NRO_CGCPF, " & vbCrLf & _
                  "          COD_BANCO, " & vbCrLf & _
                  "          NRO_DOCUMENTO_PAGO, " & vbCrLf & _
                  "          NRO_PARCELA, " & vbCrLf & _
                  "          NRO_PARCELA_ATUAL, " & vbCrLf & _
                  "          NRO_PERIODO, " & vbCrLf & _
                  "          FLG_CTA, " & vbCrLf & _
                  "          FLG_SERVICO, " & vbCrLf & _
                  "          COD_SALDO, " & vbCrLf & _
                  "          COD_BAIXA, " & vbCrLf & _
                  "          NRO_PAGAMENTO, " & vbCrLf & _
                  "          DTA_HRA_MOVIMENTACAO, " & vbCrLf & _
                  "          IDE_SEQFIS, " & vbCrLf & _
                  "          FLG_TITULO_FINANCEIRO, " & vbCrLf & _
                  "          NRO_AGENCIA, " & vbCrLf & _
                  "          NRO_CHEQUE, " & vbCrLf & _
                  "          NRO_CONTA, " & vbCrLf & _
                  "          NRO_AUTORIZACAO, " & vbCrLf & _
                  "          NRO_PRACA, " & vbCrLf & _
                  "          COD_TIPO_DOCUMENTO, " & vbCrLf & _
                  "          NRO_DOCUMENTO, " & vbCrLf & _
                  "          DDD_TELEFONE, " & vbCrLf & _
                  "          NRO_TELEFONE, " & vbCrLf & _
                  "          DSC_CARTAO, " & vbCrLf & _
                  "          NRO_CONTROLE, " & vbCrLf & _
                  "          COD_MOTIVO_ESTORNO, " & vbCrLf & _
                  "          FLG_PAGAMENTO, " & vbCrLf & _
                  "          FLG_CARTAO " & vbCrLf & _
                  "       ) " & vbCrLf & _
                  "    values " & vbCrLf & _
                  "       (" & vbCrLf & _
                  "          @NROTITULOFINANCEIRO, " & vbCrLf & _
                  "          @CODRELACIONADO, " & vbCrLf & _
                  "          @CODLOJA, " & vbCrLf & _
                  "          @DTATITULOFINANCEIRO, " & vbCrLf & _
                  "          @DTAVENCIMENTO, " & vbCrLf & _
                  "          @DTAPAGAMENTO, " & vbCrLf & _
                  "          @STSTITULOFINANCEIRO, " & vbCrLf & _
                  "          @CODCAIXA, " & vbCrLf & _
                  "          @DSCOBSERVACAO, " & vbCrLf & _
                  "          @VLRPAGAMENTO, " & vbCrLf & _
                  "          @VLRDESCONTO, " & vbCrLf & _
                  "          @CODPLANOCONTAS, " & vbCrLf & _
                  "          @NROTITULOGERADO, " & vbCrLf & _
                  "          @VLRTITULO, " & vbCrLf & _
                  "          @VLRJUROS, " & vbCrLf & _
                  "          @VLRACRESCIMO, " & vbCrLf & _
                  "          @VLRENCARGOS, " & vbCrLf & _
                  "          @CODESTADOTITULO, " & vbCrLf & _
                  "          @NROTITULOBANCARIO, " & vbCrLf & _
                  "          @NROPEDIDO, " & vbCrLf & _
                  "          @VLRPEDIDO, " & vbCrLf & _
                  "          @FLGDATAFIXA, " & vbCrLf & _
                  "          @DTAPAGAMENTOANTERIOR, " & vbCrLf & _
                  "          @DTAEMISSAO, " & vbCrLf & _
                  "          @NROCGCPF, " & vbCrLf & _
                  "          @CODBANCO, " & vbCrLf & _
                  "          @NRODOCUMENTOPAGO, " & vbCrLf & _
                  "          @NROPARCELA, " & vbCrLf & _
                  "          @NROPARCELAATUAL, " & vbCrLf & _
                  "          @NROPERIODO, " & vbCrLf & _
                  "          @FLGCTA, " & vbCrLf & _
                  "          @FLGSERVICO, " & vbCrLf & _
                  "          @CODSALDO, " & vbCrLf & _
                  "          @CODBAIXA, " & vbCrLf & _
                  "          @NROPAGAMENTO, " & vbCrLf & _
                  "          @DTAHRAMOVIMENTACAO, " & vbCrLf & _
                  "          @IDESEQFIS, " & vbCrLf & _
                  "          @FLGTITULOFINANCEIRO, " & vbCrLf & _
                  "          @NROAGENCIA, " & vbCrLf & _
                  "          @NROCHEQUE, " & vbCrLf & _
                  "          @NROCONTA, " & vbCrLf & _
                  "          @NROAUTORIZACAO, " & vbCrLf & _
                  "          @NROPRACA, " & vbCrLf & _
                  "          @CODTIPODOCUMENTO, " & vbCrLf & _
                  "          @NRODOCUMENTO, " & vbCrLf & _
                  "          @DDDTELEFONE, " & vbCrLf & _
                  "          @NROTELEFONE, " & vbCrLf & _
                  "          @DSCCARTAO, " & vbCrLf & _
                  "          @NROCONTROLE, " & vbCrLf & _
                  "          @CODMOTIVOESTORNO, " & vbCrLf & _
                  "          @FLGPAGAMENTO, " & vbCrLf & _
                  "          @FLGCARTAO " & vbCrLf & _
                  "       ) " & vbCrLf & _
                  " end " & vbCrLf & _
                  " else " & vbCrLf & _
                  " begin " & vbCrLf & _
                  " update " & vbCrLf & _
                  "       tb_titulo_financeiro " & vbCrLf & _
                  "    set " & vbCrLf & _
                  "       NRO_TITULO_FINANCEIRO = @NROTITULOFINANCEIRO, " & vbCrLf & _
                  "       COD_RELACIONADO = @CODRELACIONADO, " & vbCrLf & _
                  "       COD_LOJA = @CODLOJA, " & vbCrLf & _
                  "       DTA_TITULO_FINANCEIRO = @DTATITULOFINANCEIRO, " & vbCrLf & _
                  "       DTA_VENCIMENTO = @DTAVENCIMENTO, " & vbCrLf & _
                  "       DTA_PAGAMENTO = @DTAPAGAMENTO, " & vbCrLf & _
                  "       STS_TITULO_FINANCEIRO = @STSTITULOFINANCEIRO, " & vbCrLf & _
                  "       COD_CAIXA = @CODCAIXA, " & vbCrLf & _
                  "       DSC_OBSERVACAO = @DSCOBSERVACAO, " & vbCrLf & _
                  "       VLR_PAGAMENTO = @VLRPAGAMENTO, " & vbCrLf & _
                  "       VLR_DESCONTO = @VLRDESCONTO, " & vbCrLf & _
                  "       COD_PLANO_CONTAS = @CODPLANOCONTAS, " & vbCrLf & _
                  "       NRO_TITULO_GERADO = @NROTITULOGERADO, " & vbCrLf & _
                  "       VLR_TITULO = @VLRTITULO, " & vbCrLf & _
                  "       VLR_JUROS = @VLRJUROS, " & vbCrLf & _
                  "       VLR_ACRESCIMO = @VLRACRESCIMO, " & vbCrLf & _
                  "       VLR_ENCARGOS = @VLRENCARGOS, " & vbCrLf & _
                  "       COD_ESTADO_TITULO = @CODESTADOTITULO, " & vbCrLf & _
                  "       NRO_TITULO_BANCARIO = @NROTITULOBANCARIO, " & vbCrLf & _
                  "       NRO_PEDIDO = @NROPEDIDO, " & vbCrLf & _
                  "       VLR_PEDIDO = @VLRPEDIDO, " & vbCrLf & _
                  "       FLG_DATA_FIXA = @FLGDATAFIXA, " & vbCrLf & _
                  "       DTA_PAGAMENTO_ANTERIOR = @DTAPAGAMENTOANTERIOR, " & vbCrLf & _
                  "       DTA_EMISSAO = @DTAEMISSAO, " & vbCrLf & _
                  "       NRO_CGCPF = @NROCGCPF, " & vbCrLf & _
                  "       COD_BANCO = @CODBANCO, " & vbCrLf & _
                  "       NRO_DOCUMENTO_PAGO = @NRODOCUMENTOPAGO, " & vbCrLf & _
                  "       NRO_PARCELA = @NROPARCELA, " & vbCrLf & _
                  "       NRO_PARCELA_ATUAL = @NROPARCELAATUAL, " & vbCrLf & _
                  "       NRO_PERIODO = @NROPERIODO, " & vbCrLf & _
                  "       FLG_CTA = @FLGCTA, " & vbCrLf & _
                  "       FLG_SERVICO = @FLGSERVICO, " & vbCrLf & _
                  "       COD_SALDO = @CODSALDO, " & vbCrLf & _
                  "       COD_BAIXA = @CODBAIXA, " & vbCrLf & _
                  "       NRO_PAGAMENTO = @NROPAGAMENTO, " & vbCrLf & _
                  "       DTA_HRA_MOVIMENTACAO = @DTAHRAMOVIMENTACAO, " & vbCrLf & _
                  "       IDE_SEQFIS = @IDESEQFIS, " & vbCrLf & _
                  "       FLG_TITULO_FINANCEIRO = @FLGTITULOFINANCEIRO, " & vbCrLf & _
                  "       NRO_AGENCIA = @NROAGENCIA, " & vbCrLf & _
                  "       NRO_CHEQUE = @NROCHEQUE, " & vbCrLf & _
                  "       NRO_CONTA = @NROCONTA, " & vbCrLf & _
                  "       NRO_AUTORIZACAO = @NROAUTORIZACAO, " & vbCrLf & _
                  "       NRO_PRACA = @NROPRACA, " & vbCrLf & _
                  "       COD_TIPO_DOCUMENTO = @CODTIPODOCUMENTO, " & vbCrLf & _
                  "       NRO_DOCUMENTO = @NRODOCUMENTO, " & vbCrLf & _
                  "       DDD_TELEFONE = @DDDTELEFONE, " & vbCrLf & _
                  "       NRO_TELEFONE = @NROTELEFONE, " & vbCrLf & _
                  "       DSC_CARTAO = @DSCCARTAO, " & vbCrLf & _
                  "       NRO_CONTROLE = @NROCONTROLE, " & vbCrLf & _
                  "       COD_MOTIVO_ESTORNO = @CODMOTIVOESTORNO, " & vbCrLf & _
                  "       FLG_PAGAMENTO = @FLGPAGAMENTO, " & vbCrLf & _
                  "       FLG_CARTAO = @FLGCARTAO " & vbCrLf & _
                  "    where " & vbCrLf & _
            "       COD_LOJA = @CODLOJA and " & vbCrLf & _
                                "       COD_RELACIONADO = @CODRELACIONADO and " & vbCrLf & _
                                "       DTA_TITULO_FINANCEIRO = @DTATITULOFINANCEIRO and " & vbCrLf & _
                                "       NRO_PARCELA_ATUAL = @NROPARCELAATUAL and " & vbCrLf & _
                                "       NRO_TITULO_FINANCEIRO = @NROTITULOFINANCEIRO " & vbCrLf & _
                                " end " & vbCrLf & _
                                " " & vbCrLf

            ' The returned text opens no transaction of its own. Running it twice with the same
            ' key inserts the first time and updates every time after.
            Return retorno

        End Function

    End Class
End Namespace
