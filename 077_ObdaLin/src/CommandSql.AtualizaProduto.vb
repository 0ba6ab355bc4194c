' Builds T-SQL text for writing master-data rows. Most methods return a fixed IF EXISTS … UPDATE …
' ELSE INSERT batch keyed on one or more code columns, and the caller must bind its @ named values
' on the command that runs it. In every upsert the server stamps DTA_ULT_ALTERACAO with GETDATE()
' rather than taking a value from the caller. UpdatePrdBasico also creates a placeholder stock
' row, which UpdatePrdEstoque's upsert can later overwrite for the same product and store.
' UpdatePrdEstoque alone binds its own parameters, on the shared ClassLocal._oComandoIxrovel
' command, so its text is valid only there; UpdateOrcRemoto instead embeds its arguments as quoted
' literals and needs no parameters.
Partial Public Class CommandSql

    Public Shared Function UpdateOcoEstoque() As String
        Dim strSQL As String
        Try
            ' The existence test and the UPDATE's WHERE use the same two-column key. If the two
            ' drifted apart, an existing row could be missed and a duplicate inserted, or the
            ' update could touch rows the test never checked.
            strSQL = " IF EXISTS(SELECT COD_OCORRENCIA_ESTOQUE FROM TB_OCORRENCIA_ESTOQUE WHERE COD_OCORRENCIA_ESTOQUE=@CODOCORRENCIAESTOQUE " & _
                     " AND TIP_OCORRENCIA_ESTOQUE=@TIPOCORRENCIAESTOQUE)" & vbCrLf & _
                     "  BEGIN" & vbCrLf & _
                     "     UPDATE TB_OCORRENCIA_ESTOQUE SET " & vbCrLf & _
                     "        DSC_OCORRENCIA_ESTOQUE=@DSCOCORRENCIAESTOQUE," & vbCrLf & _
                     "        FLAG_OPERACAO=@FLAGOPERACAO," & vbCrLf & _
                     "        FLAG_PSICO=@FLAGPSICO," & vbCrLf & _
                     "        DTA_ULT_ALTERACAO=GETDATE()" & vbCrLf & _
                     "     WHERE COD_OCORRENCIA_ESTOQUE=@CODOCORRENCIAESTOQUE AND TIP_OCORRENCIA_ESTOQUE=@TIPOCORRENCIAESTOQUE " & vbCrLf & _
                     "  END" & vbCrLf & _
                     "  ELSE" & vbCrLf & _
                     "  BEGIN" & vbCrLf & _
                     "     INSERT INTO TB_OCORRENCIA_ESTOQUE " & vbCrLf & _
                     "        (COD_OCORRENCIA_ESTOQUE, DSC_OCORRENCIA_ESTOQUE, TIP_OCORRENCIA_ESTOQUE, FLAG_OPERACAO, FLAG_PSICO, DTA_ULT_ALTERACAO)" & vbCrLf & _
                     "        VALUES" & vbCrLf & _
                     "        (@CODOCORRENCIAESTOQUE, @DSCOCORRENCIAESTOQUE, @TIPOCORRENCIAESTOQUE, @FLAGOPERACAO, @FLAGPSICO, GETDATE())" & vbCrLf & _
                     "  END"
        Catch ex As Exception
            ' Any exception while building the text becomes an empty string instead of
            ' propagating, so callers must test for String.Empty before executing the result.
            strSQL = String.Empty
        End Try

        Return strSQL
    End Function

    Public Shared Function UpdateOperacaoFiscal() As String
        Dim strSQL As String
        Try
            ' The key condition is built first and the body appended with +=. The same six-column
            ' condition is repeated in the UPDATE's WHERE, so any change to the key must be made
            ' in both places.
            strSQL = " IF EXISTS(SELECT COD_CLASSIFICACAO FROM TB_OPERACAO_FISCAL " & vbCrLf & _
                     " WHERE " & vbCrLf & _
                     " COD_CLASSIFICACAO=@CODCLASSIFICACAO  AND " & vbCrLf & _
                     " FLG_TIPO_OPERACAO=@FLGTIPOOPERACAO AND " & vbCrLf & _
                     " FLG_OPERACAO=@FLGOPERACAO AND " & vbCrLf & _
                     " FLG_CGCPF=@FLGCGCPF AND " & vbCrLf & _
                     " FLG_ESTADO = @FLGESTADO AND " & vbCrLf & _
                     " COD_LOJA=@CODLOJA)" & vbCrLf

            ' FLG_ESTADO is part of the key, so setting it here rewrites the value the row already
            ' has. IDE_CFOP is looked up from TB_CFOP by @CODCFOP in both branches. When no CFOP
            ' row has that code, the subquery yields NULL. When several do, TOP 1 without ORDER BY
            ' takes whichever row the server returns first.
            strSQL += "  BEGIN" & vbCrLf & _
                      "     UPDATE TB_OPERACAO_FISCAL SET " & vbCrLf & _
                      "        COD_ORIGEM=@CODORIGEM," & vbCrLf & _
                      "        COD_MVA=@CODMVA," & vbCrLf & _
                      "        PER_TRIBUTACAO=@PERTRIBUTACAO," & vbCrLf & _
                      "        PER_SITUACAO=@PERSITUACAO," & vbCrLf & _
                      "        FLG_PRINCIPAL=@FLGPRINCIPAL," & vbCrLf & _
                      "        FLG_ESTADO=@FLGESTADO, " & vbCrLf & _
                      "        VLR_IPI=@VLRIPI," & vbCrLf & _
                      "        DSC_OPERACAO=@DSCOPERACAO," & vbCrLf & _
                      "        FLG_DEFAULT=@FLGDEFAULT," & vbCrLf & _
                      "        COD_PIS=@CODPIS," & vbCrLf & _
                      "        FLG_PIS=@FLGPIS," & vbCrLf & _
                      "        COD_COFINS=@CODCOFINS," & vbCrLf & _
                      "        FLG_COFINS=@FLGCOFINS," & vbCrLf & _
                      "        COD_SITUACAO=@CODSITUACAO," & vbCrLf & _
                      "        COD_TRIBUTACAO=@CODTRIBUTACAO," & vbCrLf & _
                      "        IDE_CFOP = (SELECT TOP 1 IDE_CFOP FROM TB_CFOP WHERE COD_CFOP = @CODCFOP), " & vbCrLf & _
                      "        DTA_ULT_ALTERACAO=GETDATE()," & vbCrLf & _
                      "        PER_DESONERADO = @PERDESONERADO, " & vbCrLf & _
                      "        FLG_DESONERADO = @FLGDESONERADO " & vbCrLf & _
                      "        WHERE " & vbCrLf & _
                      "        COD_CLASSIFICACAO=@CODCLASSIFICACAO  AND " & vbCrLf & _
                      "        FLG_TIPO_OPERACAO=@FLGTIPOOPERACAO AND " & vbCrLf & _
                      "        FLG_OPERACAO=@FLGOPERACAO AND " & vbCrLf & _
                      "        FLG_CGCPF=@FLGCGCPF AND " & vbCrLf & _
                      "        FLG_ESTADO = @FLGESTADO AND " & vbCrLf & _
                      "        COD_LOJA=@CODLOJA" & vbCrLf & _
                      "  END" & vbCrLf & _
                      "  ELSE" & vbCrLf & _
                      "  BEGIN" & vbCrLf & _
                      "     INSERT INTO TB_OPERACAO_FISCAL " & vbCrLf & _
                      "        (COD_CLASSIFICACAO, " & vbCrLf & _
                      "         IDE_CFOP, " & vbCrLf & _
                      "         COD_TRIBUTACAO," & vbCrLf & _
                      "         COD_SITUACAO, " & vbCrLf & _
                      "         FLG_TIPO_OPERACAO, " & vbCrLf & _
                      "         FLG_OPERACAO," & vbCrLf & _
                      "         FLG_CGCPF, " & vbCrLf & _
                      "         COD_LOJA, " & vbCrLf & _
                      "         COD_ORIGEM," & vbCrLf & _
                      "         COD_MVA, " & vbCrLf & _
                      "         PER_TRIBUTACAO, " & vbCrLf & _
                      "         PER_SITUACAO," & vbCrLf & _
                      "         FLG_PRINCIPAL, " & vbCrLf & _
                      "         FLG_ESTADO, " & vbCrLf & _
                      "         VLR_IPI," & vbCrLf & _
                      "         DSC_OPERACAO, " & vbCrLf & _
                      "         FLG_DEFAULT, " & vbCrLf & _
                      "         COD_PIS," & vbCrLf & _
                      "         FLG_PIS, " & vbCrLf & _
                      "         COD_COFINS, FLG_COFINS," & vbCrLf & _
                      "         DTA_ULT_ALTERACAO, " & vbCrLf & _
                      "         PER_DESONERADO, " & vbCrLf & _
                      "         FLG_DESONERADO) " & vbCrLf & _
                      "        VALUES" & vbCrLf & _
                      "        (@CODCLASSIFICACAO, " & vbCrLf & _
                      "         (SELECT TOP 1 IDE_CFOP FROM TB_CFOP WHERE COD_CFOP = @CODCFOP), " & vbCrLf & _
                      "         @CODTRIBUTACAO, " & vbCrLf & _
                      "         @CODSITUACAO, " & vbCrLf & _
                      "         @FLGTIPOOPERACAO, " & vbCrLf & _
                      "         @FLGOPERACAO, " & vbCrLf & _
                      "         @FLGCGCPF, " & vbCrLf & _
                      "         @CODLOJA, " & vbCrLf & _
                      "         @CODORIGEM, " & vbCrLf & _
                      "         @CODMVA, " & vbCrLf & _
                      "         @PERTRIBUTACAO," & vbCrLf & _
                      "         @PERSITUACAO,  " & vbCrLf & _
                      "         @FLGPRINCIPAL, " & vbCrLf & _
                      "         @FLGESTADO, " & vbCrLf & _
                      "         @VLRIPI," & vbCrLf & _
                      "         @DSCOPERACAO, " & vbCrLf & _
                      "         @FLGDEFAULT, " & vbCrLf & _
                      "         @CODPIS," & vbCrLf & _
                      "         @FLGPIS, " & vbCrLf & _
                      "         @CODCOFINS, " & vbCrLf & _
                      "         @FLGCOFINS," & vbCrLf & _
                      "         GETDATE(), " & vbCrLf & _
                      "         @PERDESONERADO, " & vbCrLf & _
                      "         @FLGDESONERADO)" & vbCrLf & _
                      "  END"
        Catch ex As Exception
            ' Same empty-string fallback as the other parameterised builders.
            strSQL = String.Empty
        End Try

        Return strSQL
    End Function

    ''' <summary>
    ''' Unlike the other builders, this one takes its values as arguments and embeds them as SQL
    ''' literals, so the returned text runs with no bound parameters. It only refreshes
    ''' DTA_NOW_REMOTO on a matching TB_ORCAMENTO_REMOTO row and never inserts. With no match, the
    ''' UPDATE affects zero rows.
    ''' </summary>
    Public Shared Function UpdateOrcRemoto(sNroOrc As String, sDtOrc As String, sCodloja As String, sCodLojaOrig As String) As String
        Dim strSQL As String
        ' Each text argument has its single quotes doubled so it stays inside its literal; for
        ' example, A'B becomes 'A''B'. The date argument is handled differently: its quotes are
        ' removed and only its first eight characters are kept, to compare with CONVERT style 112
        ' (yyyymmdd), so sDtOrc must start in that form. Fewer than eight characters after quote
        ' removal makes Substring throw ArgumentOutOfRangeException, and a Nothing sDtOrc throws
        ' NullReferenceException. There is no Try here, so both exceptions reach the caller.
        strSQL = " UPDATE TB_ORCAMENTO_REMOTO SET " & vbCrLf & _
                 " DTA_NOW_REMOTO = GETDATE() " & vbCrLf & _
                 " WHERE  " & vbCrLf & _
                 " NRO_ORCAMENTO = '" & Replace(sNroOrc, "'", "''") & "' And  " & vbCrLf & _
                 " CONVERT(VARCHAR,DTA_ORCAMENTO,112) = '" & sDtOrc.Replace("'", "").Substring(0, 8) & "' AND  " & vbCrLf & _
                 " COD_LOJA = '" & Replace(sCodloja, "'", "''") & "' AND " & vbCrLf & _
                 " COD_LOJA_ORIGEM = '" & Replace(sCodLojaOrig, "'", "''") & "' " & vbCrLf

        ' The text ends with a line break, so further statements can be appended after it in the
        ' same batch.
        Return strSQL
    End Function


    Public Shared Function UpdateOrigemDocumento() As String
        Dim strSQL As String
        Try
            strSQL = " IF EXISTS(SELECT COD_ORIGEM_DOCUMENTO FROM TB_ORIGEM_DOCUMENTO WHERE COD_ORIGEM_DOCUMENTO=@CODORIGEMDOCUMENTO)" & vbCrLf & _
                     "  BEGIN" & vbCrLf & _
                     "     UPDATE TB_ORIGEM_DOCUMENTO SET " & vbCrLf & _
                     "        DSC_ORIGEM_DOCUMENTO=@DSCORIGEMDOCUMENTO," & vbCrLf & _
                     "        DTA_ULT_ALTERACAO=GETDATE()" & vbCrLf & _
                     "     WHERE COD_ORIGEM_DOCUMENTO=@CODORIGEMDOCUMENTO " & vbCrLf & _
                     "  END" & vbCrLf & _
                     "  ELSE" & vbCrLf & _
                     "  BEGIN" & vbCrLf & _
                     "     INSERT INTO TB_ORIGEM_DOCUMENTO " & vbCrLf & _
                     "        (COD_ORIGEM_DOCUMENTO, DSC_ORIGEM_DOCUMENTO, DTA_ULT_ALTERACAO)" & vbCrLf & _
                     "        VALUES" & vbCrLf & _
                     "        (@CODORIGEMDOCUMENTO, @DSCORIGEMDOCUMENTO, GETDATE())" & vbCrLf & _
                     "  END"
        Catch ex As Exception
            strSQL = String.Empty
        End Try

        Return strSQL
    End Function

    Public Shared Function UpdatePbm() As String
        Dim strSQL As String
        Try
            strSQL = " IF EXISTS(SELECT COD_PBM FROM TB_PBM WHERE COD_PBM=@CODPBM )" & vbCrLf & _
                     "  BEGIN" & vbCrLf & _
                     "     UPDATE TB_PBM SET " & vbCrLf & _
                     "        DSC_PBM=@DSCPBM," & vbCrLf & _
                     "        STATUS_PBM=@STATUSPBM," & vbCrLf & _
                     "        DTA_ULT_ALTERACAO=GETDATE()" & vbCrLf & _
                     "     WHERE COD_PBM=@CODPBM " & vbCrLf & _
                     "  END" & vbCrLf & _
                     "  ELSE" & vbCrLf & _
                     "  BEGIN" & vbCrLf & _
                     "     INSERT INTO TB_PBM " & vbCrLf & _
                     "        (COD_PBM, DSC_PBM, STATUS_PBM, DTA_ULT_ALTERACAO)" & vbCrLf & _
                     "        VALUES" & vbCrLf & _
                     "        (@CODPBM, @DSCPBM, @STATUSPBM, GETDATE())" & vbCrLf & _
                     "  END"
        Catch ex As Exception
            strSQL = String.Empty
        End Try

        Return strSQL
    End Function

    Public Shared Function UpdatePIS() As String
        Dim strSQL As String
        Try
            strSQL = " IF EXISTS(SELECT COD_PIS FROM TB_PIS WHERE COD_PIS=@CODPIS AND FLAG_PIS=@FLAGPIS)" & vbCrLf & _
                     "  BEGIN" & vbCrLf & _
                     "     UPDATE TB_PIS SET " & vbCrLf & _
                     "        PER_PIS=@PERPIS," & vbCrLf & _
                     "        DTA_ULT_ALTERACAO=GETDATE()" & vbCrLf & _
                     "     WHERE COD_PIS=@CODPIS AND FLAG_PIS=@FLAGPIS  " & vbCrLf & _
                     "  END" & vbCrLf & _
                     "  ELSE" & vbCrLf & _
                     "  BEGIN" & vbCrLf & _
                     "     INSERT INTO TB_PIS " & vbCrLf & _
                     "        (COD_PIS, PER_PIS, FLAG_PIS,  DTA_ULT_ALTERACAO)" & vbCrLf & _
                     "        VALUES" & vbCrLf & _
                     "        (@CODPIS, @PERPIS, @FLAGPIS,  GETDATE())" & vbCrLf & _
                     "  END"
        Catch ex As Exception
            strSQL = String.Empty
        End Try

        Return strSQL
    End Function


    Public Shared Function UpdatePlanoContas() As String
        Dim strSQL As String
        Try
            strSQL = " IF EXISTS(SELECT COD_PLANO_CONTAS FROM TB_PLANO_CONTAS WHERE COD_PLANO_CONTAS=@CODPLANOCONTAS)" & vbCrLf & _
                     "  BEGIN" & vbCrLf & _
                     "     UPDATE TB_PLANO_CONTAS SET " & vbCrLf & _
                     "        DSC_PLANO_CONTAS=@DSCPLANOCONTAS," & vbCrLf & _
                     "        DSC_COMPLEMENTO=@DSCCOMPLEMENTO," & vbCrLf & _
                     "        DSC_AUXILIAR=@DSCAUXILIAR," & vbCrLf & _
                     "        COD_CENTRO_CUSTO=@CODCENTROCUSTO," & vbCrLf & _
                     "        FLG_AUTENTICAR=@FLGAUTENTICAR," & vbCrLf & _
                     "        FLG_OPERACAO=@FLGOPERACAO," & vbCrLf & _
                     "        COD_BANCO=@CODBANCO," & vbCrLf & _
                     "        NRO_AGENCIA=@NROAGENCIA," & vbCrLf & _
                     "        NRO_CONTA=@NROCONTA," & vbCrLf & _
                     "        COD_TIPO_PLANO_CONTAS=@CODTIPOPLANOCONTAS," & vbCrLf & _
                     "        DTA_ULT_ALTERACAO=GETDATE()" & vbCrLf & _
                     "     WHERE COD_PLANO_CONTAS=@CODPLANOCONTAS " & vbCrLf & _
                     "  END" & vbCrLf & _
                     "  ELSE" & vbCrLf & _
                     "  BEGIN" & vbCrLf & _
                     "     INSERT INTO TB_PLANO_CONTAS " & vbCrLf & _
                     "        (COD_PLANO_CONTAS, DSC_PLANO_CONTAS, DSC_COMPLEMENTO," & vbCrLf & _
                     "         DSC_AUXILIAR, COD_CENTRO_CUSTO, FLG_AUTENTICAR," & vbCrLf & _
                     "         FLG_OPERACAO, COD_BANCO, NRO_AGENCIA," & vbCrLf & _
                     "         NRO_CONTA, COD_TIPO_PLANO_CONTAS, DTA_ULT_ALTERACAO)" & vbCrLf & _
                     "        VALUES" & vbCrLf & _
                     "        (@CODPLANOCONTAS, @DSCPLANOCONTAS, @DSCCOMPLEMENTO," & vbCrLf & _
                     "         @DSCAUXILIAR, @CODCENTROCUSTO, @FLGAUTENTICAR," & vbCrLf & _
                     "         @FLGOPERACAO, @CODBANCO, @NROAGENCIA," & vbCrLf & _
                     "         @NROCONTA, @CODTIPOPLANOCONTAS, GETDATE())" & vbCrLf & _
                     "  END"
        Catch ex As Exception
            strSQL = String.Empty
        End Try

        Return strSQL
    End Function


    Public Shared Function UpdatePrdBasico() As String
        Dim strSQL As String
        Try
            ' DTA_INCLUSAO appears only in the INSERT list, so an existing product keeps its
            ' inclusion date and @DTAINCLUSAO is ignored on update. DTA_ULT_ALTERACAO is set by
            ' the server in both branches.
            strSQL = " IF EXISTS(SELECT COD_PRODUTO FROM TB_PRODUTO_BASICO WHERE COD_PRODUTO=@CODPRODUTO )" & vbCrLf & _
                     "  BEGIN" & vbCrLf & _
                     "     UPDATE TB_PRODUTO_BASICO SET " & vbCrLf & _
                     "        DSC_PRODUTO=@DSCPRODUTO," & vbCrLf & _
                     "        COD_LINHA_PRODUTO=@CODLINHAPRODUTO," & vbCrLf & _
                     "        COD_ATRIBUTO_1=@CODATRIBUTO1," & vbCrLf & _
                     "        COD_ATRIBUTO_2= @CODATRIBUTO2," & vbCrLf & _
                     "        COD_CLASSIFICACAO=@CODCLASSIFICACAO," & vbCrLf & _
                     "        COD_FABRICANTE=@CODFABRICANTE," & vbCrLf & _
                     "        COD_GRUPO_PRODUTO=@CODGRUPOPRODUTO," & vbCrLf & _
                     "        COD_TIPO_PRODUTO=@CODTIPOPRODUTO," & vbCrLf & _
                     "        COD_UNIDADE=@CODUNIDADE," & vbCrLf & _
                     "        COD_UNIDADE_MEDIDA=@CODUNIDADEMEDIDA," & vbCrLf & _
                     "        DSC_TECNICO=@DSCTECNICO," & vbCrLf & _
                     "        FLAG_ARREDONDAMENTO=@FLAGARREDONDAMENTO," & vbCrLf & _
                     "        FLAG_PROPRIO=@FLAGPROPRIO," & vbCrLf & _
                     "        FLG_REDUCAO=@FLGREDUCAO," & vbCrLf & _
                     "        QTA_INFO=@QTAINFO," & vbCrLf & _
                     "        DTA_ULT_ALTERACAO=GETDATE()," & vbCrLf & _
                     "        DSC_CEST = @DSCCEST, " & vbCrLf & _
                     "        COD_TUSS = @CODTUSS, " & vbCrLf & _
                     "        COD_LOJA_REMOTA = @CODLOJAREMOTA, " & vbCrLf & _
                     "        DSC_OBSERVACAO = @DSCOBSERVACAO " & vbCrLf & _
                     "     WHERE COD_PRODUTO=@CODPRODUTO" & vbCrLf & _
                     "  END" & vbCrLf & _
                     "  ELSE" & vbCrLf & _
                     "  BEGIN" & vbCrLf & _
                     "     INSERT INTO TB_PRODUTO_BASICO " & vbCrLf & _
                     "        (COD_PRODUTO, " & vbCrLf & _
                     "         DSC_PRODUTO, " & vbCrLf & _
                     "         COD_LINHA_PRODUTO,  " & vbCrLf & _
                     "         COD_ATRIBUTO_1, " & vbCrLf & _
                     "         COD_ATRIBUTO_2," & vbCrLf & _
                     "         COD_CLASSIFICACAO, " & vbCrLf & _
                     "         COD_FABRICANTE, " & vbCrLf & _
                     "         COD_GRUPO_PRODUTO, " & vbCrLf & _
                     "         COD_TIPO_PRODUTO," & vbCrLf & _
                     "         COD_UNIDADE, " & vbCrLf & _
                     "         COD_UNIDADE_MEDIDA, " & vbCrLf & _
                     "         DSC_TECNICO, " & vbCrLf & _
                     "         FLAG_ARREDONDAMENTO," & vbCrLf & _
                     "         FLAG_PROPRIO, " & vbCrLf & _
                     "         FLG_REDUCAO, " & vbCrLf & _
                     "         QTA_INFO, " & vbCrLf & _
                     "         DTA_ULT_ALTERACAO, " & vbCrLf & _
                     "         DTA_INCLUSAO, " & vbCrLf & _
                     "         DSC_CEST, " & vbCrLf & _
                     "         COD_TUSS, " & vbCrLf & _
                     "         COD_LOJA_REMOTA, " & vbCrLf & _
                     "         DSC_OBSERVACAO)" & vbCrLf & _
                     "        VALUES" & vbCrLf & _
                     "        (@CODPRODUTO, " & vbCrLf & _
                     "         @DSCPRODUTO, " & vbCrLf & _
                     "         @CODLINHAPRODUTO, " & vbCrLf & _
                     "         @CODATRIBUTO1, " & vbCrLf & _
                     "         @CODATRIBUTO2," & vbCrLf & _
                     "         @CODCLASSIFICACAO, " & vbCrLf & _
                     "         @CODFABRICANTE, " & vbCrLf & _
                     "         @CODGRUPOPRODUTO, " & vbCrLf & _
                     "         @CODTIPOPRODUTO," & vbCrLf & _
                     "         @CODUNIDADE, " & vbCrLf & _
                     "         @CODUNIDADEMEDIDA, " & vbCrLf & _
                     "         @DSCTECNICO, " & vbCrLf & _
                     "         @FLAGARREDONDAMENTO, " & vbCrLf & _
                     "         @FLAGPROPRIO, " & vbCrLf & _
                     "         @FLGREDUCAO, " & vbCrLf & _
                     "         @QTAINFO, " & vbCrLf & _
                     "         GETDATE(), " & vbCrLf & _
                     "         @DTAINCLUSAO, " & vbCrLf & _
                     "         @DSCCEST, " & vbCrLf & _
                     "         @CODTUSS, " & vbCrLf & _
                     "         @CODLOJAREMOTA, " & vbCrLf & _
                     "         @DSCOBSERVACAO)" & vbCrLf & _
                     "  END " & vbCrLf

            ' This check runs after the upsert whichever branch it took. An existing stock row for
            ' the store is left as it is, and only a missing one is created.
            strSQL += " IF Not EXISTS(SELECT COD_PRODUTO FROM TB_PRODUTO_ESTOQUE WHERE COD_PRODUTO = @CODPRODUTO And COD_LOJA = @CODLOJA) " & vbCrLf & _
                      " BEGIN " & vbCrLf

            ' A new stock row starts with fixed values: package quantity 1, purchase, sale and PMU
            ' values 0.01, margin 1 and stock quantity 0. UpdatePrdEstoque's upsert overwrites
            ' these columns when it later runs for the same product and store.
            strSQL += " INSERT INTO TB_PRODUTO_ESTOQUE( " & vbCrLf & _
                      "                COD_PRODUTO, " & vbCrLf & _
                      "                QTA_EMBALAGEM, " & vbCrLf & _
                      "                VALOR_COMPRA, " & vbCrLf & _
                      "                VALOR_VENDA, " & vbCrLf & _
                      "                PER_MARGEM, " & vbCrLf & _
                      "                VALOR_PMU, " & vbCrLf & _
                      "                COD_LOJA, " & vbCrLf & _
                      "                DTA_ULT_ALTERACAO, " & vbCrLf & _
                      "                QTA_ESTOQUE) " & vbCrLf & _
                      "                VALUES( " & vbCrLf & _
                      "                @CODPRODUTO, " & vbCrLf & _
                      "                1, " & vbCrLf & _
                      "                0.01, " & vbCrLf & _
                      "                0.01, " & vbCrLf & _
                      "                1, " & vbCrLf & _
                      "                0.01, " & vbCrLf & _
                      "                @CODLOJA, " & vbCrLf & _
                      "                GETDATE(), " & vbCrLf & _
                      "                0) " & vbCrLf

            ' Closes the BEGIN opened before the INSERT. The pieces are joined with +=, so
            ' dropping any one of them would leave the batch unbalanced.
            strSQL += " END " & vbCrLf
        Catch ex As Exception
            ' As in the other builders, a failure yields an empty string rather than an exception.
            strSQL = String.Empty
        End Try

        Return strSQL
    End Function

    Public Shared Function UpdatePrdDetalhe() As String
        Dim strSQL As String
        Try
            strSQL = " IF EXISTS(SELECT COD_DETALHE FROM TB_PRODUTO_DETALHE WHERE COD_DETALHE=@CODDETALHE )" & vbCrLf & _
                     "  BEGIN" & vbCrLf & _
                     "     UPDATE TB_PRODUTO_DETALHE SET " & vbCrLf & _
                     "        DSC_DETALHE=@DSCDETALHE," & vbCrLf & _
                     "        STATUS_DETALHE=@STATUSDETALHE," & vbCrLf & _
                     "        DSC_OBS1= @DSCOBS1," & vbCrLf & _
                     "        DTA_ULT_ALTERACAO=GETDATE()" & vbCrLf & _
                     "     WHERE COD_DETALHE=@CODDETALHE " & vbCrLf & _
                     "  END" & vbCrLf & _
                     "  ELSE" & vbCrLf & _
                     "  BEGIN" & vbCrLf & _
                     "     INSERT INTO TB_PRODUTO_DETALHE " & vbCrLf & _
                     "        (COD_DETALHE, DSC_DETALHE,  STATUS_DETALHE, DSC_OBS1, DTA_ULT_ALTERACAO)" & vbCrLf & _
                     "        VALUES" & vbCrLf & _
                     "        (@CODDETALHE, @DSCDETALHE, @STATUSDETALHE, @DSCOBS1,  GETDATE())" & vbCrLf & _
                     "  END"
        Catch ex As Exception
            strSQL = String.Empty
        End Try

        Return strSQL
    End Function


    ''' <summary>
    ''' Upsert of one store's stock row from the online one. The values go as parameters of the local command
    ''' (ClassLocal._oComandoIxrovel, which VerificaPrdEstoque runs); the stock quantity is written only with
    ''' bGravaEst (rows under reconciliation), else the local count stays.
    ''' </summary>
    Public Shared Function UpdatePrdEstoque(ByVal strPrdEst As ClassEstrutura.TB_PRODUTO_ESTOQUE, ByVal bGravaEst As Boolean) As String
        ' Ordered column/value pairs. Their order fixes the SET list, the INSERT column list and
        ' the VALUES list below, which is what keeps each column matched to its own parameter.
        Dim aCampos As New List(Of KeyValuePair(Of String, Object))
        ' Adds a text column. Nothing or "" is stored as DBNull.Value, so an empty field clears
        ' the column instead of writing an empty string.
        Dim fTexto = Sub(sCampo As String, sValor As String) aCampos.Add(New KeyValuePair(Of String, Object)(sCampo, If(String.IsNullOrEmpty(sValor), DBNull.Value, CObj(sValor))))
        ' Adds a numeric column, converted with CDec under the current culture; empty becomes
        ' DBNull.Value. A value CDec cannot read throws InvalidCastException out of this method,
        ' since there is no Try. The list is built before the command is touched, so such a
        ' failure leaves the command's parameters as they were.
        Dim fNumero = Sub(sCampo As String, sValor As String) aCampos.Add(New KeyValuePair(Of String, Object)(sCampo, If(String.IsNullOrEmpty(sValor), DBNull.Value, CObj(CDec(sValor)))))
        ' Every column except QTA_ESTOQUE is added unconditionally, even when empty. The update
        ' therefore always writes the online value, or NULL, over the local one.
        With strPrdEst
            ' COD_LOJA is a key column yet is also in the list. The UPDATE sets it to the value it
            ' already matched, and the INSERT receives it as an ordinary column.
            fTexto("COD_LOJA", .sCOD_LOJA) : fTexto("COD_LOTE", .sCOD_LOTE) : fTexto("COD_ENDERECO_PRODUTO", .sCOD_ENDERECO_PRODUTO)
            fTexto("CURVA_ABCQ", .sCURVA_ABCQ) : fTexto("CURVA_ABCV", .sCURVA_ABCV) : fTexto("CURVA_RANKQ", .sCURVA_RANKQ) : fTexto("CURVA_RANKV", .sCURVA_RANKV)
            fTexto("FLAG_KIT", .sFLAG_KIT) : fTexto("DTA_ATUAL", .sDTA_ATUAL) : fTexto("DTA_COMPRA", .sDTA_COMPRA) : fTexto("DTA_ALTERACAO_VALOR", .sDTA_ALTERACAO_VALOR)
            fTexto("DTA_VALIDADE", .sDTA_VALIDADE) : fTexto("DTA_ESTOQUE_ZERADO", .sDTA_ESTOQUE_ZERADO) : fTexto("DTA_ULTIMA_COMPRA", .sDTA_ULTIMA_COMPRA)
            fTexto("DTA_ULTIMA_ENTRADA", .sDTA_ULTIMA_ENTRADA) : fTexto("DTA_ULTIMA_VENDA", .sDTA_ULTIMA_VENDA) : fTexto("FLAG_CONTROLE", .sFLAG_CONTROLE)
            fTexto("FLAG_ENDERECO", .sFLAG_ENDERECO) : fTexto("FLAG_ETIQUETA", .sFLAG_ETIQUETA) : fTexto("FLAG_MAXIMO", .sFLAG_MAXIMO) : fTexto("FLG_CONCILIACAO", .sFLG_CONCILIACAO)
            fTexto("FLG_MARGEM", .sFLG_MARGEM) : fTexto("STATUS_PRODUTO", .sSTATUS_PRODUTO) : fTexto("FLAG_FIDELIDADE", .sFLAG_FIDELIDADE)
            fNumero("PER_CONVERSOR", .dPER_CONVERSOR) : fNumero("QTA_EMBALAGEM", .dQTA_EMBALAGEM) : fNumero("DESCONTO_MAXIMO", .dDESCONTO_MAXIMO)
            fNumero("PORCENTO_DESCONTO", .dPORCENTO_DESCONTO) : fNumero("QTA_DEMANDA_INFORMADA", .dQTA_DEMANDA_INFORMADA) : fNumero("QTA_DEMANDA_CALCULADA", .dQTA_DEMANDA_CALCULADA)
            fNumero("QTA_EMPE", .dQTA_EMPE) : fNumero("QTA_ESTOQUE_MINIMO", .dQTA_ESTOQUE_MINIMO) : fNumero("QTA_FALTA", .dQTA_FALTA) : fNumero("QTA_PENDENTE", .dQTA_PENDENTE)
            fNumero("VALOR_COMPRA", .dVALOR_COMPRA) : fNumero("VALOR_PMU", .dVALOR_PMU) : fNumero("VALOR_PRECO_ANTERIOR", .dVALOR_PRECO_ANTERIOR) : fNumero("VALOR_VENDA", .dVALOR_VENDA)
            fNumero("VALOR_DESCONTO_1", .dVALOR_DESCONTO_1) : fNumero("PER_MARGEM", .dPER_MARGEM) : fNumero("VALOR_SUBSTITUICAO_RETIDA", .dVALOR_SUBSTITUICAO_RETIDA)
            fNumero("VALOR_ICMS_SUBSTITUTO", .dVALOR_ICMS_SUBSTITUTO)
            ' With bGravaEst False, the column is absent from all three lists. An existing row
            ' keeps its quantity, and a newly inserted row gets whatever the table defines for
            ' QTA_ESTOQUE.
            If bGravaEst Then fNumero("QTA_ESTOQUE", .dQTA_ESTOQUE)
        End With

        ' The parameters are bound on the shared command here, before the text is returned. The
        ' caller must execute the returned string on that same command, with nothing clearing or
        ' rebinding its parameters in between.
        With ClassLocal._oComandoIxrovel.Parameters
            ' Clear drops whatever an earlier statement left on the command, so stale names cannot
            ' collide with or add to these.
            .Clear()
            ' COD_PRODUTO is bound apart from the list because it is used only in the key and as
            ' the INSERT's first column, never in SET.
            .AddWithValue("@COD_PRODUTO", strPrdEst.sCOD_PRODUTO)
            ' Each pair becomes a parameter named "@" plus its column, which is the same name the
            ' text below builds for that column.
            For Each oCampo In aCampos
                .AddWithValue("@" & oCampo.Key, oCampo.Value)
            Next
        End With

        ' Each list entry KEY yields "KEY = @KEY" in SET, "KEY" in the column list and "@KEY" in
        ' VALUES. With bGravaEst True there are 43 entries, and 44 parameters counting
        ' @COD_PRODUTO; with False there are 42 and 43. Each branch is a single statement, so
        ' IF/ELSE needs no BEGIN…END. DTA_ULT_ALTERACAO is always appended last from GETDATE(),
        ' never from a parameter.
        Return " IF EXISTS(SELECT COD_PRODUTO FROM TB_PRODUTO_ESTOQUE WHERE COD_PRODUTO = @COD_PRODUTO AND COD_LOJA = @COD_LOJA)" & vbCrLf &
               "     UPDATE TB_PRODUTO_ESTOQUE SET " & String.Join(", ", aCampos.Select(Function(o) o.Key & " = @" & o.Key)) & ", DTA_ULT_ALTERACAO = GETDATE()" & vbCrLf &
               "      WHERE COD_PRODUTO = @COD_PRODUTO AND COD_LOJA = @COD_LOJA" & vbCrLf &
               " ELSE" & vbCrLf &
               "     INSERT INTO TB_PRODUTO_ESTOQUE (COD_PRODUTO, " & String.Join(", ", aCampos.Select(Function(o) o.Key)) & ", DTA_ULT_ALTERACAO)" & vbCrLf &
               "     VALUES (@COD_PRODUTO, " & String.Join(", ", aCampos.Select(Function(o) "@" & o.Key)) & ", GETDATE())" & vbCrLf
    End Function

End Class
