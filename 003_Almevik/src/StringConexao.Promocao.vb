' Builds SQL command text for promotions, product-promotion links, discounted products,
' product-supplier links, product lines, stock checks and product tax data, and returns the text
' without running it. Callers execute the text and must bind every @ placeholder it contains,
' using the exact names that string uses. Some builders inline caller values with single quotes
' doubled, so the value stays inside its SQL literal. Several builders read ProPublicas.bMultiloja
' to choose between store-scoped and shared-promotion filters. Each method catches any exception
' and returns an empty string, so an empty result means the text could not be built.
Imports Auxiliares

Partial Public Class StringConexao

    ''' <summary>
    ''' bCodigo True matches the trimmed value exactly against COD_PROMOCAO, and False matches it as
    ''' a prefix of DSC_PROMOCAO. Only promotions with STATUS_PROMOCAO 'A' are returned, because
    ''' ISNULL turns a null status into '' and that fails the test. sCodLoja is used only when
    ''' bMultiloja is False.
    ''' </summary>
    Public Shared Function Promocao(ByVal sPromocao As String, ByVal bCodigo As Boolean, ByVal sCodLoja As String) As String

        Dim Sql As String = New String(String.Empty)

        Try

            If bCodigo = True Then

                If ProPublicas.bMultiloja = True Then

                    ' In multi-store mode no store filter is applied, and FLAG_PROMOCAO 'G'
                    ' promotions are not excluded.
                    Sql = " SELECT * " & vbCrLf &
                          " FROM TB_PROMOCAO " & vbCrLf &
                          " WHERE " & vbCrLf &
                          " COD_PROMOCAO ='" & Replace(Trim(sPromocao), "'", "''") & "'" & vbCrLf &
                          " AND ISNULL(TB_PROMOCAO.STATUS_PROMOCAO,'') = 'A' " & vbCrLf

                Else

                    ' The store code sits in the ON clause of a LEFT OUTER JOIN. That join
                    ' therefore adds no filtering, and a promotion with no TB_PROMO_LOJA row for
                    ' sCodLoja is still returned. Only FLAG_PROMOCAO 'G' and the status test
                    ' remove rows.
                    Sql = " SELECT TB_PROMOCAO.* " & vbCrLf &
                          " FROM TB_PROMOCAO " & vbCrLf &
                          " LEFT OUTER JOIN TB_PROMO_LOJA ON " & vbCrLf &
                          " TB_PROMO_LOJA.COD_PROMOCAO = TB_PROMOCAO.COD_PROMOCAO AND " & vbCrLf &
                          " TB_PROMO_LOJA.COD_LOJA = '" & Replace(sCodLoja, "'", "''") & "' " & vbCrLf &
                          " WHERE " & vbCrLf &
                          " TB_PROMOCAO.COD_PROMOCAO ='" & Replace(Trim(sPromocao), "'", "''") & "' AND " & vbCrLf &
                          " TB_PROMOCAO.FLAG_PROMOCAO <> 'G' " & vbCrLf &
                          " AND ISNULL(TB_PROMOCAO.STATUS_PROMOCAO,'') = 'A' " & vbCrLf

                End If


            Else

                If ProPublicas.bMultiloja = True Then

                    ' Prefix search: a sPromocao of "  NATAL" is trimmed to NATAL and matches
                    ' every description starting with NATAL. Only quotes are doubled, so a % or _
                    ' in the input still acts as a LIKE wildcard.
                    Sql = " SELECT * " & vbCrLf &
                          " FROM TB_PROMOCAO " & vbCrLf &
                          " WHERE " & vbCrLf &
                          " DSC_PROMOCAO LIKE '" & Replace(Trim(sPromocao), "'", "''") & "%'" & vbCrLf &
                          " AND ISNULL(TB_PROMOCAO.STATUS_PROMOCAO,'') = 'A' " & vbCrLf

                Else

                    Sql = " SELECT TB_PROMOCAO.* " & vbCrLf &
                          " FROM TB_PROMOCAO " & vbCrLf &
                          " LEFT OUTER JOIN TB_PROMO_LOJA ON " & vbCrLf &
                          " TB_PROMO_LOJA.COD_PROMOCAO = TB_PROMOCAO.COD_PROMOCAO AND " & vbCrLf &
                          " TB_PROMO_LOJA.COD_LOJA = '" & Replace(sCodLoja, "'", "''") & "' " & vbCrLf &
                          " WHERE " & vbCrLf &
                          " TB_PROMOCAO.DSC_PROMOCAO LIKE '" & Replace(Trim(sPromocao), "'", "''") & "%' AND " & vbCrLf &
                          " TB_PROMOCAO.FLAG_PROMOCAO <> 'G' " & vbCrLf &
                          " AND ISNULL(TB_PROMOCAO.STATUS_PROMOCAO,'') = 'A' " & vbCrLf


                End If


            End If

            Promocao = Sql


        Catch ex As Exception

            ' Callers get an empty string instead of an exception.
            Promocao = String.Empty

        End Try


    End Function

    ' STRING PROMOCAO DO PRODUTO
    Public Shared Function PromoProduto(ByVal scod As String, ByVal bQtd As Boolean) As String

        ' Builds a lookup of active promotions for one product and store. scod picks the match
        ' mode: a code match through @CODPROMO, or a description prefix inlined from scod. Callers
        ' always bind @CODLOJA and @CODPRO, and bind @CODPROMO only for the code form. A Nothing
        ' scod throws on .Trim, and the Catch turns that into an empty string.
        Dim Sql As String = New String(String.Empty)
        Dim sTabelaQtd As String = New String(String.Empty)

        Try

            Sql = " SELECT " & vbCrLf &
                  " TB_PROMOCAO.COD_PROMOCAO, " & vbCrLf &
                  " TB_PROMOCAO.DSC_PROMOCAO, " & vbCrLf &
                  " TB_PROMOCAO.FLAG_TABELA, " & vbCrLf &
                  " TB_PROMOCAO.FLAG_IDENTIFICA, " & vbCrLf &
                  " TB_PROMOCAO.FLAG_PROMOCAO, " & vbCrLf &
                  " TB_PROMOCAO.FLAG_CRM, " & vbCrLf &
                  " TB_PROMOCAO.DTA_FIMVAL, " & vbCrLf &
                  " TB_PROMOCAO.DTA_INIVAL, " & vbCrLf &
                  " TB_PROMOCAO.STATUS_PROMOCAO,  " & vbCrLf &
                  " TB_PROMO_PRODUTO.COD_PRODUTO , " & vbCrLf &
                  " TB_PROMO_PRODUTO.COD_PROMOCAO , " & vbCrLf &
                  " ISNULL(TB_PROMO_PRODUTO.NRO_DESCONTO,0) AS NRO_DESCONTO , " & vbCrLf &
                  " ISNULL(TB_PROMO_PRODUTO.VLR_FINAL,0) AS VLR_FINAL , " & vbCrLf &
                  " TB_PROMO_LOJA.COD_LOJA  , " & vbCrLf &
                  " TB_PROMO_PRODUTO.STATUS_PRODUTO,  " & vbCrLf &
                  " TB_PROMO_PRODUTO.QTD_COMPRE,  " & vbCrLf &
                  " TB_PROMO_PRODUTO.QTD_PAGUE  " & vbCrLf &
                  " FROM TB_PROMOCAO  " & vbCrLf &
                  " LEFT OUTER JOIN TB_PROMO_PRODUTO ON " & vbCrLf &
                  " TB_PROMOCAO.COD_PROMOCAO = TB_PROMO_PRODUTO.COD_PROMOCAO " & vbCrLf &
                  " LEFT OUTER JOIN TB_PROMO_LOJA ON " & vbCrLf &
                  " TB_PROMO_LOJA.COD_PROMOCAO = TB_PROMOCAO.COD_PROMOCAO " & vbCrLf &
                  " WHERE " & vbCrLf &
                  " ISNULL(TB_PROMOCAO.STATUS_PROMOCAO,'') = 'A' " & vbCrLf

            ' When bQtd is False, FLAG_TABELA 'Q' promotions are dropped. The clause is inserted
            ' inside each parenthesised alternative below, so it limits both sides of the OR.
            If bQtd = False Then

                sTabelaQtd = " AND FLAG_TABELA <> 'Q' "

            End If

            ' AndAlso stops the Substring(0, 1) call when scod is blank, so the first character is
            ' read only when one exists. "123" takes the code branch when TestNumero returns True
            ' for "1". Text such as "Natal", or an empty scod, takes the description branch.
            If scod.Trim <> String.Empty AndAlso Publicas.objAUX.TestNumero(Trim(scod).Substring(0, 1)) = True Then

                If ProPublicas.bMultiloja = True Then

                    ' A row matches either through the given store, or through FLAG_SHARE 'M' with
                    ' no store condition. A promotion marked 'M' is therefore found from any
                    ' store.
                    Sql += " AND " & vbCrLf &
                           " ((TB_PROMO_LOJA.COD_LOJA =@CODLOJA AND " & vbCrLf &
                           " TB_PROMO_PRODUTO.COD_PRODUTO = @CODPRO AND " & vbCrLf &
                           " TB_PROMO_PRODUTO.COD_PROMOCAO = @CODPROMO AND " & vbCrLf &
                           " TB_PROMO_PRODUTO.STATUS_PRODUTO = 'A' " & sTabelaQtd & ")  OR" & vbCrLf &
                           " (TB_PROMO_PRODUTO.COD_PRODUTO = @CODPRO AND " & vbCrLf &
                           " TB_PROMO_PRODUTO.COD_PROMOCAO = @CODPROMO AND " & vbCrLf &
                           " TB_PROMO_PRODUTO.STATUS_PRODUTO = 'A' AND " & vbCrLf &
                           " TB_PROMOCAO.FLAG_share ='M' " & sTabelaQtd & ")) "

                Else

                    ' Single-store mode requires the store link and excludes FLAG_SHARE 'M'. Under
                    ' SQL comparison rules, a null FLAG_SHARE also fails the <> 'M' test and is
                    ' excluded.
                    Sql += " AND " & vbCrLf &
                           " TB_PROMO_LOJA.COD_LOJA =@CODLOJA AND " & vbCrLf &
                           " TB_PROMO_PRODUTO.COD_PRODUTO = @CODPRO AND " & vbCrLf &
                           " TB_PROMO_PRODUTO.COD_PROMOCAO = @CODPROMO AND " & vbCrLf &
                           " TB_PROMO_PRODUTO.STATUS_PRODUTO = 'A' AND " & vbCrLf &
                           " TB_PROMOCAO.FLAG_SHARE <> 'M' " & sTabelaQtd

                End If

            Else

                ' scod is inlined here without Trim, so leading spaces stay in the LIKE pattern.
                ' An empty scod yields LIKE '%', which matches every non-null description.
                If ProPublicas.bMultiloja = True Then

                    Sql += " AND " & vbCrLf &
                           " ((TB_PROMO_LOJA.COD_LOJA =@CODLOJA AND " & vbCrLf &
                           " TB_PROMO_PRODUTO.COD_PRODUTO = @CODPRO AND" & vbCrLf &
                           " TB_PROMOCAO.DSC_PROMOCAO LIKE '" & Replace(scod, "'", "''") & "%' AND " & vbCrLf &
                           " TB_PROMO_PRODUTO.STATUS_PRODUTO = 'A' " & sTabelaQtd & ") OR " & vbCrLf &
                           " (TB_PROMO_PRODUTO.COD_PRODUTO = @CODPRO AND " & vbCrLf &
                           " TB_PROMOCAO.DSC_PROMOCAO LIKE '" & Replace(scod, "'", "''") & "%' AND " & vbCrLf &
                           " TB_PROMO_PRODUTO.STATUS_PRODUTO = 'A' AND " & vbCrLf &
                           " TB_PROMOCAO.FLAG_SHARE ='M' " & sTabelaQtd & ")) "

                Else

                    Sql += " AND " & vbCrLf &
                           " TB_PROMO_LOJA.COD_LOJA =@CODLOJA AND " & vbCrLf &
                           " TB_PROMO_PRODUTO.COD_PRODUTO = @CODPRO AND " & vbCrLf &
                           " TB_PROMOCAO.DSC_PROMOCAO LIKE '" & Replace(scod, "'", "''") & "%' AND " & vbCrLf &
                           " TB_PROMO_PRODUTO.STATUS_PRODUTO = 'A' AND " & vbCrLf &
                           " TB_PROMOCAO.FLAG_SHARE <> 'M' " & sTabelaQtd & " "

                End If

            End If

            PromoProduto = Sql

        Catch ex As Exception

            PromoProduto = String.Empty

        End Try

    End Function

    ''' <summary>
    ''' Lists products whose stock row carries a value or percentage discount, then restricts them
    ''' to codloja. The discount tests sit in WHERE on a LEFT-joined table, and ISNULL turns missing
    ''' values into 0. Products with no TB_PRODUTO_ESTOQUE row are therefore dropped.
    ''' </summary>
    Public Shared Function StringPro005(ByVal Strutura As ProPublicas.PadraoSelecao, ByVal codloja As String) As String

        Dim Sql As String = " SELECT " & vbCrLf &
                        " TB_PRODUTO_BASICO.COD_PRODUTO, " & vbCrLf &
                        " ISNULL(TB_PRODUTO_BASICO.DSC_PRODUTO,'?') AS DSC_PRODUTO, " & vbCrLf &
                        " ISNULL(TB_PRODUTO_BASICO.COD_FABRICANTE,'?') AS COD_FABRICANTE, " & vbCrLf &
                        " ISNULL(TB_PRODUTO_BASICO.COD_LINHA_PRODUTO,'?') AS COD_LINHA_PRODUTO, " & vbCrLf &
                        " TB_PRODUTO_ESTOQUE.STATUS_PRODUTO, " & vbCrLf &
                        " ISNULL(TB_PRODUTO_ESTOQUE.PER_MARGEM,0) AS MARGEM, " & vbCrLf &
                        " ISNULL(TB_PRODUTO_ESTOQUE.VALOR_DESCONTO_1,0) AS VALOR_DESCONTO, " & vbCrLf &
                        " ISNULL(TB_PRODUTO_ESTOQUE.PORCENTO_DESCONTO,0) AS PORCENTO_DESCONTO, " & vbCrLf &
                        " ISNULL(TB_PRODUTO_ESTOQUE.VALOR_VENDA,0) AS VALOR_VENDA, " & vbCrLf &
                        " ISNULL(TB_LINHA_PRODUTO.DSC_LINHA_PRODUTO,'?') AS DSC_LINHA_PRODUTO, " & vbCrLf &
                        " TB_FABRICANTE.DSC_FANTASIA " & vbCrLf &
                        " FROM TB_PRODUTO_BASICO " & vbCrLf &
                        " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE ON " & vbCrLf &
                        " TB_PRODUTO_BASICO.COD_PRODUTO=TB_PRODUTO_ESTOQUE.COD_PRODUTO " & vbCrLf &
                        " LEFT OUTER JOIN TB_FABRICANTE ON " & vbCrLf &
                        " TB_PRODUTO_BASICO.COD_FABRICANTE=TB_FABRICANTE.COD_FABRICANTE " & vbCrLf &
                        " LEFT OUTER JOIN TB_LINHA_PRODUTO ON " & vbCrLf &
                        " TB_PRODUTO_BASICO.COD_LINHA_PRODUTO=TB_LINHA_PRODUTO.COD_LINHA_PRODUTO " & vbCrLf &
                        " WHERE " & vbCrLf &
                        "(ISNULL(TB_PRODUTO_ESTOQUE.VALOR_DESCONTO_1,0) > 0 OR " & vbCrLf &
                        " ISNULL(TB_PRODUTO_ESTOQUE.PORCENTO_DESCONTO,0) > 0) "

        Try

            ' Whatever RetornaSelecao does with Sql and Strutura happens before the store filter
            ' is appended below.
            RetornaSelecao(Sql, Strutura, False)

            ' The base text already contains WHERE, so the AND form is normally taken. IndexOf is
            ' case-sensitive here, so a lowercase "where" would not be found.
            If Sql.IndexOf("WHERE") > 0 Then
                Sql &= " AND " & vbCrLf &
                        " COD_LOJA = '" & Replace(codloja, "'", "''") & "' "
            Else
                Sql &= " WHERE " & vbCrLf &
                    " COD_LOJA = '" & Replace(codloja, "'", "''") & "' "
            End If

            StringPro005 = Sql

        Catch ex As Exception

            StringPro005 = String.Empty

        End Try

    End Function

    Public Shared Function Produto_Fornecedor(ByVal btop As Boolean)

        Try

            If btop = True Then

                Produto_Fornecedor = " SELECT TOP 1 "

            Else

                Produto_Fornecedor = " SELECT "

            End If

            Produto_Fornecedor &= " TB_FABRICANTE.COD_FABRICANTE, " & vbCrLf &
                                  " TB_FABRICANTE.DSC_FANTASIA, " & vbCrLf &
                                  " TB_FABRICANTE.DSC_RAZAO, " & vbCrLf &
                                  " TB_PRODUTO_FORNECEDOR.COD_PRODUTO, " & vbCrLf &
                                  " TB_PRODUTO_FORNECEDOR.STATUS_PROFAB " & vbCrLf &
                                  " FROM TB_PRODUTO_FORNECEDOR  " & vbCrLf &
                                  " LEFT OUTER JOIN TB_FABRICANTE ON " & vbCrLf &
                                  " TB_PRODUTO_FORNECEDOR.COD_FABRICANTE = TB_FABRICANTE.COD_FABRICANTE " & vbCrLf &
                                  " WHERE " & vbCrLf &
                                  " STATUS_PROFAB = 'A' AND " & vbCrLf &
                                  " TB_PRODUTO_FORNECEDOR.COD_PRODUTO = @CODPRO AND  " & vbCrLf &
                                  " TB_PRODUTO_FORNECEDOR.COD_LOJA = @CODLOJA "

            If btop = False Then

                Produto_Fornecedor &= " AND " & vbCrLf &
                                      " TB_PRODUTO_FORNECEDOR.COD_FABRICANTE = @CODFAB "

            End If

            ' ORDER BY must be appended last, after the optional AND clause, or the SQL would be
            ' invalid.
            Produto_Fornecedor &= " ORDER BY DSC_FANTASIA "

        Catch ex As Exception

            Produto_Fornecedor = String.Empty

        End Try


    End Function

    Public Shared Function StringProdFornecInsert() As String

        Try

            ' Links a product to a supplier for one store. DTA_ULT_ALTERACAO is set by the
            ' server's GETDATE(), not by a parameter.
            StringProdFornecInsert = " INSERT INTO TB_PRODUTO_FORNECEDOR(" & vbCrLf &
                                     " COD_PRODUTO, " & vbCrLf &
                                     " COD_FABRICANTE, " & vbCrLf &
                                     " STATUS_PROFAB, " & vbCrLf &
                                     " COD_LOJA, " & vbCrLf &
                                     " DTA_ULT_ALTERACAO " & vbCrLf &
                                     " ) VALUES ( " & vbCrLf &
                                     " @CODPRO, " & vbCrLf &
                                     " @CODFAB, " & vbCrLf &
                                     " @STATUSPROFAB, " & vbCrLf &
                                     " @CODLOJA, " & vbCrLf &
                                     " GETDATE()) "

        Catch ex As Exception

            StringProdFornecInsert = String.Empty

        End Try

    End Function
    Public Shared Function StringProdFornecStatus() As String

        Try

            ' This statement names its keys @CODPRODUTO and @CODFABRICANTE, not the @CODPRO and
            ' @CODFAB used by the insert, so callers must bind these names.
            StringProdFornecStatus = " UPDATE " & vbCrLf &
                                          " TB_PRODUTO_FORNECEDOR SET " & vbCrLf &
                                          " STATUS_PROFAB = @STATUSPROFAB, " & vbCrLf &
                                          " DTA_ULT_ALTERACAO = GETDATE() " & vbCrLf &
                                          " WHERE " & vbCrLf &
                                          " COD_PRODUTO = @CODPRODUTO AND " & vbCrLf &
                                          " COD_FABRICANTE = @CODFABRICANTE AND " & vbCrLf &
                                          " COD_LOJA = @CODLOJA "

        Catch ex As Exception

            StringProdFornecStatus = String.Empty

        End Try

    End Function

    Public Shared Function UpdateLinha() As String

        Try

            ' Moves every product in line @CODLINHAPRODUTOANT to @CODLINHAPRODUTO in one
            ' statement, with no per-product filter.
            UpdateLinha = " UPDATE TB_PRODUTO_BASICO SET " & vbCrLf &
                              " COD_LINHA_PRODUTO = @CODLINHAPRODUTO " & vbCrLf &
                          " WHERE " & vbCrLf &
                          " COD_LINHA_PRODUTO = @CODLINHAPRODUTOANT "

        Catch ex As Exception

            UpdateLinha = String.Empty

        End Try

    End Function

    Public Shared Function UpdateProdPromo() As String

        Try

            ' The IF EXISTS ... BEGIN block wraps both updates that follow. When the product is
            ' not yet in the promotion, nothing runs and no row is inserted.
            UpdateProdPromo = " IF EXISTS(SELECT COD_PRODUTO FROM TB_PROMO_PRODUTO " & vbCrLf &
                              " WHERE " & vbCrLf &
                              " TB_PROMO_PRODUTO.COD_PRODUTO = @CODPRO AND " & vbCrLf &
                              " TB_PROMO_PRODUTO.COD_PROMOCAO = @CODPROMO ) " & vbCrLf &
                              " BEGIN " & vbCrLf

            ' Besides updating the discount fields, this sets STATUS_PRODUTO to 'A', which
            ' reactivates a product that was disabled in the promotion. COD_PROMOCAO is set to the
            ' same value it was matched on.
            UpdateProdPromo &= " UPDATE TB_PROMO_PRODUTO SET " & vbCrLf &
                               " COD_PROMOCAO = @CODPROMO, " & vbCrLf &
                               " NRO_DESCONTO = @NRODESC, " & vbCrLf &
                               " VLR_FINAL = @VLRFINAL, " & vbCrLf &
                               " DTA_ULT_ALTERACAO = GETDATE(), " & vbCrLf &
                               " STATUS_PRODUTO = 'A', " & vbCrLf &
                               " QTD_COMPRE = @QTDCOMPRE, " & vbCrLf &
                               " QTD_PAGUE = @QTDPAGUE " & vbCrLf &
                               " WHERE " & vbCrLf &
                               " TB_PROMO_PRODUTO.COD_PRODUTO = @CODPRO AND " & vbCrLf &
                               " TB_PROMO_PRODUTO.COD_PROMOCAO = @CODPROMO " & vbCrLf

            ' The promotion's change date is touched only when the product row existed, because
            ' this statement sits inside the same block.
            UpdateProdPromo &= " UPDATE TB_PROMOCAO SET " & vbCrLf &
                               " DTA_ULT_ALTERACAO = GETDATE()  WHERE " & vbCrLf &
                               " COD_PROMOCAO = @CODPROMO " & vbCrLf

            ' END closes the BEGIN added first, so the three pieces must be concatenated in this
            ' order.
            UpdateProdPromo &= " END "

        Catch ex As Exception

            UpdateProdPromo = String.Empty

        End Try

    End Function

    Public Shared Function VerProduto() As String

        Try

            ' Returns one row per matching stock row when the product is stocked in the store, and
            ' an empty result set otherwise.
            VerProduto = " SELECT " & vbCrLf &
                         " COD_PRODUTO " & vbCrLf &
                         " FROM TB_PRODUTO_ESTOQUE " & vbCrLf &
                         " WHERE " & vbCrLf &
                         " COD_LOJA = @CODLOJA AND " & vbCrLf &
                         " COD_PRODUTO =@CODPRO"


        Catch ex As Exception

            VerProduto = String.Empty

        End Try

    End Function

    Public Shared Function VerificaCodigo() As String

        Try

            ' The LEFT JOIN to TB_PRODUTO_ESTOQUE adds no columns, but it repeats the product once
            ' per stock row. A product stocked in three stores gives three rows, and one with no
            ' stock row gives one.
            VerificaCodigo = " SELECT " & vbCrLf &
                             " TB_PRODUTO_BASICO.DSC_PRODUTO, " & vbCrLf &
                             " TB_PRODUTO_BASICO.COD_PRODUTO " & vbCrLf &
                             " FROM TB_PRODUTO_BASICO " & vbCrLf &
                             " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE ON " & vbCrLf &
                             " TB_PRODUTO_ESTOQUE.COD_PRODUTO = TB_PRODUTO_BASICO.COD_PRODUTO " & vbCrLf &
                             " WHERE " & vbCrLf &
                             " TB_PRODUTO_BASICO.COD_PRODUTO = @CODPRODUTO "

        Catch ex As Exception

            VerificaCodigo = String.Empty

        End Try

    End Function

    Public Shared Function VerificaPromo(ByVal bProduto As Boolean) As String

        Try

            ' With bProduto False, this counts every promotion of any status and needs no
            ' parameters.
            VerificaPromo = " SELECT " & vbCrLf &
                            " (COUNT(*)) AS QTD " & vbCrLf &
                            " FROM TB_PROMOCAO "

            If bProduto = True Then

                ' Counts active promotions tied to @CODLOJA or not flagged 'L'. The count is over
                ' join rows, so a non-'L' promotion linked to three stores adds 3 to QTD.
                VerificaPromo &= " LEFT OUTER JOIN TB_PROMO_LOJA ON " & vbCrLf &
                                 " TB_PROMO_LOJA.COD_PROMOCAO = TB_PROMOCAO.COD_PROMOCAO " & vbCrLf &
                                 " WHERE " & vbCrLf &
                                 " (COD_LOJA = @CODLOJA OR " & vbCrLf &
                                 " FLAG_SHARE <> 'L') " & vbCrLf &
                                 " AND ISNULL(TB_PROMOCAO.STATUS_PROMOCAO,'') = 'A'" & vbCrLf

            End If


        Catch ex As Exception

            VerificaPromo = String.Empty

        End Try


    End Function


    Public Shared Function AtivaProduto(ByVal sCodPrd As String, sCodLoja As String) As String

        Dim Sql As String = New String(String.Empty)

        Try

            ' Marks the product active in one store's stock and stamps the change date. Both codes
            ' are inlined with quotes doubled.
            Sql = " UPDATE TB_PRODUTO_ESTOQUE SET" & vbCrLf &
                  "     STATUS_PRODUTO='A',  " & vbCrLf &
                  "     DTA_ULT_ALTERACAO=GETDATE()  " & vbCrLf &
                  "  WHERE COD_PRODUTO='" & Replace(sCodPrd, "'", "''") & "' AND " & vbCrLf &
                  "     COD_LOJA='" & Replace(sCodLoja, "'", "''") & "'"

        Catch ex As Exception
            Sql = String.Empty
        End Try

        Return Sql

    End Function

    Public Shared Function DadosPrdSeven(ByVal sProduto As String, ByVal sRegime As String, ByVal sUf As String) As String

        Dim Sql As String

        Try

            ' Gathers a product's tax data for one regime and UF. Regime and UF are in the ON
            ' clause of the TB_DADOS_PRODUTOS LEFT JOIN, so the product row is still returned when
            ' no tax row matches. In that case the tax columns are null and the ISNULL percentages
            ' read 0. COFINS and PIS rates must match the code, the operation flag and the UF
            ' together.
            Sql = "SELECT	
  P.COD_PRODUTO, 
  P.DSC_PRODUTO, 
  P.DSC_TECNICO, 
  P.COD_CLASSIFICACAO, 
  C.DSC_CLASSIFICACAO,
  DP.COD_MVA, 
  DP.COD_ORIGEM, 
  O.DSC_ORIGEM, 
  DP.COD_COFINS, 
  ISNULL(CF.PER_COFINS,0) AS PER_COFINS, 
  DP.COD_PIS , 
  ISNULL(PS.PER_PIS ,0) AS PER_PIS,  
  DP.COD_REGIME, 
  DSC_REGIME,
  DP.FLG_OPERACAO, 
  DP.COD_SITUACAO, 
  S.DSC_SITUACAO, 
  ISNULL(DP.PER_SITUACAO ,0) AS PER_SITUACAO, 
  DP.COD_TRIBUTACAO, 
  T.DSC_TRIBUTACAO, 
  ISNULL(DP.PER_TRIBUTACAO ,0) AS PER_TRIBUTACAO, 
  ISNULL(DP.VLR_IPI ,0) AS VLR_IPI, 
  DP.UF, 
  M.DSC_MVA, 
  ISNULL(M.PER_ESTADUAL,0) AS PER_ESTADUAL, 
  ISNULL(M.PER_INTER_ESTADUAL,0) AS PER_INTER_ESTADUAL
FROM TB_PRODUTOS P
  LEFT OUTER JOIN TB_CLASSIFICACAO C
     ON C.COD_CLASSIFICACAO=P.COD_CLASSIFICACAO 
  LEFT OUTER JOIN TB_DADOS_PRODUTOS DP
     ON DP.COD_PRODUTO = P.COD_PRODUTO 	
     AND  DP.COD_REGIME ='" & Replace(sRegime, "'", "''") & "' 
     AND  DP.UF ='" & Replace(sUf, "'", "''") & "' 
  LEFT OUTER JOIN TB_COFINS CF
     ON CF.COD_COFINS = DP.COD_COFINS  
     AND CF.FLAG_COFINS = DP.FLG_OPERACAO 
     AND CF.UF  = DP.UF 
  LEFT OUTER JOIN TB_PIS PS
     ON PS.COD_PIS  = DP.COD_PIS  
     AND PS.FLAG_PIS  = DP.FLG_OPERACAO 
     AND PS.UF  = DP.UF 
  LEFT OUTER JOIN TB_MVA M
     ON M.COD_MVA = DP.COD_MVA 
  LEFT OUTER JOIN TB_ORIGEM O
     ON O.COD_ORIGEM  = DP.COD_ORIGEM  
  LEFT OUTER JOIN TB_REGIME R
     ON R.COD_REGIME  = DP.COD_REGIME 
  LEFT OUTER JOIN TB_SITUACAO S
     ON S.COD_SITUACAO = DP.COD_SITUACAO 
  LEFT OUTER JOIN TB_TRIBUTACAO T
     ON T.COD_TRIBUTACAO = DP.COD_TRIBUTACAO 
 WHERE P.COD_PRODUTO='" & Replace(sProduto, "'", "''") & "'  
"

        Catch ex As Exception
            ' An exception returns an empty string to the caller.
            Sql = String.Empty
        End Try

        Return Sql

    End Function

End Class
