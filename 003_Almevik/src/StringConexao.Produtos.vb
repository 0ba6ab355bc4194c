' Builds SQL Server statement text for product stock status, supplier listings, kits, promotions
' and product inserts, and returns each statement as a String for the caller to run. Most builders
' use named parameters such as @codprod, @CODLOJA, @CODPRO or @CODPROMO, which the caller must
' bind before running the text. Others embed caller text as quoted literals with single quotes
' doubled. Boolean and character arguments pick alternate WHERE clauses or target tables,
' PesqPromo also reads the shared ProPublicas.bMultiloja flag, and Pra101 and Pre105 pass their
' base SELECT to RetornaSelecao before adding a store filter. Every builder returns an empty
' string when building throws, so an empty result means no statement was produced.
Partial Public Class StringConexao
#Region "Consulta Produto"

    Public Shared Function AtivaProd(ByVal bGeral As Boolean) As String
        Try

            AtivaProd = " UPDATE TB_PRODUTO_ESTOQUE SET " & vbCrLf & _
                        " STATUS_PRODUTO = 'A', " & vbCrLf & _
                        " DTA_ULT_ALTERACAO= GETDATE() " & vbCrLf & _
                        " WHERE " & vbCrLf & _
                        " COD_PRODUTO = @codprod "

            ' With bGeral True there is no store condition, so every store's row for the product
            ' is reactivated. With False, only the row for @CODLOJA changes.
            If bGeral = False Then
                AtivaProd += " AND " & vbCrLf & _
                        " COD_LOJA = @CODLOJA "
            End If

        Catch ex As Exception
            AtivaProd = String.Empty
        End Try

    End Function


    ''' <summary>
    ''' Returns a query listing each store code once from TB_EMPRESAS, because DISTINCT collapses
    ''' duplicate COD_LOJA values.
    ''' </summary>
    Public Shared Function CodEmpresas(Optional ByVal bMulti As Boolean = False) As String
        Try
            CodEmpresas = " SELECT " & vbCrLf & _
                          " DISTINCT(COD_LOJA)" & vbCrLf & _
                          " FROM TB_EMPRESAS "
            ' When bMulti is True, only companies flagged 'M' in FLAG_EMPRESA are listed. The
            ' default False lists every company.
            If bMulti Then
                CodEmpresas += " WHERE " & vbCrLf & _
                          " FLAG_EMPRESA = 'M' "
            End If

        Catch ex As Exception
            CodEmpresas = String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Returns a T-SQL batch that searches upward from sInicial for the first number not yet used
    ''' as a COD_PRODUTO in TB_PRODUTO_BASICO, and selects that number as COD_PRODUTO. sInicial is
    ''' inserted as a bare numeric literal, so it must be digits only.
    ''' </summary>
    Public Shared Function MaxProduto(ByVal sCodLoja As String, Optional ByVal sInicial As String = "1") As String
        Try
            MaxProduto = " declare @count as bigint, @codprod as varchar " & vbCrLf
            ' Each pass looks up the current number converted to text. A hit increments @count. A
            ' miss makes the subquery return NULL, and NULL <> '' is not true, so the loop ends.
            ' Example: codes 1, 2 and 3 exist and sInicial is "1". The batch finds 1, 2 and 3,
            ' fails on 4, and returns 4. The loop also breaks once @count exceeds 99999999999999.
            MaxProduto += " select @count = " & sInicial & ", @codprod = '1' " & vbCrLf & _
" while @codprod <> '' " & vbCrLf & _
" begin " & vbCrLf & _
" select @codprod = (select top 1 cod_produto from TB_PRODUTO_BASICO where COD_PRODUTO = convert(varchar,@count)) " & vbCrLf & _
"	   if @codprod <> '' " & vbCrLf & _
"	   begin " & vbCrLf & _
"		      select @count = @count + 1  " & vbCrLf & _
"    End " & vbCrLf & _
"    if @count > 99999999999999 " & vbCrLf & _
"    begin " & vbCrLf & _
"       break " & vbCrLf & _
"    end " & vbCrLf & _
" End " & vbCrLf & _
" SELECT @count AS COD_PRODUTO " & vbCrLf

        Catch ex As Exception
            MaxProduto = String.Empty
        End Try

    End Function

    Public Shared Function ExcluiProd(ByVal bGeral As Boolean) As String
        Try
            ' ISNULL treats a missing quantity as 0, so a row with NULL QTA_ESTOQUE is also
            ' marked. A row holding 5 units matches nothing and keeps its status.
            ExcluiProd = " UPDATE TB_PRODUTO_ESTOQUE SET " & vbCrLf & _
                         " STATUS_PRODUTO = 'E' , " & vbCrLf & _
                         " DTA_ULT_ALTERACAO= GETDATE() " & vbCrLf & _
                         " WHERE " & vbCrLf & _
                         " COD_PRODUTO = @codprod AND " & vbCrLf & _
                         " ISNULL(QTA_ESTOQUE, 0) = 0 "
            ' As in AtivaProd, bGeral False limits the change to @CODLOJA, and True applies it to
            ' every store at once.
            If bGeral = False Then
                ExcluiProd += " AND " & vbCrLf & _
                         " COD_LOJA = @CODLOJA "
            End If

        Catch ex As Exception
            ExcluiProd = String.Empty
        End Try

    End Function

    ''' <summary>
    ''' Returns a supplier listing in which every nullable column shows '?' instead of NULL, sorted
    ''' by DSC_FANTASIA. The base SELECT is assigned before the Try, so only the filtering steps
    ''' fall under its catch.
    ''' </summary>
    Public Shared Function For001(ByVal sCodTipo As String) As String
        For001 = " SELECT " & vbCrLf & _
                 " COD_FABRICANTE, " & vbCrLf & _
                 " ISNULL(COD_TIPO_FABRICANTE,'?') AS COD_TIPO_FABRICANTE, " & vbCrLf & _
                 " ISNULL(DSC_FANTASIA,'?') AS DSC_FANTASIA, " & vbCrLf & _
                 " ISNULL(DDD_TELEFONE,'?') AS DDD_TELEFONE, " & vbCrLf & _
                 " ISNULL(NRO_TELEFONE,'?') AS NRO_TELEFONE, " & vbCrLf & _
                 " ISNULL(DSC_ESPECIALISTA,'?') AS DSC_ESPECIALISTA, " & vbCrLf & _
                 " ISNULL(STATUS_FABRICANTE,'?') AS STATUS_FABRICANTE " & vbCrLf & _
                 " FROM TB_FABRICANTE "
        Try
            ' An empty sCodTipo lists every type. VB string comparison treats Nothing as equal to
            ' String.Empty, so Nothing also skips the filter. Otherwise the value is trimmed and
            ' its quotes doubled, so " F" becomes WHERE COD_TIPO_FABRICANTE = 'F'.
            If sCodTipo <> String.Empty Then
                For001 += " WHERE " & vbCrLf & _
                " COD_TIPO_FABRICANTE = '" & Replace(Trim(sCodTipo), "'", "''") & "'"
            End If

            ' ORDER BY is appended last, so it follows the optional WHERE clause in both cases.
            For001 += " ORDER BY DSC_FANTASIA "

        Catch ex As Exception
            For001 = String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Returns the full record of each TB_FABRICANTE row whose type code is 'F' or 'A'. The query
    ''' has no parameters and no ordering.
    ''' </summary>
    Public Shared Function Fornecedor() As String
        Try

            Fornecedor = " SELECT " & vbCrLf & _
                         " TB_FABRICANTE.COD_FABRICANTE, " & vbCrLf & _
                         " TB_FABRICANTE.COD_INTERNO, " & vbCrLf & _
                         " TB_FABRICANTE.DSC_BAIRRO, " & vbCrLf & _
                         " TB_FABRICANTE.DSC_ESPECIALISTA, " & vbCrLf & _
                         " TB_FABRICANTE.DSC_ENDERECO, " & vbCrLf & _
                         " TB_FABRICANTE.DSC_FANTASIA, " & vbCrLf & _
                         " TB_FABRICANTE.DSC_MUNICIPIO, " & vbCrLf & _
                         " TB_FABRICANTE.DSC_RAZAO, " & vbCrLf & _
                         " TB_FABRICANTE.COD_ORGAO, " & vbCrLf & _
                         " TB_FABRICANTE.COD_ORGAOUF, " & vbCrLf & _
                         " TB_FABRICANTE.NRO_CEP, " & vbCrLf & _
                         " TB_FABRICANTE.CNPJCPF, " & vbCrLf & _
                         " TB_FABRICANTE.INSCRICAO_ESTADUAL, " & vbCrLf & _
                         " TB_FABRICANTE.DTA_VALIDADE, " & vbCrLf & _
                         " TB_FABRICANTE.DDD_FAX, " & vbCrLf & _
                         " TB_FABRICANTE.NRO_FAX, " & vbCrLf & _
                         " TB_FABRICANTE.DDD_TELEFONE, " & vbCrLf & _
                         " TB_FABRICANTE.NRO_TELEFONE, " & vbCrLf & _
                         " TB_FABRICANTE.STATUS_FABRICANTE, " & vbCrLf & _
                         " TB_FABRICANTE.COD_TIPO_FABRICANTE, " & vbCrLf & _
                         " TB_FABRICANTE.FLAG_PRECO, " & vbCrLf & _
                         " TB_FABRICANTE.FLAG_PEDIDO, " & vbCrLf & _
                         " TB_FABRICANTE.FLAG_NOTA, " & vbCrLf & _
                         " TB_FABRICANTE.FLAG_SISTEMA_PRECO, " & vbCrLf & _
                         " TB_FABRICANTE.FLAG_SISTEMA_PEDIDO, " & vbCrLf & _
                         " TB_FABRICANTE.FLAG_SISTEMA_NOTA, " & vbCrLf & _
                         " TB_FABRICANTE.DSC_PRECO, " & vbCrLf & _
                         " TB_FABRICANTE.DSC_PRECO, " & vbCrLf & _
                         " TB_FABRICANTE.DSC_PEDIDO_PROGRAMA, " & vbCrLf & _
                         " TB_FABRICANTE.DSC_PEDIDO_ENVIAR, " & vbCrLf & _
                         " TB_FABRICANTE.DSC_NOTA, " & vbCrLf & _
                         " TB_FABRICANTE.DSC_PEDIDO_RECEBER, " & vbCrLf & _
                         " TB_FABRICANTE.DDD_CELULAR, " & vbCrLf & _
                         " TB_FABRICANTE.NRO_CELULAR," & vbCrLf & _
                         " TB_FABRICANTE.NRO_AGENCIA, " & vbCrLf & _
                         " TB_FABRICANTE.NRO_CONTA, " & vbCrLf & _
                         " TB_FABRICANTE.DSC_EMAIL, " & vbCrLf & _
                         " TB_FABRICANTE.DSC_SITE, " & vbCrLf & _
                         " TB_FABRICANTE.UF, " & vbCrLf & _
                         " TB_FABRICANTE.NRO_BANCO, " & vbCrLf & _
                         " TB_FABRICANTE.FLAG_CONSIGNADO " & vbCrLf & _
                         " FROM TB_FABRICANTE " & vbCrLf & _
                         " WHERE " & vbCrLf & _
                         " TB_FABRICANTE.COD_TIPO_FABRICANTE IN ('F','A') "

        Catch ex As Exception
            Fornecedor = String.Empty
        End Try
    End Function

    Public Shared Function InsertProdPromo() As String
        Try

            ' The whole body sits inside IF NOT EXISTS for the pair (@CODPRO, @CODPROMO). Running
            ' the batch again for a pair already present inserts nothing and leaves the
            ' promotion's timestamp unchanged.
            InsertProdPromo = " IF NOT EXISTS(SELECT COD_PRODUTO FROM TB_PROMO_PRODUTO " & vbCrLf & _
                              " WHERE " & vbCrLf & _
                              " COD_PRODUTO = @CODPRO AND " & vbCrLf & _
                               " COD_PROMOCAO = @CODPROMO ) " & vbCrLf & _
                               " BEGIN " & vbCrLf
            ' The column list and the value list are matched by position. Adding a column means
            ' adding its value at the same place, and the caller must bind every parameter named
            ' here.
            InsertProdPromo += " INSERT INTO TB_PROMO_PRODUTO( " & vbCrLf & _
                               " COD_PRODUTO, " & vbCrLf & _
                               " COD_PROMOCAO, " & vbCrLf & _
                               " NRO_DESCONTO, " & vbCrLf & _
                               " VLR_FINAL, " & vbCrLf & _
                               " STATUS_PRODUTO, " & vbCrLf & _
                               " DTA_ULT_ALTERACAO, " & vbCrLf & _
                               " QTD_COMPRE, " & vbCrLf & _
                               " QTD_PAGUE " & vbCrLf & _
                               " ) VALUES ( " & vbCrLf & _
                               " @CODPRO, " & vbCrLf & _
                               " @CODPROMO, " & vbCrLf & _
                               " @NRODESC, " & vbCrLf & _
                               " @VLRFINAL, " & vbCrLf & _
                               " @STATUS, " & vbCrLf & _
                               " GETDATE(), " & vbCrLf & _
                               " @QTDCOMPRE, " & vbCrLf & _
                               " @QTDPAGUE ) " & vbCrLf
            ' Touching TB_PROMOCAO.DTA_ULT_ALTERACAO inside the same BEGIN block means the
            ' promotion's timestamp moves only when a product is actually added.
            InsertProdPromo += " UPDATE TB_PROMOCAO SET " & vbCrLf & _
                               " DTA_ULT_ALTERACAO = GETDATE()  WHERE " & vbCrLf & _
                               " COD_PROMOCAO = @CODPROMO " & vbCrLf

            InsertProdPromo += " END " & vbCrLf

        Catch ex As Exception
            InsertProdPromo = String.Empty
        End Try

    End Function

    Public Shared Function InsertPromoLoja(ByVal sCodLoja As String) As String
        Try

            ' Two conditions must both hold: no link for this store exists yet, and the
            ' promotion's FLAG_SHARE is 'L'. If the promotion row is absent, the subquery yields
            ' NULL, the comparison is unknown, and nothing is inserted. Shared 'M' promotions
            ' never get per-store links here.
            InsertPromoLoja = " IF Not EXISTS (SELECT COD_LOJA FROM TB_PROMO_LOJA WHERE COD_PROMOCAO = @codpromo And COD_LOJA = '" & Replace(sCodLoja, "'", "''") & "') AND " & vbCrLf & _
                              "(SELECT FLAG_SHARE FROM TB_PROMOCAO WHERE COD_PROMOCAO = @codpromo) = 'L' " & vbCrLf & _
                              " BEGIN " & vbCrLf
            InsertPromoLoja += " INSERT INTO TB_PROMO_LOJA ( " & vbCrLf & _
                               " COD_PROMOCAO, " & vbCrLf & _
                               " COD_LOJA, " & vbCrLf & _
                               " DTA_ULT_ALTERACAO ) " & vbCrLf & _
                               " VALUES( " & vbCrLf & _
                               " @codpromo, " & vbCrLf & _
                               " '" & Replace(sCodLoja, "'", "''") & "', " & vbCrLf & _
                               " GETDATE() ) " & vbCrLf
            InsertPromoLoja += " END "

        Catch ex As Exception
            InsertPromoLoja = String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Returns the parameterized INSERT for one product table, chosen by cTipo. The comparison is
    ''' upper-cased, so 'b' and 'B' both select TB_PRODUTO_BASICO, and 'e' and 'E' both select
    ''' TB_PRODUTO_ESTOQUE.
    ''' </summary>
    Public Shared Function InserirProduto(ByVal cTipo As Char) As String
        Try
            Select Case cTipo.ToString().ToUpper
                Case "B"
                    ' Parameter names do not always echo the column they fill. @DSCUNIDADE goes
                    ' into COD_UNIDADE, @NOMEPRODUTO into DSC_PRODUTO, and @CODMED into
                    ' COD_UNIDADE_MEDIDA. Pairing is purely by position. Both DTA_ULT_ALTERACAO
                    ' and DTA_INCLUSAO take GETDATE(), so those two need no parameter.
                    InserirProduto = "INSERT INTO TB_PRODUTO_BASICO (" & vbCrLf & _
"COD_PRODUTO, " & vbCrLf & _
"COD_LINHA_PRODUTO, " & vbCrLf & _
"COD_ATRIBUTO_1, " & vbCrLf & _
"COD_ATRIBUTO_2, " & vbCrLf & _
"COD_FABRICANTE, " & vbCrLf & _
"COD_UNIDADE, " & vbCrLf & _
"DSC_PRODUTO, " & vbCrLf & _
"DSC_TECNICO, " & vbCrLf & _
"COD_GRUPO_PRODUTO, " & vbCrLf & _
"COD_TIPO_PRODUTO, " & vbCrLf & _
"QTA_INFO, " & vbCrLf & _
"COD_CLASSIFICACAO, " & vbCrLf & _
"FLAG_ARREDONDAMENTO, " & vbCrLf & _
"FLAG_PROPRIO, " & vbCrLf & _
"DTA_ULT_ALTERACAO, " & vbCrLf & _
"COD_UNIDADE_MEDIDA, " & vbCrLf & _
"FLG_REDUCAO, " & vbCrLf & _
"DTA_INCLUSAO, " & vbCrLf & _
"DSC_OBSERVACAO," & vbCrLf & _
"DSC_CEST, " & vbCrLf & _
"NRO_ALTURA, " & vbCrLf & _
"COD_ALTURA, " & vbCrLf & _
"NRO_COMPRIMENTO, " & vbCrLf & _
"COD_COMPRIMENTO, " & vbCrLf & _
"NRO_LARGURA, " & vbCrLf & _
"COD_LARGURA, " & vbCrLf & _
"COD_TUSS, " & vbCrLf & _
"COD_LOJA_REMOTA) " & vbCrLf & _
"VALUES (" & vbCrLf & _
"@CODPRODUTO, " & vbCrLf & _
"@CODLINHA, " & vbCrLf & _
"@CODATRIBUTO1, " & vbCrLf & _
"@CODATRIBUTO2, " & vbCrLf & _
"@CODFABRICANTE, " & vbCrLf & _
"@DSCUNIDADE, " & vbCrLf & _
"@NOMEPRODUTO, " & vbCrLf & _
"@NOMETECNICO, " & vbCrLf & _
"@CODGRUPO, " & vbCrLf & _
"@CODTIPO, " & vbCrLf & _
"@QTAINFO, " & vbCrLf & _
"@CODCLASSIFICACAO, " & vbCrLf & _
"@FLAGARRED, " & vbCrLf & _
"@FLAGPROPRIO, " & vbCrLf & _
"GETDATE(), " & vbCrLf & _
"@CODMED, " & vbCrLf & _
"@FLGREDUCAO, " & vbCrLf & _
"GETDATE(), " & vbCrLf & _
"@DSCOBSERVACAO, " & vbCrLf & _
"@DSCCEST, " & vbCrLf & _
"@NROALTURA, " & vbCrLf & _
"@CODALTURA, " & vbCrLf & _
"@NROCOMPRIMENTO, " & vbCrLf & _
"@CODCOMPRIMENTO, " & vbCrLf & _
"@NROLARGURA, " & vbCrLf & _
"@CODLARGURA, " & vbCrLf & _
"@CODTUSS, " & vbCrLf & _
"@CODLOJAREMOTA) " & vbCrLf

                Case "E"
                    ' Again pairing is by position. @VALORPRCAN fills VALOR_PRECO_ANTERIOR,
                    ' @DTAESTZR fills DTA_ESTOQUE_ZERADO, @IMPRIME fills FLAG_ETIQUETA, and
                    ' @DTAVLRVENDA fills DTA_ALTERACAO_VALOR. Only DTA_ULT_ALTERACAO comes from
                    ' the server clock.
                    InserirProduto = "INSERT INTO TB_PRODUTO_ESTOQUE (" & vbCrLf & _
"COD_PRODUTO, " & vbCrLf & _
"COD_LOJA, " & vbCrLf & _
"DTA_COMPRA, " & vbCrLf & _
"DTA_ATUAL, " & vbCrLf & _
"DTA_VALIDADE, " & vbCrLf & _
"FLAG_MAXIMO, " & vbCrLf & _
"PORCENTO_DESCONTO, " & vbCrLf & _
"DESCONTO_MAXIMO, " & vbCrLf & _
"VALOR_PRECO_ANTERIOR, " & vbCrLf & _
"VALOR_VENDA, " & vbCrLf & _
"VALOR_DESCONTO_1, " & vbCrLf & _
"VALOR_COMPRA, " & vbCrLf & _
"COD_ENDERECO_PRODUTO, " & vbCrLf & _
"CURVA_ABCQ, " & vbCrLf & _
"CURVA_ABCV, " & vbCrLf & _
"CURVA_RANKQ, " & vbCrLf & _
"CURVA_RANKV, " & vbCrLf & _
"DTA_ESTOQUE_ZERADO, " & vbCrLf & _
"DTA_ULTIMA_COMPRA, " & vbCrLf & _
"DTA_ULTIMA_ENTRADA, " & vbCrLf & _
"DTA_ULTIMA_VENDA, " & vbCrLf & _
"FLAG_ENDERECO, " & vbCrLf & _
"QTA_DEMANDA_CALCULADA, " & vbCrLf & _
"QTA_DEMANDA_INFORMADA, " & vbCrLf & _
"QTA_EMPE, " & vbCrLf & _
"QTA_FALTA, " & vbCrLf & _
"QTA_ESTOQUE, " & vbCrLf & _
"QTA_ESTOQUE_MINIMO, " & vbCrLf & _
"QTA_PENDENTE, " & vbCrLf & _
"VALOR_PMU, " & vbCrLf & _
"COD_LOTE, " & vbCrLf & _
"FLAG_ETIQUETA, " & vbCrLf & _
"FLAG_CONTROLE, " & vbCrLf & _
"DTA_ALTERACAO_VALOR, " & vbCrLf & _
"DTA_ULT_ALTERACAO, " & vbCrLf & _
"QTA_EMBALAGEM, " & vbCrLf & _
"PER_MARGEM, " & vbCrLf & _
"PER_CONVERSOR, " & vbCrLf & _
"STATUS_PRODUTO, " & vbCrLf & _
"FLAG_KIT, " & vbCrLf & _
"FLG_MARGEM, " & vbCrLf & _
"DTA_ALTERACAO_VENDA," & vbCrLf & _
"FLAG_FIDELIDADE " & vbCrLf & _
") VALUES (" & vbCrLf & _
"@CODPRODUTO, " & vbCrLf & _
"@CODLOJA, " & vbCrLf & _
"@DTACOMPRA, " & vbCrLf & _
"@DTAATUAL, " & vbCrLf & _
"@DTAVALIDADE, " & vbCrLf & _
"@FLAGMAXIMO, " & vbCrLf & _
"@PORCENTODESCONTO, " & vbCrLf & _
"@DESCONTOMAXIMO, " & vbCrLf & _
"@VALORPRCAN, " & vbCrLf & _
"@VALORVENDA, " & vbCrLf & _
"@VALORDESCONTO_1, " & vbCrLf & _
"@VALORCOMPRA, " & vbCrLf & _
"@CODENDERECO, " & vbCrLf & _
"@CURVAABCQ, " & vbCrLf & _
"@CURVAABCV, " & vbCrLf & _
"@CURVARANKQ, " & vbCrLf & _
"@CURVARANKV, " & vbCrLf & _
"@DTAESTZR, " & vbCrLf & _
"@DTAULTIMACOMPRA, " & vbCrLf & _
"@DTAULTIMAENTRADA, " & vbCrLf & _
"@DTAULTIMAVENDA, " & vbCrLf & _
"@FLAGENDERECO, " & vbCrLf & _
"@QTADEMANDACALCULADA, " & vbCrLf & _
"@QTADEMANDAINFORMADA, " & vbCrLf & _
"@QTAEMPE, " & vbCrLf & _
"@QTAFALTA, " & vbCrLf & _
"@QTAESTOQUE, " & vbCrLf & _
"@QTAESTOQUEMINIMO, " & vbCrLf & _
"@QTAPENDENTE, " & vbCrLf & _
"@VALORPMU, " & vbCrLf & _
"@CODLOTE, " & vbCrLf & _
"@IMPRIME, " & vbCrLf & _
"@FLAGCONTROLE, " & vbCrLf & _
"@DTAVLRVENDA, " & vbCrLf & _
"GETDATE(), " & vbCrLf & _
"@EMBALAGEM, " & vbCrLf & _
"@MARGEM , " & vbCrLf & _
"@CONVERSOR, " & vbCrLf & _
"@STATUSPRODUTO, " & vbCrLf & _
"@FLAGKIT, " & vbCrLf & _
"@FLGMARGEM," & vbCrLf & _
"@DTAALTERACAOVENDA, " & vbCrLf & _
"@FLAGFIDELIDADE) " & vbCrLf

                ' Any other character yields an empty string, the same result as a failure, so
                ' callers cannot tell the two apart.
                Case Else
                    InserirProduto = String.Empty

            End Select
        Catch ex As Exception
            InserirProduto = String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Returns the component rows of kit sCodProd in store sCodLoja, with each component's
    ''' description, unit, and purchase and sale prices. The kit code is trimmed before embedding,
    ''' but the store code is not.
    ''' </summary>
    Public Shared Function Kit(ByVal sCodProd As String, ByVal sCodLoja As String) As String
        Try

            ' LEFT JOINs keep a component even when it has no basic or stock row. Its prices then
            ' come back as 0 through ISNULL, and its DSC_PRODUTO as NULL. Stock is joined on the
            ' kit row's own store, so prices are those of the same store.
            Kit = " SELECT TB_KIT.*, " & vbCrLf & _
                  " TB_PRODUTO_BASICO.DSC_PRODUTO, " & vbCrLf & _
                  " TB_PRODUTO_BASICO.COD_UNIDADE, " & vbCrLf & _
                  " ISNULL (TB_PRODUTO_ESTOQUE.VALOR_COMPRA, 0) AS VALOR_COMPRA, " & vbCrLf & _
                  " ISNULL (TB_PRODUTO_ESTOQUE.VALOR_VENDA, 0) AS VALOR_VENDA " & vbCrLf & _
                  " FROM TB_KIT " & vbCrLf & _
                  " LEFT OUTER JOIN TB_PRODUTO_BASICO ON " & vbCrLf & _
                  " TB_KIT.COD_PRODUTO = TB_PRODUTO_BASICO.COD_PRODUTO " & vbCrLf & _
                  " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE ON " & vbCrLf & _
                  " TB_KIT.COD_PRODUTO = TB_PRODUTO_ESTOQUE.COD_PRODUTO And " & vbCrLf & _
                  " TB_KIT.COD_LOJA = TB_PRODUTO_ESTOQUE.COD_LOJA " & vbCrLf & _
                  " WHERE " & vbCrLf & _
                  " COD_KIT = '" & Replace(Trim(sCodProd), "'", "''") & "' AND " & vbCrLf & _
                  " TB_KIT.COD_LOJA ='" & Replace(sCodLoja, "'", "''") & "' " & vbCrLf & _
                  " ORDER BY DSC_PRODUTO "

        Catch ex As Exception
            Kit = String.Empty
        End Try
    End Function

    Public Shared Function PesqPromo(ByVal scod As String, ByVal bInicio As Boolean) As String
        Try
            If bInicio Then
                PesqPromo = "SELECT TOP 1 "
            Else
                PesqPromo = "SELECT "
            End If

            ' Only promotions whose STATUS_PROMOCAO is 'A' pass, and ISNULL makes a NULL status
            ' fail. TB_PROMO_LOJA is joined without a store condition in the ON clause, so a
            ' promotion linked to several stores can yield one row per link until the WHERE
            ' filters narrow it.
            PesqPromo += " TB_PROMOCAO.COD_PROMOCAO, " & vbCrLf & _
                         " TB_PROMOCAO.DSC_PROMOCAO, " & vbCrLf & _
                         " TB_PROMOCAO.FLAG_TABELA, " & vbCrLf & _
                         " TB_PROMOCAO.FLAG_IDENTIFICA, " & vbCrLf & _
                         " TB_PROMOCAO.FLAG_CRM, " & vbCrLf & _
                         " TB_PROMOCAO.FLAG_PROMOCAO, " & vbCrLf & _
                         " TB_PROMOCAO.DTA_FIMVAL, " & vbCrLf & _
                         " TB_PROMOCAO.DTA_INIVAL, " & vbCrLf & _
                         " TB_PROMOCAO.STATUS_PROMOCAO,  " & vbCrLf & _
                         " TB_PROMO_PRODUTO.COD_PRODUTO , " & vbCrLf & _
                         " TB_PROMO_PRODUTO.COD_PROMOCAO , " & vbCrLf & _
                         " ISNULL(TB_PROMO_PRODUTO.NRO_DESCONTO,0) AS NRO_DESCONTO , " & vbCrLf & _
                         " ISNULL(TB_PROMO_PRODUTO.VLR_FINAL,0) AS VLR_FINAL , " & vbCrLf & _
                         " TB_PROMO_PRODUTO.STATUS_PRODUTO, " & vbCrLf & _
                         " ISNULL(TB_PROMO_PRODUTO.QTD_COMPRE, 0) AS QTD_COMPRE, " & vbCrLf & _
                         " ISNULL(TB_PROMO_PRODUTO.QTD_PAGUE, 0) AS QTD_PAGUE " & vbCrLf & _
                         " FROM TB_PROMOCAO  " & vbCrLf & _
                         " LEFT OUTER JOIN TB_PROMO_PRODUTO ON " & vbCrLf & _
                         " TB_PROMOCAO.COD_PROMOCAO = TB_PROMO_PRODUTO.COD_PROMOCAO " & vbCrLf & _
                         " LEFT OUTER JOIN TB_PROMO_LOJA ON " & vbCrLf & _
                         " TB_PROMO_LOJA.COD_PROMOCAO = TB_PROMOCAO.COD_PROMOCAO " & vbCrLf & _
                         " WHERE  ISNULL(TB_PROMOCAO.STATUS_PROMOCAO,'') = 'A' " & vbCrLf

            If bInicio Then

                ' In multi-store mode a promotion matches either through a link to @CODLOJA or by
                ' being shared ('M') for any store. In single-store mode, only store links count,
                ' and FLAG_SHARE <> 'M' also rejects rows where FLAG_SHARE is NULL.
                If ProPublicas.bMultiloja Then
                    PesqPromo += " AND " & vbCrLf & _
                                 " ((TB_PROMO_LOJA.COD_LOJA =@CODLOJA AND " & vbCrLf & _
                                 " TB_PROMO_PRODUTO.COD_PRODUTO = @CODPRO AND " & vbCrLf & _
                                 " TB_PROMO_PRODUTO.STATUS_PRODUTO = @STATUS) OR " & vbCrLf & _
                                 " (TB_PROMOCAO.FLAG_SHARE = 'M' AND " & vbCrLf & _
                                 " TB_PROMO_PRODUTO.COD_PRODUTO = @CODPRO AND " & vbCrLf & _
                                 " TB_PROMO_PRODUTO.STATUS_PRODUTO = @STATUS))"
                Else
                    PesqPromo += " AND " & vbCrLf & _
                                 " TB_PROMO_LOJA.COD_LOJA =@CODLOJA AND " & vbCrLf & _
                                 " TB_PROMO_PRODUTO.COD_PRODUTO = @CODPRO AND " & vbCrLf & _
                                 " TB_PROMO_PRODUTO.STATUS_PRODUTO = @STATUS AND " & vbCrLf & _
                                 " TB_PROMOCAO.FLAG_SHARE <> 'M' "

                End If

            Else

                ' Text is treated as a promotion code when it is not blank and
                ' Auxiliares.Publicas.objAUX.TestNumero accepts its first character. That
                ' character is taken from scod as given, so a leading space is tested as empty
                ' text after Trim. A Nothing scod throws on Trim() and the builder returns an
                ' empty string.
                If scod.Trim() <> String.Empty AndAlso Auxiliares.Publicas.objAUX.TestNumero(Trim(scod.Substring(0, 1))) Then
                    'pesquisa por codigo
                    If ProPublicas.bMultiloja Then
                        PesqPromo += " AND " & vbCrLf & _
                                     " ((TB_PROMO_LOJA.COD_LOJA =@CODLOJA AND " & vbCrLf & _
                                     " TB_PROMO_PRODUTO.COD_PRODUTO = @CODPRO AND " & vbCrLf & _
                                     " TB_PROMO_PRODUTO.COD_PROMOCAO = @CODPROMO AND " & vbCrLf & _
                                     " TB_PROMO_PRODUTO.STATUS_PRODUTO = 'A')  OR" & vbCrLf & _
                                     " (TB_PROMO_PRODUTO.COD_PRODUTO = @CODPRO AND " & vbCrLf & _
                                     " TB_PROMO_PRODUTO.COD_PROMOCAO = @CODPROMO AND " & vbCrLf & _
                                     " TB_PROMO_PRODUTO.STATUS_PRODUTO = 'A' AND " & vbCrLf & _
                                     " TB_PROMOCAO.FLAG_SHARE ='M')) "
                    Else
                        PesqPromo += " AND " & vbCrLf & _
                                     " TB_PROMO_LOJA.COD_LOJA =@CODLOJA AND " & vbCrLf & _
                                     " TB_PROMO_PRODUTO.COD_PRODUTO = @CODPRO AND " & vbCrLf & _
                                     " TB_PROMO_PRODUTO.COD_PROMOCAO = @CODPROMO AND " & vbCrLf & _
                                     " TB_PROMO_PRODUTO.STATUS_PRODUTO = 'A' AND " & vbCrLf & _
                                     " TB_PROMOCAO.FLAG_SHARE <> 'M' "

                    End If
                Else
                    'pesquisa por nomes
                    If ProPublicas.bMultiloja Then
                        ' Name search matches promotions whose description starts with scod.
                        ' Quotes are doubled, but % and _ in scod still act as LIKE wildcards.
                        ' Here the product status is fixed at 'A', unlike the @STATUS used when
                        ' bInicio is True.
                        PesqPromo += " AND " & vbCrLf & _
                                     " ((TB_PROMO_LOJA.COD_LOJA =@CODLOJA " & vbCrLf & _
                                     " AND TB_PROMO_PRODUTO.COD_PRODUTO = @CODPRO " & vbCrLf & _
                                     " AND TB_PROMOCAO.DSC_PROMOCAO LIKE '" & Replace(scod, "'", "''") & "%'" & vbCrLf & _
                                     " AND TB_PROMO_PRODUTO.STATUS_PRODUTO = 'A') OR " & vbCrLf & _
                                     " (TB_PROMO_PRODUTO.COD_PRODUTO = @CODPRO AND " & vbCrLf & _
                                     " TB_PROMOCAO.DSC_PROMOCAO LIKE '" & Replace(scod, "'", "''") & "%' AND " & vbCrLf & _
                                     " TB_PROMO_PRODUTO.STATUS_PRODUTO = 'A' AND " & vbCrLf & _
                                     " TB_PROMOCAO.FLAG_SHARE ='M')) "
                    Else
                        ' This is the single-store counterpart of the name search. It requires a
                        ' link to @CODLOJA and excludes shared promotions, the same rule used in
                        ' the code search above.
                        PesqPromo += " AND " & vbCrLf & _
                                     " TB_PROMO_LOJA.COD_LOJA =@CODLOJA AND " & vbCrLf & _
                                     " TB_PROMO_PRODUTO.COD_PRODUTO = @CODPRO AND " & vbCrLf & _
                                     " TB_PROMOCAO.DSC_PROMOCAO LIKE '" & Replace(scod, "'", "''") & "%' AND " & vbCrLf & _
                                     " TB_PROMO_PRODUTO.STATUS_PRODUTO = 'A' AND " & vbCrLf & _
                                     " TB_PROMOCAO.FLAG_SHARE <> 'M' "

                    End If
                End If

            End If


            ' Sorting by description means that, with TOP 1, the alphabetically first matching
            ' promotion is the one returned.
            PesqPromo += " ORDER BY TB_PROMOCAO.DSC_PROMOCAO"

        Catch ex As Exception
            PesqPromo = String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Builds a product listing joined to stock and supplier, with '?' or 0 in place of NULLs. It
    ''' hands the text to RetornaSelecao together with Strutura, and then restricts the rows to
    ''' store codloja.
    ''' </summary>
    Public Shared Function Pra101(ByVal Strutura As ProPublicas.PadraoSelecao, ByVal codloja As String) As String
        Pra101 = " SELECT " & vbCrLf & _
                 " TB_PRODUTO_BASICO.COD_PRODUTO, " & vbCrLf & _
                 " ISNULL(TB_PRODUTO_BASICO.DSC_PRODUTO,'?') AS DSC_PRODUTO, " & vbCrLf & _
                 " ISNULL(TB_PRODUTO_BASICO.COD_FABRICANTE,'?') AS COD_FABRICANTE, " & vbCrLf & _
                 " ISNULL(TB_PRODUTO_BASICO.COD_LINHA_PRODUTO,'?') AS COD_LINHA_PRODUTO, " & vbCrLf & _
                 " ISNULL(TB_PRODUTO_BASICO.COD_ATRIBUTO_1,'?') AS COD_ATRIBUTO_1, " & vbCrLf & _
                 " ISNULL(TB_PRODUTO_BASICO.COD_ATRIBUTO_2,'?') AS COD_ATRIBUTO_2, " & vbCrLf & _
                 " TB_PRODUTO_ESTOQUE.STATUS_PRODUTO, " & vbCrLf & _
                 " ISNULL(TB_PRODUTO_ESTOQUE.COD_ENDERECO_PRODUTO, '?') AS COD_ENDERECO_PRODUTO, " & vbCrLf & _
                 " ISNULL(TB_PRODUTO_ESTOQUE.VALOR_COMPRA,0) AS VALOR_COMPRA, " & vbCrLf & _
                 " ISNULL(TB_PRODUTO_ESTOQUE.VALOR_VENDA,0) AS VALOR_VENDA, " & vbCrLf & _
                 " ISNULL(TB_FABRICANTE.DSC_FANTASIA,'?') AS DSC_FANTASIA " & vbCrLf & _
                 " FROM TB_PRODUTO_BASICO " & vbCrLf & _
                 " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE ON " & vbCrLf & _
                 " TB_PRODUTO_BASICO.COD_PRODUTO=TB_PRODUTO_ESTOQUE.COD_PRODUTO " & vbCrLf & _
                 " LEFT OUTER JOIN TB_FABRICANTE ON " & vbCrLf & _
                 " TB_PRODUTO_BASICO.COD_FABRICANTE=TB_FABRICANTE.COD_FABRICANTE "
        Try
            RetornaSelecao(Pra101, Strutura, False)

            ' The base SELECT contains no WHERE. Text still containing no WHERE at this point
            ' therefore gets a new WHERE clause, and text containing one gets an extra AND.
            ' IndexOf is case-sensitive, so a lower-case "where" would not be detected.
            If Pra101.IndexOf("WHERE") > 0 Then

                ' Filtering COD_LOJA in WHERE drops basic products that have no stock row for that
                ' store, even though the join is a LEFT OUTER JOIN.
                Pra101 &= " AND " & vbCrLf & _
                    " COD_LOJA = '" & Replace(codloja, "'", "''") & "' "
            Else
                Pra101 &= " WHERE " & vbCrLf & _
                                    " COD_LOJA = '" & Replace(codloja, "'", "''") & "' "

            End If

        Catch ex As Exception
            Pra101 = String.Empty
        End Try

    End Function

    ''' <summary>
    ''' Works like Pra101, adding product line and tax data. The store filter is qualified with
    ''' TB_PRODUTO_ESTOQUE so that it names the stock table's COD_LOJA explicitly.
    ''' </summary>
    Public Shared Function Pre105(ByVal Strutura As ProPublicas.PadraoSelecao, ByVal codloja As String) As String
        ' Tax data joins on both classification and the stock row's store, and only rows with
        ' FLG_PRINCIPAL = 'S' join. A product without such a row shows COD_TRIBUTACAO '?' and
        ' TRIBUTACAO 0.
        Pre105 = " SELECT " & vbCrLf & _
                 " TB_PRODUTO_BASICO.COD_PRODUTO, " & vbCrLf & _
                 " ISNULL(TB_PRODUTO_BASICO.DSC_PRODUTO,'?') AS DSC_PRODUTO, " & vbCrLf & _
                 " ISNULL(TB_PRODUTO_BASICO.COD_FABRICANTE,'?') AS COD_FABRICANTE, " & vbCrLf & _
                 " ISNULL(TB_PRODUTO_BASICO.COD_LINHA_PRODUTO,'?') AS COD_LINHA_PRODUTO, " & vbCrLf & _
                 " TB_PRODUTO_ESTOQUE.STATUS_PRODUTO, " & vbCrLf & _
                 " TB_PRODUTO_BASICO.COD_CLASSIFICACAO, " & vbCrLf & _
                 " TB_PRODUTO_ESTOQUE.COD_LOJA, " & vbCrLf & _
                 " ISNULL(TB_PRODUTO_ESTOQUE.PER_MARGEM,0) AS PER_MARGEM, " & vbCrLf & _
                 " ISNULL(TB_OPERACAO_FISCAL.COD_TRIBUTACAO,'?') AS COD_TRIBUTACAO, " & vbCrLf & _
                 " ISNULL(TB_OPERACAO_FISCAL.PER_TRIBUTACAO,0) AS TRIBUTACAO, " & vbCrLf & _
                 " ISNULL(TB_PRODUTO_ESTOQUE.VALOR_COMPRA,0) AS VALOR_COMPRA, " & vbCrLf & _
                 " ISNULL(TB_PRODUTO_ESTOQUE.VALOR_VENDA,0) AS VALOR_VENDA, " & vbCrLf & _
                 " ISNULL(TB_LINHA_PRODUTO.DSC_LINHA_PRODUTO,'?') AS DSC_LINHA_PRODUTO, " & vbCrLf & _
                 " ISNULL(TB_FABRICANTE.DSC_FANTASIA,'?') AS DSC_FANTASIA " & vbCrLf & _
                 " FROM TB_PRODUTO_BASICO " & vbCrLf & _
                 " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE ON " & vbCrLf & _
                 " TB_PRODUTO_BASICO.COD_PRODUTO=TB_PRODUTO_ESTOQUE.COD_PRODUTO " & vbCrLf & _
                 " LEFT OUTER JOIN TB_FABRICANTE ON " & vbCrLf & _
                 " TB_PRODUTO_BASICO.COD_FABRICANTE=TB_FABRICANTE.COD_FABRICANTE " & vbCrLf & _
                 " LEFT OUTER JOIN TB_LINHA_PRODUTO ON " & vbCrLf & _
                 " TB_PRODUTO_BASICO.COD_LINHA_PRODUTO=TB_LINHA_PRODUTO.COD_LINHA_PRODUTO " & vbCrLf & _
                 " LEFT OUTER JOIN TB_OPERACAO_FISCAL ON " & vbCrLf & _
                 " TB_OPERACAO_FISCAL.COD_CLASSIFICACAO=TB_PRODUTO_BASICO.COD_CLASSIFICACAO AND " & vbCrLf & _
                 " TB_OPERACAO_FISCAL.COD_LOJA =TB_PRODUTO_ESTOQUE.COD_LOJA AND " & vbCrLf & _
                 " TB_OPERACAO_FISCAL.FLG_PRINCIPAL = 'S' "
        Try

            'tratando o complemento.
            RetornaSelecao(Pre105, Strutura, False)

            ' Chooses AND or WHERE by the same test as Pra101, whose base text likewise has no
            ' WHERE before RetornaSelecao runs.
            If Pre105.IndexOf("WHERE") > 0 Then

                Pre105 &= " AND " & vbCrLf & _
                 " TB_PRODUTO_ESTOQUE.COD_LOJA = '" & Replace(codloja, "'", "''") & "' "
            Else
                Pre105 &= " WHERE " & vbCrLf & _
                 " TB_PRODUTO_ESTOQUE.COD_LOJA = '" & Replace(codloja, "'", "''") & "' "

            End If

        Catch ex As Exception
            Pre105 = String.Empty
        End Try

    End Function


#End Region

End Class
