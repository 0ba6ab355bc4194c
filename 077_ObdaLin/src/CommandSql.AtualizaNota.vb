' Builds SQL Server command text for the caller to run, and runs nothing itself. Most functions
' return a parameterized upsert: an IF EXISTS check on a key, an UPDATE of the matched row when
' found, and an INSERT otherwise, each stamping DTA_ULT_ALTERACAO with the server's GETDATE(). The
' caller must add a parameter for every @ name in the text, and each name is the column name with
' its underscores removed. Two functions take raw values and embed them as quoted literals. None
' of the functions share state, so they can be called in any order.
Imports System.Data.SqlClient
Imports System.Data.SqlTypes

Partial Public Class CommandSql

    Public Shared Function UpdateImpFiscal() As String

        Try
            ' The EXISTS test and the UPDATE's WHERE use the same two-column predicate. If either
            ' is changed alone, a row could be found but not updated, or an INSERT could collide
            ' with an existing key.
            Return " IF EXISTS(SELECT COD_IMPRESSORAS_FISCAL FROM TB_IMPRESSORAS_FISCAL WHERE  COD_IMPRESSORAS_FISCAL = @CODIMPRESSORASFISCAL And COD_LOJA=@CODLOJA) " & vbNewLine &
            "  BEGIN" & vbNewLine &
            "     UPDATE TB_IMPRESSORAS_FISCAL SET  " & vbNewLine &
            "        DSC_IMPRESSORAS_FISCAL=@DSCIMPRESSORASFISCAL," & vbNewLine &
            "        DSC_COMPLEMENTO=@DSCCOMPLEMENTO," & vbNewLine &
            "        DSC_AUXILIAR=@DSCAUXILIAR, " & vbNewLine &
            "        DTA_ULT_ALTERACAO=GETDATE()" & vbNewLine &
            "     WHERE " & vbNewLine &
            "        COD_IMPRESSORAS_FISCAL = @CODIMPRESSORASFISCAL And COD_LOJA=@CODLOJA" & vbNewLine &
            "  END" & vbNewLine &
            "  ELSE" & vbNewLine &
            "  BEGIN" & vbNewLine &
            "     INSERT INTO TB_IMPRESSORAS_FISCAL" & vbNewLine &
            "       (COD_IMPRESSORAS_FISCAL, COD_LOJA, DSC_COMPLEMENTO, DSC_IMPRESSORAS_FISCAL, DSC_AUXILIAR, DTA_ULT_ALTERACAO)" & vbNewLine &
            "     VALUES " & vbNewLine &
            "       (@CODIMPRESSORASFISCAL, @CODLOJA, @DSCCOMPLEMENTO, @DSCIMPRESSORASFISCAL, @DSCAUXILIAR, GETDATE())" & vbNewLine &
            "  END" & vbNewLine &
            ""
        Catch ex As Exception
            ' The caller receives an empty string instead of an exception, so it should check for
            ' empty text before executing.
            Return String.Empty

        End Try

    End Function

    ''' <summary>
    ''' The function has no As clause, so its result is typed Object and carries the SQL string. The
    ''' text is a plain UPDATE with no INSERT fallback, so when nothing matches, zero rows change
    ''' and no error is raised.
    ''' </summary>
    Public Shared Function Update_Info_Estoque()

        Try
            ' Each fragment starts or ends with a space because there are no vbNewLine separators.
            ' Without that space, words like "@FLGSTATUS ," and "DTA_DOWN" would run together into
            ' invalid SQL.
            Return " UPDATE TB_INFO_ESTOQUE SET " &
                    "  FLG_STATUS = @FLGSTATUS , " &
                    " DTA_DOWN = GETDATE(), " &
                    "  DSC_MAQUINA = @DSCMAQUINA " &
                    " WHERE " &
                    " COD_LOJA = @CODLOJA And " &
                    " COD_PRODUTO= @CODPRODUTO And " &
                    " FLG_INFO_ESTOQUE = @FLGINFOESTOQUE And " &
                    " FLG_MOVIMENTACAO = @FLGMOVIMENTACAO And  " &
                    " DTA_INFO_ESTOQUE = @DTAINFOESTOQUE And  " &
                    " QTA_INFO_ESTOQUE = @QTAINFOESTOQUE And " &
                    " COD_USUARIO = @CODUSUARIO  "
        Catch ex As Exception
            ' Returns an empty string if building the text fails, matching the other builders.
            Return String.Empty

        End Try

    End Function

    ''' <summary>
    ''' Clears INF_VERSAO in TB_DOWN for one store. Unlike the parameterized builders, the store
    ''' code is written into the text itself, so no parameters are bound.
    ''' </summary>
    Public Shared Function UpdateInicializar(sLoja As String) As String


        ' Each apostrophe in sLoja is doubled so the value stays inside its quoted literal; for
        ' example, 01'A becomes '01''A'. There is no Try here, so any failure reaches the caller.
        Dim sSql As String = " UPDATE TB_DOWN SET " & vbNewLine &
                             " INF_VERSAO = NULL " & vbNewLine &
                             " WHERE " & vbNewLine &
                             " COD_LOJA = '" & Replace(sLoja, "'", "''") & "'" & vbNewLine


        Return sSql
    End Function

    ''' <summary>
    ''' Returns an upsert on TB_INTER_ESTADUAL keyed on COD_INTER_ESTADUAL plus FLAG_INTER_ESTADUAL.
    ''' COD_LOJA is outside the key, so one row exists per code and flag pair whatever the store.
    ''' </summary>
    Public Shared Function UpdateInterEstadual() As String
        Try
            ' Because COD_LOJA is in the SET list but not the WHERE, a second store sending the
            ' same code and flag overwrites the first store's value. For example, code 5 with flag
            ' E saved by store 1 and then by store 2 ends with COD_LOJA set to store 2.
            Return " IF EXISTS(SELECT COD_INTER_ESTADUAL FROM TB_INTER_ESTADUAL WHERE COD_INTER_ESTADUAL = @CODINTERESTADUAL and FLAG_INTER_ESTADUAL=@FLAGINTERESTADUAL) " & vbNewLine &
                   "  BEGIN" & vbNewLine &
                   "     UPDATE TB_INTER_ESTADUAL SET  " & vbNewLine &
                   "        DSC_INTER_ESTADUAL=@DSCINTERESTADUAL," & vbNewLine &
                   "        PER_ALIQUOTA=@PERALIQUOTA, " & vbNewLine &
                   "        COD_LOJA=@CODLOJA," & vbNewLine &
                   "        DTA_ULT_ALTERACAO=GETDATE()" & vbNewLine &
                   "     WHERE " & vbNewLine &
                   "        COD_INTER_ESTADUAL = @CODINTERESTADUAL AND " & vbNewLine &
                   "        FLAG_INTER_ESTADUAL=@FLAGINTERESTADUAL " & vbNewLine &
                   "  END" & vbNewLine &
                   "  ELSE" & vbNewLine &
                   "  BEGIN" & vbNewLine &
                   "     INSERT INTO TB_INTER_ESTADUAL" & vbNewLine &
                   "       (COD_INTER_ESTADUAL," & vbNewLine &
                   "        DSC_INTER_ESTADUAL, PER_ALIQUOTA,  " & vbNewLine &
                   "        FLAG_INTER_ESTADUAL, COD_LOJA, DTA_ULT_ALTERACAO)" & vbNewLine &
                   "     VALUES " & vbNewLine &
                   "       (@CODINTERESTADUAL," & vbNewLine &
                   "        @DSCINTERESTADUAL, @PERALIQUOTA, " & vbNewLine &
                   "        @FLAGINTERESTADUAL, @CODLOJA, GETDATE())" & vbNewLine &
                   "  END" & vbNewLine &
                   ""
        Catch ex As Exception

            ' Returns an empty string on failure, so the caller must not execute empty text.
            Return String.Empty

        End Try
    End Function

    Public Shared Function UpdateLinhaBloqueada() As String

        Try
            ' COD_LINHA_PRODUTO and COD_LOJA are set to the same parameters the WHERE matches on,
            ' so their values stay as they were. In effect only STS_LINHA_BLOQUEADA,
            ' COD_USUARIO_SISTEMA and the timestamp change on update.
            Return " IF EXISTS(SELECT COD_CLIENTE FROM TB_LINHA_BLOQUEADA WHERE COD_CLIENTE=@CODCLIENTE AND " & vbNewLine &
                    " COD_LINHA_PRODUTO=@CODLINHAPRODUTO AND COD_LOJA=@CODLOJA)" & vbNewLine &
                    "  BEGIN" & vbNewLine &
                    "     UPDATE TB_LINHA_BLOQUEADA SET " & vbNewLine &
                    "        COD_LINHA_PRODUTO=@CODLINHAPRODUTO," & vbNewLine &
                    "        COD_LOJA=@CODLOJA," & vbNewLine &
                    "        STS_LINHA_BLOQUEADA= @STSLINHABLOQUEADA," & vbNewLine &
                    "        COD_USUARIO_SISTEMA= @CODUSUARIOSISTEMA," & vbNewLine &
                    "        DTA_ULT_ALTERACAO=GETDATE()" & vbNewLine &
                    "     WHERE COD_CLIENTE=@CODCLIENTE  AND " & vbNewLine &
                    "           COD_LINHA_PRODUTO=@CODLINHAPRODUTO AND COD_LOJA=@CODLOJA" & vbNewLine &
                    "  END" & vbNewLine &
                    "  ELSE" & vbNewLine &
                    "  BEGIN" & vbNewLine &
                    "     INSERT INTO TB_LINHA_BLOQUEADA " & vbNewLine &
                    "        (COD_CLIENTE, COD_LINHA_PRODUTO,  COD_LOJA, STS_LINHA_BLOQUEADA, COD_USUARIO_SISTEMA, DTA_ULT_ALTERACAO)" & vbNewLine &
                    "        VALUES" & vbNewLine &
                    "        (@CODCLIENTE, @CODLINHAPRODUTO, @CODLOJA, @STSLINHABLOQUEADA, @CODUSUARIOSISTEMA, GETDATE())" & vbNewLine &
                    "  END"
        Catch ex As Exception
            ' Returns an empty string on failure, as the other builders do.
            Return String.Empty

        End Try
    End Function

    ''' <summary>
    ''' Returns an upsert on TB_LINHA_PRODUTO keyed only on COD_LINHA_PRODUTO, with no store column.
    ''' Every store therefore shares one row per product line.
    ''' </summary>
    Public Shared Function UpdateLinhaProduto() As String
        Try
            ' The INSERT column list lists DSC_LINHA_PRODUTO before COD_LINHA_PRODUTO, and the
            ' VALUES list follows that same order. Any added column must go into the SET list, the
            ' column list and the VALUES list at matching positions.
            Return " IF EXISTS(SELECT COD_LINHA_PRODUTO FROM TB_LINHA_PRODUTO WHERE COD_LINHA_PRODUTO=@CODLINHAPRODUTO)" & vbNewLine &
                    "  BEGIN" & vbNewLine &
                    "     UPDATE TB_LINHA_PRODUTO SET " & vbNewLine &
                    "        DSC_LINHA_PRODUTO=@DSCLINHAPRODUTO," & vbNewLine &
                    "        FLAG_DESCONTO=@FLAGDESCONTO," & vbNewLine &
                    "        PER_DESCONTO= @PERDESCONTO," & vbNewLine &
                    "        DTA_ULT_ALTERACAO=GETDATE()" & vbNewLine &
                    "     WHERE COD_LINHA_PRODUTO=@CODLINHAPRODUTO " & vbNewLine &
                    "  END" & vbNewLine &
                    "  ELSE" & vbNewLine &
                    "  BEGIN" & vbNewLine &
                    "     INSERT INTO TB_LINHA_PRODUTO " & vbNewLine &
                    "        (DSC_LINHA_PRODUTO, COD_LINHA_PRODUTO,  FLAG_DESCONTO, PER_DESCONTO,  DTA_ULT_ALTERACAO)" & vbNewLine &
                    "        VALUES" & vbNewLine &
                    "        (@DSCLINHAPRODUTO, @CODLINHAPRODUTO, @FLAGDESCONTO, @PERDESCONTO, GETDATE())" & vbNewLine &
                    "  END"
        Catch ex As Exception
            ' Returns an empty string on failure.
            Return String.Empty

        End Try
    End Function

    Public Shared Function UpdateMilhagemPremio() As String
        Try
            Return " IF EXISTS(SELECT COD_MILHAGEM_PREMIO FROM TB_MILHAGEM_PREMIO WHERE COD_MILHAGEM_PREMIO=@CODMILHAGEMPREMIO)" & vbNewLine &
                    "  BEGIN" & vbNewLine &
                    "     UPDATE TB_MILHAGEM_PREMIO SET " & vbNewLine &
                    "        DSC_MILHAGEM_PREMIO=@DSCMILHAGEMPREMIO," & vbNewLine &
                    "        QTD_MILHAGEM_PREMIO=@QTDMILHAGEMPREMIO," & vbNewLine &
                    "        DTA_ULT_ALTERACAO=GETDATE()" & vbNewLine &
                    "     WHERE COD_MILHAGEM_PREMIO=@CODMILHAGEMPREMIO " & vbNewLine &
                    "  END" & vbNewLine &
                    "  ELSE" & vbNewLine &
                    "  BEGIN" & vbNewLine &
                    "     INSERT INTO TB_MILHAGEM_PREMIO " & vbNewLine &
                    "        (COD_MILHAGEM_PREMIO, DSC_MILHAGEM_PREMIO, QTD_MILHAGEM_PREMIO,  DTA_ULT_ALTERACAO)" & vbNewLine &
                    "        VALUES" & vbNewLine &
                    "        (@CODMILHAGEMPREMIO, @DSCMILHAGEMPREMIO,  @QTDMILHAGEMPREMIO, GETDATE())" & vbNewLine &
                    "  END"
        Catch ex As Exception
            ' Returns an empty string on failure.
            Return String.Empty

        End Try
    End Function
    Public Shared Function UpdateMVA() As String
        Try
            ' New rows get COD_LOJA as a literal NULL, and the UPDATE branch leaves COD_LOJA
            ' untouched. A row that already holds a store value keeps it, and a newly inserted row
            ' stays NULL.
            Return " IF EXISTS(SELECT COD_MVA FROM TB_MVA WHERE COD_MVA=@CODMVA)" & vbNewLine &
                    "  BEGIN" & vbNewLine &
                    "     UPDATE TB_MVA SET " & vbNewLine &
                    "        DSC_MVA=@DSCMVA," & vbNewLine &
                    "        PER_ESTADUAL=@PERESTADUAL," & vbNewLine &
                    "        PER_INTER_ESTADUAL=@PERINTERESTADUAL," & vbNewLine &
                    "        DTA_ULT_ALTERACAO=GETDATE()" & vbNewLine &
                    "     WHERE COD_MVA=@CODMVA" & vbNewLine &
                    "  END" & vbNewLine &
                    "  ELSE" & vbNewLine &
                    "  BEGIN" & vbNewLine &
                    "     INSERT INTO TB_MVA " & vbNewLine &
                    "        (COD_MVA, COD_LOJA, DSC_MVA, PER_ESTADUAL, PER_INTER_ESTADUAL, DTA_ULT_ALTERACAO)" & vbNewLine &
                    "        VALUES" & vbNewLine &
                    "        (@CODMVA, NULL, @DSCMVA, @PERESTADUAL, @PERINTERESTADUAL, GETDATE())" & vbNewLine &
                    "  END"
        Catch ex As Exception
            ' Returns an empty string on failure.
            Return String.Empty

        End Try
    End Function
    ''' <summary>
    ''' Sets FLG_NFE in TB_DOWN for one store, embedding both arguments as quoted literals rather
    ''' than parameters. The call runs without a Try, so failures propagate to the caller.
    ''' </summary>
    Public Shared Function UpdateNfe(sFlgNfe As String, sCodloja As String) As String
        ' Both values have their apostrophes doubled before being wrapped in quotes. For example,
        ' a flag of S and a store of 01 produce FLG_NFE = 'S' and COD_LOJA = '01'.
        Dim sSql As String = " UPDATE TB_DOWN SET " & vbNewLine &
                             " FLG_NFE = '" & Replace(sFlgNfe, "'", "''") & "' " & vbNewLine &
                             " WHERE " & vbNewLine &
                             " COD_LOJA = '" & Replace(sCodloja, "'", "''") & "'"

        Return sSql
    End Function

    Public Shared Function UpdateNFE_CAD() As String
        Try
            Return " IF EXISTS(SELECT COD_NFE FROM TB_NFE_CAD WHERE COD_NFE=@CODNFE)" & vbNewLine &
                    "  BEGIN" & vbNewLine &
                    "     UPDATE TB_NFE_CAD SET " & vbNewLine &
                    "        DSC_NFE=@DSCNFE," & vbNewLine &
                    "        STATUS_NFE=@STATUSNFE," & vbNewLine &
                    "        DSC_DESCRICAO=@DSCDESCRICAO," & vbNewLine &
                    "        COD_LOJA=@CODLOJA," & vbNewLine &
                    "        DTA_ULT_ALTERACAO=GETDATE()" & vbNewLine &
                    "     WHERE COD_NFE=@CODNFE" & vbNewLine &
                    "  END" & vbNewLine &
                    "  ELSE" & vbNewLine &
                    "  BEGIN" & vbNewLine &
                    "     INSERT INTO TB_NFE_CAD  " & vbNewLine &
                    "        (COD_NFE, DSC_NFE, STATUS_NFE, DSC_DESCRICAO, COD_LOJA, DTA_ULT_ALTERACAO)" & vbNewLine &
                    "        VALUES" & vbNewLine &
                    "        (@CODNFE, @DSCNFE, @STATUSNFE, @DSCDESCRICAO, @CODLOJA, GETDATE())" & vbNewLine &
                    "  END"
        Catch ex As Exception
            ' Returns an empty string on failure.
            Return String.Empty

        End Try
    End Function
    ''' <summary>
    ''' Returns the largest upsert, on TB_NOTA. Its key has five parts: note number, CNPJ, store,
    ''' DTA_HRA_NOTA and COD_RELACIONA. Every other column is replaced wholesale on update, so the
    ''' caller must bind all of them, even for values it does not mean to change.
    ''' </summary>
    Public Shared Function UpdateNota() As String
        Try
            ' DTA_HRA_NOTA is part of the key, so the same note number, CNPJ and store sent with a
            ' different time inserts a second row instead of updating the first. The WHERE below
            ' lists the same five columns in a different order, which has no effect on matching.
            Return " IF EXISTS(SELECT NRO_NOTA FROM TB_NOTA WHERE NRO_NOTA=@NRONOTA AND NRO_CNPJ=@NROCNPJ" & vbNewLine &
                    "        AND COD_LOJA=@CODLOJA AND DTA_HRA_NOTA=@DTAHRANOTA " & vbNewLine &
                    "        AND COD_RELACIONA=@CODRELACIONA)" & vbNewLine &
                    "  BEGIN" & vbNewLine &
                    "     UPDATE TB_NOTA SET " & vbNewLine &
                    "        COD_FRETE=@CODFRETE," & vbNewLine &
                    "        COD_MAQ=@CODMAQ," & vbNewLine &
                    "        DSC_ADICIONAL=@DSCADICIONAL," & vbNewLine &
                    "        DSC_BAIRRO=@DSCBAIRRO," & vbNewLine &
                    "        DSC_COMPLEMENTO_TRANS=@DSCCOMPLEMENTOTRANS," & vbNewLine &
                    "        DSC_ENDERECO_TRANS=@DSCENDERECOTRANS," & vbNewLine &
                    "        DSC_FANTASIA_TRANS=@DSCFANTASIATRANS," & vbNewLine &
                    "        DSC_INSCRICAO_TRANS=@DSCINSCRICAOTRANS," & vbNewLine &
                    "        DSC_MARCA_TRANS=@DSCMARCATRANS," & vbNewLine &
                    "        DSC_MUNICIPIO_TRANS=@DSCMUNICIPIOTRANS," & vbNewLine &
                    "        DTA_EMISSAO=@DTAEMISSAO," & vbNewLine &
                    "        DTA_VENCIMENTO=@DTAVENCIMENTO," & vbNewLine &
                    "        FLAG_SITUACAO=@FLAGSITUACAO," & vbNewLine &
                    "        FLAG_RELACIONA=@FLAGRELACIONA," & vbNewLine &
                    "        IDE_PEDIDO=@IDEPEDIDO," & vbNewLine &
                    "        KEY_ELETRONICA=@KEYELETRONICA," & vbNewLine &
                    "        KEY_VALIDACAO=@KEYVALIDACAO," & vbNewLine &
                    "        NRO_CEP=@NROCEP," & vbNewLine &
                    "        NRO_CFOP=@NROCFOP," & vbNewLine &
                    "        NRO_CNPJ_TRANS=@NROCNPJTRANS," & vbNewLine &
                    "        NRO_FONE_TRANS=@NROFONETRANS," & vbNewLine &
                    "        NRO_MODELO=@NROMODELO," & vbNewLine &
                    "        NRO_PERIODO=@NROPERIODO," & vbNewLine &
                    "        NRO_SERIE=@NROSERIE," & vbNewLine &
                    "        NRO_SSERIE=@NROSSERIE," & vbNewLine &
                    "        NRO_TRANS=@NROTRANS," & vbNewLine &
                    "        PLC_VEICULO=@PLCVEICULO," & vbNewLine &
                    "        QTA_PRODUTO=@QTAPRODUTO," & vbNewLine &
                    "        QTA_ITENS=@QTAITENS," & vbNewLine &
                    "        QTA_PARCELA=@QTAPARCELA," & vbNewLine &
                    "        QTA_TRANS=@QTATRANS," & vbNewLine &
                    "        QTA_PESO_LIQUIDO=@QTAPESOLIQUIDO," & vbNewLine &
                    "        QTA_PESO_BRUTO=@QTAPESOBRUTO," & vbNewLine &
                    "        UF_NOTA=@UFNOTA," & vbNewLine &
                    "        UF_TRANS= @UFTRANS," & vbNewLine &
                    "        UF_ENDERECO=@UFENDERECO," & vbNewLine &
                    "        VLR_BASE=@VLRBASE," & vbNewLine &
                    "        VLR_BASE_RETIDA=@VLRBASERETIDA," & vbNewLine &
                    "        VLR_BRUTO=@VLRBRUTO," & vbNewLine &
                    "        VLR_DESCONTO=@VLRDESCONTO," & vbNewLine &
                    "        VLR_DESPESAS=@VLRDESPESAS," & vbNewLine &
                    "        VLR_FRETE=@VLRFRETE," & vbNewLine &
                    "        VLR_FRETE_TRANS=@VLRFRETETRANS," & vbNewLine &
                    "        VLR_LIQUIDO=@VLRLIQUIDO," & vbNewLine &
                    "        VLR_ICMS=@VLRICMS," & vbNewLine &
                    "        VLR_ISENTO=@VLRISENTO," & vbNewLine &
                    "        VLR_NOTA=@VLRNOTA," & vbNewLine &
                    "        VLR_OUTROS=@VLROUTROS," & vbNewLine &
                    "        VLR_PARCELA=@VLRPARCELA," & vbNewLine &
                    "        VLR_REPASSE=@VLRREPASSE," & vbNewLine &
                    "        VLR_SUBSTITUICAO=@VLRSUBSTITUICAO," & vbNewLine &
                    "        VLR_SEGU=@VLRSEGU," & vbNewLine &
                    "        VLR_SUBSTITUIDO=@VLRSUBSTITUIDO," & vbNewLine &
                    "        COD_USUARIO_SISTEMA=@CODUSUARIOSISTEMA," & vbNewLine &
                    "        VLR_DESCONTO_GERAL=@VLRDESCONTOGERAL," & vbNewLine &
                    "        VLR_IPI=@VLRIPI," & vbNewLine &
                    "        DTA_ULT_ALTERACAO=GETDATE()" & vbNewLine &
                    "     WHERE NRO_NOTA=@NRONOTA AND COD_LOJA=@CODLOJA " & vbNewLine &
                    "        AND NRO_CNPJ=@NROCNPJ AND DTA_HRA_NOTA=@DTAHRANOTA " & vbNewLine &
                    "        AND COD_RELACIONA=@CODRELACIONA" & vbNewLine &
                    "  END" & vbNewLine &
                    "  ELSE" & vbNewLine &
                    "  BEGIN" & vbNewLine &
                    "     INSERT INTO TB_NOTA " & vbNewLine &
                    "        (NRO_NOTA, COD_LOJA, NRO_CNPJ," & vbNewLine &
                    "         DTA_HRA_NOTA, COD_RELACIONA, COD_FRETE," & vbNewLine &
                    "         COD_MAQ, DSC_ADICIONAL, DSC_BAIRRO," & vbNewLine &
                    "         DSC_COMPLEMENTO_TRANS, DSC_ENDERECO_TRANS," & vbNewLine &
                    "         DSC_FANTASIA_TRANS, DSC_INSCRICAO_TRANS, DSC_MARCA_TRANS," & vbNewLine &
                    "         DSC_MUNICIPIO_TRANS, DTA_EMISSAO, DTA_VENCIMENTO," & vbNewLine &
                    "         FLAG_SITUACAO, FLAG_RELACIONA, IDE_PEDIDO," & vbNewLine &
                    "         KEY_ELETRONICA, KEY_VALIDACAO," & vbNewLine &
                    "         NRO_CEP, NRO_CFOP, " & vbNewLine &
                    "         NRO_CNPJ_TRANS, NRO_FONE_TRANS, NRO_MODELO," & vbNewLine &
                    "         NRO_PERIODO, NRO_SERIE, NRO_SSERIE," & vbNewLine &
                    "         NRO_TRANS, PLC_VEICULO, QTA_PRODUTO," & vbNewLine &
                    "         QTA_ITENS, QTA_PARCELA, QTA_TRANS," & vbNewLine &
                    "         QTA_PESO_LIQUIDO, QTA_PESO_BRUTO, UF_NOTA," & vbNewLine &
                    "         UF_TRANS, UF_ENDERECO, VLR_BASE," & vbNewLine &
                    "         VLR_BASE_RETIDA, VLR_BRUTO, VLR_DESCONTO," & vbNewLine &
                    "         VLR_DESPESAS, VLR_FRETE, VLR_FRETE_TRANS," & vbNewLine &
                    "         VLR_LIQUIDO, VLR_ICMS, VLR_ISENTO," & vbNewLine &
                    "         VLR_NOTA, VLR_OUTROS, VLR_PARCELA," & vbNewLine &
                    "         VLR_REPASSE, VLR_SUBSTITUICAO, VLR_SEGU," & vbNewLine &
                    "         VLR_SUBSTITUIDO, COD_USUARIO_SISTEMA, VLR_DESCONTO_GERAL," & vbNewLine &
                    "         VLR_IPI,  DTA_ULT_ALTERACAO)" & vbNewLine &
                    "        VALUES" & vbNewLine &
                    "        (@NRONOTA, @CODLOJA, @NROCNPJ," & vbNewLine &
                    "         @DTAHRANOTA, @CODRELACIONA, @CODFRETE," & vbNewLine &
                    "         @CODMAQ, @DSCADICIONAL, @DSCBAIRRO, " & vbNewLine &
                    "         @DSCCOMPLEMENTOTRANS, @DSCENDERECOTRANS," & vbNewLine &
                    "         @DSCFANTASIATRANS, @DSCINSCRICAOTRANS, @DSCMARCATRANS," & vbNewLine &
                    "         @DSCMUNICIPIOTRANS, @DTAEMISSAO, @DTAVENCIMENTO," & vbNewLine &
                    "         @FLAGSITUACAO, @FLAGRELACIONA, @IDEPEDIDO," & vbNewLine &
                    "         @KEYELETRONICA, @KEYVALIDACAO," & vbNewLine &
                    "         @NROCEP, @NROCFOP,  " & vbNewLine &
                    "         @NROCNPJTRANS, @NROFONETRANS, @NROMODELO," & vbNewLine &
                    "         @NROPERIODO, @NROSERIE, @NROSSERIE," & vbNewLine &
                    "         @NROTRANS, @PLCVEICULO, @QTAPRODUTO," & vbNewLine &
                    "         @QTAITENS, @QTAPARCELA, @QTATRANS," & vbNewLine &
                    "         @QTAPESOLIQUIDO, @QTAPESOBRUTO, @UFNOTA," & vbNewLine &
                    "         @UFTRANS, @UFENDERECO, @VLRBASE," & vbNewLine &
                    "         @VLRBASERETIDA, @VLRBRUTO, @VLRDESCONTO," & vbNewLine &
                    "         @VLRDESPESAS, @VLRFRETE, @VLRFRETETRANS," & vbNewLine &
                    "         @VLRLIQUIDO, @VLRICMS, @VLRISENTO," & vbNewLine &
                    "         @VLRNOTA, @VLROUTROS, @VLRPARCELA," & vbNewLine &
                    "         @VLRREPASSE, @VLRSUBSTITUICAO, @VLRSEGU," & vbNewLine &
                    "         @VLRSUBSTITUIDO, @CODUSUARIOSISTEMA, @VLRDESCONTOGERAL, " & vbNewLine &
                    "         @VLRIPI,  GETDATE())" & vbNewLine &
                    "  END"
        Catch ex As Exception
            ' Returns an empty string on failure. A caller that runs it blindly would send an
            ' empty command instead of saving the note.
            Return String.Empty

        End Try
    End Function


End Class
