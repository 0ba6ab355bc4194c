' Builds SQL text for a store's till: tax rates by classification code, card and other payment
' movements not yet flagged FLG_SANGRIA, till opening and closing, a TB_FABRICANTE register, and
' TB_PBM lookups. Every member is Shared and returns text; none executes SQL. Most builders embed
' caller values as quoted literals with single quotes doubled. FechaParcial, UpdateDadosCaixa,
' InsertCR and UpdateCR instead use @-named parameters that must be bound on the command.
' SelectPagtoCartao tags each row 'V' or 'C', and UpdatePagtoCartao takes that tag back to set
' FLG_SANGRIA 'S' on the matching TB_PAGAMENTOS or TB_CAIXA row, so the row drops out of the next
' SelectPagtoCartao call. Many builders catch exceptions and return an empty string, while
' SelectPbm rethrows.
Partial Public Class ComandoClass
#Region "FISCAL"
    Public Shared Function SelectNCMFromFiscal() As String
        Dim sSQL As String = ""
        Try
            sSQL &= " declare @uf varchar(2) = @sysuf" & vbNewLine
            sSQL &= " declare @dtafaturamento varchar(20) = @sysdtafaturamento" & vbNewLine
            sSQL &= " " & vbNewLine
            sSQL &= " select " & vbNewLine
            sSQL &= " ide_excecao, " & vbNewLine
            sSQL &= " ide_tabela, " & vbNewLine
            sSQL &= " isnull(per_nacional,0) as per_nacional, " & vbNewLine
            sSQL &= " isnull(per_importado,0) as per_importado, " & vbNewLine
            sSQL &= " isnull(per_estadual,0) as per_estadual, " & vbNewLine
            sSQL &= " isnull(per_municipal,0) as per_municipal, " & vbNewLine
            sSQL &= " dta_inicio, " & vbNewLine
            sSQL &= " dta_final, " & vbNewLine
            sSQL &= " ide_versao, " & vbNewLine
            sSQL &= " dsc_fonte, " & vbNewLine
            sSQL &= " dsc_imposto, " & vbNewLine
            sSQL &= " uf, " & vbNewLine
            sSQL &= " dta_ult_alteracao, " & vbNewLine
            sSQL &= " dsc_chave, " & vbNewLine
            sSQL &= " dsc_classificacao " & vbNewLine
            sSQL &= " from tb_imposto with(nolock) " & vbNewLine
            sSQL &= " where " & vbNewLine
            sSQL &= " uf = @uf " & vbNewLine
            sSQL &= " and dsc_classificacao in (@sysncm) " & vbNewLine
            ' BETWEEN is inclusive, so a billing date equal to dta_inicio or dta_final still
            ' matches.
            sSQL &= " and @dtafaturamento between dta_inicio and dta_final " & vbNewLine
            sSQL &= " " & vbNewLine
        Catch ex As Exception
            sSQL = ""
        End Try
        Return sSQL
    End Function
    ''' <summary>
    ''' Lists each classification text used by at least one product, once and sorted. Products
    ''' without cod_classificacao are filtered out. A code with no tb_classificacao row comes back
    ''' as an empty string through the outer join.
    ''' </summary>
    Public Shared Function SelectNCMFromProdutos() As String
        Dim sSQL As String = ""
        Try
            sSQL &= " select distinct " & vbNewLine
            sSQL &= "       isnull(c.dsc_classificacao, '') as dsc_classificacao " & vbNewLine
            sSQL &= "    from " & vbNewLine
            sSQL &= "       tb_produto_basico b with(nolock) " & vbNewLine
            sSQL &= "    Left outer join tb_classificacao c with(nolock) on " & vbNewLine
            sSQL &= "       b.cod_classificacao = c.cod_classificacao " & vbNewLine
            sSQL &= "    where " & vbNewLine
            sSQL &= "       isnull(b.cod_classificacao, '') <> '' " & vbNewLine
            sSQL &= "       order by isnull(c.dsc_classificacao, '') " & vbNewLine
            sSQL &= " " & vbNewLine
        Catch ex As Exception
            sSQL = ""
        End Try
        Return sSQL
    End Function
#End Region

#Region "Pagamentos"
    ''' <summary>
    ''' Returns two result sets in one batch, both with the same columns. The first holds payments
    ''' of sales on till sCaixa, tagged FLG_PAGAMENTO 'V'. The second holds TB_CAIXA entries
    ''' described 'QUITAÇÃO', tagged 'C'. Both keep only rows that have a COD_RELACIONADO, are not
    ''' flagged FLG_SANGRIA 'S', use COD_MEIO_PAGAMENTO iTipo and fall on day sData. Each row's tag,
    ''' number and IDE_SEQFIS are what UpdatePagtoCartao takes to flag it.
    ''' </summary>
    Public Shared Function SelectPagtoCartao(ByVal sCaixa As String, ByVal iTipo As Integer, ByVal sData As String, ByVal sCodloja As String) As String

        Dim sSQL As String = " SELECT " & vbCrLf
        sSQL += " P.NRO_PAGAMENTO, " & vbCrLf
        sSQL += " P.IDE_SEQFIS, " & vbCrLf
        sSQL += " ISNULL(B.COD_BANCO,'') AS COD_BANCO, " & vbCrLf
        sSQL += " ISNULL(B.FLG_TIPO,'') AS FLG_TIPO, " & vbCrLf
        sSQL += " ISNULL(B.DSC_BANCO,'') AS DSC_BANCO, " & vbCrLf
        ' Amounts are summed per payment number, IDE_SEQFIS and bank, so several lines of one
        ' payment to the same bank come back as one row.
        sSQL += " SUM(P.VLR_PAGAMENTO) AS VLR_PAGAMENTO, " & vbCrLf
        sSQL += " 'V' AS FLG_PAGAMENTO " & vbCrLf
        sSQL += " FROM TB_PAGAMENTOS P " & vbCrLf
        sSQL += " LEFT OUTER JOIN TB_VENDAS V ON " & vbCrLf
        sSQL += " V.COD_LOJA = P.COD_LOJA AND " & vbCrLf
        sSQL += " V.NRO_VENDA = P.NRO_PAGAMENTO AND " & vbCrLf
        sSQL += " V.DTA_HRA_VENDA = P.DTA_HRA_MOVIMENTACAO " & vbCrLf
        sSQL += " LEFT OUTER JOIN TB_BANCO B ON " & vbCrLf
        sSQL += " B.COD_BANCO = P.COD_RELACIONADO AND " & vbCrLf
        sSQL += " B.FLG_TIPO = P.FLG_RELACIONADO " & vbCrLf
        sSQL += " WHERE " & vbCrLf
        sSQL += " P.COD_LOJA = '" & Replace(sCodloja, "'", "''") & "' AND " & vbCrLf
        ' iTipo is an Integer written straight inside quotes, so 3 becomes '3'.
        sSQL += " P.COD_MEIO_PAGAMENTO = '" & iTipo & "' AND " & vbCrLf
        sSQL += " ISNULL(P.COD_RELACIONADO,'') <> '' AND " & vbCrLf
        sSQL += " ISNULL(P.FLG_SANGRIA,'') <> 'S' AND  " & vbCrLf
        ' Filtering V.COD_CAIXA in the WHERE drops any payment without a matching TB_VENDAS row,
        ' even though that join is an outer join.
        sSQL += " V.COD_CAIXA = '" & Replace(sCaixa, "'", "''") & "' AND " & vbCrLf
        ' Style 112 renders the sale time as yyyymmdd, so sData must be that eight-digit text to
        ' match.
        sSQL += " CONVERT(VARCHAR,V.DTA_HRA_VENDA,112) = '" & Replace(sData, "'", "''") & "' AND " & vbCrLf
        sSQL += " STS_PAGAMENTO NOT IN ('C','D') " & vbCrLf
        sSQL += " GROUP BY P.NRO_PAGAMENTO, " & vbCrLf
        sSQL += " P.IDE_SEQFIS, " & vbCrLf
        sSQL += " ISNULL(B.COD_BANCO,'') , " & vbCrLf
        sSQL += " ISNULL(B.FLG_TIPO,'') , " & vbCrLf
        sSQL += " ISNULL(B.DSC_BANCO,'') " & vbCrLf
        sSQL += " ORDER BY P.NRO_PAGAMENTO " & vbCrLf


        ' The previous statement ends with a line break, so this second SELECT follows directly.
        ' Readers get the payments set first and the till set second.
        sSQL &= " SELECT" & vbCrLf
        sSQL &= " NRO_MOVCAIXA AS NRO_PAGAMENTO, " & vbCrLf
        ' TB_CAIXA rows carry no IDE_SEQFIS, so a constant 1 keeps the columns aligned with the
        ' first set. UpdatePagtoCartao does not use the sequence for 'C' rows.
        sSQL &= " 1 AS IDE_SEQFIS, " & vbCrLf
        sSQL &= " ISNULL(B.COD_BANCO,'') AS COD_BANCO, " & vbCrLf
        sSQL &= " ISNULL(B.FLG_TIPO,'') AS FLG_TIPO, " & vbCrLf
        sSQL &= " ISNULL(B.DSC_BANCO,'') AS DSC_BANCO, " & vbCrLf
        sSQL &= " SUM(C.VLR_MOVCAIXA) AS VLR_PAGAMENTO ," & vbCrLf
        sSQL &= " 'C' AS FLG_PAGAMENTO" & vbCrLf
        sSQL &= " FROM TB_CAIXA C" & vbCrLf
        sSQL &= " LEFT OUTER JOIN TB_BANCO B ON " & vbCrLf
        sSQL &= " B.COD_BANCO = C.COD_RELACIONADO AND " & vbCrLf
        sSQL &= " B.FLG_TIPO = C.FLG_RELACIONADO " & vbCrLf
        sSQL &= " WHERE" & vbCrLf
        sSQL &= " COD_CAIXA = '" & Replace(sCaixa, "'", "''") & "' AND" & vbCrLf
        sSQL &= " COD_LOJA = '" & Replace(sCodloja, "'", "''") & "' AND" & vbCrLf
        sSQL &= " ISNULL(FLG_SANGRIA,'') <> 'S' AND  " & vbCrLf
        sSQL &= " CONVERT(VARCHAR,DTA_HRA_VENDA,112) = '" & Replace(sData, "'", "''") & "' AND" & vbCrLf
        sSQL &= " COD_MEIO_PAGAMENTO = '" & iTipo & "' AND" & vbCrLf
        sSQL &= " ISNULL(COD_RELACIONADO,'') <> '' AND" & vbCrLf
        ' Only till entries whose description is exactly 'QUITAÇÃO', accents included, are
        ' counted.
        sSQL &= " DSC_MOVCAIXA = 'QUITAÇÃO'" & vbCrLf
        sSQL &= " GROUP BY NRO_MOVCAIXA," & vbCrLf
        sSQL &= "          ISNULL(B.COD_BANCO,'') , " & vbCrLf
        sSQL &= "          ISNULL(B.FLG_TIPO,'') , " & vbCrLf
        sSQL &= "          ISNULL(B.DSC_BANCO,'') " & vbCrLf
        sSQL &= " ORDER BY NRO_MOVCAIXA" & vbCrLf

        Return sSQL

    End Function
