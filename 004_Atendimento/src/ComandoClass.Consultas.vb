' Builds T-SQL command text for the attendance module by joining caller values into fixed query
' templates. Every function is Shared, keeps no state and only returns the string, so running it
' is the caller's job. Fourteen of the seventeen builders wrap the joining in Try and return
' String.Empty when it throws, which makes an empty result the failure signal. ProdutoAuxiliar,
' SelectOrc and SelectProdutoAuxiliar have no Try and let exceptions reach the caller.
' SelectCrediario is the only builder whose query needs parameters bound by the caller, and
' numeric values written into the SQL get any comma swapped for a dot.
Imports System.Data.SqlClient


Partial Public Class ComandoClass


    ''' <summary>
    ''' Returns a batch that adds dQtVda to the sold quantity of one product in one store, and never
    ''' lets sold exceed stock. A null stock or sold value counts as 0 throughout. The batch changes
    ''' nothing when the product row is missing or has nothing left to sell.
    ''' </summary>
    Public Shared Function ProdutoAuxiliar(sCodloja As String,
                                     sCodProd As String,
                                     sDscCest As String,
                                     sNcm As String, dQtVda As Decimal) As String

        Dim sComando As String
        ' sCodProd goes through EscapaAspas once here, and that result is reused in all five WHERE
        ' clauses built below.
        sCodProd = EscapaAspas(sCodProd)

        ' The outer guard needs the row to exist and remaining stock, QTA_ESTOQUE minus
        ' QTA_VENDIDO, to be above zero. With stock 10 and sold 10 the remainder is 0, so the
        ' whole batch is skipped and the sale is not counted here.
        sComando = " IF EXISTS(SELECT COD_PRODUTO FROM TB_PRODUTO_AUXILIAR WHERE COD_LOJA = '" & sCodloja & "' AND COD_PRODUTO = '" & sCodProd & "') AND " & vbCrLf & _
                   " (SELECT ISNULL(QTA_ESTOQUE,0) - ISNULL(QTA_VENDIDO,0) FROM TB_PRODUTO_AUXILIAR WHERE COD_LOJA = '" & sCodloja & "' AND COD_PRODUTO = '" & sCodProd & "') > 0 " & vbCrLf & _
                   " BEGIN " & vbCrLf

        ' The inner test checks whether the sale still fits after it is added. dQtVda.ToString
        ' follows the current culture, and the Replace turns a comma decimal into a dot, for
        ' example 1,5 into 1.5. With stock 10, sold 7 and a sale of 2, the test gives 10 - 9 = 1,
        ' which is >= 0, so this branch runs.
        sComando += " IF (SELECT ISNULL(QTA_ESTOQUE,0) - (ISNULL(QTA_VENDIDO,0) + " & dQtVda.ToString.Replace(",", ".") & ") FROM TB_PRODUTO_AUXILIAR WHERE COD_LOJA = '" & sCodloja & "' AND COD_PRODUTO = '" & sCodProd & "') >= 0 " & vbCrLf & _
                    " BEGIN " & vbCrLf

        ' Normal path: the sale fits, so the sold quantity grows by the whole sale. In the example
        ' above it goes from 7 to 9.
        sComando += " UPDATE TB_PRODUTO_AUXILIAR SET " & vbCrLf & _
                    " QTA_VENDIDO = ISNULL(QTA_VENDIDO,0) + " & dQtVda.ToString.Replace(",", ".") & vbCrLf & _
                    " WHERE " & vbCrLf & _
                    " COD_PRODUTO = '" & sCodProd & "' AND " & vbCrLf & _
                    " COD_LOJA = '" & sCodloja & "'" & vbCrLf

        ' The ELSE runs when the sale is larger than what is left. With stock 10, sold 7 and a
        ' sale of 5, the test gives 10 - 12 = -2.
        sComando += " END " & vbCrLf & _
                    " ELSE " & vbCrLf & _
                    " BEGIN " & vbCrLf

        ' Overflow path: sold is set equal to stock rather than stock plus the sale. In the
        ' example it becomes 10, and the 2 units beyond stock are not recorded anywhere in this
        ' batch.
        sComando += " UPDATE TB_PRODUTO_AUXILIAR SET " & vbCrLf & _
                    " QTA_VENDIDO = ISNULL(QTA_ESTOQUE,0)  " & vbCrLf & _
                    " WHERE " & vbCrLf & _
                    " COD_PRODUTO = '" & sCodProd & "' AND " & vbCrLf & _
                    " COD_LOJA = '" & sCodloja & "'" & vbCrLf

        sComando += " END " & vbCrLf

        ' T-SQL keywords ignore case, so this "End" closes the outer BEGIN opened by the existence
        ' guard.
        sComando += " End " & vbCrLf

        Return sComando

    End Function

    ''' <summary>
    ''' Lists active banks of type B. A non-empty sCodBanco narrows the list to that one code. The
    ''' query has no ORDER BY, so row order is up to the server.
    ''' </summary>
    Public Shared Function SelectBanco(sCodBanco As String)
        Try
            SelectBanco = "   Select COD_BANCO, DSC_BANCO FROM TB_BANCO" & vbCrLf & _
                  "      WHERE FLG_TIPO='B' AND STS_BANCO='A' " & vbCrLf

            ' An empty code means no extra filter, so every active type B bank is returned.
            If sCodBanco <> String.Empty Then
                SelectBanco &= "AND COD_BANCO='" & sCodBanco & "' "
            End If
        Catch ex As Exception
            SelectBanco = String.Empty
        End Try

    End Function

    ''' <summary>
    ''' Works in two modes. An empty card code lists the cards available for a sale value. A card
    ''' code returns that card's settlement details. dValor defaults to "0", and with that value
    ''' only cards with a zero or null limit pass the limit filter.
    ''' </summary>
    Public Shared Function SelectCartao(sCartao As String, Optional dValor As String = "0") As String
        Try
            sCartao = EscapaAspas(sCartao)
            ' The empty test runs on the result of EscapaAspas, not on the raw argument.
            If sCartao = String.Empty Then
                ' A card is listed when its limit is zero or null, or when its limit is positive
                ' and below the sale value. With dValor "150,00", written as 150.00, limits of 0
                ' and 100 are listed and a limit of 200 is not.
                SelectCartao = "     SELECT COD_BANCO, DSC_BANCO" & vbCrLf & _
                       "       FROM TB_BANCO" & vbCrLf & _
                       "     WHERE STS_BANCO='A'" & vbCrLf & _
                       "          AND FLG_TIPO='A' " & vbCrLf & _
                       "          AND ((ISNULL(VLR_LIMITE,0)>0 AND ISNULL(VLR_LIMITE,0)<" & dValor.Replace(",", ".") & ") " & _
                       "          OR ISNULL(VLR_LIMITE,0)= 0)" & vbCrLf & _
                       "     ORDER BY DSC_BANCO"

            Else
                ' This branch does not test STS_BANCO, so a card is found by code whether or not
                ' it is active. The day counts and the finance rate come back as 0 when they are
                ' null.
                SelectCartao = "    SELECT" & vbCrLf & _
                       "        COD_BANCO," & vbCrLf & _
                       "        IDE_TRANSACAO," & vbCrLf & _
                       "        DSC_BANCO," & vbCrLf & _
                       "        NRO_CGCPF," & vbCrLf & _
                       "        ISNULL(NRO_DIAPRC,0) AS NRO_DIAPRC, " & vbCrLf & _
                       "        ISNULL(NRO_DIAS,0) AS NRO_DIAS, " & vbCrLf & _
                       "        ISNULL(PER_TAXA_FINANCEIRA,0) AS PER_TAXA_FINANCEIRA " & vbCrLf & _
                       "        FROM TB_BANCO B " & vbCrLf & _
                       "     WHERE B.FLG_TIPO = 'A' AND " & vbCrLf & _
                       "           B.COD_BANCO = '" & sCartao & "'" & vbCrLf

            End If
        Catch ex As Exception
            SelectCartao = String.Empty
        End Try

    End Function


    ''' <summary>
    ''' Same card list as the empty-code mode of SelectCartao, except that each filter is optional.
    ''' The limit filter applies only for a positive value, and the code filter only for a non-empty
    ''' list.
    ''' </summary>
    Public Shared Function SelectCartaoConfig(sCartao As String, dValor As String) As String
        Try
            SelectCartaoConfig = " SELECT " & vbCrLf & _
                   " COD_BANCO, " & vbCrLf & _
                   " DSC_BANCO" & vbCrLf & _
                   " FROM TB_BANCO" & vbCrLf & _
                   " WHERE " & vbCrLf & _
                   " STS_BANCO='A' AND " & vbCrLf & _
                   " FLG_TIPO='A' " & vbCrLf

            ' dValor is a String compared with an Integer, so VB converts it to a number using the
            ' current culture. Text that will not convert throws, and the Catch then returns an
            ' empty string.
            If dValor > 0 Then
                SelectCartaoConfig &= " AND ((ISNULL(VLR_LIMITE,0)>0 AND ISNULL(VLR_LIMITE,0)<" & dValor.Replace(",", ".") & ") " & _
                                      "          OR ISNULL(VLR_LIMITE,0)= 0)" & vbCrLf
            End If

            If sCartao <> String.Empty Then
                ' sCartao goes into the IN list exactly as given, so it must already be a SQL
                ' list. Two codes would be passed as '01','02', quotes included.
                SelectCartaoConfig &= " AND COD_BANCO IN (" & sCartao & ")" & vbCrLf
            End If

            SelectCartaoConfig &= "     ORDER BY DSC_BANCO " & vbCrLf
        Catch ex As Exception
            SelectCartaoConfig = String.Empty
        End Try

    End Function

    ''' <summary>
    ''' Returns one row, CODIGO, with the next client code. The code is one more than the largest
    ''' existing code that is numeric and has no dot or comma, and an empty set gives 1. With codes
    ''' '7', '12', 'A3' and '1.5', only 7 and 12 count, so CODIGO is 13.
    ''' </summary>
    Public Shared Function SelectCodigoCliente()
        Try
            SelectCodigoCliente = "    SELECT " & vbCrLf & _
                        "        ISNULL(MAX(CAST(COD_CLIENTE AS INT)),0) + 1 AS CODIGO " & vbCrLf & _
                        "     FROM  TB_CLIENTE" & vbCrLf & _
                        "        WHERE ISNUMERIC(COD_CLIENTE) = 1 AND " & vbCrLf & _
                        "           CHARINDEX('.',COD_CLIENTE) = 0 AND " & vbCrLf & _
                        "           CHARINDEX(',',COD_CLIENTE) = 0"
        Catch ex As Exception
            SelectCodigoCliente = String.Empty
        End Try

    End Function

    ''' <summary>
    ''' Reads the DSC_CHAVE/DSC_VALOR pairs of one store, type and section from TB_CONFIGURACAO. The
    ''' caller gets one row per key.
    ''' </summary>
    Public Shared Function SelectComissao(sLoja As String, sFlgTipo As String, sSecao As String) As String
        Try
            SelectComissao = "   SELECT DSC_CHAVE, DSC_VALOR   " & vbCrLf & _
                    "  FROM TB_CONFIGURACAO" & vbCrLf & _
                    "  WHERE COD_LOJA ='" & sLoja & "' AND" & vbCrLf & _
                    "      FLG_TIPO='" & sFlgTipo & "' AND" & vbCrLf & _
                    "      DSC_SECAO='" & sSecao & "'" & vbCrLf
        Catch ex As Exception
            SelectComissao = String.Empty
        End Try

    End Function


    ''' <summary>
    ''' Looks up a CPF or CNPJ in two sources and returns both in one result set: registered clients
    ''' with ONDE '0' and consumers with ONDE '9'. ORDER BY ONDE, NOME lists clients before
    ''' consumers. UNION also drops rows that are exact duplicates.
    ''' </summary>
    Public Shared Function SelectClienteCpf(sCpfCnpf As String)
        Try

            sCpfCnpf = EscapaAspas(sCpfCnpf)
            ' Both SELECTs must list the same sixteen columns in the same order. The consumer half
            ' fills NRO_DDD, NRO_CELULAR and NOME_CONTATO with '' and takes STATUS_CLIENTE from
            ' the block flag in TB_CONSUMIDOR_SEC. The contact join keeps only one TB_CONTATO row
            ' per client, chosen by the TOP 1 subquery, so a client with many contacts still gives
            ' a single row.
            SelectClienteCpf = "SELECT " & vbCrLf & _
    " TB_CLIENTE.COD_CLIENTE, " & vbCrLf & _
    " TB_CLIENTE.CNPJ_CPF, " & vbCrLf & _
    " TB_CLIENTE.RAZAO_SOCIAL AS NOME, " & vbCrLf & _
    " TB_CLIENTE.NOME_LOGRADOURO, " & vbCrLf & _
    " TB_CLIENTE.NRO_IMOVEL, " & vbCrLf & _
    " TB_CLIENTE.BAIRRO, " & vbCrLf & _
    " TB_CLIENTE.MUNICIPIO, " & vbCrLf & _
    " TB_CLIENTE.UF, " & vbCrLf & _
    " TB_CLIENTE.NRO_DDD, " & vbCrLf & _
    " TB_CLIENTE.NRO_FONE, " & vbCrLf & _
    " TB_CLIENTE.NRO_CELULAR, " & vbCrLf & _
    " TB_CLIENTE.STATUS_CLIENTE, " & vbCrLf & _
    " TB_CONTATO.NOME_CONTATO, " & vbCrLf & _
    " TB_CLIENTE.NRO_CEP, " & vbCrLf & _
    " TB_CEP.COD_MUNICIPIO, " & vbCrLf & _
    " '0' AS ONDE " & vbCrLf & _
    " FROM  TB_CLIENTE " & vbCrLf & _
    " LEFT OUTER JOIN TB_TIPO_CLIENTE ON " & vbCrLf & _
    " TB_CLIENTE.COD_TIPO_CLIENTE=TB_TIPO_CLIENTE.COD_TIPO_CLIENTE " & vbCrLf & _
    " LEFT OUTER JOIN TB_CONTATO ON " & vbCrLf & _
    " TB_CLIENTE.COD_CLIENTE = TB_CONTATO.COD_CLIENTE AND " & vbCrLf & _
    " TB_CONTATO.NS_CONTATO = (SELECT TOP 1 NS_CONTATO FROM TB_CONTATO WHERE COD_CLIENTE = TB_CLIENTE.COD_CLIENTE) " & vbCrLf & _
    " Left OUTER JOIN TB_CEP ON " & vbCrLf & _
    " TB_CLIENTE.NRO_CEP = TB_CEP.NRO_CEP " & vbCrLf & _
    " WHERE " & vbCrLf & _
    " TB_CLIENTE.CNPJ_CPF = '" & sCpfCnpf & "' " & vbCrLf & _
    " UNION " & vbCrLf & _
    " SELECT " & vbCrLf & _
    " CP.COD_CLIENTE, " & vbCrLf & _
    " CPF AS CNPJ_CPF, " & vbCrLf & _
    " NOME_CONSUMIDOR AS NOME, " & vbCrLf & _
    " NOME_LOGRADOURO, " & vbCrLf & _
    " NRO_IMOVEL, " & vbCrLf & _
    " BAIRRO, " & vbCrLf & _
    " MUNICIPIO, " & vbCrLf & _
    " CP.UF, " & vbCrLf & _
    " '' AS NRO_DDD, " & vbCrLf & _
    " NRO_FONE, " & vbCrLf & _
    " '' AS NRO_CELULAR, " & vbCrLf & _
    " CS.FLAG_BLOQUEIO AS STATUS_CLIENTE, " & vbCrLf & _
    " '' AS NOME_CONTATO, " & vbCrLf & _
    " CP.NRO_CEP, " & vbCrLf & _
    " TB_CEP.COD_MUNICIPIO, " & vbCrLf & _
    " '9' AS ONDE " & vbCrLf & _
    " FROM  TB_CONSUMIDOR_PRINC CP " & vbCrLf & _
    " LEFT OUTER JOIN TB_CONSUMIDOR_SEC CS ON " & vbCrLf & _
    " CS.COD_CLIENTE = CP.COD_CLIENTE AND " & _
    " CS.COD_CONSUMIDOR = CP.COD_CONSUMIDOR " & vbCrLf & _
    " LEFT OUTER JOIN TB_CEP ON " & vbCrLf & _
    " CP.NRO_CEP = TB_CEP.NRO_CEP" & vbCrLf & _
    " WHERE " & vbCrLf & _
    " CPF = '" & sCpfCnpf & "' " & vbCrLf & _
    " ORDER BY  ONDE, NOME " & vbCrLf

        Catch ex As Exception
            SelectClienteCpf = String.Empty
        End Try

    End Function


    Public Shared Function SelectCrediario()
        Try
            SelectCrediario = " SELECT COD_CREDIARIO, " & vbCrLf & _
                    "     COD_LOJA, " & _
                    "     COD_USUARIO, " & _
                    "     ISNULL(QTD_PARCELAS,0) AS QTD_PARCELAS, " & _
                    "     ISNULL(QTD_PERIODO,0) AS QTD_PERIODO, " & _
                    "    ISNULL(NRO_INICIAL, 0) AS NRO_INICIAL, " & _
                    "    ISNULL(PER_JUROS, 0) AS PER_JUROS, " & _
                    "    ISNULL(VLR_MINIMO,0) AS VLR_MINIMO, " & _
                    "    CONVERT(DECIMAL, 0) AS VLR_FINAL " & _
                    " FROM TB_CREDIARIO" & vbCrLf & _
                    "     WHERE COD_LOJA=@CODLOJA AND VLR_MINIMO<=@VLRMINIMO" & vbCrLf & _
                    "  ORDER BY QTD_PARCELAS"
        Catch ex As Exception
            SelectCrediario = String.Empty
        End Try

    End Function

    ''' <summary>
    ''' Returns a client's open orders for one product in one store. Open means status A and
    ''' delivered quantity below ordered quantity, with null counting as 0. With 5 ordered and 5
    ''' delivered the order is left out.
    ''' </summary>
    Public Shared Function SelectEncomenda(sCliente As String, sProduto As String, sLoja As String, sDependente As String) As String
        Try
            SelectEncomenda = " SELECT COD_PRODUTO," & vbCrLf & _
                    "  COD_CLIENTE," & vbCrLf & _
                    "  COD_LOJA," & vbCrLf & _
                    "  COD_DEPENDENTE," & vbCrLf & _
                    "  COD_CONSUMIDOR," & vbCrLf & _
                    "  ISNULL(QTD_ENCOMENDA,0) AS QTD_ENCOMENDA," & vbCrLf & _
                    "  DTA_ENCOMENDA," & vbCrLf & _
                    "  STS_ENCOMENDA," & vbCrLf & _
                    "  NRO_PEDIDO," & vbCrLf & _
                    "  ISNULL(QTD_ATENDIDO,0) AS QTD_ATENDIDO," & vbCrLf & _
                    "  DSC_OBSERVACAO," & vbCrLf & _
                    "  ISNULL(QTD_ENTREGA,0) AS QTD_ENTREGA," & vbCrLf & _
                    "  COD_USUARIO," & vbCrLf & _
                    "  NRO_VENDA," & vbCrLf & _
                    "  ISNULL(VLR_VENDA,0) AS VLR_VENDA," & vbCrLf & _
                    "  DTA_PREVISTO," & vbCrLf & _
                    "  DTA_EMISSAO," & vbCrLf & _
                    "  DTA_ENTREGA FROM TB_ENCOMENDAS " & vbCrLf & _
                    " WHERE COD_CLIENTE='" & sCliente & "' AND " & vbCrLf & _
                    "  COD_PRODUTO='" & sProduto & "' AND" & vbCrLf & _
                    "  STS_ENCOMENDA='A' AND COD_LOJA='" & sLoja & "' AND" & vbCrLf & _
                    "  ISNULL(QTD_ENTREGA,0)<ISNULL(QTD_ENCOMENDA,0)"

            ' With a dependent given, an order matches when it is for that dependent, has no
            ' dependent, or has the client's own code as dependent. An empty sDependente adds no
            ' filter, so every dependent's orders are returned.
            If sDependente <> String.Empty Then

                SelectEncomenda &= " AND (COD_DEPENDENTE='" & sDependente & "' OR" & vbCrLf & _
                        "      ISNULL(COD_DEPENDENTE,'')='' OR " & vbCrLf & _
                        "      COD_DEPENDENTE='" & sCliente & "')"

            End If
        Catch ex As Exception
            SelectEncomenda = String.Empty
        End Try

    End Function

    ''' <summary>
    ''' Lists the component products of one kit in one store, with the ordered quantity of each and
    ''' null read as 0.
    ''' </summary>
    Public Shared Function SelectKit(sCodKit As String, sLoja As String) As String
        Try
            SelectKit = "  SELECT COD_PRODUTO, ISNULL(QTA_PEDIDO,0) AS QTA_PEDIDO FROM TB_KIT" & vbCrLf & _
                    "  WHERE COD_KIT='" & sCodKit & "'" & vbCrLf & _
                    "     AND COD_LOJA='" & sLoja & "'" & vbCrLf
        Catch ex As Exception
            SelectKit = String.Empty
        End Try

    End Function

    ''' <summary>
    ''' Lists the product lines blocked for one client in one store. Only rows with status A are
    ''' returned.
    ''' </summary>
    Public Shared Function SelectLinhaBloqueada(sCliente As String, sLoja As String)
        Try
            SelectLinhaBloqueada = "SELECT COD_LINHA_PRODUTO FROM TB_LINHA_BLOQUEADA" & vbCrLf & _
                " WHERE " & vbCrLf & _
                   "   COD_LOJA='" & sLoja & "' AND " & vbCrLf & _
                   "   STS_LINHA_BLOQUEADA='A' AND" & vbCrLf & _
                   "   COD_CLIENTE='" & sCliente & "'"
        Catch ex As Exception
            SelectLinhaBloqueada = String.Empty
        End Try

    End Function


    ''' <summary>
    ''' Reads the header of one quote by number, date and store. sDtaOrc is compared as a quoted
    ''' literal, so it must be in a date format the server parses. Without a Try, any exception
    ''' reaches the caller.
    ''' </summary>
    Public Shared Function SelectOrc(sNroOrc As String, sDtaOrc As String, sCodloja As String) As String

        Dim sComando As String

        sComando = " SELECT " & vbCrLf & _
                    " NRO_ORCAMENTO, " & vbCrLf & _
                    " DTA_ORCAMENTO, " & vbCrLf & _
                    " COD_LOJA, " & vbCrLf & _
                    " STS_ORCAMENTO, " & vbCrLf & _
                    " COD_ATENDENTE " & vbCrLf & _
                    " FROM TB_ORCAMENTOS " & vbCrLf & _
                    " WHERE " & vbCrLf & _
                    " NRO_ORCAMENTO = '" & sNroOrc & "' AND " & vbCrLf & _
                    " DTA_ORCAMENTO = '" & sDtaOrc & "' AND " & vbCrLf & _
                    " COD_LOJA = '" & sCodloja & "' " & vbCrLf


        Return sComando

    End Function

    ''' <summary>
    ''' Picks the tax setup for one operation. The product's own row in TB_DADOS_OPERACAO wins. When
    ''' that row is missing, the store-wide row in TB_OPERACAO_FISCAL for the same classification
    ''' and flags is used. Both branches add the MVA rate, the FCP rates at origin and destination,
    ''' and the state reduction for the destination UF, with 0 wherever a join finds nothing.
    ''' </summary>
    Public Shared Function SelectOperacaoFiscal(sClassificacao As String, sTOperacao As String,
                                          sOperacao As String, sFlgEstado As String, sFlgCnpj As String, sCodLoja As String,
                                          sProduto As String, sUfDest As String) As String
        Dim sComando As String
        Dim sPer As String = String.Empty

        Try
            sClassificacao = EscapaAspas(sClassificacao)
            sProduto = EscapaAspas(sProduto)

            ' Empty flags fall back to "N" for sFlgCnpj and "D" for sFlgEstado before any SQL is
            ' built, and both branches use these defaults.
            If sFlgCnpj = String.Empty Then
                sFlgCnpj = "N"
            End If

            If sFlgEstado = String.Empty Then
                sFlgEstado = "D"
            End If

            ' Only "F" selects the interstate MVA rate. Any other value, including the default
            ' "D", selects the in-state rate as PER_MVA.
            If sFlgEstado = "F" Then
                sPer &= "        ISNULL(M.PER_INTER_ESTADUAL,0) AS PER_MVA," & vbCrLf
            Else
                sPer &= "        ISNULL(M.PER_ESTADUAL,0) AS PER_MVA," & vbCrLf
            End If


            ' The classification description is turned into its code once, in a batch variable
            ' that both branches use. When no description matches, the variable stays NULL, every
            ' equality test on it fails, and the ELSE branch returns no rows.
            sComando = "DECLARE @CODCLASSIFICACAO VARCHAR (2)" & vbCrLf & _
                       "  SELECT @CODCLASSIFICACAO=(SELECT TOP 1 COD_CLASSIFICACAO FROM  TB_CLASSIFICACAO WHERE DSC_CLASSIFICACAO='" & sClassificacao & "')" & vbCrLf


            ' Product-specific branch. PER_SITUACAO is fixed at 0 here, while the store-wide
            ' branch reads it from OP. The OP join copies every DO key except the product.
            sComando &= "IF EXISTS (SELECT TOP 1 COD_TRIBUTACAO FROM TB_DADOS_OPERACAO" & vbCrLf & _
       "            WHERE COD_CLASSIFICACAO = @CODCLASSIFICACAO AND" & vbCrLf & _
       "                  FLG_TIPO_OPERACAO ='" & sTOperacao & "' AND" & vbCrLf & _
       "                  FLG_OPERACAO ='" & sOperacao & "' AND" & vbCrLf & _
       "                  FLG_CGCPF='" & sFlgCnpj & "' AND" & vbCrLf & _
       "                  FLG_ESTADO ='" & sFlgEstado & "' AND " & vbCrLf & _
       "                  COD_LOJA ='" & sCodLoja & "' AND " & vbCrLf & _
       "                  COD_PRODUTO ='" & sProduto & "')" & vbCrLf & _
       "BEGIN" & vbCrLf & _
       "   SELECT  DO.COD_CLASSIFICACAO, " & vbCrLf & _
       "         F.COD_CFOP, " & vbCrLf & _
       "         F.DSC_CFOP, " & vbCrLf & _
       "         DO.COD_TRIBUTACAO, " & vbCrLf & _
       "         ISNULL(DO.PER_TRIBUTACAO,0) AS PER_TRIBUTACAO, " & vbCrLf & _
       "         DO.COD_SITUACAO," & vbCrLf & _
       "         0 AS PER_SITUACAO," & vbCrLf & _
       "         DO.FLG_TIPO_OPERACAO," & vbCrLf & _
       "         DO.FLG_OPERACAO," & vbCrLf & _
       "         OP.COD_ORIGEM," & vbCrLf & _
       "         OP.COD_MVA, " & vbCrLf & _
       "         DO.FLG_CGCPF," & vbCrLf & _
       "         DO.FLG_ESTADO," & vbCrLf & _
       "         ISNULL(OP.VLR_IPI,0) AS VLR_IPI," & vbCrLf & _
       "         OP.FLG_DEFAULT, " & vbCrLf & _
       "         OP.COD_PIS," & vbCrLf & _
       "         OP.FLG_PIS, " & vbCrLf & _
       "         ISNULL(TB_PIS.PER_PIS,0) AS PER_PIS," & vbCrLf & _
       "         OP.COD_COFINS," & vbCrLf & _
       "         OP.FLG_COFINS," & vbTab & vbCrLf & _
       "         ISNULL(TB_COFINS.PER_COFINS,0) AS PER_COFINS," & vbCrLf


            ' The chosen PER_MVA line goes between PER_COFINS and the remaining columns. It ends
            ' with a comma, so the column list stays valid.
            sComando &= sPer


            ' Origin FCP is looked up by the UF of the store, taken through TB_EMPRESAS.
            ' Destination FCP and the reduction are looked up by sUfDest, so an empty sUfDest
            ' gives 0 for both.
            sComando &= "         OP.COD_MVA, " & vbCrLf & _
       "         ISNULL(FO.PER_FCP,0) AS FCP_ORIGEM, " & vbCrLf & _
       "         ISNULL(FD.PER_FCP,0) AS FCP_DESTINO, " & vbCrLf & _
       " ISNULL(TB_REDUCAO.PER_REDUCAO, 0) AS PER_REDUCAO " & vbCrLf & _
       "   FROM TB_DADOS_OPERACAO DO" & vbCrLf & _
       "      LEFT OUTER JOIN TB_OPERACAO_FISCAL  OP" & vbCrLf & _
       "         ON OP.COD_CLASSIFICACAO=DO.COD_CLASSIFICACAO " & vbCrLf & _
       "         AND OP.FLG_TIPO_OPERACAO = DO.FLG_TIPO_OPERACAO " & vbCrLf & _
       "         AND OP.FLG_OPERACAO = DO.FLG_OPERACAO" & vbCrLf & _
       "         AND OP.FLG_CGCPF= DO.FLG_CGCPF " & vbCrLf & _
       "         AND OP.FLG_ESTADO = DO.FLG_ESTADO" & vbCrLf & _
       "         AND OP.COD_LOJA = DO.COD_LOJA" & vbCrLf & _
       "      LEFT OUTER JOIN TB_CLASSIFICACAO C" & vbCrLf & _
       "         ON C.COD_CLASSIFICACAO=DO.COD_CLASSIFICACAO " & vbCrLf & _
       "      LEFT OUTER JOIN TB_CFOP F" & vbCrLf & _
       "         ON F.IDE_CFOP=DO.IDE_CFOP " & vbCrLf & _
       "      LEFT OUTER JOIN TB_MVA M" & vbCrLf & _
       "         ON M.COD_MVA=OP.COD_MVA " & vbCrLf & _
       "      LEFT OUTER JOIN TB_COFINS " & vbCrLf & _
       "         ON TB_COFINS.COD_COFINS = OP.COD_COFINS " & vbCrLf & _
       "         AND TB_COFINS.FLAG_COFINS= OP.FLG_OPERACAO " & vbCrLf & _
       "      LEFT OUTER JOIN TB_PIS " & vbCrLf & _
       "         ON TB_PIS.COD_PIS = OP.COD_PIS " & vbCrLf & _
       "         AND TB_PIS.FLAG_PIS = OP.FLG_OPERACAO " & vbCrLf & _
       " LEFT OUTER JOIN TB_EMPRESAS E (NOLOCK) ON " & vbCrLf & _
       " E.COD_LOJA = OP.COD_LOJA " & vbCrLf & _
       " LEFT OUTER JOIN TB_FCP_UF (NOLOCK) FO ON " & vbCrLf & _
       " FO.COD_PRODUTO = '" & sProduto & "' AND " & vbCrLf & _
       " FO.UF = E.UF " & vbCrLf & _
       " LEFT OUTER JOIN TB_FCP_UF (NOLOCK) FD ON " & vbCrLf & _
       " FD.COD_PRODUTO = '" & sProduto & "' AND " & vbCrLf & _
       " FD.UF = '" & sUfDest & "' " & vbCrLf & _
       " LEFT OUTER JOIN TB_REDUCAO (NOLOCK) ON " & vbCrLf & _
       " TB_REDUCAO.COD_PRODUTO = '" & sProduto & "' AND " & vbCrLf & _
       " TB_REDUCAO.COD_LOJA = '" & sCodLoja & "' AND " & vbCrLf & _
       " TB_REDUCAO.UF = '" & sUfDest & "' " & vbCrLf & _
       "   WHERE" & vbCrLf & _
       "      DO.COD_CLASSIFICACAO =@CODCLASSIFICACAO AND" & vbCrLf & _
       "      DO.FLG_TIPO_OPERACAO ='" & sTOperacao & "' AND" & vbCrLf & _
       "      DO.FLG_OPERACAO ='" & sOperacao & "' AND" & vbCrLf & _
       "      DO.FLG_CGCPF='" & sFlgCnpj & "' AND" & vbCrLf & _
       "      DO.FLG_ESTADO ='" & sFlgEstado & "' AND " & vbCrLf & _
       "      DO.COD_LOJA ='" & sCodLoja & "' AND " & vbCrLf & _
       "      DO.COD_PRODUTO ='" & sProduto & "'" & vbCrLf & _
       "END" & vbCrLf & _
       "ELSE" & vbCrLf & _
       "BEGIN" & vbCrLf & _
       "   SELECT  " & vbCrLf & _
       "        OP.COD_CLASSIFICACAO," & vbCrLf & _
       "        F.COD_CFOP, " & vbCrLf & _
       "        F.DSC_CFOP, " & vbCrLf & _
       "        OP.COD_TRIBUTACAO," & vbCrLf & _
       "        ISNULL(OP.PER_TRIBUTACAO,0) AS PER_TRIBUTACAO," & vbCrLf & _
       "        OP.COD_SITUACAO," & vbCrLf & _
       "        ISNULL(OP.PER_SITUACAO,0) AS PER_SITUACAO," & vbCrLf & _
       "        OP.FLG_TIPO_OPERACAO," & vbCrLf & _
       "        OP.FLG_OPERACAO, OP.COD_ORIGEM," & vbCrLf & _
       "        OP.COD_MVA, OP.FLG_CGCPF," & vbCrLf & _
       "        OP.FLG_PRINCIPAL, OP.FLG_ESTADO," & vbCrLf & _
       "        ISNULL(OP.VLR_IPI,0) AS VLR_IPI," & vbCrLf & _
       "        OP.FLG_DEFAULT, OP.COD_PIS," & vbCrLf & _
       "        OP.FLG_PIS, OP.COD_COFINS," & vbCrLf & _
       "        ISNULL(TB_PIS.PER_PIS,0) AS PER_PIS," & vbCrLf & _
       "        ISNULL(TB_COFINS.PER_COFINS,0) AS PER_COFINS," & vbCrLf & _
       "        OP.FLG_COFINS," & vbCrLf


            ' The same PER_MVA line is inserted again so that the store-wide branch returns the
            ' same MVA column as the product branch.
            sComando &= sPer


            ' Store-wide fallback: the same FCP and reduction joins, filtered only by store,
            ' classification and the four flags, with no product condition.
            sComando &= "        OP.COD_MVA," & vbCrLf & _
                        "        ISNULL(FO.PER_FCP,0) AS FCP_ORIGEM, " & vbCrLf & _
       "        ISNULL(FD.PER_FCP,0) AS FCP_DESTINO, " & vbCrLf & _
       " ISNULL(TB_REDUCAO.PER_REDUCAO, 0) AS PER_REDUCAO " & vbCrLf & _
       "        FROM TB_OPERACAO_FISCAL OP" & vbCrLf & _
       "           LEFT OUTER JOIN TB_CLASSIFICACAO C" & vbCrLf & _
       "              ON C.COD_CLASSIFICACAO=OP.COD_CLASSIFICACAO " & vbCrLf & _
       "           LEFT OUTER JOIN TB_CFOP F" & vbCrLf & _
       "              ON F.IDE_CFOP=OP.IDE_CFOP " & vbCrLf & _
       "           LEFT OUTER JOIN TB_MVA M" & vbCrLf & _
       "              ON M.COD_MVA=OP.COD_MVA " & vbCrLf & _
       "           LEFT OUTER JOIN TB_COFINS " & vbCrLf & _
       "              ON TB_COFINS.COD_COFINS = OP.COD_COFINS " & vbCrLf & _
       "              AND TB_COFINS.FLAG_COFINS= OP.FLG_OPERACAO " & vbCrLf & _
       "           LEFT OUTER JOIN TB_PIS " & vbCrLf & _
       "              ON TB_PIS.COD_PIS = OP.COD_PIS " & vbCrLf & _
       "             AND TB_PIS.FLAG_PIS= OP.FLG_OPERACAO " & vbCrLf & _
       " LEFT OUTER JOIN TB_EMPRESAS E (NOLOCK) ON " & vbCrLf & _
       " E.COD_LOJA = OP.COD_LOJA " & vbCrLf & _
       " LEFT OUTER JOIN TB_FCP_UF (NOLOCK) FO ON " & vbCrLf & _
       " FO.COD_PRODUTO = '" & sProduto & "' AND " & vbCrLf & _
       " FO.UF = E.UF " & vbCrLf & _
       " LEFT OUTER JOIN TB_FCP_UF (NOLOCK) FD ON " & vbCrLf & _
       " FD.COD_PRODUTO = '" & sProduto & "' AND " & vbCrLf & _
       " FD.UF = '" & sUfDest & "' " & vbCrLf & _
       " LEFT OUTER JOIN TB_REDUCAO (NOLOCK) ON " & vbCrLf & _
       " TB_REDUCAO.COD_PRODUTO = '" & sProduto & "' AND " & vbCrLf & _
       " TB_REDUCAO.COD_LOJA = '" & sCodLoja & "' AND " & vbCrLf & _
       " TB_REDUCAO.UF = '" & sUfDest & "' " & vbCrLf & _
       "        WHERE OP.COD_LOJA='" & sCodLoja & "'" & vbCrLf & _
       "           AND OP.COD_CLASSIFICACAO = @CODCLASSIFICACAO" & vbCrLf & _
       "           AND OP.FLG_TIPO_OPERACAO ='" & sTOperacao & "'" & vbCrLf & _
       "           AND OP.FLG_OPERACAO ='" & sOperacao & "'" & vbCrLf & _
       "           AND OP.FLG_ESTADO ='" & sFlgEstado & "'" & vbCrLf & _
       "           AND OP.FLG_CGCPF ='" & sFlgCnpj & "'" & vbCrLf & _
       "END" & vbCrLf

        Catch ex As Exception
            ' Any exception during building yields an empty command, which the caller must check
            ' for before running it.
            sComando = String.Empty
        End Try

        Return sComando

    End Function

    ''' <summary>
    ''' Reads the payment rows of one sale, keyed by store, movement date-time and payment number.
    ''' Values and installment counts come back as 0 when they are null.
    ''' </summary>
    Public Shared Function SelectPagamento(sCodloja As String, sDtaVenda As String, sVenda As String) As String
        Try
            SelectPagamento = "  SELECT " & vbTab & "        IDE_SEQFIS," & vbCrLf & _
                    "        COD_MEIO_PAGAMENTO," & vbCrLf & _
                    "        COD_CLIENTE," & vbCrLf & _
                    "        COD_CONSUMIDOR," & vbCrLf & _
                    "        ISNULL(VLR_PAGAMENTO,0) AS VLR_PAGAMENTO," & vbCrLf & _
                    "        ISNULL(QTD_PARCELAS,0) AS QTD_PARCELAS," & vbCrLf & _
                    "        COD_USUARIO_SISTEMA," & vbCrLf & _
                    "        STS_PAGAMENTO " & vbCrLf & _
                    "        FROM TB_PAGAMENTOS" & vbCrLf & _
                    "     WHERE COD_LOJA='" & sCodloja & "' AND" & vbCrLf & _
                    "        DTA_HRA_MOVIMENTACAO='" & sDtaVenda & "' AND " & vbCrLf & _
                    "        NRO_PAGAMENTO='" & sVenda & "'"
        Catch ex As Exception
            SelectPagamento = String.Empty
        End Try

    End Function

    ''' <summary>
    ''' Returns at most one client for a CPF or CNPJ. There is no ORDER BY, so when several clients
    ''' match, the server decides which one is returned.
    ''' </summary>
    Public Shared Function SelectPesquisaCliente(sNroCpf As String) As String
        Try
            sNroCpf = EscapaAspas(sNroCpf)
            SelectPesquisaCliente = "  SELECT TOP 1" & vbCrLf & _
                    "        COD_CLIENTE, RAZAO_SOCIAL," & vbCrLf & _
                    "        NOME_FANTASIA, RAZAO_SOCIAL," & vbCrLf & _
                    "        NRO_CEP, NOME_LOGRADOURO," & vbCrLf & _
                    "        NRO_IMOVEL, COMPLEMENTO," & vbCrLf & _
                    "        BAIRRO, MUNICIPIO," & vbCrLf & _
                    "        NRO_DOCUMENTO, COD_TIPO_DOCUMENTO," & vbCrLf & _
                    "        NRO_DDD, NRO_FONE, UF" & vbCrLf & _
                    "        FROM TB_CLIENTE" & vbCrLf & _
                    "     WHERE CNPJ_CPF='" & sNroCpf & "'"
        Catch ex As Exception
            SelectPesquisaCliente = String.Empty
        End Try

    End Function


    ''' <summary>
    ''' Reads the auxiliary product row that ProdutoAuxiliar updates, with stock and sold read as 0
    ''' when null. Without a Try, exceptions reach the caller.
    ''' </summary>
    Public Shared Function SelectProdutoAuxiliar(sCodLoja As String, sCodProd As String) As String

        Dim sComando As String

        sComando = "SELECT " & vbCrLf & _
            "COD_PRODUTO, " & vbCrLf & _
            "COD_LOJA, " & vbCrLf & _
            "DSC_PRODUTO, " & vbCrLf & _
            "ISNULL(QTA_ESTOQUE,0) AS QTA_ESTOQUE, " & vbCrLf & _
            "ISNULL(QTA_VENDIDO,0) AS QTA_VENDIDO, " & vbCrLf & _
            "DSC_CLASSIFICACAO, " & vbCrLf & _
            "DSC_CEST, " & vbCrLf & _
            "COD_TRIBUTACAO, " & vbCrLf & _
            "COD_SITUACAO, " & vbCrLf & _
            "PER_TRIBUTACAO " & vbCrLf & _
            "FROM TB_PRODUTO_AUXILIAR " & vbCrLf & _
            "WHERE " & vbCrLf & _
            "COD_LOJA = '" & sCodLoja & "' AND " & vbCrLf & _
            "COD_PRODUTO = '" & sCodProd & "'" & vbCrLf

        Return sComando

    End Function


    ''' <summary>
    ''' Lists every document type with no filter and no ORDER BY.
    ''' </summary>
    Public Shared Function SelectTipoDocumento() As String
        Try
            SelectTipoDocumento = " SELECT COD_TIPO_DOCUMENTO, " & vbCrLf & _
                    " DSC_TIPO_DOCUMENTO FROM TB_TIPO_DOCUMENTO " & vbCrLf

        Catch ex As Exception
            SelectTipoDocumento = String.Empty
        End Try

    End Function


End Class
