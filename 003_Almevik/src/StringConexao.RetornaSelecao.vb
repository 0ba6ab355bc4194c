' Appends SQL filter conditions to a query text built by the caller, driven by the fields of a
' ProPublicas.PadraoSelecao selection and handled one field at a time in a fixed order. Before
' each condition the code looks for WHERE in the text so far: if it finds one it joins with AND,
' and if not it opens the clause, so the first active filter starts the clause and the rest chain
' onto it. Text values pass through TextoSql before they are quoted, and decimal values are
' written with a dot separator. The caller's query must already join every table that an active
' filter names. Any exception replaces the whole text with an empty string.
Imports Auxiliares
Imports System.Data.SqlClient
Imports System.Globalization

Partial Public Class StringConexao


    ''' <summary>
    ''' Changes sString in place through ByRef and returns nothing. A string field that is empty or
    ''' Nothing adds no condition, because VB string comparison treats Nothing as equal to an empty
    ''' string. A numeric field that is zero or negative also adds no condition. When bPromo is True
    ''' the promotion filter is skipped even if sCodPromo is filled.
    ''' </summary>
    Public Shared Sub RetornaSelecao(ByRef sString As String, ByVal strutura As ProPublicas.PadraoSelecao, Optional bPromo As Boolean = False)

        ' Shared by the stock-range block and the stock-value block. Each block reassigns it
        ' before use, to decide whether its two bounds are used as given or swapped.
        Dim bEst As Boolean = False
        ' Zero means unset here: a decimal starts at zero and is only assigned when sMaiorque is
        ' filled. dValormenor works the same way with sMenorque.
        Dim dValormaior As Decimal
        Dim dValormenor As Decimal
        ' Set by either sale-date block, so the sale-type condition is appended once after both
        ' blocks instead of once per bound.
        Dim bVenda As Boolean = False
        Try
            'Faz tratamento dos campos do filtro

            '---------------SELECIONA PBM
            If strutura.sPbm <> "" Then
                ' SEMPBM is a sentinel that selects rows with no administrator code, matching an
                ' empty code or NULL.
                If strutura.sPbm = "SEMPBM" Then
                    ' IndexOf is case-sensitive and looks for WHERE anywhere after the first
                    ' character. If it is found, the condition is chained with AND; otherwise this
                    ' block opens the clause. Every block below repeats this test, so the order of
                    ' the filters never changes which keyword appears.
                    If sString.IndexOf("WHERE") > 0 Then
                        sString = sString & " AND (TB_ITENS_MOVIMENTACAO.COD_ADMINISTRADOR = '' OR  TB_ITENS_MOVIMENTACAO.COD_ADMINISTRADOR IS NULL) " & vbCrLf
                    Else
                        sString = sString & " WHERE (TB_ITENS_MOVIMENTACAO.COD_ADMINISTRADOR = '' OR TB_ITENS_MOVIMENTACAO.COD_ADMINISTRADOR IS NULL) " & vbCrLf
                    End If
                Else
                    ' A semicolon list becomes a quoted IN list. A;B goes through TextoSql first,
                    ' then each semicolon becomes ',' so the line below produces IN ('A','B'). The
                    ' Replace runs after TextoSql, so the quotes it inserts are never passed
                    ' through TextoSql.
                    Dim sPBM As String = TextoSql(strutura.sPbm.ToString()).Replace(";", "','")
                    If sString.IndexOf("WHERE") > 0 Then
                        sString = sString & " AND TB_ITENS_MOVIMENTACAO.COD_ADMINISTRADOR IN ('" & sPBM.ToString() & "') " & vbCrLf
                    Else
                        sString = sString & " WHERE TB_ITENS_MOVIMENTACAO.COD_ADMINISTRADOR IN ('" & sPBM.ToString() & "') " & vbCrLf
                    End If
                End If
            End If

            '---------------SELECIONA PRECO DE
            If strutura.dPrecode > 0 Then
                If sString.IndexOf("WHERE") > 0 Then
                    ' VALOR_VENDA has no table prefix, so only one table in the caller's query may
                    ' have that column. Decimal.ToString follows the current culture, and turning
                    ' the comma into a dot makes a value such as 12,5 read as 12.5 in SQL.
                    sString = sString & " AND VALOR_VENDA >= " & strutura.dPrecode.ToString.Replace(",", ".").Replace(",", ".") & " " & vbCrLf
                Else
                    sString = sString & " WHERE VALOR_VENDA >= " & strutura.dPrecode.ToString.Replace(",", ".").Replace(",", ".") & " " & vbCrLf
                End If
            End If

            '---------------SELECIONA PREÇO ATE
            If strutura.dPrecoate > 0 Then
                If sString.IndexOf("WHERE") > 0 Then
                    sString = sString & " AND VALOR_VENDA <= " & strutura.dPrecoate.ToString.Replace(",", ".").Replace(",", ".") & " " & vbCrLf
                Else
                    sString = sString & " WHERE VALOR_VENDA <= " & strutura.dPrecoate.ToString.Replace(",", ".").Replace(",", ".") & " " & vbCrLf
                End If
            End If

            '---------------SELECIONA ATRIBUTO 1
            If strutura.sAtributo1 = "INDETERMINADA" Or strutura.sAtributo1 = "INDETERMINADO" Then
                ' INDETERMINADA or INDETERMINADO selects products with no attribute, matched as
                ' empty or NULL on TB_ATRIBUTO_1. A real code is compared on TB_PRODUTO_BASICO
                ' instead, so the caller's query must reference both tables.
                If sString.IndexOf("WHERE") > 0 Then
                    sString = sString & " AND ISNULL(TB_ATRIBUTO_1.COD_ATRIBUTO_1,'') = '' " & vbCrLf
                Else
                    sString = sString & " WHERE ISNULL(TB_ATRIBUTO_1.COD_ATRIBUTO_1,'') = '' " & vbCrLf
                End If
            Else
                If strutura.sAtributo1 <> "" Then
                    If sString.IndexOf("WHERE") > 0 Then
                        sString = sString & " AND TB_PRODUTO_BASICO.COD_ATRIBUTO_1 = '" & TextoSql(strutura.sAtributo1) & "' " & vbCrLf
                    Else
                        sString = sString & " WHERE TB_PRODUTO_BASICO.COD_ATRIBUTO_1 = '" & TextoSql(strutura.sAtributo1) & "' " & vbCrLf
                    End If
                End If
            End If

            '---------------SELECIONA ATRIBUTO 2
            If strutura.sAtributo2 = "INDETERMINADA" Or strutura.sAtributo2 = "INDETERMINADO" Then
                ' Same sentinel rule as the first attribute: TB_ATRIBUTO_2 for the empty case and
                ' TB_PRODUTO_BASICO for a real code.
                If sString.IndexOf("WHERE") > 0 Then
                    sString = sString & " AND ISNULL(TB_ATRIBUTO_2.COD_ATRIBUTO_2,'') = ''" & vbCrLf
                Else
                    sString = sString & " WHERE ISNULL(TB_ATRIBUTO_2.COD_ATRIBUTO_2,'') = ''" & vbCrLf
                End If
            Else
                If strutura.sAtributo2 <> "" Then
                    If sString.IndexOf("WHERE") > 0 Then
                        sString = sString & " AND TB_PRODUTO_BASICO.COD_ATRIBUTO_2 = '" & TextoSql(strutura.sAtributo2) & "' " & vbCrLf
                    Else
                        sString = sString & " WHERE TB_PRODUTO_BASICO.COD_ATRIBUTO_2 = '" & TextoSql(strutura.sAtributo2) & "' " & vbCrLf
                    End If
                End If
            End If

            '---------------SELECIONA CLASSIFICACAO
            If strutura.sClassificacao <> "" Then
                If sString.IndexOf("WHERE") > 0 Then
                    sString = sString & " AND TB_PRODUTO_BASICO.COD_CLASSIFICACAO = '" & TextoSql(strutura.sClassificacao) & "' " & vbCrLf
                Else
                    sString = sString & " WHERE TB_PRODUTO_BASICO.COD_CLASSIFICACAO = '" & TextoSql(strutura.sClassificacao) & "' " & vbCrLf
                End If
            End If

            '---------------SELECIONA PROMOCAO
            If Not bPromo Then
                ' Only reached when the caller leaves bPromo False. The promotion code is trimmed
                ' before TextoSql.
                If strutura.sCodPromo <> "" Then
                    If sString.IndexOf("WHERE") > 0 Then
                        sString = sString & " AND TB_PROMO_PRODUTO.COD_PROMOCAO = '" & TextoSql(Trim(strutura.sCodPromo)) & "' " & vbCrLf
                    Else
                        sString = sString & " WHERE TB_PROMO_PRODUTO.COD_PROMOCAO = '" & TextoSql(Trim(strutura.sCodPromo)) & "' " & vbCrLf
                    End If
                End If
            End If


            '---------------SELECIONA CURVA QUANTIDADE
            If strutura.sCurvaqtd <> "" Then
                If sString.IndexOf("WHERE") > 0 Then
                    sString = sString & " AND TB_PRODUTO_ESTOQUE.CURVA_ABCQ = '" & TextoSql(strutura.sCurvaqtd) & "' " & vbCrLf
                Else
                    sString = sString & " WHERE TB_PRODUTO_ESTOQUE.CURVA_ABCQ = '" & TextoSql(strutura.sCurvaqtd) & "' " & vbCrLf
                End If
            End If

            '---------------SELECIONA CURVA VALOR
            If strutura.sCurvavalor <> "" AndAlso strutura.sCurvavalor <> "0,00" Then
                ' Besides an empty value, the literal 0,00 also counts as no curve value, so that
                ' text never reaches the query.
                If sString.IndexOf("WHERE") > 0 Then
                    sString = sString & " AND TB_PRODUTO_ESTOQUE.CURVA_ABCV = '" & TextoSql(strutura.sCurvavalor) & "' " & vbCrLf
                Else
                    sString = sString & " WHERE TB_PRODUTO_ESTOQUE.CURVA_ABCV = '" & TextoSql(strutura.sCurvavalor) & "' " & vbCrLf
                End If
            End If

            '---------------SELECIONA DATA ALTERACAO PRECO DE
            If strutura.sDataprecode IsNot Nothing AndAlso strutura.sDataprecode <> String.Empty Then
                If sString.IndexOf("WHERE") > 0 Then
                    ' The caller's date text gets a start-of-day time. The upper bound below gets
                    ' 23:59:59, so both end days are included in full.
                    sString = sString & " AND DTA_ALTERACAO_VALOR >= '" & TextoSql(strutura.sDataprecode) & " 00:00:00' " & vbCrLf
                Else
                    sString = sString & " WHERE DTA_ALTERACAO_VALOR >= '" & TextoSql(strutura.sDataprecode) & " 00:00:00' " & vbCrLf
                End If
            End If

            '---------------SELECIONA DATA ALTERACAO PREÇO ATE
            If strutura.sDataprecoate IsNot Nothing AndAlso strutura.sDataprecoate <> String.Empty Then
                If sString.IndexOf("WHERE") > 0 Then
                    sString = sString & " AND DTA_ALTERACAO_VALOR <= '" & TextoSql(strutura.sDataprecoate) & " 23:59:59' " & vbCrLf
                Else
                    sString = sString & " WHERE DTA_ALTERACAO_VALOR <= '" & TextoSql(strutura.sDataprecoate) & " 23:59:59' " & vbCrLf
                End If
            End If

            '---------------SELECIONA Descrição DE
            If strutura.sDescricaode <> "" Then
                If sString.IndexOf("WHERE") > 0 Then
                    ' The description bounds compare text, so the range follows the database
                    ' collation's ordering of DSC_PRODUTO.
                    sString = sString & " AND TB_PRODUTO_BASICO.DSC_PRODUTO >= '" & TextoSql(strutura.sDescricaode) & "' " & vbCrLf
                Else
                    sString = sString & " WHERE TB_PRODUTO_BASICO.DSC_PRODUTO >= '" & TextoSql(strutura.sDescricaode) & "' " & vbCrLf
                End If
            End If

            '---------------SELECIONA Descrição ATE
            If strutura.sDescricaoate <> "" Then
                If sString.IndexOf("WHERE") > 0 Then
                    sString = sString & " AND TB_PRODUTO_BASICO.DSC_PRODUTO <= '" & TextoSql(strutura.sDescricaoate) & "' " & vbCrLf
                Else
                    sString = sString & " WHERE TB_PRODUTO_BASICO.DSC_PRODUTO <= '" & TextoSql(strutura.sDescricaoate) & "' " & vbCrLf
                End If
            End If

            '---------------SELECIONA Endereco
            If strutura.sEndereco <> "" Then
                If sString.IndexOf("WHERE") > 0 Then
                    sString = sString & " AND TB_PRODUTO_ESTOQUE.COD_ENDERECO_PRODUTO = '" & TextoSql(strutura.sEndereco) & "' " & vbCrLf
                Else
                    sString = sString & " WHERE TB_PRODUTO_ESTOQUE.COD_ENDERECO_PRODUTO = '" & TextoSql(strutura.sEndereco) & "' " & vbCrLf
                End If
            End If

            '---------------SELECIONA ESTOQUE
            Dim dEstoquede As Decimal
            Dim dEstoqueate As Decimal
            If strutura.sEstDe <> String.Empty Then
                ' Convert.ToDecimal reads the text with the current culture. Text that is not
                ' numeric throws, which leads to the catch and leaves sString empty.
                dEstoquede = Convert.ToDecimal(strutura.sEstDe)
            End If
            If strutura.sEstAte <> String.Empty Then
                dEstoqueate = Convert.ToDecimal(strutura.sEstAte)
            End If

            ' If either bound is zero or unset, the bounds are kept as given. If both are set and
            ' De is not below Ate, they are swapped. Example: De 50 and Ate 10 give bEst False, so
            ' the Else branch writes QTA_ESTOQUE >= 10 and QTA_ESTOQUE <= 50. Equal bounds also
            ' take the Else branch and give the same one-value range.
            If dEstoquede <> 0 AndAlso dEstoqueate <> 0 Then
                bEst = dEstoquede < dEstoqueate
            Else
                bEst = True
            End If

            '---------------SELECIONA ESTOQUE
            If bEst Then
                ' The decision to write a bound looks at the text, not the number, so a bound
                ' typed as 0 is still written.
                If strutura.sEstAte <> String.Empty Then
                    If sString.IndexOf("WHERE") > 0 Then
                        sString = sString & " AND TB_PRODUTO_ESTOQUE.QTA_ESTOQUE <= " & dEstoqueate.ToString.Replace(",", ".") & " " & vbCrLf
                    Else
                        sString = sString & " WHERE TB_PRODUTO_ESTOQUE.QTA_ESTOQUE <= " & dEstoqueate.ToString.Replace(",", ".") & " " & vbCrLf
                    End If
                End If
                If strutura.sEstDe <> String.Empty Then
                    If sString.IndexOf("WHERE") > 0 Then
                        sString = sString & " AND TB_PRODUTO_ESTOQUE.QTA_ESTOQUE >= " & dEstoquede.ToString.Replace(",", ".") & " " & vbCrLf
                    Else
                        sString = sString & " WHERE TB_PRODUTO_ESTOQUE.QTA_ESTOQUE >= " & dEstoquede.ToString.Replace(",", ".") & " " & vbCrLf
                    End If
                End If
            Else
                ' Swapped order: Ate becomes the lower bound and De the upper bound.
                If strutura.sEstAte <> String.Empty Then
                    If sString.IndexOf("WHERE") > 0 Then
                        sString = sString & " AND TB_PRODUTO_ESTOQUE.QTA_ESTOQUE >= " & dEstoqueate.ToString.Replace(",", ".") & " " & vbCrLf
                    Else
                        sString = sString & " WHERE TB_PRODUTO_ESTOQUE.QTA_ESTOQUE >= " & dEstoqueate.ToString.Replace(",", ".") & " " & vbCrLf
                    End If
                End If
                If strutura.sEstDe <> String.Empty Then
                    If sString.IndexOf("WHERE") > 0 Then
                        sString = sString & " AND TB_PRODUTO_ESTOQUE.QTA_ESTOQUE <= " & dEstoquede.ToString.Replace(",", ".") & " " & vbCrLf
                    Else
                        sString = sString & " WHERE TB_PRODUTO_ESTOQUE.QTA_ESTOQUE <= " & dEstoquede.ToString.Replace(",", ".") & " " & vbCrLf
                    End If
                End If
            End If

            '---------------SELECIONA FABRICANTE
            If strutura.sFabricante = "INDETERMINADO" OrElse strutura.sFabricante = "INDETERMINADA" Then
                ' Same INDETERMINADO or INDETERMINADA sentinel, but here both the empty test and
                ' the real code use TB_PRODUTO_BASICO.
                If sString.IndexOf("WHERE") > 0 Then
                    sString = sString & " AND ISNULL(TB_PRODUTO_BASICO.COD_FABRICANTE,'') = '' " & vbCrLf
                Else
                    sString = sString & " WHERE ISNULL(TB_PRODUTO_BASICO.COD_FABRICANTE,'') = ''  " & vbCrLf
                End If
            Else
                If strutura.sFabricante <> "" Then
                    If sString.IndexOf("WHERE") > 0 Then
                        sString = sString & " AND TB_PRODUTO_BASICO.COD_FABRICANTE = '" & TextoSql(strutura.sFabricante) & "' " & vbCrLf
                    Else
                        sString = sString & " WHERE TB_PRODUTO_BASICO.COD_FABRICANTE = '" & TextoSql(strutura.sFabricante) & "' " & vbCrLf
                    End If
                End If
            End If

            '---------------SELECIONA GRUPO
            If strutura.sGrupo = "INDETERMINADA" OrElse strutura.sGrupo = "INDETERMINADO" Then
                ' The sentinel for the group also tests for empty or NULL, and on the same table
                ' as a real code.
                If sString.IndexOf("WHERE") > 0 Then
                    sString = sString & " AND ISNULL(TB_PRODUTO_BASICO.COD_GRUPO_PRODUTO,'') = '' " & vbCrLf
                Else
                    sString = sString & " WHERE ISNULL(TB_PRODUTO_BASICO.COD_GRUPO_PRODUTO,'') = '' " & vbCrLf
                End If
            Else
                If strutura.sGrupo <> "" Then
                    If sString.IndexOf("WHERE") > 0 Then
                        sString = sString & " AND TB_PRODUTO_BASICO.COD_GRUPO_PRODUTO = '" & TextoSql(strutura.sGrupo) & "' " & vbCrLf
                    Else
                        sString = sString & " WHERE TB_PRODUTO_BASICO.COD_GRUPO_PRODUTO = '" & TextoSql(strutura.sGrupo) & "' " & vbCrLf
                    End If
                End If
            End If

            '---------------SELECIONA KIT
            If strutura.sKit <> "" Then
                If sString.IndexOf("WHERE") > 0 Then
                    sString = sString & " AND TB_PRODUTO_ESTOQUE.FLAG_KIT = '" & TextoSql(strutura.sKit) & "' " & vbCrLf
                Else
                    sString = sString & " WHERE TB_PRODUTO_ESTOQUE.FLAG_KIT = '" & TextoSql(strutura.sKit) & "' " & vbCrLf
                End If
            End If

            '---------------SELECIONA LINHA
            If strutura.sLinha = "INDETERMINADA" OrElse strutura.sLinha = "INDETERMINADO" Then
                ' The product line follows the same sentinel rule as the group and the
                ' manufacturer.
                If sString.IndexOf("WHERE") > 0 Then
                    sString = sString & " AND ISNULL(TB_PRODUTO_BASICO.COD_LINHA_PRODUTO,'') = '' " & vbCrLf
                Else
                    sString = sString & " WHERE ISNULL(TB_PRODUTO_BASICO.COD_LINHA_PRODUTO,'') = '' " & vbCrLf
                End If
            Else
                If strutura.sLinha <> String.Empty Then
                    If sString.IndexOf("WHERE") > 0 Then
                        sString = sString & " AND TB_PRODUTO_BASICO.COD_LINHA_PRODUTO = '" & TextoSql(strutura.sLinha) & "' " & vbCrLf
                    Else
                        sString = sString & " WHERE TB_PRODUTO_BASICO.COD_LINHA_PRODUTO = '" & TextoSql(strutura.sLinha) & "' " & vbCrLf
                    End If
                End If
            End If


            '---------------SELECIONA STATUS
            If strutura.sStatus <> "" Then
                If sString.IndexOf("WHERE") > 0 Then
                    ' The status is trimmed before TextoSql, so padding around the selected status
                    ' does not change the match.
                    sString = sString & " AND TB_PRODUTO_ESTOQUE.STATUS_PRODUTO = '" & TextoSql(Trim(strutura.sStatus)) & "' " & vbCrLf
                Else
                    sString = sString & " WHERE TB_PRODUTO_ESTOQUE.STATUS_PRODUTO = '" & TextoSql(Trim(strutura.sStatus)) & "' " & vbCrLf
                End If
            End If

            '---------------SELECIONA SUBSTANCIA
            If strutura.sSubstancia <> "" Then
                If sString.IndexOf("WHERE") > 0 Then
                    ' DSC_DETALHE has no table prefix, so only one table in the caller's query may
                    ' have that column.
                    sString = sString & " AND DSC_DETALHE = '" & TextoSql(strutura.sSubstancia) & "' " & vbCrLf
                Else
                    sString = sString & " WHERE DSC_DETALHE = '" & TextoSql(strutura.sSubstancia) & "' " & vbCrLf
                End If
            End If

            '---------------SELECIONA TIPO
            If strutura.sTipo <> "" Then
                If sString.IndexOf("WHERE") > 0 Then
                    sString = sString & " AND TB_PRODUTO_BASICO.COD_TIPO_PRODUTO = '" & TextoSql(strutura.sTipo) & "' " & vbCrLf
                Else
                    sString = sString & " WHERE TB_PRODUTO_BASICO.COD_TIPO_PRODUTO = '" & TextoSql(strutura.sTipo) & "' " & vbCrLf
                End If
            End If

            '---------------SELECIONA VENDA DE
            Dim sConfModeloPadrao As String = Nothing
            If strutura.sVendade <> "" Then
                ' bVenda on the selection picks sale-movement dates, and bOrcamento below picks
                ' quote dates. Both can apply together.
                If strutura.bVenda Then
                    bVenda = True
                    If sString.IndexOf("WHERE") > 0 Then
                        ' Sale dates are compared as the caller's trimmed text with no time added,
                        ' unlike the price-change dates.
                        sString = sString & " AND TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO >= '" & TextoSql(Trim(strutura.sVendade)) & "' " & vbCrLf
                    Else
                        sString = sString & " WHERE TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO >= '" & TextoSql(Trim(strutura.sVendade)) & "' " & vbCrLf
                    End If
                End If
                If strutura.bOrcamento Then
                    ' The setting is read into sConfModeloPadrao after this call, and its value
                    ' decides which quote date column is filtered.
                    ProPublicas.Configuracao(Nothing, "COMPRA", "ORCAMENTO", sConfModeloPadrao, ProPublicas.ConfiguracaoEnum.Apotheke, String.Empty, ProPublicas.sCodLoja, Auxiliar.TipoConexao.Local, "R")

                    ' If sConfModeloPadrao is still Nothing, VB compares it as empty, so the
                    ' DTA_ORCAMENTO branch is taken.
                    If sConfModeloPadrao <> String.Empty Then
                        If sString.IndexOf("WHERE") > 0 Then
                            sString = sString & " AND TB_ITENS_ORCAMENTO.DTA_ULT_ALTERACAO >= '" & TextoSql(Trim(strutura.sVendade)) & "' " & vbCrLf
                        Else
                            sString = sString & " WHERE TB_ITENS_ORCAMENTO.DTA_ULT_ALTERACAO >= '" & TextoSql(Trim(strutura.sVendade)) & "' " & vbCrLf
                        End If
                    Else
                        If sString.IndexOf("WHERE") > 0 Then
                            sString = sString & " AND TB_ITENS_ORCAMENTO.DTA_ORCAMENTO >= '" & TextoSql(Trim(strutura.sVendade)) & "' " & vbCrLf
                        Else
                            sString = sString & " WHERE TB_ITENS_ORCAMENTO.DTA_ORCAMENTO >= '" & TextoSql(Trim(strutura.sVendade)) & "' " & vbCrLf
                        End If
                    End If

                End If
            End If

            '---------------SELECIONA VENDA ATE
            If strutura.sVendaate <> "" Then
                If strutura.bVenda Then
                    bVenda = True
                    If sString.IndexOf("WHERE") > 0 Then
                        sString = sString & " AND TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO <= '" & TextoSql(Trim(strutura.sVendaate)) & "' " & vbCrLf
                    Else
                        sString = sString & " WHERE TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO <= '" & TextoSql(Trim(strutura.sVendaate)) & "' " & vbCrLf
                    End If
                End If
                If strutura.bOrcamento Then
                    ' Read again here because the start-date block only runs when sVendade is
                    ' filled.
                    ProPublicas.Configuracao(Nothing, "COMPRA", "ORCAMENTO", sConfModeloPadrao, ProPublicas.ConfiguracaoEnum.Apotheke, String.Empty, ProPublicas.sCodLoja, Auxiliar.TipoConexao.Local, "R")

                    If sConfModeloPadrao <> String.Empty Then
                        If sString.IndexOf("WHERE") > 0 Then
                            ' Only the upper bound also limits FLG_EXPEDICAO to the setting value,
                            ' so a start date on its own does not add that condition.
                            sString = sString & " AND TB_ITENS_ORCAMENTO.DTA_ULT_ALTERACAO <= '" & TextoSql(Trim(strutura.sVendaate)) & "' AND " & vbCrLf &
                                                " TB_ORCAMENTOS.FLG_EXPEDICAO = '" & TextoSql(sConfModeloPadrao) & "' " & vbCrLf
                        Else
                            sString = sString & " WHERE " & vbCrLf &
                                                " TB_ITENS_ORCAMENTO.DTA_ULT_ALTERACAO <= '" & TextoSql(Trim(strutura.sVendaate)) & "' AND " & vbCrLf &
                                                " TB_ORCAMENTOS.FLG_EXPEDICAO = '" & TextoSql(sConfModeloPadrao) & "' " & vbCrLf
                        End If
                    Else
                        If sString.IndexOf("WHERE") > 0 Then
                            sString = sString & " AND TB_ITENS_ORCAMENTO.DTA_ORCAMENTO <= '" & TextoSql(Trim(strutura.sVendaate)) & "' " & vbCrLf
                        Else
                            sString = sString & " WHERE TB_ITENS_ORCAMENTO.DTA_ORCAMENTO <= '" & TextoSql(Trim(strutura.sVendaate)) & "' " & vbCrLf
                        End If
                    End If
                End If
            End If

            ' Added once, however many sale-date bounds set bVenda, and keeps only movements whose
            ' flag is V.
            If bVenda Then
                'Filtro de venda é diferente
                If sString.IndexOf("WHERE") > 0 Then
                    sString = sString & " AND TB_ITENS_MOVIMENTACAO.FLG_MOVIMENTACAO = 'V' " & vbCrLf
                Else
                    sString = sString & " WHERE TB_ITENS_MOVIMENTACAO.FLG_MOVIMENTACAO = 'V' " & vbCrLf
                End If
            End If


            '---------------SELECIONA ESTOQUE MENOR QUE
            If strutura.sMenorque <> String.Empty Then
                ' Same culture-dependent conversion as the stock bounds; bad text leads to the
                ' catch.
                dValormenor = Convert.ToDecimal(strutura.sMenorque)
            End If
            If strutura.sMaiorque <> String.Empty Then
                dValormaior = Convert.ToDecimal(strutura.sMaiorque)
            End If

            ' Here Maiorque is the lower bound and Menorque the upper bound, and they are swapped
            ' unless Maiorque is below Menorque. Example: Maiorque 5 and Menorque 20 give bEst
            ' True and the conditions <= 20 and >= 5. Maiorque 20 and Menorque 5 give >= 5 and <=
            ' 20, which is the same range.
            If dValormaior <> 0 AndAlso dValormenor <> 0 Then
                bEst = dValormaior < dValormenor
            Else
                bEst = True
            End If

            '---------------SELECIONA VALOR ESTOQUE 
            If bEst Then
                If strutura.sMenorque <> String.Empty Then
                    If sString.IndexOf("WHERE") > 0 Then
                        sString = sString & " AND TB_PRODUTO_ESTOQUE.QTA_ESTOQUE <= " & dValormenor.ToString.Replace(",", ".") & " " & vbCrLf
                    Else
                        sString = sString & " WHERE TB_PRODUTO_ESTOQUE.QTA_ESTOQUE <= " & dValormenor.ToString.Replace(",", ".") & " " & vbCrLf
                    End If
                End If
                If strutura.sMaiorque <> String.Empty Then
                    If sString.IndexOf("WHERE") > 0 Then
                        sString = sString & " AND TB_PRODUTO_ESTOQUE.QTA_ESTOQUE >= " & dValormaior.ToString.Replace(",", ".") & " " & vbCrLf
                    Else
                        sString = sString & " WHERE TB_PRODUTO_ESTOQUE.QTA_ESTOQUE >= " & dValormaior.ToString.Replace(",", ".") & " " & vbCrLf
                    End If
                End If
            Else
                ' Swapped order: Menorque becomes the lower bound and Maiorque the upper bound.
                If strutura.sMenorque <> String.Empty Then
                    If sString.IndexOf("WHERE") > 0 Then
                        sString = sString & " AND TB_PRODUTO_ESTOQUE.QTA_ESTOQUE >= " & dValormenor.ToString.Replace(",", ".") & " " & vbCrLf
                    Else
                        sString = sString & " WHERE TB_PRODUTO_ESTOQUE.QTA_ESTOQUE >= " & dValormenor.ToString.Replace(",", ".") & " " & vbCrLf
                    End If
                End If
                If strutura.sMaiorque <> String.Empty Then
                    If sString.IndexOf("WHERE") > 0 Then
                        sString = sString & " AND TB_PRODUTO_ESTOQUE.QTA_ESTOQUE <= " & dValormaior.ToString.Replace(",", ".") & " " & vbCrLf
                    Else
                        sString = sString & " WHERE TB_PRODUTO_ESTOQUE.QTA_ESTOQUE <= " & dValormaior.ToString.Replace(",", ".") & " " & vbCrLf
                    End If
                End If
            End If

            '---------------SELECIONA RANKING QUANTIDADE
            If strutura.iRankingqtdde > 0 Then
                ' From here on, each block first appends only the keyword and then its condition,
                ' using the same WHERE test.
                If sString.IndexOf("WHERE") > 0 Then
                    sString = sString & " AND "
                Else
                    sString = sString & " WHERE " & vbCrLf
                End If

                ' ISNUMERIC keeps rows whose rank text reads as a number, and the integer bound is
                ' then concatenated directly as the limit.
                sString = sString & " ISNUMERIC(TB_PRODUTO_ESTOQUE.CURVA_RANKQ) = 1 AND " & vbCrLf &
                                    " ISNULL(TB_PRODUTO_ESTOQUE.CURVA_RANKQ,0) >= " & strutura.iRankingqtdde & " " & vbCrLf
            End If

            '---------------SELECIONA RANKING QUANTIDADE ATE
            If strutura.iRankingqtdate > 0 Then
                If sString.IndexOf("WHERE") > 0 Then
                    sString = sString & " AND "
                Else
                    sString = sString & " WHERE " & vbCrLf
                End If

                sString = sString & " ISNUMERIC(TB_PRODUTO_ESTOQUE.CURVA_RANKQ) = 1 AND " & vbCrLf &
                                    " ISNULL(TB_PRODUTO_ESTOQUE.CURVA_RANKQ,0) <= " & strutura.iRankingqtdate & " " & vbCrLf
            End If

            '---------------SELECIONA RANKING VALOR DE
            If strutura.dRankingvalorde > 0 Then
                If sString.IndexOf("WHERE") > 0 Then
                    sString = sString & " AND "
                Else
                    sString = sString & " WHERE " & vbCrLf
                End If

                ' The value ranking bound is a decimal written with a dot separator, unlike the
                ' integer quantity bounds above.
                sString = sString & " ISNUMERIC(TB_PRODUTO_ESTOQUE.CURVA_RANKV) = 1 AND " & vbCrLf &
                                    " ISNULL(TB_PRODUTO_ESTOQUE.CURVA_RANKV,0) >= " & strutura.dRankingvalorde.ToString.Replace(",", ".") & " " & vbCrLf
            End If

            '---------------SELECIONA RANKING VALOR ATE
            If strutura.dRankingvalorate > 0 Then
                If sString.IndexOf("WHERE") > 0 Then
                    sString = sString & " AND "
                Else
                    sString = sString & " WHERE " & vbCrLf
                End If

                sString = sString & " ISNUMERIC(TB_PRODUTO_ESTOQUE.CURVA_RANKV) = 1 AND " & vbCrLf &
                                    " ISNULL(TB_PRODUTO_ESTOQUE.CURVA_RANKV,0) <= " & strutura.dRankingvalorate.ToString.Replace(",", ".") & " " & vbCrLf
            End If

            '---------------SELECIONA TRIBUTACAO
            If strutura.sTributacao <> String.Empty Then
                If sString.IndexOf("WHERE") > 0 Then
                    sString = sString & " AND "
                Else
                    sString = sString & " WHERE " & vbCrLf
                End If


                ' The tax and situation filters read TB_OPERACAO_FISCAL, so the caller's query
                ' must join it.
                sString = sString & " TB_OPERACAO_FISCAL.COD_TRIBUTACAO = '" & TextoSql(strutura.sTributacao) & "' " & vbCrLf
            End If

            '---------------SELECIONA SITUACAO
            If strutura.sSituacao <> "" Then
                If sString.IndexOf("WHERE") > 0 Then
                    sString = sString & " AND "
                Else
                    sString = sString & " WHERE " & vbCrLf
                End If


                sString = sString & " TB_OPERACAO_FISCAL.COD_SITUACAO = '" & TextoSql(strutura.sSituacao) & "' " & vbCrLf
            End If

            '---------------SELECIONA TRIBUTACAO PORCENTAGEM
            If strutura.sTributacaoporcentagen <> String.Empty Then
                If sString.IndexOf("WHERE") > 0 Then
                    sString = sString & " AND "
                Else
                    sString = sString & " WHERE " & vbCrLf
                End If


                ' Commas become dots and the text is parsed with the invariant culture, so 12,5
                ' and 12.5 both give 12.5 in the query. Text that still fails to parse throws, and
                ' sString ends up empty.
                sString = sString & " TB_OPERACAO_FISCAL.PER_TRIBUTACAO = " & Decimal.Parse(strutura.sTributacaoporcentagen.Replace(",", "."), NumberStyles.Number, CultureInfo.InvariantCulture).ToString(CultureInfo.InvariantCulture) & " " & vbCrLf
            End If

            '---------------SELECIONA VALOR IPI
            If strutura.dValoripi > 0 Then
                If sString.IndexOf("WHERE") > 0 Then
                    sString = sString & " AND "
                Else
                    sString = sString & " WHERE " & vbCrLf
                End If

                ' Compared by equality, so only fiscal rows with exactly this IPI value match.
                sString = sString & " TB_OPERACAO_FISCAL.VLR_IPI = " & strutura.dValoripi.ToString.Replace(",", ".") & " " & vbCrLf
            End If

            '---------------SELECIONA VENCIMENTO
            If strutura.sVencimento <> String.Empty Then
                If sString.IndexOf("WHERE") > 0 Then
                    sString = sString & " AND "
                Else
                    sString = sString & " WHERE " & vbCrLf
                End If

                ' 01 is appended to sVencimento to make the first day of the month. The year and
                ' month of the resulting date are then used to find how long that month is.
                Dim dData As DateTime = oData.SToD(strutura.sVencimento & "01")
                ' DaysInMonth returns 28 to 31, always two digits, so a 30-day month ends the
                ' upper bound with 30 23:59:59 after the six-character prefix.
                Dim iConta As Integer = DateTime.DaysInMonth(dData.Year, dData.Month)

                ' The lower bound uses the whole of sVencimento, while the upper bound uses only
                ' its first six characters. Text shorter than six characters throws in Substring
                ' and empties sString. Only lots whose STATUS_LOTE is A are kept.
                sString = sString & " TB_LOTE.DTA_VENCIMENTO >= '" & TextoSql(strutura.sVencimento) & "01 00:00:00' AND " & vbCrLf &
                                    " TB_LOTE.DTA_VENCIMENTO <= '" & TextoSql(strutura.sVencimento.Substring(0, 6)) & iConta & " 23:59:59' AND " & vbCrLf &
                                    " TB_LOTE.STATUS_LOTE = 'A' " & vbCrLf

            End If

            '----------------SELECIONA DIAS SEM VENDA
            If strutura.iDiasNVda > 0 Then
                If sString.IndexOf("WHERE") > 0 Then
                    sString = sString & " AND "
                Else
                    sString = sString & " WHERE " & vbCrLf
                End If

                ' DATEDIFF counts the days from the last sale to GETDATE(). A product never sold
                ' has NULL there and is matched by the OR, so it always passes this filter.
                sString = sString & "(ISNULL(DATEDIFF(DAY, TB_PRODUTO_ESTOQUE.DTA_ULTIMA_VENDA,GETDATE()),0) > " & strutura.iDiasNVda & " OR DTA_ULTIMA_VENDA IS NULL)" & vbCrLf
            End If

            '----------------SELECIONA DIAS SEM COMPRA
            If strutura.iDiasNCpa > 0 Then
                If sString.IndexOf("WHERE") > 0 Then
                    sString = sString & " AND "
                Else
                    sString = sString & " WHERE " & vbCrLf
                End If

                ' Same rule as above, applied to the last purchase date.
                sString = sString & "(ISNULL(DATEDIFF(DAY, TB_PRODUTO_ESTOQUE.DTA_ULTIMA_COMPRA,GETDATE()),0) > " & strutura.iDiasNCpa & " OR DTA_ULTIMA_COMPRA IS NULL)" & vbCrLf
            End If

            '----------------SELECIONA DATA DE LANÇAMENTO
            If strutura.sDtNovo IsNot Nothing AndAlso strutura.sDtNovo <> String.Empty Then
                If sString.IndexOf("WHERE") > 0 Then
                    sString = sString & " AND "
                Else
                    sString = sString & " WHERE " & vbCrLf
                End If

                ' Keeps products included on or after sDtNovo whose stock is zero or NULL.
                sString = sString & "(TB_PRODUTO_BASICO.DTA_INCLUSAO >= '" & TextoSql(strutura.sDtNovo) & "' AND ISNULL(TB_PRODUTO_ESTOQUE.QTA_ESTOQUE,0) = 0)" & vbCrLf
            End If


        Catch ex As Exception
            ' Any exception above, such as bad numeric or date text, throws away everything built
            ' so far, including the caller's original query. Callers must therefore treat an empty
            ' result as a failure.
            sString = String.Empty

        End Try
    End Sub


End Class
