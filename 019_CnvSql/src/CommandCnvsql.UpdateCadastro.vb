' Builds SQL Server command text as plain strings for lookups and updates of registration tables
' (units, product groups, banks, taxes, stores, products, stock and kits). Most methods return a
' fixed statement with @NAME placeholders, which the caller must bind before executing.
' SelectTitVda, VerificaCliente, UpdateMilhas and UpdatePsico instead embed values inline,
' doubling single quotes first. No state is shared between methods except that UpdatePsico reads
' the store code from a public member at call time. Every method except UpdateBanco and
' UpdateConta catches any exception and returns String.Empty, and most updates stamp
' DTA_ULT_ALTERACAO with GETDATE().
Partial Public Class CommandCnvsql


    ''' <summary>
    ''' Returns a two-statement batch, so executing it yields two result sets: first the matching
    ''' financial title, then the consumer codes linked to the client and dependent. sCodRel is used
    ''' twice, once as COD_RELACIONADO and once as COD_CLIENTE. On any exception the result is
    ''' String.Empty, which callers can treat as failure.
    ''' </summary>
    Public Shared Function SelectTitVda(sCodRel As String, sNroTit As String, sCodLoja As String, sFlgFin As String, bDepDep As Boolean, sCodDep As String) As String
        Try
            ' The vbNewLine separates the two SELECTs. The second WHERE clause deliberately ends
            ' in "AND ", so the batch is only valid once the If below appends the final condition.
            ' Every inline value has single quotes doubled, so an input such as O'B becomes O''B
            ' inside the literal.
            SelectTitVda = " SELECT " & _
                            " NRO_TITULO_FINANCEIRO, " & _
                            " DTA_TITULO_FINANCEIRO " & _
                            " FROM TB_TITULO_FINANCEIRO " & _
                            " WHERE " & _
                            " COD_RELACIONADO = '" & Replace(sCodRel, "'", "''") & "' AND " & _
                            " NRO_TITULO_FINANCEIRO = '" & Replace(sNroTit, "'", "''") & "' AND " & _
                            " COD_LOJA = '" & Replace(sCodLoja, "'", "''") & "' AND " & _
                            " FLG_TITULO_FINANCEIRO = '" & Replace(sFlgFin, "'", "''") & "'" & vbNewLine & _
                            " SELECT " & _
                            " COD_CONSUMIDOR " & _
                            " FROM TB_CONSUMIDOR_SEC " & _
                            " WHERE " & _
                            " COD_CLIENTE = '" & Replace(sCodRel, "'", "''") & "' AND " & _
                            " COD_DEPENDENTE = '" & Replace(sCodDep, "'", "''") & "' AND "
            ' bDepDep = True keeps consumer rows whose COD_CONSUMIDOR differs from
            ' COD_CONSUMIDOR_RELAC. False keeps only rows where the two are equal.
            If bDepDep Then
                SelectTitVda = SelectTitVda & " COD_CONSUMIDOR <> COD_CONSUMIDOR_RELAC "
            Else
                SelectTitVda = SelectTitVda & " COD_CONSUMIDOR = COD_CONSUMIDOR_RELAC "
            End If

        Catch ex As Exception
            SelectTitVda = String.Empty
        End Try
    End Function
    Public Shared Function SelectUf() As String
        Try
            SelectUf = " SELECT " & _
                       " DSC_UF " & _
                       " FROM TB_UF " & _
                       " WHERE " & _
                       " UF = @UF "
        Catch ex As Exception
            SelectUf = String.Empty
        End Try
    End Function
    Public Shared Function SelectUncp() As String
        Try
            SelectUncp = " SELECT " & _
                         " COD_GRUPO_PRODUTO, " & _
                         " DSC_GRUPO_PRODUTO, " & _
                         " DTA_ULT_ALTERACAO " & _
                         " FROM TB_GRUPO_PRODUTO " & _
                         " WHERE " & _
                         " COD_GRUPO_PRODUTO = @CODGRUPOPRODUTO "
        Catch ex As Exception
            SelectUncp = String.Empty
        End Try
    End Function
    Public Shared Function SelectUnva() As String
        Try
            SelectUnva = " SELECT " & _
                         " COD_UNIDADE " & _
                         " FROM TB_UNIDADE " & _
                         " WHERE " & _
                         " COD_UNIDADE = @CODUNIDADE "
        Catch ex As Exception
            SelectUnva = String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Same filter as SelectUnva on TB_UNIDADE, but this one also returns DSC_UNIDADE for display
    ''' or comparison.
    ''' </summary>
    Public Shared Function SelectUnidade() As String
        Try
            SelectUnidade = " SELECT " & _
                            " COD_UNIDADE, " & _
                            " DSC_UNIDADE " & _
                            " FROM TB_UNIDADE " & _
                             " WHERE " & _
                             " COD_UNIDADE = @CODUNIDADE "
        Catch ex As Exception
            SelectUnidade = String.Empty
        End Try
    End Function
    Public Shared Function SelectViaAplicacao() As String

        Try
            SelectViaAplicacao = " SELECT " & _
                                 " COD_TB_VIA_APLICACAO, " & _
                                 " DSC_TB_VIA_APLICACAO, " & _
                                 " DTA_ULT_ALTERACAO  " & _
                                 " FROM TB_VIA_APLICACAO " & _
                                 " WHERE COD_TB_VIA_APLICACAO=@CODVIAAPLICACAO"
        Catch ex As Exception
            SelectViaAplicacao = String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Returns a T-SQL batch that always ends in a single-row, single-column result named
    ''' COD_CLIENTE. If sCodCliente is not yet in TB_CLIENTE, the result is that code itself.
    ''' Otherwise it is the first free numeric code found by the loop.
    ''' </summary>
    Public Shared Function VerificaCliente(sCodCliente As String) As String

        Try
            ' Loop trace, assuming codes '1' and '2' exist and '3' does not: @CODIGO=1 is taken,
            ' then 2 is taken, then 3 is free, so @CLIENTE='3'. @CODIGO then increments to 4 and
            ' the loop ends because @CLIENTE is no longer empty. If every code up to 999999 is
            ' taken, @CODIGO reaches a 7-digit value and @CLIENTE is set to the literal '9999999'.
            ' The loop stops at 7 digits because @CLIENTE is VARCHAR(7).
            VerificaCliente = " DECLARE @CODIGO AS BIGINT, @CLIENTE VARCHAR(7) " & vbNewLine & _
                               "  " & vbNewLine & _
                               "  IF NOT EXISTS (SELECT COD_CLIENTE FROM TB_CLIENTE WHERE COD_CLIENTE = '" & Replace(sCodCliente, "'", "''") & "')  " & vbNewLine & _
                               "  BEGIN  " & vbNewLine & _
                               " " & vbTab & vbTab & "SELECT '" & Replace(sCodCliente, "'", "''") & "' AS COD_CLIENTE  " & vbNewLine & _
                               "  END  " & vbNewLine & _
                               "  ELSE  " & vbNewLine & _
                               "  BEGIN  " & vbNewLine & _
                               " " & vbTab & vbTab & "SELECT @CODIGO = 1, @CLIENTE = '' " & vbNewLine & _
                               " " & vbTab & vbTab & "WHILE @CLIENTE = '' " & vbNewLine & _
                               " " & vbTab & vbTab & "BEGIN " & vbNewLine & _
                               " " & vbTab & vbTab & vbTab & "IF LEN(CONVERT(VARCHAR,@CODIGO)) >= 7  " & vbNewLine & _
                               " " & vbTab & vbTab & vbTab & "BEGIN " & vbNewLine & _
                               " " & vbTab & vbTab & vbTab & vbTab & "SELECT @CLIENTE =  '9999999' " & vbNewLine & _
                               " " & vbTab & vbTab & vbTab & "END " & vbNewLine & _
                               " " & vbTab & vbTab & vbTab & "ELSE " & vbNewLine & _
                               " " & vbTab & vbTab & vbTab & "BEGIN " & vbNewLine & _
                               " " & vbTab & vbTab & vbTab & vbTab & "IF NOT EXISTS (SELECT COD_CLIENTE FROM TB_CLIENTE WHERE COD_CLIENTE = CONVERT(VARCHAR,@CODIGO))  " & vbNewLine & _
                               " " & vbTab & vbTab & vbTab & vbTab & "BEGIN " & vbNewLine & _
                               " " & vbTab & vbTab & vbTab & vbTab & vbTab & "SELECT @CLIENTE =  CONVERT(VARCHAR,@CODIGO) " & vbNewLine & _
                               " " & vbTab & vbTab & vbTab & vbTab & "END " & vbNewLine & _
                               " " & vbTab & vbTab & vbTab & "END " & vbNewLine & _
                               " " & vbTab & vbTab & vbTab & "SELECT @CODIGO = @CODIGO + 1 " & vbNewLine & _
                               " " & vbTab & vbTab & "END " & vbNewLine & _
                               "  " & vbNewLine & _
                               " " & vbTab & vbTab & "SELECT @CLIENTE AS COD_CLIENTE " & vbNewLine & _
                               "  END  " & vbNewLine & _
                               "  " & vbNewLine
        Catch ex As Exception
            VerificaCliente = String.Empty
        End Try
    End Function
    Public Shared Function AtualizaClassificacao() As String
        Try
            AtualizaClassificacao = " UPDATE TB_CLASSIFICACAO SET " & _
                                    " DSC_CLASSIFICACAO = @DSCCLASSIFICACAO, " & _
                                    " DTA_ULT_ALTERACAO = GETDATE() " & _
                                    " WHERE " & _
                                    " COD_CLASSIFICACAO = @CODCLASSIFICACAO "
        Catch ex As Exception
            AtualizaClassificacao = String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Declared As Object, but on both paths it holds a String. Callers receive the SQL text boxed
    ''' and must convert it before use.
    ''' </summary>
    Public Shared Function UpdateAcomp() As Object
        Try
            UpdateAcomp = " UPDATE TB_ACOMP_PRODUTO SET " & _
                  " DSC_ACOMP_PRODUTO = @DSCACOMPPRODUTO, " & _
                  " FLAG_ACOMP = @FLAGACOMP, " & _
                  " COD_GRUPO_PRODUTO = @CODGRUPOPRODUTO, " & _
                  " DTA_ULT_ALTERACAO = GETDATE() " & _
                  " WHERE " & _
                  " COD_ACOMP_PRODUTO = @CODACOMPPRODUTO "
        Catch ex As Exception
            UpdateAcomp = String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Renames attribute 1 by code. UpdateAtributo2 below is the same statement aimed at
    ''' TB_ATRIBUTO_2, with parameters suffixed 2 instead of 1.
    ''' </summary>
    Public Shared Function UpdateAtributo1() As String
        Try
            UpdateAtributo1 = " UPDATE  TB_ATRIBUTO_1 SET " & _
                              " DSC_ATRIBUTO_1 = @DSCATRIBUTO1, " & _
                              " DTA_ULT_ALTERACAO = GETDATE() " & _
                              " WHERE  " & _
                              " COD_ATRIBUTO_1 = @CODATRIBUTO1 "
        Catch ex As Exception
            UpdateAtributo1 = String.Empty
        End Try
    End Function

    Public Shared Function UpdateAtributo2() As String
        Try
            UpdateAtributo2 = " UPDATE  TB_ATRIBUTO_2 SET " & _
                              " DSC_ATRIBUTO_2 = @DSCATRIBUTO2, " & _
                              " DTA_ULT_ALTERACAO = GETDATE() " & _
                              " WHERE  " & _
                              " COD_ATRIBUTO_2 = @CODATRIBUTO2 "
        Catch ex As Exception
            UpdateAtributo2 = String.Empty
        End Try
    End Function
    Public Shared Function UpdateApresentacao() As String
        Try
            UpdateApresentacao = " UPDATE TB_APRESENTACAO SET " & _
                                 " DSC_APRESENTACAO = @DSCAPRESENTACAO, " & _
                                 " COD_GRUPO_PRODUTO = @CODGRUPOPRODUTO, " & _
                                 " DTA_ULT_ALTERACAO = GETDATE() " & _
                                 " WHERE " & _
                                 " COD_APRESENTACAO = @CODAPRESENTACAO "
        Catch ex As Exception
            UpdateApresentacao = String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Unlike most methods here there is no Try/Catch, so this always returns the full statement
    ''' and never String.Empty.
    ''' </summary>
    Public Shared Function UpdateBanco() As String
        Dim sSQL As String
        ' Several parameter names differ from their columns, so callers must bind by the parameter
        ' names: FLG_TIPO takes @FLAGTIPO, STS_BANCO takes @STATUSBANCO, INS_ESTADUAL takes
        ' @INSCRICAOESTADUAL and UF takes @CODUF.
        sSQL = "UPDATE TB_BANCO " & _
               "SET DSC_BANCO=@DSCBANCO,IDE_TRANSACAO=@IDETRANSACAO,NRO_CGCPF=@NROCGCPF,NRO_DIAS=@NRODIAS,NRO_DIAPRC=@NRODIAPRC," & _
                   "NRO_MAQUINA=@NROMAQUINA,FLG_TIPO=@FLAGTIPO,PER_TAXA_FINANCEIRA=@PERTAXAFINANCEIRA,STS_BANCO=@STATUSBANCO," & _
                   "VLR_LIMITE=@VLRLIMITE,INS_ESTADUAL=@INSCRICAOESTADUAL,NRO_DDD=@NRODDD,NRO_FONE=@NROFONE,DSC_ENDERECO=@DSCENDERECO," & _
                   "DSC_BAIRRO=@DSCBAIRRO,DSC_CIDADE=@DSCCIDADE,DSC_COMPLEMENTO=@DSCCOMPLEMENTO,NRO_CEP=@NROCEP,UF=@CODUF," & _
                   "DSC_CONTATO=@DSCCONTATO,DTA_ULT_ALTERACAO=GETDATE(),DSC_EMAIL=@DSCEMAIL " & _
               "WHERE COD_BANCO=@CODBANCO "
        Return sSQL
    End Function
    Public Shared Function UpdateCfop() As String

        Try
            UpdateCfop = " UPDATE TB_CFOP SET " & _
                         " COD_CFOP = @CODCFOP, " & _
                         " DSC_CFOP = @DSCCFOP, " & _
                         " TIP_CFOP = @TIPCFOP, " & _
                         " FLAG_CFOP = @FLAGCFOP, " & _
                         " DTA_ULT_ALTERACAO =  GETDATE()" & _
                         " WHERE " & _
                         " IDE_CFOP = @IDECFOP "
        Catch ex As Exception
            UpdateCfop = String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Acts as an upsert keyed by the pair COD_COFINS and FLAG_COFINS. If a matching row exists,
    ''' only its percentage and date change. Otherwise a new row is inserted with the same three
    ''' parameters.
    ''' </summary>
    Public Shared Function UpdateCofins() As String
        Try
            ' The IF EXISTS test and the UPDATE use the same two-column condition, so a code
            ' already present under a different flag is inserted as a separate row.
            UpdateCofins = " IF EXISTS(SELECT COD_COFINS FROM TB_COFINS WHERE COD_COFINS = @CODCOFINS AND FLAG_COFINS=@FLAGCOFINS) " & vbNewLine & _
                           " BEGIN " & vbNewLine & _
                           "      UPDATE TB_COFINS SET " & vbNewLine & _
                           "      PER_COFINS = @PERCOFINS, " & vbNewLine & _
                           "      DTA_ULT_ALTERACAO = GETDATE() " & vbNewLine & _
                           "      WHERE " & vbNewLine & _
                           "      COD_COFINS = @CODCOFINS AND" & vbNewLine & _
                           "      FLAG_COFINS = @FLAGCOFINS " & vbNewLine & _
                           " END " & vbNewLine & _
                           " ELSE " & vbNewLine & _
                           " BEGIN " & vbNewLine & _
                           "      INSERT INTO TB_COFINS  ( " & vbNewLine & _
                           "             COD_COFINS, " & vbNewLine & _
                           "             PER_COFINS, " & vbNewLine & _
                           "             FLAG_COFINS, " & vbNewLine & _
                           "             DTA_ULT_ALTERACAO) " & vbNewLine & _
                           "               VALUES( " & vbNewLine & _
                           "             @CODCOFINS, " & vbNewLine & _
                           "             @PERCOFINS, " & vbNewLine & _
                           "             @FLAGCOFINS, " & vbNewLine & _
                           "             GETDATE()) " & vbNewLine & _
                           " END " & vbNewLine
        Catch ex As Exception
            UpdateCofins = String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Also has no Try/Catch. The row is keyed by both bank and store, so one bank can hold one set
    ''' of account data per store.
    ''' </summary>
    Public Shared Function UpdateConta() As String
        Dim sSQL As String
        ' COD_BANCO is both assigned and filtered with the same @CODBANCO, so its value never
        ' actually changes here. DTA_INICIAL is supplied by the caller, while DTA_ULT_ALTERACAO is
        ' set by the server.
        sSQL = "UPDATE TB_DADOS_BANCO SET COD_BANCO=@CODBANCO,NRO_AGENCIA=@NROAGENCIA,DIG_AGENCIA=@DIGAGENCIA," & _
                                         "NRO_MODALIDADE=@NROMODALIDADE,NRO_CONTA=@NROCONTA,DIG_CONTA=@DIGCONTA," & _
                                         "NRO_CARTEIRA=@NROCARTEIRA,UF=@CODUF,DSC_BAIRRO=@DSCBAIRRO,DSC_COMPLEMENTO=@DSCCOMPLEMENTO," & _
                                         "DSC_ENDERECO=@DSCENDERECO,DSC_MUNICIPIO=@DSCMUNICIPIO,NRO_CEP=@NROCEP," & _
                                         "NRO_DDD=@NRODDD,NRO_TELEFONE=@NROTELEFONE,NRO_DDD_FAX=@NRODDDFAX," & _
                                         "NRO_FAX=@NROFAX,STS_DADOS=@STATUSDADOS,DSC_EMAIL=@DSCEMAIL,DSC_CONTATO=@DSCCONTATO," & _
                                         "VLR_SALDO=@VLRSALDO,NRO_DIAS=@NRODIAS,VLR_INICIAL=@VLRINICIAL,DTA_INICIAL=@DTAINICIAL, " & _
                                         "DTA_ULT_ALTERACAO=GETDATE() " & _
               "WHERE COD_BANCO=@CODBANCO AND COD_LOJA=@CODLOJA "
        Return sSQL
    End Function
    ''' <summary>
    ''' The target row is identified by four columns together: store, number of installments, period
    ''' and initial number. PER_JUROS, VLR_MINIMO and the user are the only values changed.
    ''' </summary>
    Public Shared Function UpdateCrediario() As String
        Try
            UpdateCrediario = "UPDATE" & vbNewLine & _
                        " TB_CREDIARIO SET" & vbNewLine & _
                        " PER_JUROS=@PERJUROS," & vbNewLine & _
                        " VLR_MINIMO=@VLRMINIMO," & vbNewLine & _
                        " COD_USUARIO=@CODUSUARIO," & vbNewLine & _
                        " DTA_ULT_ALTERACAO=GETDATE() " & vbNewLine & _
                        " WHERE COD_LOJA=@CODLOJA AND " & vbNewLine & _
                        " QTD_PARCELAS=@QTDPARCELAS AND " & vbNewLine & _
                        " QTD_PERIODO=@QTDPERIODO AND " & vbNewLine & _
                        " NRO_INICIAL=@NROINICIAL "
        Catch ex As Exception
            UpdateCrediario = String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Updates one ABC-curve percentage. The row is identified by IDE_ABC, FLG_ABC and the store
    ''' together.
    ''' </summary>
    Public Shared Function UpdateCurvas() As String

        Try
            UpdateCurvas = " UPDATE TB_CURVAS SET " & _
                           " PER_ABC = @PERABC, " & _
                           " DTA_ULT_ALTERACAO = GETDATE() " & _
                           " WHERE " & _
                           " IDE_ABC = @IDEABC AND " & _
                           " FLG_ABC = @FLGABC AND " & _
                           " COD_LOJA = @CODLOJA"
        Catch ex As Exception
            UpdateCurvas = String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Renames a product location by its code and refreshes the change date.
    ''' </summary>
    Public Shared Function UpdateEndpr() As String
        Try
            UpdateEndpr = " UPDATE TB_ENDERECO_PRODUTO SET " & _
                              " DSC_ENDERECO_PRODUTO = @DSCENDERECOPRODUTO, " & _
                              " DTA_ULT_ALTERACAO = GETDATE() " & _
                              " WHERE " & _
                              " COD_ENDERECO_PRODUTO = @CODENDERECOPRODUTO "
        Catch ex As Exception
            UpdateEndpr = String.Empty
        End Try
    End Function

    Public Shared Function UpdateForbas() As String
        Try
            UpdateForbas = " UPDATE TB_FABRICANTE SET " & _
                           " DSC_FANTASIA = @DSCFANTASIA, " & _
                           " COD_TIPO_FABRICANTE = @CODTIPOFABRICANTE, " & _
                           " DSC_RAZAO = @DSCRAZAO, " & _
                           " COD_INTERNO = @CODINTERNO, " & _
                           " DSC_ESPECIALISTA = @DSCESPECIALISTA, " & _
                           " DDD_FAX = @DDDFAX, " & _
                           " NRO_FAX = @NROFAX, " & _
                           " DDD_TELEFONE = @DDDTELEFONE, " & _
                           " NRO_TELEFONE = @NROTELEFONE, " & _
                           " DDD_CELULAR = @DDDCELULAR, " & _
                           " NRO_CELULAR = @NROCELULAR, " & _
                           " NRO_BANCO = @NROBANCO, " & _
                           " NRO_CONTA = @NROCONTA, " & _
                           " NRO_AGENCIA = @NROAGENCIA, " & _
                           " CNPJCPF = @CNPJ, " & _
                           " INSCRICAO_ESTADUAL = @INSCRICAOESTADUAL, " & _
                           " COD_ORGAO = @CODORGAO, " & _
                           " COD_ORGAOUF = @CODORGAOUF, " & _
                           " DSC_ENDERECO = @DSCENDERECO, " & _
                           " DSC_BAIRRO = @DSCBAIRRO, " & _
                           " NRO_CEP = @NROCEP, " & _
                           " DSC_MUNICIPIO = @DSCMUNICIPIO, " & _
                           " UF = @CODUF, " & _
                           " DSC_EMAIL = @DSCEMAIL, " & _
                           " DSC_SITE = @DSCSITE, " & _
                           " FLAG_PRECO = @FLAGPRECO, " & _
                           " FLAG_SISTEMA_PRECO = @FLAGSISTEMAPRECO, " & _
                           " DSC_PRECO = @DSCPRECO, " & _
                           " FLAG_PEDIDO = @FLAGPEDIDO, " & _
                           " FLAG_SISTEMA_PEDIDO = @FLAGSISTEMAPEDIDO, " & _
                           " DSC_PEDIDO_ENVIAR = @DSCPEDIDOENVIAR, " & _
                           " DSC_PEDIDO_RECEBER = @DSCPEDIDORECEBER, " & _
                           " DSC_NOTA = @DSCNOTA, " & _
                           " FLAG_NOTA = @FLAGNOTA, " & _
                           " FLAG_CONSIGNADO = @FLAGCONSIGNADO, " & _
                           " FLAG_SISTEMA_NOTA =  @FLAGSISTEMANOTA " & _
                           " WHERE " & _
                           " COD_FABRICANTE = @CODFABRICANTE "
        Catch ex As Exception
            UpdateForbas = String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Updates one interstate rate row. The key is the code plus FLAG_INTER_ESTADUAL plus the
    ''' store.
    ''' </summary>
    Public Shared Function UpdateIcms() As String

        Try
            ' COD_LOJA appears in both SET and WHERE with the same @CODLOJA, so the store of a
            ' matched row stays as it was.
            UpdateIcms = " UPDATE TB_INTER_ESTADUAL SET " & _
                         " DSC_INTER_ESTADUAL = @DSCINTERESTADUAL, " & _
                         " PER_ALIQUOTA = @PERALIQUOTA, " & _
                         " COD_LOJA = @CODLOJA, " & _
                         " DTA_ULT_ALTERACAO = GETDATE() " & _
                         " WHERE " & _
                         " COD_INTER_ESTADUAL = @CODINTERESTADUAL AND " & _
                         " FLAG_INTER_ESTADUAL = @FLAGINTERESTADUAL AND " & _
                         " COD_LOJA = @CODLOJA "
        Catch ex As Exception
            UpdateIcms = String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Renames a product type by code and refreshes the change date.
    ''' </summary>
    Public Shared Function UpdateIdprdsp() As String
        Try
            UpdateIdprdsp = " UPDATE TB_TIPO_PRODUTO SET " & _
                            " DSC_TIPO_PRODUTO = @DSCTIPOPRODUTO, " & _
                            " DTA_ULT_ALTERACAO = GETDATE() " & _
                            " WHERE " & _
                            " COD_TIPO_PRODUTO = @CODTIPOPRODUTO "
        Catch ex As Exception
            UpdateIdprdsp = String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Besides the description, this sets the product line's discount percentage and its discount
    ''' flag together. Both must be bound even if only one changes.
    ''' </summary>
    Public Shared Function UpdateLinpr() As String

        Try
            UpdateLinpr = " UPDATE TB_LINHA_PRODUTO SET " & _
                          " DSC_LINHA_PRODUTO = @DSCLINHAPRODUTO, " & _
                          " PER_DESCONTO = @PERDESCONTO, " & _
                          " FLAG_DESCONTO = @FLAGDESCONTO, " & _
                          " DTA_ULT_ALTERACAO = GETDATE() " & _
                          " WHERE " & _
                          " COD_LINHA_PRODUTO = @CODLINHAPRODUTO "
        Catch ex As Exception
            UpdateLinpr = String.Empty
        End Try
    End Function
    Public Shared Function UpdateLoja() As String

        Try
            UpdateLoja = " UPDATE TB_EMPRESAS SET " & _
                          " COD_USUARIO = @CODUSUARIO, " & _
                          " COD_DESCONTO_VENDEDOR = @CODDESCONTOVENDEDOR, " & _
                          " COD_TABELA_PADRAO = @CODTABELAPADRAO, " & _
                          " FLG_ACRESCIMO = @FLGACRESCIMO, " & _
                          " FLAG_EMPRESA = @FLAGEMPRESA, " & _
                          " FLG_ARREDONDAMENTO = @FLGARREDONDAMENTO, " & _
                          " FLG_CADASTRO_PRODUTO = @FLGCADASTROPRODUTO, " & _
                          " FLG_CODIGO_CLIENTE = @FLGCODIGOCLIENTE, " & _
                          " FLG_CODIGO_FORNECEDOR = @FLGCODIGOFORNECEDOR, " & _
                          " FLG_CODIGO_PRODUTO = @FLGCODIGOPRODUTO, " & _
                          " FLG_CODIGO_ORCAMENTO = @FLGCODIGOORCAMENTO, " & _
                          " FLG_CODIGO_DEPENDENTE = @FLGCODIGODEPENDENTE, " & _
                          " FLG_COMISSAO = @FLGCOMISSAO, " & _
                          " FLG_COMPRA_CLIENTE = @FLGCOMPRACLIENTE, " & _
                          " FLG_CONFIRMA_ORCAMENTO = @FLGCONFIRMAORCAMENTO, " & _
                          " FLG_ESTOQUE = @FLGESTOQUE, " & _
                          " FLG_QUANTIDADE = @FLGQUANTIDADE, " & _
                          " FLG_MARGEM_FIXO = @FLGMARGEMFIXO, " & _
                          " FLG_SEM_ESTOQUE = @FLGSEMESTOQUE, " & _
                          " FLG_SOBRE_DESCONTO = @FLGSOBREDESCONTO, " & _
                          " FLG_SOMA_QUANTIDADE = @FLGSOMAQUANTIDADE, " & _
                          " FLG_TROCO = @FLGTROCO, " & _
                          " IDE_CASAS_QUANTIDADE = @IDECASASQUANTIDADE, " & _
                          " IDE_CASAS_VALOR = @IDECASASVALOR, " & _
                          " NRO_DIAS_BACKUP = @NRODIASBACKUP, " & _
                          " NRO_DIAS_ORCAMENTO = @NRODIASORCAMENTO, " & _
                          " PER_MAXIMO_PRECO = @PERMAXIMOPRECO, " & _
                          " DTA_FATURAMENTO = @DTAFATURAMENTO, " & _
                          " DTA_FATURAMENTO_ANTERIOR = @DTAFATURAMENTOANTERIOR, " & _
                          " COD_RAMO = @CODRAMO, " & _
                          " DSC_PRAZO = @DSCPRAZO, " & _
                          " DSC_AVISTA = @DSCAVISTA " & _
                          " WHERE " & _
                          " COD_LOJA = @CODLOJA"
        Catch ex As Exception
            UpdateLoja = String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Builds a complete statement with no placeholders. It sets the points balance of one
    ''' client/consumer pair to dPonto, replacing the value rather than adding to it.
    ''' </summary>
    Public Shared Function UpdateMilhas(sCodCliente As String, sCodConsumidor As String, dPonto As Decimal) As String
        Try
            UpdateMilhas = " UPDATE TB_BRINDE SET  " & _
               " QTD_PONTO = " & dPonto.ToString.Replace(",", ".") & " WHERE " & _
              " COD_CLIENTE = '" & Replace(sCodCliente, "'", "''") & "' " & _
              "AND COD_CONSUMIDOR ='" & Replace(sCodConsumidor, "'", "''") & "' " & vbNewLine
        Catch ex As Exception
            UpdateMilhas = String.Empty
        End Try
    End Function
    Public Shared Function UpdateMVA() As String

        Try
            UpdateMVA = " UPDATE TB_MVA SET " & _
                        " DSC_MVA = @DSCMVA, " & _
                        " PER_ESTADUAL = @PERESTADUAL, " & _
                        " PER_INTER_ESTADUAL = @PERINTERESTADUAL, " & _
                        " COD_LOJA = @CODLOJA, " & _
                        " DTA_ULT_ALTERACAO = GETDATE() " & _
                        " WHERE  " & _
                        " COD_MVA = @IDEMVA "
        Catch ex As Exception
            UpdateMVA = String.Empty
        End Try
    End Function

    Public Shared Function UpdatePrdbas() As String

        Try
            UpdatePrdbas = "UPDATE TB_PRODUTO_BASICO SET " & vbNewLine & _
                            "COD_LINHA_PRODUTO = @CODLINHAPRODUTO, " & vbNewLine & _
                            "COD_ATRIBUTO_1 = @CODATRIBUTO1, " & vbNewLine & _
                            "COD_ATRIBUTO_2 = @CODATRIBUTO2, " & vbNewLine & _
                            "COD_FABRICANTE = @CODFABRICANTE, " & vbNewLine & _
                            "COD_UNIDADE = @CODUNIDADE, " & vbNewLine & _
                            "DSC_PRODUTO = @DSCPRODUTO, " & vbNewLine & _
                            "DSC_TECNICO = @DSCTECNICO, " & vbNewLine & _
                            "COD_GRUPO_PRODUTO = @CODGRUPOPRODUTO, " & vbNewLine & _
                            "COD_TIPO_PRODUTO = @CODTIPOPRODUTO, " & vbNewLine & _
                            "QTA_INFO = @QTAINFO, " & vbNewLine & _
                            "COD_CLASSIFICACAO = @CODCLASSIFICACAO, " & vbNewLine & _
                            "FLAG_ARREDONDAMENTO = @FLAGARREDONDAMENTO, " & vbNewLine & _
                            "FLAG_PROPRIO = @FLAGPROPRIO, " & vbNewLine & _
                            "DTA_ULT_ALTERACAO = GETDATE(), " & vbNewLine & _
                            "COD_UNIDADE_MEDIDA = @CODUNIDADEMEDIDA, " & vbNewLine & _
                            "DSC_CEST = @DSCCEST " & vbNewLine & _
                            " WHERE " & vbNewLine & _
                            "COD_PRODUTO = @CODPRODUTO "
        Catch ex As Exception
            UpdatePrdbas = String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Both branches are keyed by product and store. bEst = True writes only the price, discount,
    ''' packaging and margin fields, leaving stock quantities and dates untouched. False rewrites
    ''' the whole stock row, including those same price fields.
    ''' </summary>
    Public Shared Function UpdatePrdest(ByVal bEst As Boolean) As String

        Try
            ' This short form omits DTA_ULT_ALTERACAO, so a price-only change does not move the
            ' row's change date.
            If bEst Then
                UpdatePrdest = " UPDATE TB_PRODUTO_ESTOQUE SET " & vbNewLine & _
                                " VALOR_VENDA = @VALORVENDA, " & vbNewLine & _
                                " VALOR_COMPRA = @VALORCOMPRA, " & vbNewLine & _
                                " VALOR_DESCONTO_1 = @VALORDESCONTO1, " & vbNewLine & _
                                " PORCENTO_DESCONTO = @PORCENTODESCONTO, " & vbNewLine & _
                                " QTA_EMBALAGEM = @QTAEMBALAGEM, " & vbNewLine & _
                                " PER_MARGEM = @PERMARGEM " & vbNewLine & _
                                " WHERE " & vbNewLine & _
                                " COD_PRODUTO = @CODPRODUTO AND " & _
                                " COD_LOJA = @CODLOJA "
            Else
                ' FLAG_ETIQUETA takes @FLAGIMPRIME and DTA_ALTERACAO_VALOR takes
                ' @DTAALTERACAOVENDA, so those parameters must be bound under these names. Every
                ' listed placeholder must be bound even when the caller only means to change a few
                ' columns.
                UpdatePrdest = " UPDATE TB_PRODUTO_ESTOQUE SET " & vbNewLine & _
                                " DTA_COMPRA = @DTACOMPRA , " & vbNewLine & _
                                " DTA_ATUAL = @DTAATUAL, " & vbNewLine & _
                                " DTA_VALIDADE = @DTAVALIDADE, " & vbNewLine & _
                                " FLAG_MAXIMO = @FLAGMAXIMO, " & vbNewLine & _
                                " PORCENTO_DESCONTO = @PORCENTODESCONTO, " & vbNewLine & _
                                " DESCONTO_MAXIMO = @DESCONTOMAXIMO, " & vbNewLine & _
                                " VALOR_PRECO_ANTERIOR = @VALORPRECOANTERIOR, " & vbNewLine & _
                                " COD_ENDERECO_PRODUTO = @CODENDERECOPRODUTO, " & vbNewLine & _
                                " CURVA_ABCQ = @CURVAABCQ, " & vbNewLine & _
                                " CURVA_ABCV = @CURVAABCv, " & vbNewLine & _
                                " CURVA_RANKQ = @CURVARANKQ, " & vbNewLine & _
                                " CURVA_RANKV = @CURVARANKV, " & vbNewLine & _
                                " DTA_ESTOQUE_ZERADO = @DTAESTOQUEZERADO, " & vbNewLine & _
                                " DTA_ULTIMA_COMPRA = @DTAULTIMACOMPRA, " & vbNewLine & _
                                " DTA_ULTIMA_ENTRADA = @DTAULTIMAENTRADA, " & vbNewLine & _
                                " DTA_ULTIMA_VENDA = @DTAULTIMAVENDA, " & vbNewLine & _
                                " FLAG_ENDERECO = @FLAGENDERECO, " & vbNewLine & _
                                " QTA_DEMANDA_CALCULADA = @QTADEMANDACALCULADA, " & vbNewLine & _
                                " QTA_DEMANDA_INFORMADA = @QTADEMANDAINFORMADA, " & vbNewLine & _
                                " QTA_EMPE = @QTAEMPE, " & vbNewLine & _
                                " QTA_FALTA = @QTAFALTA, " & vbNewLine & _
                                " QTA_ESTOQUE = @QTAESTOQUE, " & vbNewLine & _
                                " QTA_ESTOQUE_MINIMO = @QTAESTOQUEMINIMO, " & vbNewLine & _
                                " QTA_PENDENTE = @QTAPENDENTE, " & vbNewLine & _
                                " VALOR_PMU = @VALORPMU, " & vbNewLine & _
                                " COD_LOTE = @CODLOTE, " & vbNewLine & _
                                " FLAG_ETIQUETA = @FLAGIMPRIME, " & vbNewLine & _
                                " FLAG_CONTROLE = @FLAGCONTROLE, " & vbNewLine & _
                                " DTA_ALTERACAO_VALOR = @DTAALTERACAOVENDA, " & vbNewLine & _
                                " DTA_ULT_ALTERACAO = GETDATE(), " & vbNewLine & _
                                " PER_CONVERSOR = @PERCONVERSOR, " & vbNewLine & _
                                " STATUS_PRODUTO = @STATUSPRODUTO, " & vbNewLine & _
                                " VALOR_VENDA = @VALORVENDA, " & vbNewLine & _
                                " VALOR_COMPRA = @VALORCOMPRA, " & vbNewLine & _
                                " VALOR_DESCONTO_1 = @VALORDESCONTO1, " & vbNewLine & _
                                " QTA_EMBALAGEM = @QTAEMBALAGEM, " & vbNewLine & _
                                " PER_MARGEM = @PERMARGEM, " & vbNewLine & _
                                " FLAG_KIT = @FLAGKIT " & vbNewLine & _
                                " WHERE " & vbNewLine & _
                                " COD_PRODUTO = @CODPRODUTO AND " & _
                                " COD_LOJA = @CODLOJA "
            End If

        Catch ex As Exception
            UpdatePrdest = String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Returns a complete statement with no placeholders. It only ever sets FLAG_CONTROLE to 'S'
    ''' and never clears it.
    ''' </summary>
    Public Shared Function UpdatePsico(sCodProduto As String) As String

        Try
            ' The store code is taken from Almevik.ProPublicas.sCodLoja at call time, not from
            ' a parameter, so this marks the product only for whatever store that value holds.
            ' Both codes have single quotes doubled before being embedded.
            UpdatePsico = " UPDATE TB_PRODUTO_ESTOQUE SET " & _
                        " FLAG_CONTROLE = 'S' " & _
                        " WHERE " & _
                        " COD_PRODUTO = '" & Replace(sCodProduto, "'", "''") & "' AND " & _
                        " COD_LOJA = '" & Replace(Almevik.ProPublicas.sCodLoja, "'", "''") & "' "
        Catch ex As Exception
            UpdatePsico = String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Changes the quantity of one component product inside one kit for one store. All three keys
    ''' are required to target the row.
    ''' </summary>
    Public Shared Function UpdatePrdKit() As String
        Try
            UpdatePrdKit = " UPDATE TB_KIT SET " & _
                           "  QTA_PEDIDO = @QTAPEDIDO, " & _
                           " DTA_ULT_ALTERACAO = GETDATE() " & _
                           " WHERE " & _
                           " COD_KIT = @CODKIT AND " & _
                           " COD_PRODUTO = @CODPRODUTO AND " & _
                           " COD_LOJA = @CODLOJA "
        Catch ex As Exception
            ' As in the other builders, any exception during construction yields String.Empty
            ' instead of propagating.
            UpdatePrdKit = String.Empty
        End Try
    End Function

End Class