#End Region

#Region "SELECIONAR"

    ''' <summary>
    ''' Lists the TB_PLANO_CONTAS entries linked through TB_DADOS_SANGRIA for store sLoja and
    ''' FLG_RELACIONADO sFlgRel, restricted to FLG_OPERACAO sOperacao. The PC condition in the WHERE
    ''' discards rows with no matching plan entry, so the outer join behaves as an inner one.
    ''' </summary>
    Public Shared Function SelectPlanoContas(ByVal sLoja As String, ByVal sOperacao As String, ByVal sFlgRel As String) As String
        Dim sSQL As String

        Try
            sSQL = " SELECT PC.COD_PLANO_CONTAS, " & vbCrLf
            sSQL += " PC.DSC_PLANO_CONTAS " & vbCrLf
            sSQL += " FROM TB_DADOS_SANGRIA DS" & vbCrLf
            sSQL += " LEFT OUTER JOIN TB_PLANO_CONTAS PC ON " & vbCrLf
            sSQL += " PC.COD_TIPO_PLANO_CONTAS = DS.COD_PLANO_CONTAS " & vbCrLf
            sSQL += " WHERE " & vbCrLf
            sSQL += " DS.COD_LOJA='" & Replace(sLoja, "'", "''") & "' AND " & vbCrLf
            sSQL += " PC.FLG_OPERACAO='" & Replace(sOperacao, "'", "''") & "' AND " & vbCrLf
            sSQL += " DS.FLG_RELACIONADO='" & Replace(sFlgRel, "'", "''") & "' " & vbCrLf

        Catch ex As Exception
            sSQL = String.Empty
        End Try

        Return sSQL

    End Function

    ''' <summary>
    ''' Returns DTA_INICIO of the TB_IMPOSTO rows for state sUF whose validity covers the whole day
    ''' sData. A period must start no later than 00:00:00 and end no earlier than 23:59:59 of that
    ''' day, so one ending at midday is not returned. sData must be date text that SQL Server
    ''' accepts with a time appended.
    ''' </summary>
    Public Shared Function SelectValidadeImposto(ByVal sData As String, ByVal sUF As String) As String
        Dim sSQL As String

        Try
            sSQL = " SELECT " & vbCrLf
            sSQL += " DTA_INICIO " & vbCrLf
            sSQL += " FROM TB_IMPOSTO" & vbCrLf
            sSQL += " WHERE "
            sSQL += " DTA_INICIO <= '" & Replace(sData, "'", "''") & " 00:00:00' AND" & vbCrLf
            sSQL += " DTA_FINAL >= '" & Replace(sData, "'", "''") & " 23:59:59' AND " & vbCrLf
            sSQL += " UF= '" & Replace(sUF, "'", "''") & "' "

        Catch ex As Exception
            sSQL = String.Empty
        End Try

        Return sSQL

    End Function

#End Region

#Region "ALTERAÇÃO"

    ''' <summary>
    ''' sFuncao 'D' deletes the tb_imposto rows with ide_excecao -1. 'U' sets ide_excecao to -9 on
    ''' every row, because that statement has no WHERE. Any other value matches no Case and returns
    ''' an empty string.
    ''' </summary>
    Public Shared Function UpdateDeleteFiscalTemp(ByVal sFuncao As String) As String
        Dim sSQL As String = ""
        Try
            Select Case sFuncao
                Case "D"
                    sSQL &= " delete " & vbNewLine
                    sSQL &= "    from " & vbNewLine
                    sSQL &= "       tb_imposto " & vbNewLine
                    sSQL &= "    where " & vbNewLine
                    sSQL &= "       ide_excecao = -1 " & vbNewLine
                    sSQL &= " " & vbNewLine
                Case "U"
                    sSQL &= " update " & vbNewLine
                    sSQL &= "       tb_imposto " & vbNewLine
                    sSQL &= "    set " & vbNewLine
                    sSQL &= "       ide_excecao = -9 " & vbNewLine
                    sSQL &= " " & vbNewLine
            End Select

        Catch ex As Exception
            sSQL = ""
        End Try
        Return sSQL
    End Function

    ''' <summary>
    ''' sTipo is the FLG_PAGAMENTO tag from SelectPagtoCartao. 'V' flags the TB_PAGAMENTOS line
    ''' identified by payment number, IDE_SEQFIS, bank and day. Any other value flags the TB_CAIXA
    ''' entry with that NRO_MOVCAIXA, and iSeqFis is not used. Setting FLG_SANGRIA 'S' is what
    ''' removes the row from later SelectPagtoCartao results, which exclude that flag.
    ''' </summary>
    Public Shared Function UpdatePagtoCartao(ByVal sNroMov As String, ByVal sCodBco As String, ByVal sFlgTipo As String, ByVal sCodLoja As String, ByVal sData As String, ByVal iSeqFis As Integer, ByVal sTipo As String) As String

        Dim sSQL As String

        If sTipo = "V" Then
            sSQL = " UPDATE TB_PAGAMENTOS SET " & vbCrLf
            sSQL += " FLG_SANGRIA = 'S' " & vbCrLf
            sSQL += " WHERE " & vbCrLf
            sSQL += " COD_RELACIONADO ='" & Replace(sCodBco, "'", "''") & "' AND " & vbCrLf
            sSQL += " FLG_RELACIONADO = '" & Replace(sFlgTipo, "'", "''") & "' AND " & vbCrLf
            sSQL += " COD_LOJA = '" & Replace(sCodLoja, "'", "''") & "' AND " & vbCrLf
            ' The day is matched on DTA_HRA_MOVIMENTACAO in style 112. SelectPagtoCartao joins
            ' that column to the sale time, so the same yyyymmdd text applies.
            sSQL += " CONVERT(VARCHAR,DTA_HRA_MOVIMENTACAO,112) = '" & Replace(sData, "'", "''") & "' AND " & vbCrLf
            ' NRO_PAGAMENTO is compared as quoted text, while IDE_SEQFIS is written unquoted as an
            ' integer.
            sSQL += " NRO_PAGAMENTO = '" & Replace(sNroMov, "'", "''") & "' AND " & vbCrLf
            sSQL += " IDE_SEQFIS = " & iSeqFis & vbCrLf
        Else
            sSQL = " UPDATE TB_CAIXA SET " & vbCrLf
            sSQL += " FLG_SANGRIA = 'S' " & vbCrLf
            sSQL += " WHERE " & vbCrLf
            sSQL += " COD_RELACIONADO ='" & Replace(sCodBco, "'", "''") & "' AND " & vbCrLf
            sSQL += " FLG_RELACIONADO = '" & Replace(sFlgTipo, "'", "''") & "' AND " & vbCrLf
            sSQL += " COD_LOJA = '" & Replace(sCodLoja, "'", "''") & "' AND " & vbCrLf
            sSQL += " CONVERT(VARCHAR,DTA_HRA_VENDA,112) = '" & Replace(sData, "'", "''") & "' AND " & vbCrLf
            sSQL += " NRO_MOVCAIXA = '" & Replace(sNroMov, "'", "''") & "' " & vbCrLf
        End If

        Return sSQL

    End Function

    ''' <summary>
    ''' Closes the user's till (status F) and writes its zero-value 'FECHAMENTO' movement, the
    ''' counterpart of the 'ABERTURA' one that UpdateDadosCaixa("A") writes. The store and the user
    ''' go into oComando's parameters @CODLOJA and @CODUSUARIOSISTEMA.
    ''' </summary>
    Public Shared Function FechaParcial(ByVal oComando As Conexao.GenericCommand, ByVal sCodLoja As String, ByVal sCodUsuario As String) As String
        With oComando.Parameters
            .Clear()
            .AddWithValue("@CODLOJA", sCodLoja)
            .AddWithValue("@CODUSUARIOSISTEMA", sCodUsuario)
        End With
        ' The UPDATE and the INSERT run as one batch. The FECHAMENTO row is inserted even when no
        ' TB_DADOS_CAIXA row matched. COD_CAIXA receives the user code, so the movement is filed
        ' under that user.
        Return "UPDATE TB_DADOS_CAIXA SET STS_CAIXA='F', DTA_FECHAMENTO=GETDATE(), DTA_ULT_ALTERACAO=GETDATE()" & vbCrLf &
               " WHERE COD_LOJA=@CODLOJA AND COD_USUARIO_SISTEMA=@CODUSUARIOSISTEMA" & vbCrLf &
               "INSERT INTO TB_CAIXA (COD_LOJA, DTA_HRA_VENDA, DTA_HRA_MOVCAIXA, COD_CAIXA, DSC_MOVCAIXA, TIPO_MOVCAIXA, VLR_MOVCAIXA, COD_MEIO_PAGAMENTO, DTA_ULT_ALTERACAO)" & vbCrLf &
               " VALUES (@CODLOJA, GETDATE(), GETDATE(), @CODUSUARIOSISTEMA, 'FECHAMENTO', 'S', 0, 1, GETDATE())" & vbCrLf
    End Function

    Public Shared Function UpdateDadosCaixa(ByVal sTipo As String) As String
        Dim sSQL As String

        Try
            sSQL = "   UPDATE TB_DADOS_CAIXA SET" & vbCrLf
            sSQL &= "        COD_TERMINAL=@CODTERMINAL," & vbCrLf
            sSQL &= "        DTA_ULT_ALTERACAO=GETDATE() " & vbCrLf

            Select Case sTipo
                Case "A"
                    ' Each optional block starts with its own comma because the fixed SET list
                    ' ends without one, so the statement stays valid when no block is added.
                    sSQL &= ",       DTA_ABERTURA=GETDATE(), " & vbCrLf
                    sSQL &= "       STS_CAIXA=@STSCAIXA" & vbCrLf
                Case "P"

                    sSQL &= ",       FLG_DESCONTO=@FLGDESCONTO, " & vbCrLf
                    sSQL &= "        FLG_DINHEIRO=@FLGDINHEIRO, " & vbCrLf
                    sSQL &= "        FLG_CHEQUE=@FLGCHEQUE, " & vbCrLf
                    sSQL &= "        FLG_CARTAO=@FLGCARTAO, " & vbCrLf
                    sSQL &= "        FLG_CARTAO_ON=@FLGCARTAOON, " & vbCrLf
                    sSQL &= "        FLG_CONTA_CORRENTE=@FLGCONTACORRENTE, " & vbCrLf
                    sSQL &= "        FLG_OUTROS=@FLGOUTROS, " & vbCrLf
                    sSQL &= "        FLG_PIX=@FLGPIX, " & vbCrLf
                    sSQL &= "        FLG_ALTERA_VENDEDOR=@FLGALTERAVENDEDOR, " & vbCrLf
                    sSQL &= "        PER_DESCONTO_MAXIMO=@PERDESCONTOMAXIMO, " & vbCrLf
                    sSQL &= "        FLG_DIGITA_QUANTIDADE=@FLGDIGITAQUANTIDADE, " & vbCrLf
                    sSQL &= "        FLG_IMPRIME=@FLGIMPRIME" & vbCrLf
            End Select
            ' The WHERE is appended after the Select Case so it follows whichever SET columns were
            ' added.
            sSQL &= "     WHERE COD_LOJA=@CODLOJA AND COD_USUARIO_SISTEMA=@CODUSUARIOSISTEMA " & vbCrLf


            ' This INSERT is appended after the UPDATE and runs whether or not a row was updated.
            ' Its values match the row FechaParcial writes except for the text 'ABERTURA'.
            If sTipo = "A" Then
                sSQL &= "INSERT INTO TB_CAIXA " & vbCrLf
                sSQL &= "  (COD_LOJA," & vbCrLf
                sSQL &= "   DTA_HRA_VENDA," & vbCrLf
                sSQL &= "   DTA_HRA_MOVCAIXA,  " & vbCrLf
                sSQL &= "   COD_CAIXA," & vbCrLf
                sSQL &= "   DSC_MOVCAIXA," & vbCrLf
                sSQL &= "   TIPO_MOVCAIXA," & vbCrLf
                sSQL &= "   VLR_MOVCAIXA," & vbCrLf
                sSQL &= "   COD_MEIO_PAGAMENTO," & vbCrLf
                sSQL &= "   DTA_ULT_ALTERACAO)" & vbCrLf
                sSQL &= "   VALUES" & vbCrLf
                sSQL &= "  (@CODLOJA, " & vbCrLf
                sSQL &= "  GETDATE()," & vbCrLf
                sSQL &= "  GETDATE()," & vbCrLf
                sSQL &= "  @CODUSUARIOSISTEMA," & vbCrLf
                sSQL &= "  'ABERTURA'," & vbCrLf
                sSQL &= "  'S'," & vbCrLf
                sSQL &= "   0," & vbCrLf
                sSQL &= "   1," & vbCrLf
                sSQL &= "   GETDATE())" & vbCrLf
            End If
        Catch ex As Exception
            sSQL = String.Empty
        End Try
        Return sSQL
    End Function

#Region "VENDA"
    ''' <summary>
    ''' Lists every payment of store sCodLoja with COD_MEIO_PAGAMENTO sCodMeioPagto from the moment
    ''' sDtaVda onward, with no upper time bound. A missing bank shows as '0000' and
    ''' 'INDETERMINADO'. A payment with several matching TB_TITULO_FINANCEIRO rows appears once per
    ''' title, and one with none has NULL title columns.
    ''' </summary>
    Public Shared Function ValorVda(ByVal sCodLoja As String, ByVal sCodMeioPagto As String, ByVal sDtaVda As String) As String
        Dim sSQL As String

        sSQL = " SELECT " & vbCrLf
        sSQL += " ISNULL(B.COD_BANCO,'0000') AS COD_BANCO, " & vbCrLf
        sSQL += " ISNULL(B.DSC_BANCO,'INDETERMINADO') AS DSC_BANCO, " & vbCrLf
        sSQL += " P.VLR_PAGAMENTO, " & vbCrLf
        sSQL += " P.DTA_HRA_MOVIMENTACAO, " & vbCrLf
        sSQL += " T.NRO_AUTORIZACAO, " & vbCrLf
        sSQL += " T.NRO_DOCUMENTO, " & vbCrLf
        sSQL += " T.DTA_VENCIMENTO " & vbCrLf
        sSQL += " FROM TB_PAGAMENTOS P " & vbCrLf
        sSQL += " LEFT OUTER JOIN TB_BANCO B on " & vbCrLf
        sSQL += " B.COD_BANCO = P.COD_RELACIONADO and " & vbCrLf
        sSQL += " B.FLG_TIPO = P.FLG_RELACIONADO " & vbCrLf
        sSQL += " LEFT OUTER JOIN TB_TITULO_FINANCEIRO T ON " & vbCrLf
        sSQL += " T.NRO_PAGAMENTO = P.NRO_PAGAMENTO AND " & vbCrLf
        sSQL += " T.DTA_HRA_MOVIMENTACAO = P.DTA_HRA_MOVIMENTACAO AND " & vbCrLf
        sSQL += " T.COD_LOJA = P.COD_LOJA " & vbCrLf
        sSQL += " WHERE " & vbCrLf
        sSQL += " P.DTA_HRA_MOVIMENTACAO >= '" & Replace(sDtaVda, "'", "''") & "' and " & vbCrLf
        sSQL += " p.COD_MEIO_PAGAMENTO = '" & Replace(sCodMeioPagto, "'", "''") & "' AND " & vbCrLf
        sSQL += " P.COD_LOJA = '" & Replace(sCodLoja, "'", "''") & "' " & vbCrLf

        Return sSQL
    End Function
#End Region

#Region "CR"
    ''' <summary>
    ''' Inserts a TB_FABRICANTE row from parameters the caller binds. It fixes STATUS_FABRICANTE
    ''' 'A', sets all eight FLAG_ columns to 'N' and COD_TIPO_FABRICANTE to 'O'. UpdateCR only
    ''' touches rows of type 'O'.
    ''' </summary>
    Public Shared Function InsertCR()
        Dim sSQL As String
        Try
            sSQL = "     INSERT INTO TB_FABRICANTE  " & vbCrLf
            sSQL &= "       (COD_FABRICANTE, COD_INTERNO, " & vbCrLf
            sSQL &= "        DSC_BAIRRO, DSC_ESPECIALISTA, DSC_ENDERECO, DSC_FANTASIA, DSC_MUNICIPIO, DSC_RAZAO, " & vbCrLf
            sSQL &= "        COD_ORGAO, COD_ORGAOUF, NRO_CEP, DDD_TELEFONE, NRO_TELEFONE, STATUS_FABRICANTE, UF, DTA_ULT_ALTERACAO, " & vbCrLf
            sSQL &= "        FLAG_PRECO, FLAG_CADASTRO, FLAG_PEDIDO, FLAG_CONSIGNADO, FLAG_NOTA, FLAG_SISTEMA_PRECO, FLAG_SISTEMA_PEDIDO, " & vbCrLf
            sSQL &= "        FLAG_SISTEMA_NOTA, COD_TIPO_FABRICANTE) " & vbCrLf
            sSQL &= "     VALUES " & vbCrLf
            sSQL &= "       (@CODFABRICANTE, @CODINTERNO, " & vbCrLf
            sSQL &= "        @DSCBAIRRO, @DSCESPECIALISTA, @DSCENDERECO, @DSCFANTASIA, @DSCMUNICIPIO, @DSCRAZAO, " & vbCrLf
            sSQL &= "        @CODORGAO, @CODORGAOUF, @NROCEP, @DDDTELEFONE, @NROTELEFONE, 'A', @UF, GETDATE(), " & vbCrLf
            sSQL &= "        'N','N','N','N','N','N','N','N','O') " & vbCrLf
        Catch ex As Exception
            sSQL = String.Empty
        End Try
        Return sSQL
    End Function
    ''' <summary>
    ''' Finds the lowest positive number not used as COD_FABRICANTE by testing 1, 2, 3 and so on,
    ''' one query per step. When no row matches, the subquery yields NULL and NULL &lt;&gt; '' is
    ''' not true, so both the IF and the WHILE stop. For example, with codes '1' and '2' present and
    ''' '3' absent, it returns 3. Only codes written as the plain number count, so '01' does not
    ''' take the place of 1.
    ''' </summary>
    Public Shared Function SelectCodigoCR()
        Dim sSQL As String
        Try
            sSQL = " declare @count as bigint, @codprod as varchar " & vbCrLf
            sSQL &= " select @count = '1', @codprod = '1' " & vbCrLf
            sSQL &= " while @codprod <> '' " & vbCrLf
            sSQL &= " begin " & vbCrLf
            sSQL &= " select @codprod = (select top 1 COD_FABRICANTE from TB_FABRICANTE where COD_FABRICANTE = convert(varchar,@count)) " & vbCrLf
            sSQL &= vbTab & "   if @codprod <> '' " & vbCrLf
            sSQL &= vbTab & "   begin " & vbCrLf
            sSQL &= vbTab & vbTab & "      select @count = @count + 1  " & vbCrLf
            sSQL &= "    End " & vbCrLf
            ' The loop also ends once @count exceeds 99999999999999, and that count is then
            ' returned.
            sSQL &= "    if @count > 99999999999999 " & vbCrLf
            sSQL &= "    begin " & vbCrLf
            sSQL &= "       break " & vbCrLf
            sSQL &= "    end " & vbCrLf
            sSQL &= " End " & vbCrLf
            sSQL &= " SELECT @count AS CODIGO " & vbCrLf
        Catch ex As Exception
            sSQL = String.Empty
        End Try
        Return sSQL
    End Function
    Public Shared Function UpdateCR()
        Dim sSQL As String
        Try
            sSQL = "  UPDATE TB_FABRICANTE SET " & vbCrLf
            sSQL &= "     DSC_BAIRRO=@DSCBAIRRO, " & vbCrLf
            sSQL &= "     DSC_ESPECIALISTA=@DSCESPECIALISTA, " & vbCrLf
            sSQL &= "     DSC_ENDERECO=@DSCENDERECO, " & vbCrLf
            sSQL &= "     DSC_FANTASIA=@DSCFANTASIA, " & vbCrLf
            sSQL &= "     DSC_MUNICIPIO=@DSCMUNICIPIO, " & vbCrLf
            sSQL &= "     DSC_RAZAO=@DSCRAZAO, " & vbCrLf
            sSQL &= "     COD_ORGAO=@CODORGAO, " & vbCrLf
            sSQL &= "     COD_ORGAOUF=@CODORGAOUF, " & vbCrLf
            sSQL &= "     NRO_CEP=@NROCEP, " & vbCrLf
            sSQL &= "     DDD_TELEFONE=@DDDTELEFONE, " & vbCrLf
            sSQL &= "     NRO_TELEFONE=@NROTELEFONE, " & vbCrLf
            sSQL &= "     STATUS_FABRICANTE='A', " & vbCrLf
            sSQL &= "     UF=@UF, " & vbCrLf
            sSQL &= "     DTA_ULT_ALTERACAO=GETDATE() " & vbCrLf
            sSQL &= "     WHERE  COD_FABRICANTE=@CODFABRICANTE " & vbCrLf
            sSQL &= "        AND COD_INTERNO=@CODINTERNO  " & vbCrLf
            sSQL &= "        AND COD_TIPO_FABRICANTE='O' " & vbCrLf
        Catch ex As Exception
            sSQL = String.Empty
        End Try
        Return sSQL
    End Function
#End Region

#End Region

#Region "SANGRIA"
    ''' <summary>
    ''' Returns DSC_MEIO_PAGTO and COD_WEB for one TB_MEIOS_PAGTO code, or for every row when
    ''' sCodMeio is empty.
    ''' </summary>
    Public Shared Function MeioPgt(ByVal sCodMeio As String) As String
        Dim sSQL As String

        Try
            sSQL = "SELECT " & vbCrLf
            sSQL &= "     DSC_MEIO_PAGTO, COD_WEB" & vbCrLf
            sSQL &= " FROM TB_MEIOS_PAGTO" & vbCrLf
            If sCodMeio <> String.Empty Then
                sSQL &= " WHERE COD_MEIO_PAGTO ='" & Replace(sCodMeio, "'", "''") & "'" & vbCrLf
            End If
        Catch ex As Exception
            sSQL = String.Empty
        End Try

        Return sSQL

    End Function

    ''' <summary>
    ''' Lists the TB_CAIXA movements of till sCaixa in store sLoja on day sData, oldest first, with
    ''' client name and TB_PLANO_CONTAS entry. The plan entry is reached through TB_DADOS_SANGRIA by
    ''' FLG_RELACIONADO and store, and it must also have COD_PLANO_CONTAS equal to NRO_MOVCAIXA.
    ''' Movements without one get NULL plan columns. An empty sMeioPgt keeps every payment method.
    ''' </summary>
    Public Shared Function MovimentacaoCaixa(ByVal sMeioPgt As String, ByVal sCaixa As String, ByVal sLoja As String, ByVal sData As String) As String
        Dim sSQL As String

        Try
            sSQL = "SELECT " & vbCrLf
            sSQL &= "   CX.DTA_HRA_VENDA," & vbCrLf
            sSQL &= "   CX.DTA_HRA_MOVCAIXA," & vbCrLf
            sSQL &= "   CX.NRO_MOVCAIXA," & vbCrLf
            sSQL &= "   CX.COD_CAIXA," & vbCrLf
            sSQL &= "   CX.COD_CLIENTE," & vbCrLf
            sSQL &= "   C.RAZAO_SOCIAL," & vbCrLf
            sSQL &= "   DSC_MOVCAIXA," & vbCrLf
            sSQL &= "   PC.COD_PLANO_CONTAS," & vbCrLf
            sSQL &= "   PC.DSC_PLANO_CONTAS," & vbCrLf
            sSQL &= "   CX.TIPO_MOVCAIXA," & vbCrLf
            sSQL &= "   CX.VLR_MOVCAIXA," & vbCrLf
            sSQL &= "   CX.COD_MEIO_PAGAMENTO" & vbCrLf
            sSQL &= " FROM TB_CAIXA CX" & vbCrLf
            sSQL &= "   LEFT OUTER JOIN TB_CLIENTE C" & vbCrLf
            sSQL &= "      ON C.COD_CLIENTE = CX.COD_CLIENTE " & vbCrLf
            sSQL &= "   LEFT OUTER JOIN TB_DADOS_SANGRIA DS ON " & vbCrLf
            sSQL &= "      DS.FLG_RELACIONADO = CX.FLG_RELACIONADO AND " & vbCrLf
            sSQL &= "      DS.COD_LOJA = CX.COD_LOJA " & vbCrLf
            sSQL &= "   LEFT OUTER JOIN TB_PLANO_CONTAS PC" & vbCrLf
            sSQL &= "      ON PC.COD_TIPO_PLANO_CONTAS = DS.COD_PLANO_CONTAS AND " & vbCrLf
            sSQL &= "      PC.COD_PLANO_CONTAS = CX.NRO_MOVCAIXA " & vbCrLf
            sSQL &= "   WHERE CX.COD_LOJA='" & Replace(sLoja, "'", "''") & "'" & vbCrLf
            sSQL &= "      AND CX.COD_CAIXA='" & Replace(sCaixa, "'", "''") & "'" & vbCrLf
            ' Both time comparisons are strict, so a movement stamped exactly 00:00:00 or 23:59:59
            ' on that day is not listed.
            sSQL &= "      AND CX.DTA_HRA_MOVCAIXA >'" & Replace(sData, "'", "''") & " 00:00:00'" & vbCrLf
            sSQL &= "      AND CX.DTA_HRA_MOVCAIXA <'" & Replace(sData, "'", "''") & " 23:59:59'" & vbCrLf
            If sMeioPgt <> String.Empty Then
                sSQL &= "      AND CX.COD_MEIO_PAGAMENTO ='" & Replace(sMeioPgt, "'", "''") & "'" & vbCrLf
            End If
            sSQL &= "   ORDER BY CX.DTA_HRA_MOVCAIXA " & vbCrLf

        Catch ex As Exception
            sSQL = String.Empty
        End Try

        Return sSQL

    End Function

    ''' <summary>
    ''' Lists the payments of sales on till sCaixa for one day, with client, bank and title
    ''' document, ordered by time and then IDE_SEQFIS. 'CH' reads NRO_CHEQUE as NRO_DOCUMENTO, keeps
    ''' FLG_SERVICO 'CH' titles and joins FLG_TIPO 'B' banks. Any other non-empty sTipo keeps titles
    ''' of that FLG_SERVICO whose VLR_TITULO equals the payment, and joins type 'A' banks. An empty
    ''' sTipo drops both title conditions and still joins type 'A' banks.
    ''' </summary>
    Public Shared Function MovimentacaoVenda(ByVal sTipo As String, ByVal sMeioPgt As String, ByVal sLoja As String, ByVal sCaixa As String, ByVal sData As String) As String
        Dim sSQL As String

        Try
            ' DISTINCT collapses identical rows that the outer joins can repeat, such as two equal
            ' titles for one payment.
            sSQL = " SELECT DISTINCT " & vbCrLf
            sSQL &= "   V.NRO_VENDA, " & vbCrLf
            sSQL &= "   P.DTA_HRA_MOVIMENTACAO, " & vbCrLf
            sSQL &= "   P.IDE_SEQFIS," & vbCrLf
            sSQL &= "   P.COD_MEIO_PAGAMENTO," & vbCrLf
            sSQL &= "   P.COD_CLIENTE, " & vbCrLf
            sSQL &= "   C.RAZAO_SOCIAL, " & vbCrLf
            sSQL &= "   B.COD_BANCO,  " & vbCrLf
            sSQL &= "   B.DSC_BANCO,  " & vbCrLf
            If sTipo = "CH" Then
                sSQL &= "   T.NRO_CHEQUE AS NRO_DOCUMENTO," & vbCrLf
            Else
                sSQL &= "   T.NRO_DOCUMENTO," & vbCrLf
            End If
            sSQL &= "   ISNULL(P.VLR_PAGAMENTO,0) AS VLR_PAGAMENTO," & vbCrLf
            sSQL &= "   P.STS_PAGAMENTO " & vbCrLf
            sSQL &= " FROM TB_PAGAMENTOS P" & vbCrLf
            sSQL &= "   LEFT OUTER JOIN TB_VENDAS V" & vbCrLf
            sSQL &= "      ON V.COD_LOJA = P.COD_LOJA" & vbCrLf
            sSQL &= "      AND V.DTA_HRA_VENDA  = P.DTA_HRA_MOVIMENTACAO  " & vbCrLf
            sSQL &= "      AND V.NRO_VENDA  = P.NRO_PAGAMENTO " & vbCrLf
            sSQL &= "   LEFT OUTER JOIN TB_CLIENTE C" & vbCrLf
            sSQL &= "      ON C.COD_CLIENTE = P.COD_CLIENTE " & vbCrLf
            sSQL &= "   LEFT OUTER JOIN TB_TITULO_FINANCEIRO T" & vbCrLf
            sSQL &= "      ON T.COD_LOJA = P.COD_LOJA " & vbCrLf
            sSQL &= "      AND T.NRO_PAGAMENTO = P.NRO_PAGAMENTO " & vbCrLf
            sSQL &= "      AND T.DTA_HRA_MOVIMENTACAO = P.DTA_HRA_MOVIMENTACAO " & vbCrLf
            ' The title conditions sit in the ON clause, so a payment with no matching title still
            ' appears, with NULL document and bank.
            sSQL &= "      AND T.FLG_CTA='R'" & vbCrLf
            sSQL &= "      AND T.IDE_SEQFIS = P.IDE_SEQFIS " & vbCrLf
            If sTipo <> String.Empty Then
                sSQL &= "      AND T.FLG_SERVICO ='" & Replace(sTipo, "'", "''") & "'" & vbCrLf
                If sTipo <> "CH" Then
                    sSQL &= "      AND T.VLR_TITULO = P.VLR_PAGAMENTO " & vbCrLf
                End If
            End If
            sSQL &= "   LEFT OUTER JOIN TB_BANCO B" & vbCrLf
            sSQL &= "      ON B.COD_BANCO = T.COD_BANCO " & vbCrLf
            If sTipo <> "CH" Then
                sSQL &= "  AND B.FLG_TIPO='A'" & vbCrLf
            Else
                sSQL &= "  AND B.FLG_TIPO='B'" & vbCrLf
            End If
            sSQL &= "   WHERE  P.COD_LOJA='" & Replace(sLoja, "'", "''") & "'" & vbCrLf
            ' Filtering V.COD_CAIXA in the WHERE keeps only payments joined to a TB_VENDAS sale.
            sSQL &= "      AND V.COD_CAIXA ='" & Replace(sCaixa, "'", "''") & "'" & vbCrLf
            sSQL &= "      AND P.DTA_HRA_MOVIMENTACAO>'" & Replace(sData, "'", "''") & " 00:00:00'" & vbCrLf
            sSQL &= "      AND P.DTA_HRA_MOVIMENTACAO<'" & Replace(sData, "'", "''") & " 23:59:59'" & vbCrLf
            If sMeioPgt <> String.Empty Then
                sSQL &= "      AND P.COD_MEIO_PAGAMENTO='" & Replace(sMeioPgt, "'", "''") & "'" & vbCrLf
            End If
            sSQL &= "   ORDER BY P.DTA_HRA_MOVIMENTACAO, P.IDE_SEQFIS " & vbCrLf

        Catch ex As Exception
            sSQL = String.Empty
        End Try

        Return sSQL

    End Function

    ''' <summary>
    ''' Lists the seller of every item movement with FLG_MOVIMENTACAO 'V' in store sLoja on day
    ''' sData whose payment uses method sMeioPgt, ordered by movement number. The time is rendered
    ''' as style 112, a space and style 108, giving yyyymmdd hh:mi:ss. A sale with several items or
    ''' payments yields one row per combination.
    ''' </summary>
    Public Shared Function Vendedor(ByVal sMeioPgt As String, ByVal sLoja As String, ByVal sData As String) As String
        Dim sSQL As String

        sSQL = " SELECT " & vbCrLf
        sSQL += " I.NRO_MOVIMENTACAO, " & vbCrLf
        sSQL += " CONVERT(VARCHAR,I.DTA_MOVIMENTACAO,112) + ' ' + CONVERT(VARCHAR,I.DTA_MOVIMENTACAO,108) AS DTA_MOVIMENTACAO, " & vbCrLf
        sSQL += " I.COD_VENDEDOR " & vbCrLf
        sSQL += " FROM TB_ITENS_MOVIMENTACAO I (NOLOCK) " & vbCrLf
        sSQL += " LEFT OUTER JOIN TB_PAGAMENTOS P (NOLOCK) ON " & vbCrLf
        sSQL += " P.NRO_PAGAMENTO = I.NRO_MOVIMENTACAO AND " & vbCrLf
        sSQL += " P.DTA_HRA_MOVIMENTACAO = I.DTA_MOVIMENTACAO AND " & vbCrLf
        sSQL += " P.COD_LOJA = I.COD_LOJA " & vbCrLf
        sSQL += " WHERE " & vbCrLf
        sSQL += " I.COD_LOJA = '" & Replace(sLoja, "'", "''") & "' AND " & vbCrLf
        sSQL += " I.FLG_MOVIMENTACAO = 'V' AND " & vbCrLf
        ' The lower bound is sData as given and the upper bound appends 23:59:59, so sData must be
        ' a bare date for the range to cover one day.
        sSQL += " I.DTA_MOVIMENTACAO >= '" & Replace(sData, "'", "''") & "' AND " & vbCrLf
        sSQL += " I.DTA_MOVIMENTACAO <= '" & Replace(sData, "'", "''") & " 23:59:59' AND " & vbCrLf
        ' This condition on P in the WHERE drops items whose movement has no payment row.
        sSQL += " P.COD_MEIO_PAGAMENTO = '" & Replace(sMeioPgt, "'", "''") & "' " & vbCrLf
        sSQL += " ORDER BY NRO_MOVIMENTACAO " & vbCrLf

        Return sSQL
    End Function

