' Builds, as text, the SQL Server batches that return the rows for SPED ICMS/IPI registers 0190
' (units), 0200 (items), 0400 (nature of operation) and 0500 (accounts) for one store and one date
' range. Each shared function only concatenates strings and returns the batch; the caller runs it
' and reads the last result set. Reg0190 and Reg0200 fill a session temp table from several
' INSERT…SELECT sources, select from it and drop it, all in the same string, so the batch must run
' as a single command on one connection. All four take the store code, start and end dates as text
' that get " 00:00:00" and " 23:59:59" appended, and an sForne fragment excluding relation codes
' through NOT IN. Any exception is rethrown with the function's name in front of its message.
Partial Public Class Comandos_ICMS_IPI
    ''' <summary>
    ''' Tabela de identificação de unidade de medida. Esta tabela deverá ser preenchida com
    ''' a identificação de todas as unidades de medida utilizadas pelo informante. É uma tabela
    ''' auxiliar a qual deverá ser referenciada, onde existir a informação sobre a unidade de
    ''' medida utilizada. Caso haja utilização de códigos diferentes para descrever uma mesma
    ''' unidade de medida (p. ex., kg e KG, ou KILO, KILOS, KG,), ou erros de digitação
    ''' (p. ex., QUIOLO ao invés de QUILO) que não configurem casos de conversão de
    ''' unidade, estes deverão ser expurgados, unificando-se os códigos em torno de uma
    ''' denominação inequivoca. Caso se verifique a hipótese de utilização de unidades com
    ''' sentidos diversos, mas com mesmo código ou mesma denominação, ambiguidades
    ''' desta natureza deverão ser tratadas, com a correspondente alteração no cadastro de
    ''' produtos e reflexos nos lançamentos correspondentes.
    ''' </summary>
    Public Shared Function Reg0190(ByRef sDtaInicial As String, ByRef sDtaFinal As String, ByRef sCodLoja As String, bInventario As Boolean, sForne As String) As String
        Try
            ' #UNIDADE gathers unit code and description pairs from every source below and keeps
            ' duplicates; only the final SELECT DISTINCT removes them. This first source is
            ' received goods (FLG_MOVIMENTACAO 'R') dated in the period. A product without a
            ' TB_PRODUTO_BASICO row takes its unit from the movement line. Because TB_UNIDADE is
            ' joined on PB.COD_UNIDADE, such a row always gets the description 'UNIDADE', even
            ' when the movement's own unit exists in TB_UNIDADE.
            Reg0190 = " CREATE TABLE #UNIDADE                       " & vbNewLine &
            " (COD_UNIDADE VARCHAR(5),                    " & vbNewLine &
            "  DSC_UNIDADE VARCHAR(20))                   " & vbNewLine &
            "  /***************RECEPÇÃO DE MERCADORIA****************/" & vbNewLine &
            " INSERT #UNIDADE(                            " & vbNewLine &
            " COD_UNIDADE,                                " & vbNewLine &
            " DSC_UNIDADE)                                " & vbNewLine &
            " (SELECT                                     " & vbNewLine &
            " ISNULL(PB.COD_UNIDADE,IM.COD_UNIDADE),                " & vbNewLine &
            " ISNULL(U.DSC_UNIDADE,'UNIDADE')             " & vbNewLine &
            " FROM TB_ITENS_MOVIMENTACAO (NOLOCK) IM      " & vbNewLine &
            " LEFT OUTER JOIN TB_PRODUTO_BASICO PB ON    " & vbNewLine &
            " PB.COD_PRODUTO = IM.COD_PRODUTO            " & vbNewLine &
            "	LEFT OUTER JOIN TB_NOTA NTA ON		          " & vbNewLine &
            "	NTA.COD_LOJA = IM.COD_LOJA  AND " & vbNewLine &
            "	NTA.DTA_HRA_NOTA = IM.DTA_MOVIMENTACAO AND " & vbNewLine &
            "	NTA.NRO_NOTA = IM.NRO_MOVIMENTACAO " & vbNewLine &
            " LEFT OUTER JOIN TB_UNIDADE (NOLOCK)U ON     " & vbNewLine &
            "  U.COD_UNIDADE = PB.COD_UNIDADE             " & vbNewLine &
            "  WHERE                                      " & vbNewLine &
            "  IM.COD_LOJA ='" & sCodLoja & "' AND         " & vbNewLine &
            "  IM.DTA_MOVIMENTACAO >= '" & sDtaInicial & " 00:00:00' AND  " & vbNewLine &
            "  IM.DTA_MOVIMENTACAO <='" & sDtaFinal & " 23:59:59' AND  " & vbNewLine &
            "  IM.FLG_MOVIMENTACAO IN ('R')               " & vbNewLine

            ' sForne is pasted verbatim inside NOT IN, so it must already be a comma-separated
            ' list written as SQL literals. In VB both an empty string and Nothing compare equal
            ' to String.Empty, and either one skips the filter. TB_NOTA is left-joined, so a
            ' reception with no matching note has a NULL COD_RELACIONA. NULL NOT IN (...) is not
            ' true, so once the filter is present those rows drop out as well.
            If sForne <> String.Empty Then
                ' The clause has to land here, inside the still-open "(SELECT" and before GROUP
                ' BY.
                Reg0190 = Reg0190 & " AND NTA.COD_RELACIONA NOT IN (" & sForne & ")" & vbNewLine
            End If

            ' Grouping by the same ISNULL expressions as the SELECT list gives one row per pair
            ' for this source. The trailing "))" closes both the ISNULL call and the subquery
            ' opened by "(SELECT".
            Reg0190 = Reg0190 & " GROUP BY                                    " & vbNewLine &
            " ISNULL(PB.COD_UNIDADE,IM.COD_UNIDADE),                " & vbNewLine &
            " ISNULL(U.DSC_UNIDADE,'UNIDADE'))            " & vbNewLine

            ' Second source: sales through a fiscal printer (ECF). The period is tested on
            ' EF.DTA_ECF, not on the movement date. DAE matches DTA_ECF against the movement date
            ' converted with style 112 (yyyymmdd), plus the terminal and the tax code and rate.
            ' Only sales with COO > 0, CCF > 0 and a reduction date count. Because EF columns are
            ' tested in WHERE, sales with no ECF match are excluded despite the LEFT JOIN. A
            ' missing unit becomes 'UN'. The sForne filter is not applied here.
            Reg0190 = Reg0190 & " /***************VENDAS COM ECF***************/" & vbNewLine &
            " INSERT #UNIDADE(                            " & vbNewLine &
            " COD_UNIDADE,                                " & vbNewLine &
            " DSC_UNIDADE)                                " & vbNewLine &
            " (SELECT                                     " & vbNewLine &
            " ISNULL(PB.COD_UNIDADE,'UN'),                " & vbNewLine &
            " ISNULL(U.DSC_UNIDADE,'UNIDADE')             " & vbNewLine &
            " FROM TB_ITENS_MOVIMENTACAO (NOLOCK) IM      " & vbNewLine &
            " LEFT OUTER JOIN TB_PRODUTO_BASICO PB ON     " & vbNewLine &
            "      PB.COD_PRODUTO = IM.COD_PRODUTO        " & vbNewLine &
            "	LEFT OUTER JOIN TB_UNIDADE (NOLOCK) U ON    " & vbNewLine &
            "      U.COD_UNIDADE = PB.COD_UNIDADE         " & vbNewLine &
            "	LEFT OUTER JOIN TB_VENDAS (NOLOCK) VD ON    " & vbNewLine &
            "      VD.COD_LOJA = IM.COD_LOJA And          " & vbNewLine &
            "      VD.DTA_HRA_VENDA = IM.DTA_MOVIMENTACAO And " & vbNewLine &
            "      VD.NRO_VENDA = IM.NRO_MOVIMENTACAO     " & vbNewLine &
            "	LEFT OUTER JOIN TB_DADOS_ECF (NOLOCK) DAE ON" & vbNewLine &
            "      DAE.COD_LOJA = IM.COD_LOJA And         " & vbNewLine &
            "      DAE.NRO_TERMINAL = VD.COD_TERMINAL And " & vbNewLine &
            "      DAE.COD_TRIBUTADO = IM.COD_TRIBUTACAO And" & vbNewLine &
            "      DAE.PER_TRIBUTACAO = IM.PER_TRIBUTACAO  AND " & vbNewLine &
            "      DAE.DTA_ECF = CONVERT(VARCHAR,IM.DTA_MOVIMENTACAO,112) " & vbNewLine &
            " LEFT OUTER JOIN TB_ECF (NOLOCK) EF ON       " & vbNewLine &
            "      EF.COD_LOJA = DAE.COD_LOJA And         " & vbNewLine &
            "      EF.DTA_ECF = DAE.DTA_ECF And           " & vbNewLine &
            "      EF.NRO_TERMINAL = DAE.NRO_TERMINAL     " & vbNewLine &
            " WHERE                                       " & vbNewLine &
            " IM.COD_LOJA ='" & sCodLoja & "' AND         " & vbNewLine &
            " EF.DTA_ECF  >= '" & sDtaInicial & " 00:00:00' AND " & vbNewLine &
            " EF.DTA_ECF  <='" & sDtaFinal & " 23:59:59' AND  " & vbNewLine &
            " IM.FLG_MOVIMENTACAO IN ('V') AND            " & vbNewLine &
            " ISNULL(PB.COD_UNIDADE,'UN') <> '' AND       " & vbNewLine &
            " VD.COO > 0 AND VD.CCF > 0 AND               " & vbNewLine &
            " EF.DTA_REDUCAO IS NOT NULL                  " & vbNewLine &
            " GROUP BY                                    " & vbNewLine &
            " ISNULL(PB.COD_UNIDADE,'UN'),                " & vbNewLine &
            " ISNULL(U.DSC_UNIDADE,'UNIDADE'))            " & vbNewLine

            ' Third source: sales flagged with an invoice (VD.FLG_NOTA = 'S') in the movement
            ' period. It is neither grouped nor filtered by sForne, so repeats are left to the
            ' final DISTINCT. Its subquery parenthesis closes on the last line of this statement.
            Reg0190 = Reg0190 & "/******** venda com nota  ***************/  " & vbNewLine &
            " INSERT #UNIDADE(                            " & vbNewLine &
            " COD_UNIDADE,                                " & vbNewLine &
            " DSC_UNIDADE)                                " & vbNewLine &
            " (                                           " & vbNewLine &
            " SELECT                                      " & vbNewLine &
            " ISNULL(PB.COD_UNIDADE,'UN'),                " & vbNewLine &
            " ISNULL(U.DSC_UNIDADE,'UNIDADE')             " & vbNewLine &
            " FROM TB_ITENS_MOVIMENTACAO IM               " & vbNewLine &
            " LEFT OUTER JOIN TB_PRODUTO_BASICO PB ON     " & vbNewLine &
            "  PB.COD_PRODUTO = IM.COD_PRODUTO            " & vbNewLine &
            " LEFT OUTER JOIN TB_UNIDADE U ON             " & vbNewLine &
            " U.COD_UNIDADE = PB.COD_UNIDADE              " & vbNewLine &
            " LEFT OUTER JOIN TB_VENDAS VD ON             " & vbNewLine &
            " VD.COD_LOJA = IM.COD_LOJA And               " & vbNewLine &
            " VD.DTA_HRA_VENDA = IM.DTA_MOVIMENTACAO And  " & vbNewLine &
            " VD.NRO_VENDA = IM.NRO_MOVIMENTACAO          " & vbNewLine &
            " WHERE                                       " & vbNewLine &
            " IM.COD_LOJA ='" & sCodLoja & "' AND         " & vbNewLine &
            " IM.DTA_MOVIMENTACAO   >= '" & sDtaInicial & " 00:00:00' AND " & vbNewLine &
            " IM.DTA_MOVIMENTACAO <='" & sDtaFinal & " 23:59:59' AND " & vbNewLine &
            " IM.FLG_MOVIMENTACAO IN ('V') AND            " & vbNewLine &
            " ISNULL(PB.COD_UNIDADE,'UN') <> '' AND       " & vbNewLine &
            " VD.FLG_NOTA ='S')                           " & vbNewLine
            ' With bInventario, every active product of the store that had positive stock at the
            ' end date is added. Units used only by items carried in inventory therefore still
            ' appear in 0190, matching the inventory branch of Reg0200.
            If bInventario Then
                ' Stock at the cutoff is the QTD_ESTOQUE of the latest movement line for that
                ' product and store at or before sDtaFinal 23:59:59. With no such line it falls
                ' back to PE.QTA_ESTOQUE, then to 0, and the product is kept only when the result
                ' is above 0. Example: last movement shows 5, so it is kept. No movement and a
                ' NULL stock give 0, so it is left out.
                Reg0190 = Reg0190 & "/*******PRODUTOS CADASTRO *************/" & vbNewLine & _
                " INSERT #UNIDADE(                            " & vbNewLine &
                " COD_UNIDADE,                                " & vbNewLine &
                " DSC_UNIDADE)                                " & vbNewLine &
                "(SELECT                                                   " & vbNewLine &
                " ISNULL(PB.COD_UNIDADE,'UN'), " & vbNewLine &
                " ISNULL(U.DSC_UNIDADE,'UNIDADE') " & vbNewLine &
                " FROM TB_PRODUTO_BASICO PB                      " & vbNewLine &
                " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE PE ON " & vbNewLine &
                " PE.COD_PRODUTO = PB.COD_PRODUTO " & vbNewLine &
                " LEFT OUTER JOIN TB_UNIDADE U ON " & vbNewLine &
                " U.COD_UNIDADE = PB.COD_UNIDADE " & vbNewLine &
                " WHERE" & vbNewLine &
                " PE.COD_LOJA = '" & sCodLoja & "' AND" & vbNewLine &
                " PE.STATUS_PRODUTO = 'A' AND " & vbNewLine &
                " ISNULL((SELECT TOP 1 QTD_ESTOQUE FROM TB_ITENS_MOVIMENTACAO " & vbNewLine &
                "						  WHERE " & vbNewLine &
                "						  COD_PRODUTO = PE.COD_PRODUTO AND " & vbNewLine &
                "						  COD_LOJA = PE.COD_LOJA AND " & vbNewLine &
                "						  DTA_MOVIMENTACAO <= '" & sDtaFinal & " 23:59:59' " & vbNewLine &
                "						  ORDER BY DTA_MOVIMENTACAO DESC),ISNULL(PE.QTA_ESTOQUE,0)) > 0 ) " & vbNewLine
            End If

            ' Final result: the constant tag '0190', UNID and DESCR. DISTINCT collapses only
            ' identical pairs, so a code that gets different descriptions from different sources
            ' (say its real name and the 'UNIDADE' fallback) yields one row per description. The
            ' DROP comes after the SELECT in the same batch, so the rows are returned before the
            ' table is removed.
            Reg0190 = Reg0190 & " SELECT DISTINCT                           " & vbNewLine &
            " '0190' AS REG_0190,                   " & vbNewLine &
            " COD_UNIDADE AS UNID,                      " & vbNewLine &
            " DSC_UNIDADE AS DESCR                      " & vbNewLine &
            " FROM #UNIDADE                             " & vbNewLine &
            " DROP TABLE #UNIDADE                       " & vbNewLine

        Catch ex As Exception
            ' The function name is put before the message so the caller can tell which register's
            ' builder failed; only the message text is carried into the new exception.
            Throw New Exception("Reg0190 -" & vbNewLine & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Campo 06 (UNID_INV) – Unidade
    ''' Campo 07 (TIPO_ITEM) – Tipo do item
    ''' </summary>
    Public Shared Function Reg0200(ByRef sDtaInicial As String, ByRef sDtaFinal As String, ByRef sCodLoja As String,
                                    bInventario As Boolean, sForne As String,
                                    Optional bHomol As Boolean = False, Optional sDtaEst As String = "") As String
        Try
            ' #PRODMOVIMENTADO takes one row per source line, so a product can appear many times.
            ' The column widths (code 14, description 50, unit 3, rate DECIMAL(5,2)) are the
            ' limits every insert below must fit.
            Reg0200 = " CREATE TABLE #PRODMOVIMENTADO                              " & vbNewLine &
                         " (                                                          " & vbNewLine &
                         " COD_PRODUTO VARCHAR(14),                                   " & vbNewLine &
                         " DSC_PRODUTO VARCHAR(50),                                   " & vbNewLine &
                         " UNIDADE VARCHAR(3) ,                                       " & vbNewLine &
                         " CLASSIFICACAO VARCHAR(30),                                 " & vbNewLine &
                         " CEST VARCHAR(30),                                          " & vbNewLine &
                         " ALIQ DECIMAL(5,2))                                         " & vbNewLine

            ' First source: entries. These are receptions 'R', or movements whose note has
            ' relation flag 'C' and whose item operation is 'E'. Notes of the listed models are
            ' skipped. A movement with no note compares as model '' and passes that test.
            ' Description comes from the movement line, unit defaults to 'UN', CEST defaults to
            ' seven spaces, and the rate is the item's PER_TRIBUTACAO.
            Reg0200 = Reg0200 & "/*************IDENTIFICAÇÃO PRODUTOS ENTRADA *************/" & vbNewLine &
                        "INSERT #PRODMOVIMENTADO                                    " & vbNewLine &
                        " ( COD_PRODUTO,                                            " & vbNewLine &
                        "   DSC_PRODUTO,                                            " & vbNewLine &
                        "   UNIDADE,                                                " & vbNewLine &
                        "   CLASSIFICACAO,                                          " & vbNewLine &
                        "   CEST,                                                   " & vbNewLine &
                        "   ALIQ)                                                   " & vbNewLine &
                        "(SELECT                                                    " & vbNewLine &
                        "   IM.COD_PRODUTO,                                         " & vbNewLine &
                        "   IM.DSC_PRODUTO,                                         " & vbNewLine &
                        "   ISNULL(PB.COD_UNIDADE,'UN'),                                         " & vbNewLine &
                        "   CL.DSC_CLASSIFICACAO,                                   " & vbNewLine &
                        "   ISNULL(PB.DSC_CEST, '       '),                          " & vbNewLine &
                        "   IM.PER_TRIBUTACAO                                       " & vbNewLine &
                        "FROM TB_ITENS_MOVIMENTACAO (NOLOCK) IM                    " & vbNewLine &
                        " LEFT OUTER JOIN TB_PRODUTO_BASICO (NOLOCK) PB ON          " & vbNewLine &
                        "   PB.COD_PRODUTO = IM.COD_PRODUTO                         " & vbNewLine &
                        " LEFT OUTER JOIN TB_CLASSIFICACAO (NOLOCK) CL ON           " & vbNewLine &
                        "   CL.COD_CLASSIFICACAO = PB.COD_CLASSIFICACAO             " & vbNewLine &
                        " LEFT OUTER JOIN TB_NOTA(NOLOCK) NTA ON " & vbNewLine &
                        "   NTA.COD_LOJA = IM.COD_LOJA And        " & vbNewLine &
                        "   NTA.NRO_NOTA = IM.NRO_MOVIMENTACAO And" & vbNewLine &
                        "   NTA.DTA_HRA_NOTA = IM.DTA_MOVIMENTACAO" & vbNewLine &
                        " WHERE                                                     " & vbNewLine &
                        "   IM.COD_LOJA ='" & sCodLoja & "' AND                     " & vbNewLine &
                        "   IM.DTA_MOVIMENTACAO >='" & sDtaInicial & " 00:00:00' AND" & vbNewLine &
                        "   IM.DTA_MOVIMENTACAO <='" & sDtaFinal & " 23:59:59' AND  " & vbNewLine &
                        "   (IM.FLG_MOVIMENTACAO IN ('R') OR " & vbNewLine &
                        "    (ISNULL(NTA.FLAG_RELACIONA,'') = 'C' AND IM.FLG_OPERACAO = 'E')) AND " & vbNewLine &
                        "  ISNULL(NTA.NRO_MODELO,'') NOT IN ('06','21','22','28','29','66')" & vbNewLine
            ' Optional exclusion of relation codes for entry items. It follows the same pasting
            ' and NULL behaviour as in Reg0190, and must precede the closing parenthesis added
            ' next.
            If sForne <> String.Empty Then
                Reg0200 = Reg0200 & " AND NTA.COD_RELACIONA NOT IN (" & sForne & ")" & vbNewLine
            End If

            ' Closes the "(SELECT" of the entry insert. It must come after the optional filter,
            ' otherwise the filter would fall outside the INSERT.
            Reg0200 = Reg0200 & "   )                           " & vbNewLine

            ' Second source: NFC-e sales. These are sale movements 'V' whose TB_CFEC row has model
            ' '65', whose item status is not 'C' or 'D', and whose sale is not marked returned
            ' ('D'). In addition, the sale either carries FLG_NOTA 'S' or has an ECF reduction on
            ' the same terminal and day. sForne does not apply here.
            Reg0200 = Reg0200 & "/*******IDENTIFICAÇÃO PRODUTOS VENDIDOS COM SAT***********/" & vbNewLine &
                              "INSERT #PRODMOVIMENTADO                                    " & vbNewLine &
                              " ( COD_PRODUTO,                                            " & vbNewLine &
                              "   DSC_PRODUTO,                                            " & vbNewLine &
                              "   UNIDADE,                                                " & vbNewLine &
                              "   CLASSIFICACAO,                                          " & vbNewLine &
                              "  CEST,                                                    " & vbNewLine &
                              "   ALIQ)                                                   " & vbNewLine &
                              "(SELECT                                                    " & vbNewLine &
                              "  IM.COD_PRODUTO,                                          " & vbNewLine &
                              "  IM.DSC_PRODUTO,                                          " & vbNewLine &
                              "  ISNULL(PB.COD_UNIDADE,'UN'),                                          " & vbNewLine &
                              "  CL.DSC_CLASSIFICACAO,                                    " & vbNewLine &
                              "  ISNULL(PB.DSC_CEST, '       '),                           " & vbNewLine &
                              "  IM.PER_TRIBUTACAO                                        " & vbNewLine &
                              "  FROM TB_ITENS_MOVIMENTACAO (NOLOCK) IM                   " & vbNewLine &
                              " LEFT OUTER JOIN TB_PRODUTO_BASICO(NOLOCK) PB ON           " & vbNewLine &
                              "  PB.COD_PRODUTO = IM.COD_PRODUTO                          " & vbNewLine &
                              " LEFT OUTER JOIN TB_CLASSIFICACAO CL ON                    " & vbNewLine &
                              "  CL.COD_CLASSIFICACAO = PB.COD_CLASSIFICACAO              " & vbNewLine

            ' The ECF join compares both dates as style-112 text (yyyymmdd), so a sale at any hour
            ' matches the reduction of its calendar day. The last line's ")" closes the "(SELECT"
            ' opened in the previous statement, so the two strings only form valid SQL together.
            Reg0200 = Reg0200 & " LEFT OUTER JOIN TB_VENDAS (NOLOCK) VD ON                  " & vbNewLine &
                              "  VD.COD_LOJA = IM.COD_LOJA And                            " & vbNewLine &
                              "  VD.DTA_HRA_VENDA = IM.DTA_MOVIMENTACAO And               " & vbNewLine &
                              "  VD.NRO_VENDA = IM.NRO_MOVIMENTACAO                       " & vbNewLine &
                              " LEFT OUTER JOIN TB_CFEC (NOLOCK) CF ON                    " & vbNewLine &
                              "  CF.COD_LOJA = VD.COD_LOJA And                            " & vbNewLine &
                              "  CF.DTA_HRA_VENDA = VD.DTA_HRA_VENDA And                  " & vbNewLine &
                              "  CF.NRO_VENDA = VD.NRO_VENDA                              " & vbNewLine &
                              " LEFT OUTER JOIN TB_ECF (NOLOCK) EF ON                     " & vbNewLine &
                              "  EF.COD_LOJA = VD.COD_LOJA And                            " & vbNewLine &
                              "  EF.NRO_TERMINAL = VD.COD_TERMINAL And                    " & vbNewLine &
                              "  Convert(VARCHAR(10), EF.DTA_REDUCAO, 112) =              " & vbNewLine &
                              "  Convert(VARCHAR(10), VD.DTA_HRA_VENDA, 112)              " & vbNewLine &
                              "  WHERE                                                    " & vbNewLine &
                              " IM.COD_LOJA = '" & sCodLoja & "'  AND                     " & vbNewLine &
                              " IM.DTA_MOVIMENTACAO >= '" & sDtaInicial & " 00:00:00' AND " & vbNewLine &
                              " IM.DTA_MOVIMENTACAO <= '" & sDtaFinal & " 23:59:59' AND   " & vbNewLine &
                              " IM.FLG_MOVIMENTACAO IN ('V') AND                          " & vbNewLine &
                              " ISNULL(CF.NRO_MODELO,'') = '65' AND                       " & vbNewLine &
                              " IM.STS_ITEM_MOVIMENTACAO NOT IN ('C','D') AND " & vbNewLine &
                              " ISNULL(VD.STS_DEVOLUCAO,'') <> 'D' AND " & vbNewLine &
                              " (FLG_NOTA ='S' OR EF.NRO_TERMINAL IS NOT NULL) )          " & vbNewLine

            ' Third source: invoices issued by the system ('N') that are model 55, relation flag
            ' 'F' and note operation 'E'. ISNULL turns a missing note into '' values, so a
            ' movement without a note fails these tests.
            Reg0200 = Reg0200 & "/*************IDENTIFICAÇÃO NOTA EMITIDA NO SISTEMA *************/" & vbNewLine &
                        "INSERT #PRODMOVIMENTADO                                    " & vbNewLine &
                        " ( COD_PRODUTO,                                            " & vbNewLine &
                        "   DSC_PRODUTO,                                            " & vbNewLine &
                        "   UNIDADE,                                                " & vbNewLine &
                        "   CLASSIFICACAO,                                          " & vbNewLine &
                        "   CEST,                                                   " & vbNewLine &
                        "   ALIQ)                                                   " & vbNewLine &
                        "(SELECT                                                    " & vbNewLine &
                        "   IM.COD_PRODUTO,                                         " & vbNewLine &
                        "   IM.DSC_PRODUTO,                                         " & vbNewLine &
                        "   ISNULL(PB.COD_UNIDADE,'UN'),                                         " & vbNewLine &
                        "   CL.DSC_CLASSIFICACAO,                                   " & vbNewLine &
                        "   ISNULL(PB.DSC_CEST, '       '),                          " & vbNewLine &
                        "   IM.PER_TRIBUTACAO                                       " & vbNewLine &
                        "FROM TB_ITENS_MOVIMENTACAO (NOLOCK) IM                    " & vbNewLine &
                        " LEFT OUTER JOIN TB_PRODUTO_BASICO (NOLOCK) PB ON          " & vbNewLine &
                        "   PB.COD_PRODUTO = IM.COD_PRODUTO                         " & vbNewLine &
                        " LEFT OUTER JOIN TB_CLASSIFICACAO (NOLOCK) CL ON           " & vbNewLine &
                        "   CL.COD_CLASSIFICACAO = PB.COD_CLASSIFICACAO             " & vbNewLine &
                        " LEFT OUTER JOIN TB_NOTA NTA ON		          " & vbNewLine &
                        " NTA.COD_LOJA = IM.COD_LOJA  AND " & vbNewLine &
                        " NTA.DTA_HRA_NOTA = IM.DTA_MOVIMENTACAO AND " & vbNewLine &
                        " NTA.NRO_NOTA = IM.NRO_MOVIMENTACAO " & vbNewLine

            ' The WHERE leaves the "(SELECT" open so the optional sForne filter can be appended
            ' before it is closed.
            Reg0200 = Reg0200 & " WHERE " & vbNewLine &
                        " IM.COD_LOJA ='" & sCodLoja & "' AND " & vbNewLine &
                        " IM.DTA_MOVIMENTACAO >='" & sDtaInicial & " 00:00:00' AND " & vbNewLine &
                        " IM.DTA_MOVIMENTACAO <='" & sDtaFinal & " 23:59:59' AND " & vbNewLine &
                        " IM.FLG_MOVIMENTACAO IN ('N') AND " & vbNewLine &
                        " ISNULL(NTA.NRO_MODELO,'') NOT IN ('06','21','22','28','29','66') AND " & vbNewLine &
                        " ISNULL(NTA.NRO_MODELO,'') = '55' AND " & vbNewLine &
                        " ISNULL(NTA.FLAG_RELACIONA,'') = 'F' AND " & vbNewLine &
                        " ISNULL(NTA.FLAG_OPERACAO,'') = 'E' " & vbNewLine
            ' Same exclusion rule as for entry items, applied to system-issued notes.
            If sForne <> String.Empty Then
                Reg0200 = Reg0200 & " AND NTA.COD_RELACIONA NOT IN (" & sForne & ")" & vbNewLine
            End If

            ' Closes the subquery of the issued-notes insert; it must stay after the optional
            ' filter.
            Reg0200 = Reg0200 & ")" & vbNewLine

            ' With bInventario, active products with positive stock are added even if they had no
            ' movement in the period. This keeps 0200 consistent with the inventory units added by
            ' Reg0190.
            If bInventario Then
                ' Inventory rows take the description from the product master rather than a
                ' movement line. The rate comes from the fiscal operation joined next, or 0 when
                ' none matches.
                Reg0200 = Reg0200 & "/*******PRODUTOS CADASTRO *************/" & vbNewLine & _
                           " INSERT #PRODMOVIMENTADO                                   " & vbNewLine &
                           " (COD_PRODUTO,                                             " & vbNewLine &
                           "  DSC_PRODUTO,                                             " & vbNewLine &
                           "  UNIDADE,                                                 " & vbNewLine &
                           "  CLASSIFICACAO,                                           " & vbNewLine &
                           "  CEST,                                                    " & vbNewLine &
                           "  ALIQ)                                                    " & vbNewLine &
                           " (SELECT                                                   " & vbNewLine &
                           "  PB.COD_PRODUTO,                                          " & vbNewLine &
                           "  PB.DSC_PRODUTO,                                          " & vbNewLine &
                           "  ISNULL(PB.COD_UNIDADE,'UN') AS COD_UNIDADE,                                          " & vbNewLine &
                           "  CL.DSC_CLASSIFICACAO,                                    " & vbNewLine &
                           "  ISNULL(PB.DSC_CEST, '       '),                           " & vbNewLine &
                           "  ISNULL(OP.PER_TRIBUTACAO,0) AS PER_TRIBUTACAO            " & vbNewLine &
                           " FROM TB_PRODUTO_BASICO PB                      " & vbNewLine &
                           " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE PE ON " & vbNewLine &
                           " PE.COD_PRODUTO = PB.COD_PRODUTO " & vbNewLine &
                           " LEFT OUTER JOIN TB_CLASSIFICACAO CL ON                    " & vbNewLine &
                           "  CL.COD_CLASSIFICACAO = PB.COD_CLASSIFICACAO              " & vbNewLine

                ' The operation chosen is the store's principal sales output operation for the
                ' product's classification (type 'V', operation 'S', principal 'S'). If several
                ' rows match, the product is inserted once per match. The final GROUP BY still
                ' reduces it to one row.
                Reg0200 = Reg0200 & " LEFT OUTER JOIN TB_OPERACAO_FISCAL OP ON" & vbNewLine &
                          " OP.COD_CLASSIFICACAO = PB.COD_CLASSIFICACAO AND" & vbNewLine &
                          " OP.FLG_TIPO_OPERACAO = 'V'  AND" & vbNewLine &
                          " OP.FLG_OPERACAO = 'S' AND" & vbNewLine &
                          " OP.FLG_PRINCIPAL = 'S' AND" & vbNewLine &
                          " OP.COD_LOJA = PE.COD_LOJA" & vbNewLine &
                          " LEFT OUTER JOIN TB_EMPRESAS E ON" & vbNewLine &
                          " E.COD_LOJA = PE.COD_LOJA" & vbNewLine &
                          " WHERE" & vbNewLine &
                          " PE.COD_LOJA = '" & sCodLoja & "' AND" & vbNewLine &
                          " PE.STATUS_PRODUTO = 'A'  " & vbNewLine

                ' The stock cutoff here is sDtaEst, not sDtaFinal, so the caller picks the
                ' inventory date separately. The fallback order is the latest movement quantity,
                ' then PE.QTA_ESTOQUE, then 0. The trailing ")" closes the "(SELECT" of this
                ' insert.
                Reg0200 = Reg0200 & " AND ISNULL((SELECT TOP 1 QTD_ESTOQUE FROM TB_ITENS_MOVIMENTACAO " & vbNewLine &
                          "						  WHERE " & vbNewLine &
                          "						  COD_PRODUTO = PE.COD_PRODUTO AND " & vbNewLine &
                          "						  COD_LOJA = PE.COD_LOJA AND " & vbNewLine &
                          "						  DTA_MOVIMENTACAO <= '" & sDtaEst & " 23:59:59' " & vbNewLine &
                          "						  ORDER BY DTA_MOVIMENTACAO DESC),ISNULL(PE.QTA_ESTOQUE,0)) > 0 ) " & vbNewLine

            End If

            ' GROUP BY COD_PRODUTO yields one row per product. Description, unit, NCM (taken from
            ' DSC_CLASSIFICACAO), CEST and rate come from correlated TOP 1 subqueries without
            ' ORDER BY. When sources disagree, which row supplies each value is therefore not
            ' fixed, and different columns may come from different rows. TIPO_ITEM is always '00'.
            ' Barcode, previous code, EX_IPI, COD_GEN and COD_LST are always empty.
            Reg0200 = Reg0200 & " Select DISTINCT                                           " & vbNewLine &
                        "  '0200' AS REG_0200,                                      " & vbNewLine &
                        "   COD_PRODUTO AS COD_ITEM,                                " & vbNewLine &
                        "   (SELECT TOP 1 P.DSC_PRODUTO FROM #PRODMOVIMENTADO P WHERE P.COD_PRODUTO = #PRODMOVIMENTADO.COD_PRODUTO) AS DESCR_ITEM, " & vbNewLine &
                        "  '' AS COD_BARRA,                                         " & vbNewLine &
                        "  '' AS COD_ANT_ITEM,                                      " & vbNewLine &
                        "  (SELECT TOP 1 P.UNIDADE FROM #PRODMOVIMENTADO P WHERE P.COD_PRODUTO = #PRODMOVIMENTADO.COD_PRODUTO) AS UNID_INV,                                     " & vbNewLine &
                        " '00' AS TIPO_ITEM,                                        " & vbNewLine &
                        "  (SELECT TOP 1 P.CLASSIFICACAO FROM #PRODMOVIMENTADO P WHERE P.COD_PRODUTO = #PRODMOVIMENTADO.COD_PRODUTO) AS COD_NCM, " & vbNewLine &
                        "  (SELECT TOP 1 P.CEST FROM #PRODMOVIMENTADO P WHERE P.COD_PRODUTO = #PRODMOVIMENTADO.COD_PRODUTO) AS CEST, " & vbNewLine &
                        "  '' AS EX_IPI,                                            " & vbNewLine &
                        "  '' AS COD_GEN,                                           " & vbNewLine &
                        "  '' AS COD_LST,                                           " & vbNewLine &
                        "  (SELECT TOP 1 P.ALIQ FROM #PRODMOVIMENTADO P WHERE P.COD_PRODUTO = #PRODMOVIMENTADO.COD_PRODUTO)  AS ALIQ_ICMS " & vbNewLine &
                        " FROM #PRODMOVIMENTADO                                     " & vbNewLine &
                        "GROUP BY COD_PRODUTO                                       " & vbNewLine

            ' Dropped after the SELECT in the same batch, so the result set is produced first.
            Reg0200 = Reg0200 & "DROP TABLE #PRODMOVIMENTADO                                " & vbNewLine

        Catch ex As Exception
            ' The prefix identifies Reg0200 to the caller; only the message text is kept.
            Throw New Exception("Reg0200 -" & vbNewLine & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Register 0400: one row per derived CFOP with its description, for entry movements ('R'
    ''' receptions and 'N' notes, item operation 'E') of the store in the period. It is a single
    ''' SELECT with no temp table. Its result has only COD_NAT and DSC_CFOP, with no register tag
    ''' column.
    ''' </summary>
    Public Shared Function Reg0400(ByRef sDtaInicial As String, ByRef sDtaFinal As String, ByRef sCodLoja As String, sForne As String) As String
        Try
            ' CFOP rule: use IM.NRO_CFOP when it is not empty. Otherwise, a tax code of 'F' or
            ' NULL gives '2403' when the store UF differs from the note UF and '1403' when they
            ' match. Any other tax code gives '2102' or '1102' the same way. Example: empty CFOP,
            ' tax code 'T', store UF SP, note UF MG gives '2102'. The expression is repeated in
            ' the CFOP join and in GROUP BY, and all three copies must stay identical.
            Reg0400 = " SELECT " & vbNewLine &
            "       (CASE WHEN ISNULL(IM.NRO_CFOP,'') <> '' THEN ISNULL(IM.NRO_CFOP,'') ELSE CASE WHEN ISNULL(IM.COD_TRIBUTACAO,'F') = 'F' THEN  (CASE WHEN ISNULL(E.UF,'') <> ISNULL(NTA.UF_NOTA,'') THEN '2403' ELSE '1403' END) ELSE (CASE WHEN ISNULL(E.UF,'') <> ISNULL(NTA.UF_NOTA,'') THEN '2102' ELSE '1102' END) END END) AS COD_NAT, " & vbNewLine &
            "       ISNULL(CFO.DSC_CFOP,'VENDA MERCADORIA TERCEIROS') AS DSC_CFOP " & vbNewLine &
            "    FROM TB_NOTA NTA " & vbNewLine &
            "    LEFT OUTER JOIN TB_ITENS_MOVIMENTACAO IM ON " & vbNewLine &
            "       IM.COD_LOJA = NTA.COD_LOJA AND " & vbNewLine &
            "       IM.DTA_MOVIMENTACAO = NTA.DTA_HRA_NOTA AND " & vbNewLine &
            "       IM.NRO_MOVIMENTACAO = NTA.NRO_NOTA " & vbNewLine &
            "    LEFT OUTER JOIN TB_EMPRESAS E (NOLOCK) ON " & vbNewLine &
            "       E.COD_LOJA = IM.COD_LOJA " & vbNewLine &
            "    LEFT OUTER JOIN TB_CFOP CFO ON " & vbNewLine &
            "       CFO.COD_CFOP = (CASE WHEN ISNULL(IM.NRO_CFOP,'') <>'' THEN 	ISNULL(IM.NRO_CFOP, '') ELSE CASE WHEN ISNULL(IM.COD_TRIBUTACAO,'F') = 'F' THEN  (CASE WHEN ISNULL(E.UF,'') <> ISNULL(NTA.UF_NOTA,'') THEN '2403' ELSE '1403' END) ELSE (CASE WHEN ISNULL(E.UF,'') <> ISNULL(NTA.UF_NOTA,'') THEN '2102' ELSE '1102' END) END END) " & vbNewLine &
            "    WHERE " & vbNewLine &
            "       IM.COD_LOJA = '" & sCodLoja & "' AND " & vbNewLine &
            "       IM.FLG_MOVIMENTACAO IN ('R','N') AND " & vbNewLine &
            "       IM.FLG_OPERACAO = 'E' AND " & vbNewLine &
            "       IM.DTA_MOVIMENTACAO >= '" & sDtaInicial & " 00:00:00' AND " & vbNewLine &
            "       IM.DTA_MOVIMENTACAO <= '" & sDtaFinal & " 23:59:59' AND " & vbNewLine &
            "       ISNULL(NTA.NRO_MODELO,'') NOT IN ('06','21','22','28','29','66')  " & vbNewLine
            ' Same exclusion mechanism as the other registers; "" and String.Empty are equal here.
            If sForne <> "" Then
                Reg0400 &= " AND NTA.COD_RELACIONA NOT IN (" & sForne & ")" & vbNewLine
            End If
            ' E.UF comes from the single filtered store, so it does not split groups. Rows are
            ' ordered by CFO.DSC_CFOP. A CFOP with no TB_CFOP row has a NULL there and sorts first
            ' in SQL Server, while the SELECT shows the default description for it.
            Reg0400 &= "    GROUP BY " & vbNewLine &
            "       E.UF, " & vbNewLine &
            "      (CASE WHEN ISNULL(IM.NRO_CFOP,'') <> '' THEN ISNULL(IM.NRO_CFOP,'') ELSE CASE WHEN ISNULL(IM.COD_TRIBUTACAO,'F') = 'F' THEN  (CASE WHEN ISNULL(E.UF,'') <> ISNULL(NTA.UF_NOTA,'') THEN '2403' ELSE '1403' END) ELSE (CASE WHEN ISNULL(E.UF,'') <> ISNULL(NTA.UF_NOTA,'') THEN '2102' ELSE '1102' END) END END), " & vbNewLine &
            "      CFO.DSC_CFOP " & vbNewLine &
            " ORDER BY CFO.DSC_CFOP ASC " & vbNewLine &
            " " & vbNewLine

        Catch ex As Exception
            ' The prefix identifies Reg0400 to the caller.
            Throw New Exception("Reg0400 -" & vbNewLine & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Register 0500: distinct account rows reached from the store's receptions and issued notes in
    ''' the period. TB_PLANO_CONTABEIS is found through the IDE_CFOP of the note's CFOP (first
    ''' TB_CFOP row found) together with the store code.
    ''' </summary>
    Public Shared Function Reg0500(ByRef sDtaInicial As String, ByRef sDtaFinal As String, ByRef sCodLoja As String, sForne As String, Optional bHomol As Boolean = False) As String
        Try
            ' OPF matching maps movement flag 'R' to type 'B' and uses any other flag as is. The
            ' state flag is 'F' when the supplier UF differs from the store UF, otherwise 'D'. A
            ' NULL supplier UF makes the comparison unknown, so it also gives 'D'. CGCPF is 'S'
            ' only for an 11-character CNPJCPF. Filtering on NTA.COD_LOJA keeps only movements
            ' matched to a TB_NOTA row. Rows without an analytic account code are dropped. DT_ALT
            ' is yyyymmdd via style 112, and CNPJ_EST is always empty.
            Reg0500 = " Select DISTINCT                        " & vbNewLine &
                        " '0500' AS REG_0500,                    " & vbNewLine &
                        " CONVERT(VARCHAR,PC.DTA_ULT_ALTERACAO,112) AS DT_ALT, " & vbNewLine &
                        " COD_CONTA AS COD_NAT_CC, " & vbNewLine &
                        " COD_TIPO_CONTA AS IND_CTA, " & vbNewLine &
                        " NRO_CONTA_ANALITICA AS NIVEL, " & vbNewLine &
                        " ISNULL(COD_CONTA_ANALITICA,'') AS COD_CTA, " & vbNewLine &
                        " DSC_CONTA_ANALITICA AS NOME_CTA, " & vbNewLine &
                        " COD_CONTA_CORRELACIONADA COD_CTA_REF, " & vbNewLine &
                        " '' AS CNPJ_EST " & vbNewLine &
                        " FROM TB_ITENS_MOVIMENTACAO (NOLOCK) IM  " & vbNewLine &
                        " LEFT OUTER JOIN TB_PRODUTO_BASICO (NOLOCK) PB ON " & vbNewLine &
                        " PB.COD_PRODUTO = IM.COD_PRODUTO       " & vbNewLine &
                        " LEFT OUTER JOIN TB_CLASSIFICACAO CL ON" & vbNewLine &
                        " CL.COD_CLASSIFICACAO = PB.COD_CLASSIFICACAO               " & vbNewLine &
                        " LEFT OUTER JOIN TB_NOTA (NOLOCK) NTA ON " & vbNewLine &
                        " NTA.COD_LOJA = IM.COD_LOJA And        " & vbNewLine &
                        " NTA.NRO_NOTA = IM.NRO_MOVIMENTACAO AND " & vbNewLine &
                        " NTA.DTA_HRA_NOTA = IM.DTA_MOVIMENTACAO " & vbNewLine &
                        " LEFT OUTER JOIN TB_EMPRESAS (NOLOCK) E ON " & vbNewLine &
                        " E.COD_LOJA = IM.COD_LOJA " & vbNewLine &
                        " LEFT OUTER JOIN TB_FABRICANTE (NOLOCK) FA ON " & vbNewLine &
                        " FA.COD_FABRICANTE = NTA.COD_RELACIONA " & vbNewLine &
                        " LEFT OUTER JOIN TB_UF (NOLOCK) U ON " & vbNewLine &
                        " U.UF = NTA.UF_NOTA " & vbNewLine &
                        " LEFT OUTER JOIN TB_OPERACAO_FISCAL (NOLOCK) OPF ON " & vbNewLine &
                        " OPF.COD_CLASSIFICACAO = PB.COD_CLASSIFICACAO AND " & vbNewLine &
                        " OPF.FLG_TIPO_OPERACAO = (CASE WHEN IM.FLG_MOVIMENTACAO = 'R' THEN 'B' ELSE IM.FLG_MOVIMENTACAO END) AND " & vbNewLine &
                        " OPF.FLG_OPERACAO = IM.FLG_OPERACAO AND " & vbNewLine &
                        " OPF.COD_LOJA = IM.COD_LOJA  AND" & vbNewLine &
                        " OPF.FLG_ESTADO = (CASE WHEN FA.UF <> E.UF THEN 'F' ELSE 'D' END) AND " & vbNewLine &
                        " OPF.FLG_CGCPF = (CASE WHEN LEN(ISNULL(FA.CNPJCPF,'')) = 11 THEN 'S' ELSE 'N' END) " & vbNewLine &
                        " LEFT OUTER JOIN TB_PIS (NOLOCK) P ON " & vbNewLine &
                        " P.COD_PIS = OPF.COD_PIS AND " & vbNewLine &
                        " P.FLAG_PIS = OPF.FLG_PIS " & vbNewLine &
                        " LEFT OUTER JOIN TB_COFINS (NOLOCK) CF ON " & vbNewLine &
                        " CF.COD_COFINS = OPF.COD_COFINS AND " & vbNewLine &
                        " CF.FLAG_COFINS = OPF.FLG_COFINS " & vbNewLine &
                        " LEFT OUTER JOIN TB_PLANO_CONTABEIS (NOLOCK) PC ON " & vbNewLine &
                        " PC.IDE_CFOP = (SELECT TOP 1 IDE_CFOP FROM TB_CFOP WHERE COD_CFOP = NTA.NRO_CFOP) AND " & vbNewLine &
                        " PC.COD_LOJA = IM.COD_LOJA " & vbNewLine &
                        " WHERE " & vbNewLine &
                        " IM.FLG_MOVIMENTACAO IN ('R','N') AND " & vbNewLine &
                        " NTA.COD_LOJA ='" & sCodLoja & "' AND " & vbNewLine &
                        " ISNULL(COD_CONTA_ANALITICA,'') <> '' AND " & vbNewLine &
                        " IM.DTA_MOVIMENTACAO >='" & sDtaInicial & " 00:00:00' AND " & vbNewLine &
                        " IM.DTA_MOVIMENTACAO <='" & sDtaFinal & " 23:59:59' " & vbNewLine
            ' Appended after the date range and before GROUP BY, so the clause stays inside the
            ' WHERE.
            If sForne <> String.Empty Then
                Reg0500 = Reg0500 & " AND NTA.COD_RELACIONA NOT IN (" & sForne & ")" & vbNewLine
            End If

            ' The grouping repeats every non-constant output expression, so each distinct account
            ' and date combination appears once. If an account's last-change date differs between
            ' rows, it appears once per date.
            Reg0500 = Reg0500 & " GROUP BY " & vbNewLine &
            " CONVERT(VARCHAR,PC.DTA_ULT_ALTERACAO,112), " & vbNewLine &
            " COD_CONTA, " & vbNewLine &
            " COD_TIPO_CONTA, " & vbNewLine &
            " NRO_CONTA_ANALITICA, " & vbNewLine &
            " COD_CONTA_ANALITICA, " & vbNewLine &
            " DSC_CONTA_ANALITICA, " & vbNewLine &
            " COD_CONTA_CORRELACIONADA" & vbNewLine

        Catch ex As Exception
            ' The prefix identifies Reg0500 to the caller; only the message text is carried over.
            Throw New Exception("Reg0500 -" & vbNewLine & ex.Message)
        End Try
    End Function

End Class
