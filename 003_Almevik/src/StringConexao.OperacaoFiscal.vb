' Builds SQL query text for the fiscal-operation tables by string concatenation and returns it for
' a caller to run. OperacaoFiscal chooses one of several SELECT shapes from sTipo. It then appends
' filters in a fixed order, each deciding between WHERE and AND by searching the text built so far
' for the word WHERE. Last, it appends ORDER BY and replaces the @ESPECIAL placeholder. Origem
' returns a fixed lookup query, and SelecionaNfe returns a count query whose @CODLOJA, @NROMODELO
' and @NROSERIE parameters the caller must bind before running it.
Imports Auxiliares.Numeracao

Partial Public Class StringConexao

    ''' <summary>
    ''' Returns the SELECT for query shape sTipo, filtered by store and by each other argument that
    ''' is not empty, or an empty string if building it throws. A and A1 list sale operations with
    ''' their CFOP, and D lists the same columns for every operation type. B and B1 add tax, origin,
    ''' MVA, PIS and COFINS details together with per-product values from TB_DADOS_OPERACAO. T adds
    ''' the same details plus a count of TB_DADOS_OPERACAO rows. Every argument value is placed
    ''' inside a single-quoted SQL literal.
    ''' </summary>
    Public Shared Function OperacaoFiscal(ByVal sTipo As String, ByVal sCodClassificacao As String, _
                                          ByVal sDscOperacao As String, ByVal sTpOperacao As String, _
                                          ByVal sCfop As String, ByVal sFlgOperacao As String, _
                                          ByVal sFlgCgcpf As String, ByVal sFlgEstado As String, _
                                          ByVal sLoja As String, ByVal sCodProd As String) As String

        'Executa a rotina.
        Dim sStrRet As String
        ' Holds the correlated count subquery that replaces @ESPECIAL. It is assigned the real
        ' subquery text further down, before it is used.
        Dim sStrEspecial As String = New String(CType(String.Empty, Char()))
        ' Wraps the whole build, so an exception anywhere in the concatenation or replacement ends
        ' in the Catch below instead of reaching the caller.
        Try

            ' Doubles each single quote so the value stays inside the quoted literal it is
            ' concatenated into, for example D'AGUA becomes D''AGUA. sTipo is not doubled because
            ' it is only compared against the Case labels and never written into the SQL.
            sCodClassificacao = Replace(sCodClassificacao, "'", "''")
            sDscOperacao = Replace(sDscOperacao, "'", "''")
            sTpOperacao = Replace(sTpOperacao, "'", "''")
            sCfop = Replace(sCfop, "'", "''")
            sFlgOperacao = Replace(sFlgOperacao, "'", "''")
            sFlgCgcpf = Replace(sFlgCgcpf, "'", "''")
            sFlgEstado = Replace(sFlgEstado, "'", "''")
            sLoja = Replace(sLoja, "'", "''")
            sCodProd = Replace(sCodProd, "'", "''")

            ' Each branch sets only the SELECT list, the FROM and the joins. Only A and A1 already
            ' carry a WHERE, which decides whether the first filter appended below opens with
            ' WHERE or with AND.
            Select Case sTipo

                Case "A"

                    ' Sale operations only (FLG_TIPO_OPERACAO 'V'), with the CFOP code taken from
                    ' the operation's own IDE_CFOP. The left join keeps operations that have no
                    ' CFOP and returns COD_CFOP as NULL for them.
                    sStrRet = " SELECT " & vbCrLf & _
                                " TB_OPERACAO_FISCAL.COD_CLASSIFICACAO," & vbCrLf & _
                                " TB_OPERACAO_FISCAL.FLG_TIPO_OPERACAO, " & vbCrLf & _
                                " TB_OPERACAO_FISCAL.DSC_OPERACAO, " & vbCrLf & _
                                " TB_OPERACAO_FISCAL.FLG_OPERACAO, " & vbCrLf & _
                                " TB_OPERACAO_FISCAL.FLG_CGCPF, " & vbCrLf & _
                                " TB_OPERACAO_FISCAL.FLG_ESTADO, " & vbCrLf & _
                                " TB_CFOP.COD_CFOP " & vbCrLf & _
                             " FROM TB_OPERACAO_FISCAL" & vbCrLf & _
                            " LEFT OUTER JOIN TB_CFOP ON " & vbCrLf & _
                            " TB_CFOP.IDE_CFOP = TB_OPERACAO_FISCAL.IDE_CFOP" & vbCrLf & _
                            " WHERE " & vbCrLf & _
                            " TB_OPERACAO_FISCAL.FLG_TIPO_OPERACAO = 'V' " & vbCrLf

                Case "A1"

                    ' Same columns as A, but the product code goes into the join condition on
                    ' TB_DADOS_OPERACAO rather than into the WHERE clause. An operation with no
                    ' row for that product is therefore still returned. The CASE in the TB_CFOP
                    ' join takes the product row's IDE_CFOP when one matched and the operation's
                    ' own IDE_CFOP otherwise, so COD_CFOP here is the effective CFOP for that
                    ' product.
                    sStrRet = " SELECT " & vbCrLf & _
                            " TB_OPERACAO_FISCAL.COD_CLASSIFICACAO," & vbCrLf & _
                            " TB_OPERACAO_FISCAL.FLG_TIPO_OPERACAO, " & vbCrLf & _
                            " TB_OPERACAO_FISCAL.DSC_OPERACAO, " & vbCrLf & _
                            " TB_OPERACAO_FISCAL.FLG_OPERACAO, " & vbCrLf & _
                            " TB_OPERACAO_FISCAL.FLG_CGCPF, " & vbCrLf & _
                            " TB_OPERACAO_FISCAL.FLG_ESTADO, " & vbCrLf & _
                            " TB_CFOP.COD_CFOP " & vbCrLf & _
                         " FROM TB_OPERACAO_FISCAL" & vbCrLf & _
                        " LEFT OUTER JOIN TB_DADOS_OPERACAO ON " & vbCrLf & _
                        " TB_DADOS_OPERACAO.COD_CLASSIFICACAO = TB_OPERACAO_FISCAL.COD_CLASSIFICACAO AND " & vbCrLf & _
                        " TB_DADOS_OPERACAO.COD_LOJA = TB_OPERACAO_FISCAL.COD_LOJA AND " & vbCrLf & _
                        " TB_DADOS_OPERACAO.FLG_OPERACAO = TB_OPERACAO_FISCAL.FLG_OPERACAO AND " & vbCrLf & _
                        " TB_DADOS_OPERACAO.FLG_TIPO_OPERACAO = TB_OPERACAO_FISCAL.FLG_TIPO_OPERACAO AND " & vbCrLf & _
                        " TB_DADOS_OPERACAO.FLG_ESTADO = TB_OPERACAO_FISCAL.FLG_ESTADO AND " & vbCrLf & _
                        " TB_DADOS_OPERACAO.FLG_CGCPF = TB_OPERACAO_FISCAL.FLG_CGCPF " & " AND " & vbCrLf & _
                        " TB_DADOS_OPERACAO.COD_PRODUTO = '" & sCodProd & "' " & vbCrLf & _
                        " LEFT OUTER JOIN TB_CFOP ON " & vbCrLf & _
                        " TB_CFOP.IDE_CFOP = CASE WHEN TB_DADOS_OPERACAO.IDE_CFOP IS NOT NULL THEN TB_DADOS_OPERACAO.IDE_CFOP ELSE TB_OPERACAO_FISCAL.IDE_CFOP END " & vbCrLf & _
                        " WHERE " & vbCrLf & _
                        " TB_OPERACAO_FISCAL.FLG_TIPO_OPERACAO = 'V' " & vbCrLf

                ' Returns the operation's own tax and situation values, and next to them the
                ' values from TB_DADOS_OPERACAO as separate columns (PER_TRIB, DSC_TRIB, COD_TRIB,
                ' DSC_SIT, COD_SIT, CFOP_ESPECIAL). This leaves the choice between the two sets to
                ' the caller. TB_DADOS_OPERACAO is joined on six key columns without the product.
                ' Unless the product filter below narrows it, an operation therefore appears once
                ' per matching row, or once with NULL in those columns when none match. PIS and
                ' COFINS rows must match FLG_OPERACAO as well as their code, and ISNULL turns
                ' missing percentages into 0.
                Case "B"

                    sStrRet = " SELECT " & vbCrLf & _
                                " TB_OPERACAO_FISCAL.COD_CLASSIFICACAO," & vbCrLf & _
                                " TB_TRIBUTACAO.DSC_TRIBUTACAO," & vbCrLf & _
                                " TB_OPERACAO_FISCAL.COD_TRIBUTACAO," & vbCrLf & _
                                " ISNULL(TB_OPERACAO_FISCAL.PER_TRIBUTACAO,0) AS PER_TRIBUTACAO," & vbCrLf & _
                                " TB_SITUACAO.DSC_SITUACAO," & vbCrLf & _
                                " TB_OPERACAO_FISCAL.COD_SITUACAO," & vbCrLf & _
                                " ISNULL(TB_OPERACAO_FISCAL.PER_SITUACAO,0) AS PER_SITUACAO," & vbCrLf & _
                                " TB_OPERACAO_FISCAL.FLG_TIPO_OPERACAO," & vbCrLf & _
                                " TB_TIPO_OPERACAO.DSC_TIPO_OPERACAO," & vbCrLf & _
                                " TB_OPERACAO_FISCAL.FLG_OPERACAO," & vbCrLf & _
                                " TB_OPERACAO_FISCAL.COD_ORIGEM," & vbCrLf & _
                                " TB_OPERACAO_FISCAL.IDE_CFOP," & vbCrLf & _
                                " TB_CFOP.COD_CFOP," & vbCrLf & _
                                " TB_ORIGEM.DSC_ORIGEM," & vbCrLf & _
                                " TB_OPERACAO_FISCAL.COD_MVA," & vbCrLf & _
                                " TB_MVA.COD_MVA," & vbCrLf & _
                                " TB_MVA.DSC_MVA," & vbCrLf & _
                                " ISNULL(TB_MVA.PER_ESTADUAL,0) AS PER_ESTADUAL," & vbCrLf & _
                                " ISNULL(TB_MVA.PER_INTER_ESTADUAL,0) AS PER_INTER_ESTADUAL," & vbCrLf & _
                                " TB_OPERACAO_FISCAL.FLG_CGCPF," & vbCrLf & _
                                " ISNULL(TB_OPERACAO_FISCAL.VLR_IPI,0) AS VLR_IPI," & vbCrLf & _
                                " TB_OPERACAO_FISCAL.DSC_OPERACAO," & vbCrLf & _
                                " TB_OPERACAO_FISCAL.FLG_DEFAULT," & vbCrLf & _
                                " TB_OPERACAO_FISCAL.FLG_PRINCIPAL," & vbCrLf & _
                                " TB_OPERACAO_FISCAL.FLG_ESTADO," & vbCrLf & _
                                " TB_OPERACAO_FISCAL.COD_PIS," & vbCrLf & _
                                " ISNULL(TB_OPERACAO_FISCAL.PER_DESONERADO,0) AS PER_DESONERADO," & vbCrLf & _
                                " ISNULL(TB_OPERACAO_FISCAL.FLG_DESONERADO,'') AS FLG_DESONERADO," & vbCrLf & _
                                " ISNULL(TB_PIS.PER_PIS,0) AS PER_PIS," & vbCrLf & _
                                " TB_PIS.FLAG_PIS, " & vbCrLf & _
                                " TB_OPERACAO_FISCAL.COD_COFINS," & vbCrLf & _
                                " ISNULL(TB_COFINS.PER_COFINS,0) AS PER_COFINS," & vbCrLf & _
                                " TB_COFINS.FLAG_COFINS ," & vbCrLf & _
                                " TB_OPERACAO_FISCAL.COD_LOJA," & vbCrLf & _
                                " TB_OPERACAO_FISCAL.DTA_ULT_ALTERACAO, " & vbCrLf & _
                                " ISNULL(TB_DADOS_OPERACAO.PER_TRIBUTACAO,0) AS PER_TRIB, " & vbCrLf & _
                                " T.DSC_TRIBUTACAO AS DSC_TRIB," & vbCrLf & _
                                " T.COD_TRIBUTACAO AS COD_TRIB, " & vbCrLf & _
                                " ST.DSC_SITUACAO AS DSC_SIT, " & vbCrLf & _
                                " TB_DADOS_OPERACAO.COD_SITUACAO AS COD_SIT, " & vbCrLf & _
                                " C.COD_CFOP AS CFOP_ESPECIAL " & vbCrLf & _
                            " FROM TB_OPERACAO_FISCAL" & vbCrLf & _
                            " LEFT OUTER JOIN TB_ORIGEM ON" & vbCrLf & _
                            " TB_ORIGEM.COD_ORIGEM = TB_OPERACAO_FISCAL.COD_ORIGEM" & vbCrLf & _
                            " LEFT OUTER JOIN TB_MVA ON" & vbCrLf & _
                            " TB_MVA.COD_MVA = TB_OPERACAO_FISCAL.COD_MVA AND" & vbCrLf & _
                            " TB_MVA.COD_LOJA = TB_OPERACAO_FISCAL.COD_LOJA" & vbCrLf & _
                            " LEFT OUTER JOIN TB_COFINS ON" & vbCrLf & _
                            " TB_COFINS.COD_COFINS = TB_OPERACAO_FISCAL.COD_COFINS AND " & vbCrLf & _
                            " TB_COFINS.FLAG_COFINS = TB_OPERACAO_FISCAL.FLG_OPERACAO " & vbCrLf & _
                            " LEFT OUTER JOIN TB_PIS ON" & vbCrLf & _
                            " TB_PIS.COD_PIS = TB_OPERACAO_FISCAL.COD_PIS AND " & vbCrLf & _
                            " TB_PIS.FLAG_PIS = TB_OPERACAO_FISCAL.FLG_OPERACAO " & vbCrLf & _
                            " LEFT OUTER JOIN TB_TRIBUTACAO ON" & vbCrLf & _
                            " TB_TRIBUTACAO.COD_TRIBUTACAO = TB_OPERACAO_FISCAL.COD_TRIBUTACAO " & vbCrLf & _
                            " LEFT OUTER JOIN TB_SITUACAO ON" & vbCrLf & _
                            " TB_SITUACAO.COD_SITUACAO = TB_OPERACAO_FISCAL.COD_SITUACAO " & vbCrLf & _
                            " LEFT OUTER JOIN TB_CFOP ON" & vbCrLf & _
                            " TB_CFOP.IDE_CFOP = TB_OPERACAO_FISCAL.IDE_CFOP " & vbCrLf & _
                            " LEFT OUTER JOIN TB_TIPO_OPERACAO ON" & vbCrLf & _
                            " TB_TIPO_OPERACAO.COD_TIPO_OPERACAO = TB_OPERACAO_FISCAL.FLG_TIPO_OPERACAO " & vbCrLf & _
                            " LEFT OUTER JOIN TB_DADOS_OPERACAO ON " & vbCrLf & _
                            " TB_DADOS_OPERACAO.COD_CLASSIFICACAO = TB_OPERACAO_FISCAL.COD_CLASSIFICACAO AND " & vbCrLf & _
                            " TB_DADOS_OPERACAO.COD_LOJA = TB_OPERACAO_FISCAL.COD_LOJA AND " & vbCrLf & _
                            " TB_DADOS_OPERACAO.FLG_OPERACAO = TB_OPERACAO_FISCAL.FLG_OPERACAO AND " & vbCrLf & _
                            " TB_DADOS_OPERACAO.FLG_TIPO_OPERACAO = TB_OPERACAO_FISCAL.FLG_TIPO_OPERACAO AND " & vbCrLf & _
                            " TB_DADOS_OPERACAO.FLG_ESTADO = TB_OPERACAO_FISCAL.FLG_ESTADO AND " & vbCrLf & _
                            " TB_DADOS_OPERACAO.FLG_CGCPF = TB_OPERACAO_FISCAL.FLG_CGCPF " & vbCrLf & _
                            " LEFT OUTER JOIN TB_SITUACAO ST ON " & vbCrLf & _
                            " ST.COD_SITUACAO = TB_DADOS_OPERACAO.COD_SITUACAO " & vbCrLf & _
                            " LEFT OUTER JOIN TB_TRIBUTACAO T ON " & vbCrLf & _
                            " T.COD_TRIBUTACAO = TB_DADOS_OPERACAO.COD_TRIBUTACAO " & vbCrLf & _
                            " LEFT OUTER JOIN TB_CFOP C ON" & vbCrLf & _
                            " C.IDE_CFOP = TB_DADOS_OPERACAO.IDE_CFOP " & vbCrLf

                ' Same joins as B, but the main tax, situation and CFOP columns are already
                ' resolved. Each CASE picks the TB_DADOS_OPERACAO value, looked up through aliases
                ' T, ST and C, when it is not NULL, and the operation's own value otherwise. For
                ' example, a TB_DADOS_OPERACAO row with COD_TRIBUTACAO X over an operation with Y
                ' returns X, and with no such row it returns Y. PER_SITUACAO and the desonerado
                ' columns still come from the operation; the TB_DADOS_OPERACAO desonerado values
                ' are added separately as PER_DESON and FLG_DESON.
                Case "B1"

                    sStrRet = " SELECT " & vbCrLf & _
                                " TB_OPERACAO_FISCAL.COD_CLASSIFICACAO," & vbCrLf & _
                                " CASE WHEN T.DSC_TRIBUTACAO IS NOT NULL THEN T.DSC_TRIBUTACAO ELSE TB_TRIBUTACAO.DSC_TRIBUTACAO END AS DSC_TRIBUTACAO," & vbCrLf & _
                                " CASE WHEN TB_DADOS_OPERACAO.COD_TRIBUTACAO IS NOT NULL THEN TB_DADOS_OPERACAO.COD_TRIBUTACAO ELSE TB_OPERACAO_FISCAL.COD_TRIBUTACAO END AS COD_TRIBUTACAO," & vbCrLf & _
                                " CASE WHEN TB_DADOS_OPERACAO.PER_TRIBUTACAO IS NOT NULL THEN ISNULL(TB_DADOS_OPERACAO.PER_TRIBUTACAO,0) ELSE ISNULL(TB_OPERACAO_FISCAL.PER_TRIBUTACAO,0) END AS PER_TRIBUTACAO," & vbCrLf & _
                                " CASE WHEN ST.DSC_SITUACAO IS NOT NULL THEN ST.DSC_SITUACAO ELSE TB_SITUACAO.DSC_SITUACAO END AS DSC_SITUACAO," & vbCrLf & _
                                " CASE WHEN TB_DADOS_OPERACAO.COD_SITUACAO IS NOT NULL THEN TB_DADOS_OPERACAO.COD_SITUACAO ELSE TB_OPERACAO_FISCAL.COD_SITUACAO END AS COD_SITUACAO," & vbCrLf & _
                                " ISNULL(TB_OPERACAO_FISCAL.PER_SITUACAO,0) AS PER_SITUACAO," & vbCrLf & _
                                " TB_OPERACAO_FISCAL.FLG_TIPO_OPERACAO," & vbCrLf & _
                                " TB_TIPO_OPERACAO.DSC_TIPO_OPERACAO," & vbCrLf & _
                                " TB_OPERACAO_FISCAL.FLG_OPERACAO," & vbCrLf & _
                                " TB_OPERACAO_FISCAL.COD_ORIGEM," & vbCrLf & _
                                " TB_OPERACAO_FISCAL.IDE_CFOP," & vbCrLf & _
                                " CASE WHEN C.COD_CFOP IS NOT NULL THEN C.COD_CFOP ELSE TB_CFOP.COD_CFOP END AS COD_CFOP," & vbCrLf & _
                                " TB_ORIGEM.DSC_ORIGEM," & vbCrLf & _
                                " TB_OPERACAO_FISCAL.COD_MVA," & vbCrLf & _
                                " TB_MVA.COD_MVA," & vbCrLf & _
                                " TB_MVA.DSC_MVA," & vbCrLf & _
                                " ISNULL(TB_MVA.PER_ESTADUAL,0) AS PER_ESTADUAL," & vbCrLf & _
                                " ISNULL(TB_MVA.PER_INTER_ESTADUAL,0) AS PER_INTER_ESTADUAL," & vbCrLf & _
                                " TB_OPERACAO_FISCAL.FLG_CGCPF," & vbCrLf & _
                                " ISNULL(TB_OPERACAO_FISCAL.VLR_IPI,0) AS VLR_IPI," & vbCrLf & _
                                " TB_OPERACAO_FISCAL.DSC_OPERACAO," & vbCrLf & _
                                " TB_OPERACAO_FISCAL.FLG_DEFAULT," & vbCrLf & _
                                " TB_OPERACAO_FISCAL.FLG_PRINCIPAL," & vbCrLf & _
                                " TB_OPERACAO_FISCAL.FLG_ESTADO," & vbCrLf & _
                                " TB_OPERACAO_FISCAL.COD_PIS," & vbCrLf & _
                                " ISNULL(TB_OPERACAO_FISCAL.PER_DESONERADO,0) AS PER_DESONERADO," & vbCrLf & _
                                " ISNULL(TB_OPERACAO_FISCAL.FLG_DESONERADO,'') AS FLG_DESONERADO," & vbCrLf & _
                                " ISNULL(TB_PIS.PER_PIS,0) AS PER_PIS," & vbCrLf & _
                                " TB_PIS.FLAG_PIS, " & vbCrLf & _
                                " TB_OPERACAO_FISCAL.COD_COFINS," & vbCrLf & _
                                " ISNULL(TB_COFINS.PER_COFINS,0) AS PER_COFINS," & vbCrLf & _
                                " TB_COFINS.FLAG_COFINS ," & vbCrLf & _
                                " TB_OPERACAO_FISCAL.COD_LOJA," & vbCrLf & _
                                " TB_OPERACAO_FISCAL.DTA_ULT_ALTERACAO, " & vbCrLf & _
                                " ISNULL(TB_DADOS_OPERACAO.PER_TRIBUTACAO,0) AS PER_TRIB, " & vbCrLf & _
                                " ISNULL(TB_DADOS_OPERACAO.PER_DESONERADO,0) AS PER_DESON," & vbCrLf & _
                                " ISNULL(TB_DADOS_OPERACAO.FLG_DESONERADO,'') AS FLG_DESON," & vbCrLf & _
                                " T.DSC_TRIBUTACAO AS DSC_TRIB," & vbCrLf & _
                                " T.COD_TRIBUTACAO AS COD_TRIB, " & vbCrLf & _
                                " ST.DSC_SITUACAO AS DSC_SIT, " & vbCrLf & _
                                " TB_DADOS_OPERACAO.COD_SITUACAO AS COD_SIT, " & vbCrLf & _
                                " C.COD_CFOP AS CFOP_ESPECIAL " & vbCrLf & _
                            " FROM TB_OPERACAO_FISCAL" & vbCrLf & _
                            " LEFT OUTER JOIN TB_ORIGEM ON" & vbCrLf & _
                            " TB_ORIGEM.COD_ORIGEM = TB_OPERACAO_FISCAL.COD_ORIGEM" & vbCrLf & _
                            " LEFT OUTER JOIN TB_MVA ON" & vbCrLf & _
                            " TB_MVA.COD_MVA = TB_OPERACAO_FISCAL.COD_MVA AND" & vbCrLf & _
                            " TB_MVA.COD_LOJA = TB_OPERACAO_FISCAL.COD_LOJA" & vbCrLf & _
                            " LEFT OUTER JOIN TB_COFINS ON" & vbCrLf & _
                            " TB_COFINS.COD_COFINS = TB_OPERACAO_FISCAL.COD_COFINS AND " & vbCrLf & _
                            " TB_COFINS.FLAG_COFINS = TB_OPERACAO_FISCAL.FLG_OPERACAO " & vbCrLf & _
                            " LEFT OUTER JOIN TB_PIS ON" & vbCrLf & _
                            " TB_PIS.COD_PIS = TB_OPERACAO_FISCAL.COD_PIS AND " & vbCrLf & _
                            " TB_PIS.FLAG_PIS = TB_OPERACAO_FISCAL.FLG_OPERACAO " & vbCrLf & _
                            " LEFT OUTER JOIN TB_TRIBUTACAO ON" & vbCrLf & _
                            " TB_TRIBUTACAO.COD_TRIBUTACAO = TB_OPERACAO_FISCAL.COD_TRIBUTACAO " & vbCrLf & _
                            " LEFT OUTER JOIN TB_SITUACAO ON" & vbCrLf & _
                            " TB_SITUACAO.COD_SITUACAO = TB_OPERACAO_FISCAL.COD_SITUACAO " & vbCrLf & _
                            " LEFT OUTER JOIN TB_CFOP ON" & vbCrLf & _
                            " TB_CFOP.IDE_CFOP = TB_OPERACAO_FISCAL.IDE_CFOP " & vbCrLf & _
                            " LEFT OUTER JOIN TB_TIPO_OPERACAO ON" & vbCrLf & _
                            " TB_TIPO_OPERACAO.COD_TIPO_OPERACAO = TB_OPERACAO_FISCAL.FLG_TIPO_OPERACAO " & vbCrLf & _
                            " LEFT OUTER JOIN TB_DADOS_OPERACAO ON " & vbCrLf & _
                            " TB_DADOS_OPERACAO.COD_CLASSIFICACAO = TB_OPERACAO_FISCAL.COD_CLASSIFICACAO AND " & vbCrLf & _
                            " TB_DADOS_OPERACAO.COD_LOJA = TB_OPERACAO_FISCAL.COD_LOJA AND " & vbCrLf & _
                            " TB_DADOS_OPERACAO.FLG_OPERACAO = TB_OPERACAO_FISCAL.FLG_OPERACAO AND " & vbCrLf & _
                            " TB_DADOS_OPERACAO.FLG_TIPO_OPERACAO = TB_OPERACAO_FISCAL.FLG_TIPO_OPERACAO AND " & vbCrLf & _
                            " TB_DADOS_OPERACAO.FLG_ESTADO = TB_OPERACAO_FISCAL.FLG_ESTADO AND " & vbCrLf & _
                            " TB_DADOS_OPERACAO.FLG_CGCPF = TB_OPERACAO_FISCAL.FLG_CGCPF " & vbCrLf & _
                            " LEFT OUTER JOIN TB_SITUACAO ST ON " & vbCrLf & _
                            " ST.COD_SITUACAO = TB_DADOS_OPERACAO.COD_SITUACAO " & vbCrLf & _
                            " LEFT OUTER JOIN TB_TRIBUTACAO T ON " & vbCrLf & _
                            " T.COD_TRIBUTACAO = TB_DADOS_OPERACAO.COD_TRIBUTACAO " & vbCrLf & _
                            " LEFT OUTER JOIN TB_CFOP C ON" & vbCrLf & _
                            " C.IDE_CFOP = TB_DADOS_OPERACAO.IDE_CFOP " & vbCrLf

                ' Same columns and CFOP join as A but without the sale-only condition. The text
                ' therefore has no WHERE, and the store filter appended below opens one. It also
                ' ends without a line break; the next appended clause starts with a space, so the
                ' words do not run together.
                Case "D"

                    sStrRet = " SELECT " & vbCrLf & _
                             " TB_OPERACAO_FISCAL.COD_CLASSIFICACAO," & vbCrLf & _
                                " TB_OPERACAO_FISCAL.FLG_TIPO_OPERACAO, " & vbCrLf & _
                                " TB_OPERACAO_FISCAL.DSC_OPERACAO, " & vbCrLf & _
                                " TB_OPERACAO_FISCAL.FLG_OPERACAO, " & vbCrLf & _
                                " TB_OPERACAO_FISCAL.FLG_CGCPF, " & vbCrLf & _
                                " TB_OPERACAO_FISCAL.FLG_ESTADO, " & vbCrLf & _
                                " TB_CFOP.COD_CFOP " & vbCrLf & _
                                 " FROM TB_OPERACAO_FISCAL" & vbCrLf & _
                            " LEFT OUTER JOIN TB_CFOP ON " & vbCrLf & _
                            "TB_CFOP.IDE_CFOP = TB_OPERACAO_FISCAL.IDE_CFOP"

                ' Operation details like B, but TB_DADOS_OPERACAO is not joined. COD_TRIB is
                ' always NULL in this shape. @ESPECIAL is a placeholder in the SELECT list that is
                ' replaced near the end by a subquery counting the matching TB_DADOS_OPERACAO
                ' rows, returned as QTD_ESPECIAL.
                Case "T"

                    sStrRet = " SELECT " & vbCrLf & _
                                " TB_OPERACAO_FISCAL.COD_CLASSIFICACAO," & vbCrLf & _
                                " TB_TRIBUTACAO.DSC_TRIBUTACAO," & vbCrLf & _
                                " TB_OPERACAO_FISCAL.COD_TRIBUTACAO," & vbCrLf & _
                                " ISNULL(TB_OPERACAO_FISCAL.PER_TRIBUTACAO,0) AS PER_TRIBUTACAO," & vbCrLf & _
                                " TB_SITUACAO.DSC_SITUACAO," & vbCrLf & _
                                " TB_OPERACAO_FISCAL.COD_SITUACAO," & vbCrLf & _
                                " ISNULL(TB_OPERACAO_FISCAL.PER_SITUACAO,0) AS PER_SITUACAO," & vbCrLf & _
                                " TB_OPERACAO_FISCAL.FLG_TIPO_OPERACAO," & vbCrLf & _
                                " TB_TIPO_OPERACAO.DSC_TIPO_OPERACAO," & vbCrLf & _
                                " TB_OPERACAO_FISCAL.FLG_OPERACAO," & vbCrLf & _
                                " TB_OPERACAO_FISCAL.COD_ORIGEM," & vbCrLf & _
                                " TB_OPERACAO_FISCAL.IDE_CFOP," & vbCrLf & _
                                " ISNULL(TB_OPERACAO_FISCAL.PER_DESONERADO,0) AS PER_DESONERADO," & vbCrLf & _
                                " ISNULL(TB_OPERACAO_FISCAL.FLG_DESONERADO,'') AS FLG_DESONERADO," & vbCrLf & _
                                " TB_CFOP.COD_CFOP," & vbCrLf & _
                                " TB_ORIGEM.DSC_ORIGEM," & vbCrLf & _
                                " TB_OPERACAO_FISCAL.COD_MVA," & vbCrLf & _
                                " TB_MVA.COD_MVA," & vbCrLf & _
                                " TB_MVA.DSC_MVA," & vbCrLf & _
                                " ISNULL(TB_MVA.PER_ESTADUAL,0) AS PER_ESTADUAL," & vbCrLf & _
                                " ISNULL(TB_MVA.PER_INTER_ESTADUAL,0) AS PER_INTER_ESTADUAL," & vbCrLf & _
                                " TB_OPERACAO_FISCAL.FLG_CGCPF," & vbCrLf & _
                                " ISNULL(TB_OPERACAO_FISCAL.VLR_IPI,0) AS VLR_IPI," & vbCrLf & _
                                " TB_OPERACAO_FISCAL.DSC_OPERACAO," & vbCrLf & _
                                " TB_OPERACAO_FISCAL.FLG_DEFAULT," & vbCrLf & _
                                " TB_OPERACAO_FISCAL.FLG_PRINCIPAL," & vbCrLf & _
                                " TB_OPERACAO_FISCAL.FLG_ESTADO," & vbCrLf & _
                                " TB_OPERACAO_FISCAL.COD_PIS," & vbCrLf & _
                                " ISNULL(TB_PIS.PER_PIS,0) AS PER_PIS," & vbCrLf & _
                                " TB_PIS.FLAG_PIS, " & vbCrLf & _
                                " TB_OPERACAO_FISCAL.COD_COFINS," & vbCrLf & _
                                " ISNULL(TB_COFINS.PER_COFINS,0) AS PER_COFINS," & vbCrLf & _
                                " TB_COFINS.FLAG_COFINS ," & vbCrLf & _
                                " TB_OPERACAO_FISCAL.COD_LOJA," & vbCrLf & _
                                " TB_OPERACAO_FISCAL.DTA_ULT_ALTERACAO, " & vbCrLf & _
                                " NULL AS COD_TRIB, " & vbCrLf & _
                                " @ESPECIAL " & vbCrLf & _
                            " FROM TB_OPERACAO_FISCAL" & vbCrLf & _
                            " LEFT OUTER JOIN TB_ORIGEM ON" & vbCrLf & _
                            " TB_ORIGEM.COD_ORIGEM = TB_OPERACAO_FISCAL.COD_ORIGEM" & vbCrLf & _
                            " LEFT OUTER JOIN TB_MVA ON" & vbCrLf & _
                            " TB_MVA.COD_MVA = TB_OPERACAO_FISCAL.COD_MVA AND" & vbCrLf & _
                            " TB_MVA.COD_LOJA = TB_OPERACAO_FISCAL.COD_LOJA" & vbCrLf & _
                            " LEFT OUTER JOIN TB_COFINS ON" & vbCrLf & _
                            " TB_COFINS.COD_COFINS = TB_OPERACAO_FISCAL.COD_COFINS AND " & vbCrLf & _
                            " TB_COFINS.FLAG_COFINS = TB_OPERACAO_FISCAL.FLG_OPERACAO " & vbCrLf & _
                            " LEFT OUTER JOIN TB_PIS ON" & vbCrLf & _
                            " TB_PIS.COD_PIS = TB_OPERACAO_FISCAL.COD_PIS AND " & vbCrLf & _
                            " TB_PIS.FLAG_PIS = TB_OPERACAO_FISCAL.FLG_OPERACAO " & vbCrLf & _
                            " LEFT OUTER JOIN TB_TRIBUTACAO ON" & vbCrLf & _
                            " TB_TRIBUTACAO.COD_TRIBUTACAO = TB_OPERACAO_FISCAL.COD_TRIBUTACAO " & vbCrLf & _
                            " LEFT OUTER JOIN TB_SITUACAO ON" & vbCrLf & _
                            " TB_SITUACAO.COD_SITUACAO = TB_OPERACAO_FISCAL.COD_SITUACAO " & vbCrLf & _
                            " LEFT OUTER JOIN TB_CFOP ON" & vbCrLf & _
                            " TB_CFOP.IDE_CFOP = TB_OPERACAO_FISCAL.IDE_CFOP " & vbCrLf & _
                            " LEFT OUTER JOIN TB_TIPO_OPERACAO ON" & vbCrLf & _
                            " TB_TIPO_OPERACAO.COD_TIPO_OPERACAO = TB_OPERACAO_FISCAL.FLG_TIPO_OPERACAO " & vbCrLf

                Case Else

                    sStrRet = String.Empty

            End Select

            ''VERIFICA SE JA CONTEM WHERE OU NAO ANTES DE CONTINUAR
            If sStrRet.IndexOf("WHERE") >= 0 Then 'Significa que já existe
                ' The store filter is appended for every shape, whatever sLoja holds; an empty
                ' sLoja yields COD_LOJA = ''. For A with sLoja 1 the text becomes ... WHERE
                ' TB_OPERACAO_FISCAL.FLG_TIPO_OPERACAO = 'V' AND TB_OPERACAO_FISCAL.COD_LOJA =
                ' '1'.
                sStrRet &= " AND TB_OPERACAO_FISCAL.COD_LOJA = '" & sLoja & "' " & vbCrLf

            Else
                ' Taken for B, B1, D and T, whose base text has no WHERE. For them the store
                ' filter is always the clause that opens the WHERE.
                sStrRet &= " WHERE TB_OPERACAO_FISCAL.COD_LOJA = '" & sLoja & "' " & vbCrLf

            End If

            'Verifica se existe cod_classificação
            If sCodClassificacao <> String.Empty Then

                ' The optional filters from here on are skipped when their argument is empty or
                ' Nothing, because Visual Basic compares a Nothing string as equal to
                ' String.Empty. Each one that is applied adds a further condition joined by AND.
                If sStrRet.IndexOf("WHERE") >= 0 Then 'Significa que já existe
                    sStrRet &= " AND TB_OPERACAO_FISCAL.COD_CLASSIFICACAO = '" & sCodClassificacao & "' " & vbCrLf

                Else
                    sStrRet &= " WHERE TB_OPERACAO_FISCAL.COD_CLASSIFICACAO = '" & sCodClassificacao & "' " & vbCrLf

                End If

            End If

            'Verifica se existe DES_OPERACAO
            If sDscOperacao <> String.Empty Then

                If sStrRet.IndexOf("WHERE") >= 0 Then 'Significa que já existe
                    ' Matches the description exactly with = rather than a pattern. A value
                    ' holding an apostrophe still matches the stored text because the quote was
                    ' doubled at the start.
                    sStrRet &= " AND TB_OPERACAO_FISCAL.DSC_OPERACAO = '" & sDscOperacao & "' " & vbCrLf

                Else
                    sStrRet &= " WHERE TB_OPERACAO_FISCAL.DSC_OPERACAO = '" & sDscOperacao & "' " & vbCrLf

                End If

            End If

            'Verifica se existe TIPO_OPERACAO
            If sTpOperacao <> String.Empty Then

                If sStrRet.IndexOf("WHERE") >= 0 Then 'Significa que já existe
                    ' For A and A1 this condition is combined with the fixed FLG_TIPO_OPERACAO =
                    ' 'V'. Any value other than V therefore returns no rows for those shapes.
                    sStrRet &= " AND TB_OPERACAO_FISCAL.FLG_TIPO_OPERACAO = '" & sTpOperacao & "' " & vbCrLf

                Else
                    sStrRet &= " WHERE TB_OPERACAO_FISCAL.FLG_TIPO_OPERACAO = '" & sTpOperacao & "' " & vbCrLf

                End If

            End If

            'Verifica se existe COD_CFOP
            If sCfop <> String.Empty Then

                ' For B and B1 with a product code, the CFOP filter accepts either the operation's
                ' own CFOP (TB_CFOP) or the CFOP from TB_DADOS_OPERACAO (alias C), which only
                ' those two shapes join. Every other case filters on TB_CFOP alone. In A1, TB_CFOP
                ' already holds the effective CFOP chosen by its CASE join, so that single test
                ' covers both sources.
                If sCodProd = String.Empty OrElse (sTipo <> "B" AndAlso sTipo <> "B1") Then

                    If sStrRet.IndexOf("WHERE") >= 0 Then 'Significa que já existe
                        sStrRet &= " AND TB_CFOP.COD_CFOP = '" & sCfop & "' " & vbCrLf

                    Else
                        sStrRet &= " WHERE TB_CFOP.COD_CFOP = '" & sCfop & "' " & vbCrLf

                    End If
                Else
                    If sStrRet.IndexOf("WHERE") >= 0 Then 'Significa que já existe
                        ' The two CFOP tests are wrapped in parentheses so that the OR stays one
                        ' condition among the ANDs. Without them, the OR would let rows from other
                        ' stores or classifications through.
                        sStrRet &= " AND (TB_CFOP.COD_CFOP = '" & sCfop & "' OR C.COD_CFOP = '" & sCfop & "')" & vbCrLf
                    Else
                        sStrRet &= " WHERE (TB_CFOP.COD_CFOP = '" & sCfop & "' OR C.COD_CFOP = '" & sCfop & "') " & vbCrLf
                    End If


                End If

            End If

            'Verifica se existe FLG_OPERACAO
            If sFlgOperacao <> String.Empty Then

                If sStrRet.IndexOf("WHERE") >= 0 Then 'Significa que já existe
                    ' Filters on the operation flag. The same column also drives the PIS and
                    ' COFINS joins, so this filter also limits which of those rates can appear.
                    sStrRet &= " AND TB_OPERACAO_FISCAL.FLG_OPERACAO = '" & sFlgOperacao & "' " & vbCrLf

                Else
                    sStrRet &= " WHERE TB_OPERACAO_FISCAL.FLG_OPERACAO = '" & sFlgOperacao & "' " & vbCrLf

                End If

            End If

            'Verifica se existe FLG_CGCPF
            If sFlgCgcpf <> String.Empty Then

                If sStrRet.IndexOf("WHERE") >= 0 Then 'Significa que já existe
                    ' Compared against TB_OPERACAO_FISCAL. In B and B1, the TB_DADOS_OPERACAO rows
                    ' joined in already share this value, because FLG_CGCPF is one of their join
                    ' keys.
                    sStrRet &= " AND TB_OPERACAO_FISCAL.FLG_CGCPF = '" & sFlgCgcpf & "' " & vbCrLf

                Else
                    sStrRet &= " WHERE TB_OPERACAO_FISCAL.FLG_CGCPF = '" & sFlgCgcpf & "' " & vbCrLf

                End If

            End If

            'Verifica se existe FLG_ESTADO
            If sFlgEstado <> String.Empty Then

                If sStrRet.IndexOf("WHERE") >= 0 Then 'Significa que já existe
                    ' Same pattern for the state flag, which is likewise one of the six keys
                    ' shared with TB_DADOS_OPERACAO.
                    sStrRet &= " AND TB_OPERACAO_FISCAL.FLG_ESTADO = '" & sFlgEstado & "' " & vbCrLf

                Else
                    sStrRet &= " WHERE TB_OPERACAO_FISCAL.FLG_ESTADO = '" & sFlgEstado & "' " & vbCrLf

                End If

            End If

            'Verifica se existe COD_PROD
            If sCodProd <> String.Empty Then


                ' A1 already applied the product code inside its TB_DADOS_OPERACAO join, and
                ' adding it here would drop operations that have no row for the product. In B and
                ' B1 the condition sits in the WHERE instead. An operation whose left join found
                ' no TB_DADOS_OPERACAO row has NULL there and is excluded, and the rows joined in
                ' are narrowed to that one product.
                If sTipo <> "A1" Then
                    If sStrRet.IndexOf("WHERE") >= 0 Then 'Significa que já existe
                        sStrRet &= " AND TB_DADOS_OPERACAO.COD_PRODUTO = '" & sCodProd & "' " & vbCrLf

                    Else
                        sStrRet &= " WHERE TB_DADOS_OPERACAO.COD_PRODUTO = '" & sCodProd & "' " & vbCrLf

                    End If

                End If


            End If


            ' Correlated subquery counting the TB_DADOS_OPERACAO rows that share the operation's
            ' classification, store, CGCPF, state, operation flag and operation type, across every
            ' product. It becomes the QTD_ESPECIAL column of shape T. The tabs only lay out the
            ' generated SQL and do not change its meaning.
            sStrEspecial = " (SELECT COUNT(*) FROM TB_DADOS_OPERACAO D  " & vbCrLf & _
            " " & vbTab & vbTab & vbTab & vbTab & "  WHERE  " & vbCrLf & _
            " " & vbTab & vbTab & vbTab & vbTab & "  D.COD_CLASSIFICACAO = TB_OPERACAO_FISCAL.COD_CLASSIFICACAO AND " & vbCrLf & _
            " " & vbTab & vbTab & vbTab & vbTab & "  D.COD_LOJA = TB_OPERACAO_FISCAL.COD_LOJA AND  " & vbCrLf & _
            " " & vbTab & vbTab & vbTab & vbTab & "  D.FLG_CGCPF = TB_OPERACAO_FISCAL.FLG_CGCPF AND " & vbCrLf & _
            " " & vbTab & vbTab & vbTab & vbTab & "  D.FLG_ESTADO = TB_OPERACAO_FISCAL.FLG_ESTADO AND " & vbCrLf & _
            " " & vbTab & vbTab & vbTab & vbTab & "  D.FLG_OPERACAO = TB_OPERACAO_FISCAL.FLG_OPERACAO AND " & vbCrLf & _
            " " & vbTab & vbTab & vbTab & vbTab & "  D.FLG_TIPO_OPERACAO = TB_OPERACAO_FISCAL.FLG_TIPO_OPERACAO) AS QTD_ESPECIAL "

            ' Appended after every filter because ORDER BY must follow the WHERE clause. Rows are
            ' ordered by operation type only, so the order within one type is left to the
            ' database.
            sStrRet &= " ORDER BY TB_OPERACAO_FISCAL.FLG_TIPO_OPERACAO" & vbCrLf

            ' The placeholder is replaced only after all filters are in place. Done earlier, the
            ' subquery's own WHERE would be found by the IndexOf checks in shape T, and the store
            ' filter would then begin with AND straight after the joins. The other shapes contain
            ' no @ESPECIAL, so this call leaves them unchanged.
            sStrRet = sStrRet.Replace("@ESPECIAL", sStrEspecial)

        Catch ex As Exception

            ' Any exception during the build yields an empty string, so a caller can test for an
            ' empty result before running the query.
            sStrRet = String.Empty

        End Try

        'Retorna para a funcao o objeto desejado.
        OperacaoFiscal = sStrRet

    End Function

    ''' <summary>
    ''' Returns a fixed query listing every origin code with its description, sorted by description.
    ''' It takes no arguments, and the text it returns needs no parameters bound.
    ''' </summary>
    Public Shared Function Origem() As String

        'Executa a rotina.
        Dim sStrRet As String

        Try

            'Monta a QUERY.

            sStrRet = " SELECT " & vbCrLf & _
                      " COD_ORIGEM, " & vbCrLf & _
                      " DSC_ORIGEM " & vbCrLf & _
                      " FROM TB_ORIGEM " & vbCrLf & _
                      " ORDER BY DSC_ORIGEM"

        Catch ex As Exception

            'Define como vazio se houve erro. 
            sStrRet = String.Empty

        End Try

        'Retorna para a funcao o objeto desejado.
        Origem = sStrRet

    End Function

    ''' <summary>
    ''' Returns a query that counts TB_NFE rows for one store, model number and series. COUNT(*)
    ''' always yields exactly one row, with QTD_NFE set to 0 when nothing matches.
    ''' </summary>
    Public Shared Function SelecionaNfe() As String
        ' AppendLine ends each fragment with a line break, so adjacent fragments never run
        ' together into one word.
        Dim _Stb As New System.Text.StringBuilder

        _Stb.AppendLine(" SELECT ")
        _Stb.AppendLine(" COUNT(*) AS QTD_NFE ")
        _Stb.AppendLine(" FROM  TB_NFE ")
        _Stb.AppendLine(" WHERE ")
        ' The values come in as named parameters rather than being concatenated as literals. They
        ' therefore need no quote doubling, and the caller must add @CODLOJA, @NROMODELO and
        ' @NROSERIE to the command before running it.
        _Stb.AppendLine(" COD_LOJA = @CODLOJA AND ")
        _Stb.AppendLine(" NRO_MODELO = @NROMODELO AND ")
        _Stb.AppendLine(" NRO_SERIE = @NROSERIE ")
        Return _Stb.ToString

    End Function

End Class