#End Region

#Region "PBM"
    ''' <summary>
    ''' Finds TB_ORCAMENTOS rows with status sStaOrc and COD_PBM sCodPbm whose DSC_OBSERVACAO holds
    ''' text, a semicolon and more text, where the part before the first ';' equals sDscObs. It
    ''' returns the two parts as separate columns.
    ''' </summary>
    Public Shared Function PbmPendente(ByVal sCodPbm As String, ByVal sStaOrc As String, ByVal sDscObs As String) As String
        Dim sSQL As String

        sSQL = " SELECT " & vbCrLf
        sSQL += " NRO_ORCAMENTO, " & vbCrLf
        sSQL += " DTA_ORCAMENTO, " & vbCrLf
        sSQL += " COD_LOJA, " & vbCrLf
        sSQL += " STS_ORCAMENTO, " & vbCrLf
        sSQL += " COD_ATENDENTE, " & vbCrLf
        ' For 'ABC;123', CHARINDEX gives 4, so COO starts at 5 and takes LEN 7 minus 4, which is 3
        ' characters, '123'. DSC_OBSERVACAO takes characters 1 to 3, 'ABC'.
        sSQL += " SUBSTRING(ISNULL(DSC_OBSERVACAO,''),CHARINDEX(';',ISNULL(DSC_OBSERVACAO,''),1) + 1, (LEN(DSC_OBSERVACAO) - (CHARINDEX(';',ISNULL(DSC_OBSERVACAO,''),1)))) AS COO, " & vbCrLf
        sSQL += " SUBSTRING(ISNULL(DSC_OBSERVACAO,''),1,CHARINDEX(';',ISNULL(DSC_OBSERVACAO,''),1) -1) AS DSC_OBSERVACAO, " & vbCrLf
        sSQL += " ISNULL(NRO_AUTORIZACAO,'') AS NRO_AUTORIZACAO " & vbCrLf
        sSQL += " FROM TB_ORCAMENTOS " & vbCrLf
        sSQL += " WHERE " & vbCrLf
        ' Requiring a ';' at position 1 or later limits the result to observations in the split
        ' form.
        sSQL += " CHARINDEX(';',ISNULL(DSC_OBSERVACAO,''),1) >= 1 AND " & vbCrLf
        sSQL += " SUBSTRING(ISNULL(DSC_OBSERVACAO,''),1,CHARINDEX(';',ISNULL(DSC_OBSERVACAO,''),1) -1) = '" & Replace(sDscObs, "'", "''") & "' AND " & vbCrLf
        sSQL += " STS_ORCAMENTO = '" & Replace(sStaOrc, "'", "''") & "' AND " & vbCrLf
        sSQL += " COD_PBM = '" & Replace(sCodPbm, "'", "''") & "' " & vbCrLf

        Return sSQL


    End Function

    ''' <summary>
    ''' Returns COD_BANCO of type-'A' TB_BANCO rows by description, ordered by STS_BANCO. With
    ''' bExato, the trimmed sDscPbm must equal DSC_BANCO. Otherwise the untrimmed text may occur
    ''' anywhere in it, so 'CARD' also matches a longer name containing it.
    ''' </summary>
    Public Shared Function SelectCartaoPbm(ByVal sDscPbm As String, ByVal bExato As Boolean) As String
        Dim sSQL As String

        Try
            sSQL = " SELECT " & vbCrLf
            sSQL += " COD_BANCO " & vbCrLf
            sSQL += " FROM TB_BANCO " & vbCrLf
            sSQL += " WHERE " & vbCrLf

            If bExato Then
                sSQL &= " DSC_BANCO = '" & Replace(sDscPbm.Trim, "'", "''") & "' " & vbCrLf
            Else
                sSQL &= " DSC_BANCO Like '%" & Replace(sDscPbm, "'", "''") & "%' " & vbCrLf
            End If

            sSQL &= " AND FLG_TIPO = 'A' " & vbCrLf & " ORDER BY STS_BANCO "

        Catch ex As Exception
            sSQL = String.Empty
        End Try
        Return sSQL
    End Function

    ''' <summary>
    ''' Returns one CODIGO for a new type-'A' TB_BANCO row. It returns '0001' while that code is
    ''' free, otherwise one above the highest numeric type-'A' code. Gaps are not reused and the
    ''' result has no leading zeros, so codes '0001' and '0005' give '6'.
    ''' </summary>
    Public Shared Function SelectCodigoCartaoPbm() As String
        Dim sSQL As String

        Try
            sSQL = " DECLARE @CODBANCO VARCHAR(4), @CODAUX VARCHAR(4)" & vbCrLf
            sSQL &= "  SELECT @CODAUX = '0001'" & vbCrLf
            sSQL &= "  SELECT @CODBANCO = (SELECT COD_BANCO FROM TB_BANCO WHERE COD_BANCO = @CODAUX AND FLG_TIPO='A')" & vbCrLf
            ' When '0001' is not a type-'A' code, the subquery gives NULL and the ELSE branch
            ' returns '0001' itself.
            sSQL &= "  IF @CODBANCO IS NOT NULL" & vbCrLf
            sSQL &= "  BEGIN" & vbCrLf
            ' MAX runs on the codes converted to int and the +1 keeps the result an int. With codes
            ' up to '10', the new code is 11, stored in @CODAUX as '11'. Codes that ISNUMERIC
            ' rejects are ignored.
            sSQL &= "      SELECT @CODAUX = (SELECT ISNULL(MAX(CONVERT(INT, COD_BANCO)),-1)+1 AS COD_BANCO " & vbCrLf
            sSQL &= "                        FROM TB_BANCO" & vbCrLf
            sSQL &= "                        WHERE FLG_TIPO='A' AND ISNUMERIC(COD_BANCO) = 1)" & vbCrLf
            sSQL &= "      IF (@CODBANCO <= '9999')" & vbCrLf
            sSQL &= "      BEGIN" & vbCrLf
            sSQL &= "         SELECT @CODAUX AS CODIGO" & vbCrLf
            sSQL &= "      END" & vbCrLf
            sSQL &= "  END" & vbCrLf
            sSQL &= "  ELSE" & vbCrLf
            sSQL &= "  BEGIN" & vbCrLf
            sSQL &= "      SELECT @CODAUX AS CODIGO" & vbCrLf
            sSQL &= "  END" & vbCrLf

        Catch ex As Exception
            sSQL = String.Empty
        End Try
        Return sSQL
    End Function

    ''' <summary>
    ''' Lists active TB_PBM rows by code. bCheck False with no code limits the result to six fixed
    ''' codes. Any non-empty sCodPbm, whatever bCheck, becomes an IN list through ListaCodigosSql.
    ''' bCheck True with no code keeps every active row.
    ''' </summary>
    Public Shared Function SelectPbm(ByVal sCodPbm As String, ByVal bCheck As Boolean) As String

        Dim sSQL As String

        Try
            sSQL = " SELECT " & vbCrLf
            sSQL += " COD_PBM, " & vbCrLf
            sSQL += " DSC_PBM " & vbCrLf
            sSQL += " FROM TB_PBM " & vbCrLf
            sSQL += " WHERE " & vbCrLf
            sSQL += " STATUS_PBM = 'A' " & vbCrLf
            If bCheck = False OrElse sCodPbm <> String.Empty Then
                If bCheck = False AndAlso sCodPbm = String.Empty Then
                    sSQL &= " AND COD_PBM IN ('M','F','D','U','O','B')" & vbCrLf
                ElseIf sCodPbm <> String.Empty Then
                    sSQL &= " AND COD_PBM IN (" & ListaCodigosSql(sCodPbm) & ") "
                End If
            End If
            sSQL &= " ORDER BY COD_PBM "
        Catch ex As Exception
            ' A failure here is rethrown with the method name in the message rather than turned
            ' into an empty string.
            Throw New Exception("Erro SelectPBM" & vbCrLf & ex.Message)
        End Try

        Return sSQL

    End Function

    ''' <summary>
    ''' Turns a comma-separated list into quoted SQL literals. Each item is trimmed, one enclosing
    ''' pair of single quotes is removed, any remaining quote is doubled, and the item is quoted
    ''' again. For example, M, 'F',O'X becomes 'M','F','O''X'. An empty input still yields one item,
    ''' ''.
    ''' </summary>
    Private Shared Function ListaCodigosSql(ByVal sLista As String) As String
        Dim aItens As New System.Collections.Generic.List(Of String)
        For Each sItem As String In sLista.Split(","c)
            Dim sValor As String = sItem.Trim()
            ' The length check stops a lone ' from counting as both opening and closing quote,
            ' which would make the Substring length -1.
            If sValor.Length >= 2 AndAlso sValor.StartsWith("'") AndAlso sValor.EndsWith("'") Then
                sValor = sValor.Substring(1, sValor.Length - 2)
            End If
            aItens.Add("'" & Replace(sValor, "'", "''") & "'")
        Next
        Return String.Join(",", aItens)
    End Function

#End Region

End Class
