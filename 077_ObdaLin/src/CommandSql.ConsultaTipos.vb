' Builds the text of SQL SELECT statements for lookup tables, system users, store transfers, tax
' reductions and remote quotes; no function here opens a connection or runs a query, each only
' returns a string for a caller to execute. Two styles coexist: some functions embed their
' arguments as quoted literals with single quotes doubled, while others leave named parameters
' such as @DTAULTALTERACAO, @CODLOJA, @FLAGTRANSLOJA1 or @COD_USU that the caller must bind before
' executing. Where a date argument or flag is optional, a WHERE on DTA_ULT_ALTERACAO is appended
' only when it is given, so the same query serves either a full load or an incremental one since
' the last change. Most functions wrap the concatenation in Try and return an empty string from
' the Catch, so an empty result means no query was built.
Partial Public Class CommandSql

    ''' <summary>
    ''' Returns the tax-reduction rows of one store, optionally limited to rows changed on or after
    ''' sDtUltimo. Both arguments are embedded as literals with each single quote doubled, so a
    ''' store code A'1 is written as 'A''1' and stays one SQL string.
    ''' </summary>
    Public Shared Function Reducao(sCodLoja As String, sDtUltimo As String) As String
        Try

            ' The function name serves as the return variable and is built up in place; the two
            ' percentages come back as 0 instead of NULL, so readers can convert them to numbers
            ' without a DBNull check.
            Reducao = " SELECT " & vbCrLf &
                      " COD_PRODUTO, " & vbCrLf &
                      " COD_LOJA, " & vbCrLf &
                      " COD_SITUACAO, " & vbCrLf &
                      " COD_TRIBUTACAO, " & vbCrLf &
                      " ISNULL(PER_TRIBUTACAO,0) AS PER_TRIBUTACAO," & vbCrLf &
                      " ISNULL(PER_REDUCAO,0) AS PER_REDUCAO," & vbCrLf &
                      " STS_REDUCAO, " & vbCrLf &
                      " DTA_ULT_ALTERACAO, " & vbCrLf &
                      " UF " & vbCrLf &
                      " FROM TB_REDUCAO " & vbCrLf &
                      " WHERE " & vbCrLf &
                      " COD_LOJA = '" & Replace(sCodLoja, "'", "''") & "' " & vbCrLf


            ' An empty sDtUltimo skips the date filter and returns every row of the store; in
            ' Visual Basic Nothing also compares equal to an empty string here. Otherwise the AND
            ' extends the WHERE already opened for COD_LOJA.
            If sDtUltimo <> String.Empty Then
                Reducao &= " AND DTA_ULT_ALTERACAO >= '" & Replace(sDtUltimo, "'", "''") & "' "
            End If


        Catch ex As Exception
            ' Resetting the return variable makes a failure surface as an empty string rather than
            ' a partly built statement.
            Reducao = String.Empty

        End Try
    End Function

    ''' <summary>
    ''' Lists the remote quote items of one store whose header has not been marked in
    ''' DTA_DOWN_REMOTO, ordered by IDE_SEQFIS; it pairs with SelectOrcamentoRemoto, which applies
    ''' the same header condition to the headers themselves. Unlike the Try-wrapped functions, it
    ''' has no Catch, so any error reaches the caller.
    ''' </summary>
    Public Shared Function SelectItensOrcRemoto(ByVal sCodLoja As String) As String
        Dim sSql As String = String.Empty

        sSql = " SELECT" & vbCrLf
        sSql = sSql & " IT.COD_LOJA," & vbCrLf
        sSql = sSql & " IT.COD_PRODUTO," & vbCrLf
        sSql = sSql & " IT.NRO_ORCAMENTO," & vbCrLf
        sSql = sSql & " IT.DTA_ORCAMENTO," & vbCrLf
        ' Builds a text stamp from DTA_ORCAMENTO: style 112 gives yyyymmdd and style 108 gives
        ' hh:mi:ss, joined by a space, so the result reads yyyymmdd hh:mi:ss and keeps the time
        ' that style 112 alone would drop.
        sSql = sSql & " (CONVERT(VARCHAR,IT.DTA_ORCAMENTO,112) + ' ' + CONVERT(VARCHAR,IT.DTA_ORCAMENTO,108)) AS DTA_ORC ," & vbCrLf
        sSql = sSql & " IT.IDE_SEQFIS," & vbCrLf
        sSql = sSql & " IT.DSC_PRODUTO," & vbCrLf
        ' Discount, value and quantity columns are wrapped in ISNULL so a missing value arrives as
        ' 0 rather than NULL.
        sSql = sSql & " ISNULL(PER_DESC_1,0) AS PER_DESC_1," & vbCrLf
        sSql = sSql & " ISNULL(PER_DESC_2,0) AS PER_DESC_2," & vbCrLf
        sSql = sSql & " ISNULL(PER_DESC_3,0) AS PER_DESC_3," & vbCrLf
        sSql = sSql & " ISNULL(VLR_DESC_1,0) AS VLR_DESC_1," & vbCrLf
        sSql = sSql & " ISNULL(VLR_DESC_2,0) AS VLR_DESC_2," & vbCrLf
        sSql = sSql & " ISNULL(VLR_DESC_3,0) AS VLR_DESC_3," & vbCrLf
        sSql = sSql & " IT.COD_VENDEDOR," & vbCrLf
        sSql = sSql & " ISNULL(VLR_ITEM,0) AS VLR_ITEM," & vbCrLf
        sSql = sSql & " ISNULL(VLR_LIQUIDO,0) AS VLR_LIQUIDO," & vbCrLf
        sSql = sSql & " ISNULL(VLR_REEMBOLSO,0) AS VLR_REEMBOLSO," & vbCrLf
        sSql = sSql & " IT.STS_ITEM_ORCAMENTO," & vbCrLf
        sSql = sSql & " IT.DIA_DURACAO," & vbCrLf
        sSql = sSql & " IT.DTA_DURACAO," & vbCrLf
        sSql = sSql & " ISNULL(QTD_ATENDIDO,0) AS QTD_ATENDIDO," & vbCrLf
        sSql = sSql & " ISNULL(QTD_PEDIDO,0) AS QTD_PEDIDO," & vbCrLf
        sSql = sSql & " IT.NRO_LOTE," & vbCrLf
        sSql = sSql & " IT.DTA_ULT_ALTERACAO," & vbCrLf
        sSql = sSql & " IT.COD_ADMINISTRADOR," & vbCrLf
        sSql = sSql & " IT.COD_PROMOCAO," & vbCrLf
        sSql = sSql & " IT.COD_CPG," & vbCrLf
        sSql = sSql & " IT.NRO_TROCA," & vbCrLf
        sSql = sSql & " IT.DTA_VENCIMENTO," & vbCrLf
        sSql = sSql & " IT.DTA_FABRICACAO," & vbCrLf
        sSql = sSql & " IT.STS_PBM," & vbCrLf
        sSql = sSql & " IT.DTA_TRANSACAO," & vbCrLf
        sSql = sSql & " IT.DSC_OPERADORA," & vbCrLf
        sSql = sSql & " IT.DSC_ADMINISTRACAO," & vbCrLf
        sSql = sSql & " IT.FLG_OPERACAO," & vbCrLf
        sSql = sSql & " IT.NRO_CARTAO," & vbCrLf
        sSql = sSql & " IT.NRO_NSU," & vbCrLf
        sSql = sSql & " IT.NRO_AUTORIZACAO," & vbCrLf
        sSql = sSql & " ISNULL(VLR_LIMITE,0) AS VLR_LIMITE," & vbCrLf
        sSql = sSql & " IT.COD_LOJA_TROCA," & vbCrLf
        sSql = sSql & " IT.DTA_TROCA" & vbCrLf
        sSql = sSql & " FROM TB_ITENS_ORCAMENTO_REMOTO (NOLOCK) IT " & vbCrLf
        ' Because this is a LEFT OUTER JOIN, an item with no matching header has O.DTA_DOWN_REMOTO
        ' as NULL and passes the filter below. The join needs all three keys (number, date and
        ' store) to match, since a quote number alone is not assumed unique.
        sSql = sSql & " LEFT OUTER JOIN TB_ORCAMENTOS_REMOTO O (NOLOCK) ON " & vbCrLf
        sSql = sSql & " O.NRO_ORCAMENTO = IT.NRO_ORCAMENTO AND " & vbCrLf
        sSql = sSql & " O.DTA_ORCAMENTO = IT.DTA_ORCAMENTO AND " & vbCrLf
        sSql = sSql & " O.COD_LOJA = IT.COD_LOJA " & vbCrLf
        sSql = sSql & " WHERE" & vbCrLf
        ' The store filter is on the item table, not the header, so items that have no header row
        ' are still limited to the requested store.
        sSql = sSql & " IT.COD_LOJA = '" & Replace(sCodLoja, "'", "''") & "' AND " & vbCrLf
        sSql = sSql & " O.DTA_DOWN_REMOTO IS NULL" & vbCrLf
        sSql = sSql & " ORDER BY IDE_SEQFIS " & vbCrLf

        Return sSql
    End Function

    ''' <summary>
    ''' Lists the remote quote headers of one store that still have no DTA_DOWN_REMOTO, oldest
    ''' DTA_ORCAMENTO first; totals, percentages, day counts and the COO and CCF columns come back
    ''' as 0 when NULL.
    ''' </summary>
    Public Shared Function SelectOrcamentoRemoto(ByVal sCodLoja As String) As String
        Dim sSql As String = String.Empty

        sSql = " SELECT" & vbCrLf
        sSql = sSql & " NRO_ORCAMENTO," & vbCrLf
        sSql = sSql & " DTA_ORCAMENTO," & vbCrLf
        sSql = sSql & " COD_LOJA," & vbCrLf
        sSql = sSql & " STS_ORCAMENTO," & vbCrLf
        sSql = sSql & " COD_ATENDENTE," & vbCrLf
        sSql = sSql & " ISNULL(VLR_ORCAMENTO,0) AS VLR_ORCAMENTO," & vbCrLf
        sSql = sSql & " ISNULL(VLR_TROCA,0) AS VLR_TROCA," & vbCrLf
        sSql = sSql & " ISNULL(PER_DESCONTO,0) AS PER_DESCONTO," & vbCrLf
        sSql = sSql & " ISNULL(PER_SERVICO,0) AS PER_SERVICO," & vbCrLf
        sSql = sSql & " ISNULL(VLR_SERVICO,0) AS VLR_SERVICO," & vbCrLf
        sSql = sSql & " DTA_ULT_ALTERACAO," & vbCrLf
        sSql = sSql & " ISNULL(VLR_TROCO,0) AS VLR_TROCO," & vbCrLf
        sSql = sSql & " COD_ENTREGADOR," & vbCrLf
        sSql = sSql & " COD_TERMINAL," & vbCrLf
        sSql = sSql & " TIP_PAGAMENTO," & vbCrLf
        sSql = sSql & " COD_CLIENTE," & vbCrLf
        sSql = sSql & " COD_DEPENDENTE," & vbCrLf
        sSql = sSql & " DTA_DOWN," & vbCrLf
        sSql = sSql & " COD_TIPO_DESCONTO," & vbCrLf
        sSql = sSql & " DSC_REFERENCIA," & vbCrLf
        sSql = sSql & " DSC_OBSERVACAO," & vbCrLf
        sSql = sSql & " DSC_ARQUIVO," & vbCrLf
        sSql = sSql & " NRO_PEDIDO," & vbCrLf
        sSql = sSql & " COD_PBM," & vbCrLf
        sSql = sSql & " NRO_AUTORIZACAO," & vbCrLf
        sSql = sSql & " NRO_GERADO," & vbCrLf
        sSql = sSql & " DSC_COMPROVANTE," & vbCrLf
        sSql = sSql & " DSC_MAQUINA," & vbCrLf
        sSql = sSql & " NRO_DAV," & vbCrLf
        sSql = sSql & " ISNULL(COO,0) AS COO," & vbCrLf
        sSql = sSql & " ISNULL(CCF,0) AS CCF," & vbCrLf
        sSql = sSql & " FLG_IMPRESSAO," & vbCrLf
        sSql = sSql & " NRO_CARTAO," & vbCrLf
        sSql = sSql & " PBM_AUX1," & vbCrLf
        sSql = sSql & " PBM_AUX2," & vbCrLf
        sSql = sSql & " FLG_EXPEDICAO," & vbCrLf
        sSql = sSql & " DSC_VEICULO," & vbCrLf
        sSql = sSql & " ISNULL(NRO_DIAS_PRAZO,0) AS NRO_DIAS_PRAZO," & vbCrLf
        sSql = sSql & " ISNULL(NRO_DIAS_ENTREGA,0) AS NRO_DIAS_ENTREGA," & vbCrLf
        sSql = sSql & " TRA_QVOL, " & vbCrLf
        sSql = sSql & " TRA_NVOL, " & vbCrLf
        sSql = sSql & " TRA_PESOL, " & vbCrLf
        sSql = sSql & " TRA_PESOB, " & vbCrLf
        sSql = sSql & " COD_LOJA_ORIGEM " & vbCrLf
        sSql = sSql & " FROM TB_ORCAMENTOS_REMOTO (NOLOCK) " & vbCrLf
        sSql = sSql & " WHERE" & vbCrLf
        sSql = sSql & " COD_LOJA = '" & Replace(sCodLoja, "'", "''") & "' AND " & vbCrLf
        ' Once DTA_DOWN_REMOTO is filled for a quote, neither this query nor the item query in
        ' SelectItensOrcRemoto returns it again, since both exclude headers with a value there.
        sSql = sSql & " DTA_DOWN_REMOTO IS NULL " & vbCrLf
        sSql = sSql & " ORDER BY DTA_ORCAMENTO " & vbCrLf

        Return sSql
    End Function

    Public Shared Function Setor_Cliente() As String
        Try

            Setor_Cliente = " SELECT " _
            & " COD_SETOR, " _
            & " DSC_SETOR " _
            & " FROM TB_SETOR " _
            & " WHERE " _
            & " DTA_ULT_ALTERACAO >= @DTAULTALTERACAO "

        Catch ex As Exception
            Setor_Cliente = String.Empty

        End Try

    End Function

    Public Shared Function ObdaLinTrans() As String
        Try

            ObdaLinTrans = " SELECT " _
            & " TB_TRANSLOJA.NRO_TRANSLOJA, " _
            & " TB_TRANSLOJA.COD_LOJA_ORIGEM, " _
            & " TB_TRANSLOJA.COD_LOJA_DESTINO, " _
            & " TB_TRANSLOJA.COD_ENTREGADO, " _
            & " TB_TRANSLOJA.DSC_OBSERVACAO, " _
            & " TB_TRANSLOJA.FLAG_TRANSLOJA, " _
            & " TB_TRANSLOJA.DTA_PEDIDO, " _
            & " TB_TRANSLOJA.DTA_ATENDIDO, " _
            & " TB_TRANSLOJA.DTA_RECEBIDO, " _
            & " TB_TRANSLOJA.COD_USUARIO_PEDIDO, " _
            & " TB_TRANSLOJA.COD_USUARIO_ATENDIDO, " _
            & " TB_TRANSLOJA.COD_USUARIO_RECEBIDO, " _
            & " (PEDIDO.DSC_LOJA) AS DSC_PEDIDO, " _
            & " (ATENDIDO.DSC_LOJA) AS DSC_ATENDIDO " _
            & " FROM TB_TRANSLOJA " _
            & " LEFT OUTER JOIN TB_EMPRESAS PEDIDO ON " _
            & " PEDIDO.COD_LOJA = TB_TRANSLOJA.COD_LOJA_ORIGEM " _
            & " LEFT OUTER JOIN TB_EMPRESAS ATENDIDO ON " _
            & " ATENDIDO.COD_LOJA = TB_TRANSLOJA.COD_LOJA_DESTINO " _
            & " WHERE " _
            & " (TB_TRANSLOJA.FLAG_TRANSLOJA = @FLAGTRANSLOJA1 AND " _
            & " TB_TRANSLOJA.COD_LOJA_DESTINO = @CODLOJA) OR " _
            & " (TB_TRANSLOJA.FLAG_TRANSLOJA = @FLAGTRANSLOJA2 AND " _
            & " TB_TRANSLOJA.COD_LOJA_ORIGEM = @CODLOJA) " _
            & "ORDER BY DTA_PEDIDO "

        Catch ex As Exception
            ObdaLinTrans = String.Empty

        End Try

    End Function

    Public Shared Function Situacao_Produto() As String
        Try

            Situacao_Produto = " SELECT " _
            & " COD_SITUACAO, " _
            & " DSC_SITUACAO " _
            & " FROM TB_SITUACAO " _
            & " WHERE " _
            & " DTA_ULT_ALTERACAO >= @DTAULTALTERACAO "

        Catch ex As Exception
            Situacao_Produto = String.Empty

        End Try

    End Function

    Public Shared Function Tipo_Cliente() As String
        Try

            Tipo_Cliente = " SELECT " _
            & " COD_TIPO_CLIENTE, " _
            & " DSC_TIPO_CLIENTE " _
            & " FROM TB_TIPO_CLIENTE " _
            & " WHERE " _
            & " DTA_ULT_ALTERACAO >= @DTAULTALTERACAO "

        Catch ex As Exception
            Tipo_Cliente = String.Empty

        End Try

    End Function

    ''' <summary>
    ''' Unlike its neighbours, this query has no WHERE and no parameter, so it always returns the
    ''' whole contact-type table.
    ''' </summary>
    Public Shared Function Tipo_Contato() As String
        Try

            Tipo_Contato = " SELECT " _
            & " COD_TIPO_CONTATO, " _
            & " DSC_TIPO_CONTATO " _
            & " FROM TB_TIPO_CONTATO "

        Catch ex As Exception
            Tipo_Contato = String.Empty

        End Try

    End Function

    Public Shared Function Tipo_Documento() As String
        Try

            Tipo_Documento = " SELECT " _
            & " COD_TIPO_DOCUMENTO, " _
            & " DSC_TIPO_DOCUMENTO " _
            & " FROM TB_TIPO_DOCUMENTO " _
            & " WHERE " _
            & " DTA_ULT_ALTERACAO >= @DTAULTALTERACAO "

        Catch ex As Exception
            Tipo_Documento = String.Empty

        End Try

    End Function

    Public Shared Function Tipo_Fabricante() As String
        Try

            Tipo_Fabricante = " SELECT " _
            & " COD_TIPO_FABRICANTE, " _
            & " DSC_TIPO_FABRICANTE " _
            & " FROM TB_TIPO_FABRICANTE " _
            & " WHERE " _
            & " DTA_ULT_ALTERACAO >= @DTAULTALTERACAO "

        Catch ex As Exception
            Tipo_Fabricante = String.Empty

        End Try

    End Function

    Public Shared Function TipoLivro() As String
        Try

            TipoLivro = " SELECT " _
            & " COD_TIPO_LIVRO, " _
            & " DSC_TIPO_LIVRO " _
            & ",  DTA_ULT_ALTERACAO  " _
            & " FROM TB_TIPO_LIVRO " _
            & " WHERE" _
            & " DTA_ULT_ALTERACAO >= @DTAULTALTERACAO "

        Catch ex As Exception
            TipoLivro = String.Empty

        End Try

    End Function

    ''' <summary>
    ''' Returns plan-of-accounts types, all of them or only those changed on or after sDtAlteracao,
    ''' with the date embedded as a quoted literal rather than a parameter. There is no Try here, so
    ''' errors reach the caller.
    ''' </summary>
    Public Shared Function TipoPlanoContas(ByVal sDtAlteracao As String) As String
        Dim sSql As String = String.Empty

        sSql = " SELECT " & vbCrLf &
                " COD_TIPO_PLANO_CONTAS, " & vbCrLf &
                " DSC_TIPO_PLANO_CONTAS, " & vbCrLf &
                " FLG_TIPO, " & vbCrLf &
                " DTA_ULT_ALTERACAO " & vbCrLf &
                " FROM TB_TIPO_PLANO_CONTAS " & vbCrLf

        ' Trim makes a whitespace-only argument count as empty, so three spaces yield the
        ' unfiltered query; because Trim is called on the argument, it must not be Nothing.
        If sDtAlteracao.Trim <> String.Empty Then
            sSql &= " WHERE " & vbCrLf &
                    " DTA_ULT_ALTERACAO >= '" & Replace(sDtAlteracao, "'", "''") & "' " & vbCrLf
        End If

        Return sSql

    End Function


    Public Shared Function TipoReceituario() As String
        Try

            TipoReceituario = " SELECT " _
            & " COD_RECEITUARIO, " _
            & " DSC_RECEITUARIO, " _
            & " COD_LOJA," _
            & " COD_USUARIO_SISTEMA," _
            & " DTA_ULT_ALTERACAO  " _
            & " FROM TB_RECEITUARIO " _
            & " WHERE" _
            & " DTA_ULT_ALTERACAO >= @DTAULTALTERACAO "

        Catch ex As Exception
            TipoReceituario = String.Empty

        End Try

    End Function

    Public Shared Function TipoProduto() As String
        Try

            TipoProduto = " SELECT " _
                 & " COD_TIPO_PRODUTO, " _
                 & " DSC_TIPO_PRODUTO " _
                 & " FROM TB_TIPO_PRODUTO " _
                 & " WHERE " _
                 & " DTA_ULT_ALTERACAO >= @DTAULTALTERACAO "

        Catch ex As Exception
            TipoProduto = String.Empty

        End Try

    End Function

    ''' <summary>
    ''' Units of measure, all of them when sData is empty, otherwise only those changed on or after
    ''' sData, which is embedded as a quoted literal.
    ''' </summary>
    Public Shared Function UnidadeMedida(ByVal sData As String) As String
        Try

            UnidadeMedida = "    SELECT        COD_UNIDADE_MEDIDA,        DSC_UNIDADE_MEDIDA     FROM TB_UNIDADE_MEDIDA " & vbCrLf
            If sData <> String.Empty Then
                UnidadeMedida &= "        WHERE DTA_ULT_ALTERACAO >= '" & Replace(sData, "'", "''") & "'" & vbCrLf
            End If

        Catch ex As Exception
            UnidadeMedida = String.Empty

        End Try
    End Function

    Public Shared Function UnidadeProduto(ByVal sData As String) As String
        Try

            UnidadeProduto = "    SELECT        COD_UNIDADE,        DSC_UNIDADE     FROM TB_UNIDADE "
            ' The base text ends without a line break, so the leading spaces of this fragment are
            ' what keep the table name and WHERE apart.
            If sData <> String.Empty Then
                UnidadeProduto &= "        WHERE DTA_ULT_ALTERACAO >= '" & Replace(sData, "'", "''") & "'" & vbCrLf
            End If

        Catch ex As Exception
            UnidadeProduto = String.Empty

        End Try
    End Function

    Public Shared Function UsuarioSistema(bData As Boolean) As String
        Try
            UsuarioSistema = " SELECT" _
                        & " U.COD_USUARIO_SISTEMA, " _
                        & " U.DSC_USUARIO_SISTEMA, " _
                        & " U.CD_SENHA, " _
                        & " U.CD_MAT, " _
                        & " U.HR_STAMP, " _
                        & " U.ID_LOGON, " _
                        & " U.ID_TERMCX, " _
                        & " U.DT_TERMCX, " _
                        & " ISNULL(U.PC_CMS,0) AS PC_CMS, " _
                        & " U.ST_REG, " _
                        & " U.COD_GRUPO_COMISSAO, " _
                        & " U.EMAIL, " _
                        & " U.COD_FABRICANTE, " _
                        & " U.COD_CLIENTE, " _
                        & " U.MASTER, " _
                        & " U.ID_MODULO_LOGADO, " _
                        & " U.COD_LOJA_LOGADO, " _
                        & " U.FLAG_DESCONTO_PRAZO, " _
                        & " U.ID_ALTERA_VALORES, " _
                        & " ISNULL(U.LIM_DESC_DIGITADO,0) AS LIM_DESC_DIGITADO , " _
                        & " U.FLG_ENTREGADOR, " _
                        & " U.FLG_CONTROLADOS_SEM_RECEITA, " _
                        & " U.NRO_CGCPF" _
                        & ", U.DTA_ULT_ALTERACAO " _
                        & " FROM TB_USUARIO_SISTEMA U " & vbCrLf
            If bData = True Then
                UsuarioSistema &= " WHERE " _
                & " DTA_ULT_ALTERACAO >= @DTAULTALTERACAO "
            End If


        Catch ex As Exception
            UsuarioSistema = String.Empty

        End Try

    End Function

    Public Shared Function USUARIO_MASTER() As String
        Try

            USUARIO_MASTER = " SELECT TOP 1 ISNULL(MASTER,'N') AS MASTER " _
            & " FROM TB_USUARIO_SISTEMA " _
            & " WHERE " _
            & " COD_USUARIO_SISTEMA = @COD_USU AND " _
            & " MASTER ='S' "

        Catch ex As Exception
            USUARIO_MASTER = String.Empty

        End Try

    End Function

    Public Shared Function ViaInjetavel() As String
        Try

            ViaInjetavel = " SELECT " _
            & " COD_TB_VIA_APLICACAO, " _
            & " DSC_TB_VIA_APLICACAO, " _
            & " DTA_ULT_ALTERACAO  " _
            & " FROM TB_VIA_APLICACAO " _
            & " WHERE" _
            & " DTA_ULT_ALTERACAO >= @DTAULTALTERACAO "

        Catch ex As Exception
            ViaInjetavel = String.Empty

        End Try

    End Function

End Class
