' Builds T-SQL text for fiscal-equipment (ECF) records, daily sale numbers, the product catalog,
' store and stock lookups, order-line updates and NFe status tracking, and returns it as strings
' without executing anything. Values from callers are either put inline as quoted literals after
' passing through DobraAspas, or left as named parameters such as @CODLOJA, @CODPRODUTO or
' @codmetodo that the caller must bind before running the text. Several builders emit one
' multi-statement batch (IF NOT EXISTS ... ELSE, or a transaction), so the existence test and the
' write are decided on the server in a single round trip. Most builders wrap their concatenation
' in Try/Catch and return an empty string when it throws, so callers should treat an empty result
' as no statement.
Imports System.Data.SqlClient
Imports Conexao.ConexaoBanco
Imports Auxiliares.ConexaoAuxiliares


Partial Public Class StringConexao

    ''' <summary>
    ''' Every inline string value in this file goes through here before being placed between single
    ''' quotes. Doubling each quote keeps the value inside its T-SQL literal: a'b becomes a''b,
    ''' which the server reads back as a'b.
    ''' </summary>
    Private Shared Function DobraAspas(ByVal sValor As String) As String
        ' A missing value becomes an empty literal ('') instead of throwing. Callers therefore get
        ' a blank match or a blank stored value, not an exception, when a field is Nothing.
        If sValor Is Nothing Then Return String.Empty
        Return sValor.Replace("'", "''")
    End Function

#Region "Arquivo ECF"
    Public Shared Function UpdateControlaExecucaoMetodoLiberadoIfTimeOut()
        Dim sSql As String = ""

        ' XLOCK with ROWLOCK keeps an exclusive lock on the row read by the SELECT until the
        ' commit. Two callers therefore cannot both read a stale claim and act on it. Only rows
        ' with a non-blank flag and a start time are read. If none matches, @codmetodotabela keeps
        ' its NULL start value, NULL <> -999 is not true, and the update is skipped. Example:
        ' start 10:00, timeout 30, server time 10:31 gives a datediff of 31 > 30, so the row is
        ' cleared. At 10:30 the datediff is 30, which is not greater, so the claim stays.
        sSql &= " begin transaction " & vbCrLf & _
                " " & vbCrLf & _
                " declare @codmetodotabela int " & vbCrLf & _
                " declare @numtimeouttabela int " & vbCrLf & _
                " declare @datebd datetime = getdate() " & vbCrLf & _
                " declare @dtainiciocontrole datetime " & vbCrLf & _
                " " & vbCrLf & _
                " select top 1 " & vbCrLf & _
                "       @codmetodotabela = isnull(cod_metodo, -999), " & vbCrLf & _
                "       @numtimeouttabela = num_timeout, " & vbCrLf & _
                "       @dtainiciocontrole = dta_inicio_controle " & vbCrLf & _
                "    from " & vbCrLf & _
                "       tb_controlar_execucao with (XLOCK, ROWLOCK) " & vbCrLf & _
                "    where " & vbCrLf & _
                "       cod_loja = @codloja " & vbCrLf & _
                "       and cod_metodo = @codmetodo " & vbCrLf & _
                "       and isnull(flg_controle, '') <> '' " & vbCrLf & _
                "       and dta_inicio_controle is not null " & vbCrLf & _
                " if (@codmetodotabela <> -999) " & vbCrLf & _
                " begin " & vbCrLf & _
                "    -- se deu timeout, zerar campos " & vbCrLf & _
                "    if (datediff(MINUTE, @dtainiciocontrole, @datebd) > @numtimeouttabela) " & vbCrLf & _
                "    begin " & vbCrLf & _
                "       update " & vbCrLf & _
                "             tb_controlar_execucao " & vbCrLf & _
                "          set " & vbCrLf & _
                "             flg_controle = '', " & vbCrLf & _
                "             dta_inicio_controle = null " & vbCrLf & _
                "          where " & vbCrLf & _
                "             cod_loja = @codloja " & vbCrLf & _
                "             and cod_metodo = @codmetodo " & vbCrLf & _
                " " & vbCrLf & _
                "    end " & vbCrLf & _
                " " & vbCrLf & _
                " end " & vbCrLf & _
                " " & vbCrLf & _
                " commit transaction " & vbCrLf & _
                " " & vbCrLf

        Return sSql
    End Function
#End Region

#Region "Update Nro. Produto para unificação"
    ''' <summary>
    ''' Returns an UPDATE that moves every sale-item row from product code sCodProd to sCodNew
    ''' across all stores and sales. This merges one product's sales history into another.
    ''' </summary>
    Public Shared Function UpdateProdutos(sCodProd As String, sCodNew As String) As String
        Dim sSQL As String
        Try
            ' Both codes are escaped and quoted as text. The WHERE therefore matches COD_PRODUTO
            ' as a string equal to sCodProd after escaping.
            sSQL = " UPDATE TB_ITENS_VENDAS SET COD_PRODUTO = '" & DobraAspas(sCodNew) & "' WHERE COD_PRODUTO = '" & DobraAspas(sCodProd) & "'"
        Catch ex As Exception
            ' An empty string is this method's signal that no statement could be built.
            sSQL = String.Empty
        End Try
        Return sSQL
    End Function
#End Region

#Region "Dados do Equipamento Fiscal"
    ''' <summary>
    ''' Returns a DELETE for the fiscal-equipment detail rows of one date, terminal and store. Any
    ''' exception while building the text yields an empty string.
    ''' </summary>
    Public Shared Function DeleteDadosEcf(strDadosEcf As ClassEstrutura.TB_DADOS_ECF) As String
        Dim sSqlGeral As String = ""
        Try
            ' All three keys are compared as quoted text. A Nothing field becomes '' through
            ' DobraAspas, so the delete then targets rows whose key is blank rather than failing.
            sSqlGeral += " delete " & vbCrLf & _
                "    from " & vbCrLf & _
                "       tb_dados_ecf " & vbCrLf & _
                "    where " & vbCrLf & _
                "       dta_ecf = '" & DobraAspas(strDadosEcf.sDTA_ECF) & "' and " & vbCrLf & _
                "       nro_terminal = '" & DobraAspas(strDadosEcf.sNRO_TERMINAL) & "' and " & vbCrLf & _
                "       cod_loja = '" & DobraAspas(strDadosEcf.sCOD_LOJA) & "' " & vbCrLf & _
                " " & vbCrLf

        Catch ex As Exception
            sSqlGeral = String.Empty
        End Try
        Return sSqlGeral
    End Function

    ''' <summary>
    ''' Returns an upsert batch for one TB_DADOS_ECF row. A row is identified by date, tax code,
    ''' terminal, store and tax percentage. If no such row exists it is inserted with serial number,
    ''' sale value and tax value. Otherwise only those three columns are overwritten.
    ''' </summary>
    Public Shared Function InsertDadosEcf(strDadosEcf As ClassEstrutura.TB_DADOS_ECF) As String
        Dim sSqlGeral As String
        Try
            ' Numeric fields are rendered with ToString and then any comma is replaced by a point,
            ' because a culture with a decimal comma would print 12,5 and T-SQL expects 12.5. The
            ' same five-part key appears in both the NOT EXISTS test and the UPDATE's WHERE. Keep
            ' them identical, or the ELSE branch could miss the row the test found. The structure
            ' field dVLR_ICMS is written to column VLR_ICM.
            sSqlGeral = " IF NOT EXISTS (SELECT NRO_TERMINAL FROM TB_DADOS_ECF" & vbCrLf & _
               "                                WHERE " & vbCrLf & _
               "                                DTA_ECF='" & DobraAspas(strDadosEcf.sDTA_ECF) & "' AND " & vbCrLf & _
               "                                COD_TRIBUTADO='" & DobraAspas(strDadosEcf.sCOD_TRIBUTADO) & "' AND" & vbCrLf & _
               "                                NRO_TERMINAL='" & DobraAspas(strDadosEcf.sNRO_TERMINAL) & "' AND COD_LOJA='" & DobraAspas(strDadosEcf.sCOD_LOJA) & "' AND " & vbCrLf & _
               "                                PER_TRIBUTACAO=" & strDadosEcf.dPER_TRIBUTACAO.ToString().Replace(",", ".") & ")" & vbCrLf & _
               "  BEGIN" & vbCrLf & _
               "     INSERT INTO TB_DADOS_ECF (" & vbCrLf & _
               "        DTA_ECF, NRO_TERMINAL, " & vbCrLf & _
               "        COD_LOJA, NRO_SERIE, " & vbCrLf & _
               "        COD_TRIBUTADO, PER_TRIBUTACAO, " & vbCrLf & _
               "        VLR_VENDA, VLR_ICM) " & vbCrLf & _
               "     VALUES(" & vbCrLf & _
               "        '" & DobraAspas(strDadosEcf.sDTA_ECF) & "','" & DobraAspas(strDadosEcf.sNRO_TERMINAL) & "', " & vbCrLf & _
               "        '" & DobraAspas(strDadosEcf.sCOD_LOJA) & "', '" & DobraAspas(strDadosEcf.sNRO_SERIE) & "', " & vbCrLf & _
               "        '" & DobraAspas(strDadosEcf.sCOD_TRIBUTADO) & "'," & strDadosEcf.dPER_TRIBUTACAO.ToString().Replace(",", ".") & ", " & vbCrLf & _
               "        " & strDadosEcf.dVLR_VENDA.ToString().Replace(",", ".") & "," & strDadosEcf.dVLR_ICMS.ToString().Replace(",", ".") & ") " & vbCrLf & _
               "  END" & vbCrLf & _
               "  ELSE" & vbCrLf & _
               "  BEGIN" & vbCrLf & _
               "     UPDATE TB_DADOS_ECF SET" & vbCrLf & _
               "        NRO_SERIE='" & DobraAspas(strDadosEcf.sNRO_SERIE) & "'," & vbCrLf & _
               "        VLR_VENDA=" & strDadosEcf.dVLR_VENDA.ToString().Replace(",", ".") & "," & vbCrLf & _
               "        VLR_ICM=" & strDadosEcf.dVLR_ICMS.ToString().Replace(",", ".") & vbCrLf & _
               "     WHERE " & vbCrLf & _
               "     DTA_ECF='" & DobraAspas(strDadosEcf.sDTA_ECF) & "' AND " & vbCrLf & _
               "     COD_TRIBUTADO='" & DobraAspas(strDadosEcf.sCOD_TRIBUTADO) & "' AND" & vbCrLf & _
               "     NRO_TERMINAL='" & DobraAspas(strDadosEcf.sNRO_TERMINAL) & "' AND " & vbCrLf & _
               "     PER_TRIBUTACAO=" & strDadosEcf.dPER_TRIBUTACAO.ToString().Replace(",", ".") & " AND " & vbCrLf & _
               "     COD_LOJA='" & DobraAspas(strDadosEcf.sCOD_LOJA) & "'" & vbCrLf & _
               "  END" & vbCrLf

        Catch ex As Exception
            sSqlGeral = String.Empty
        End Try
        Return sSqlGeral
    End Function


    ''' <summary>
    ''' Returns an upsert batch for one TB_ECF row, keyed on date, terminal and store. Insert fills
    ''' all 23 columns. Update overwrites the 20 non-key columns with the structure's current
    ''' values.
    ''' </summary>
    Public Shared Function InsertEcf(strEcf As ClassEstrutura.TB_ECF) As String
        Dim sSqlGeral As String
        Try
            ' INSERT ... VALUES matches values to columns by position. The VALUES list below is
            ' written in exactly the column order above, so a column added or moved in one list
            ' must be mirrored in the other. Text fields are escaped and quoted. Numeric fields
            ' are unquoted, with any decimal comma turned into a point.
            sSqlGeral = " IF NOT EXISTS (SELECT NRO_SERIE FROM TB_ECF" & vbCrLf & _
                "            WHERE DTA_ECF='" & DobraAspas(strEcf.sDTA_ECF) & "' AND" & vbCrLf & _
                "                  NRO_TERMINAL='" & DobraAspas(strEcf.sNRO_TERMINAL) & "' AND COD_LOJA='" & DobraAspas(strEcf.sCOD_LOJA) & "')" & vbCrLf & _
                " BEGIN" & vbCrLf & _
                "     INSERT INTO TB_ECF(" & vbCrLf & _
                "        DTA_ECF, NRO_TERMINAL, " & vbCrLf & _
                "        COD_LOJA, NRO_VENDA_INICIAL, " & vbCrLf & _
                "        DTA_REDUCAO,  COO_INICIAL," & vbCrLf & _
                "        NRO_REINICIO, COO_FINAL," & vbCrLf & _
                "        COO_REDUCAOZ,  NRO_VENDA_FINAL," & vbCrLf & _
                "        NRO_GTINICIAL, NRO_GTFINAL," & vbCrLf & _
                "        VLR_BRUTO, VLR_NAO_FISCAL," & vbCrLf & _
                "        QTD_CANCELADO, VLR_ACRESCIMO," & vbCrLf & _
                "        VLR_CANCELAMENTO, VLR_DESCONTO," & vbCrLf & _
                "        NRO_REDUCAOZ, NRO_SERIE, " & vbCrLf & _
                "        NRO_FABRICACAO, CCF_INICIAL, " & vbCrLf & _
                "        CCF_FINAL)" & vbCrLf & _
                "     VALUES " & vbCrLf & _
                "     (" & vbCrLf & _
                "        '" & DobraAspas(strEcf.sDTA_ECF) & "','" & DobraAspas(strEcf.sNRO_TERMINAL) & "'," & vbCrLf & _
                "        '" & DobraAspas(strEcf.sCOD_LOJA) & "','" & DobraAspas(strEcf.sNRO_VENDA_INICIAL) & "'," & vbCrLf & _
                "        '" & DobraAspas(strEcf.sDTA_REDUCAO) & "','" & DobraAspas(strEcf.sCOO_INICIAL) & "'," & vbCrLf & _
                "        '" & DobraAspas(strEcf.sNRO_REINICIO) & "','" & DobraAspas(strEcf.sCOO_FINAL) & "'," & vbCrLf & _
                "        '" & DobraAspas(strEcf.sCOO_REDUCAOZ) & "', '" & DobraAspas(strEcf.sNRO_VENDA_FINAL) & "'," & vbCrLf & _
                "        " & strEcf.dNRO_GTINICIAL.ToString().Replace(",", ".") & "," & strEcf.dNRO_GTFINAL.ToString().Replace(",", ".") & "," & vbCrLf & _
                "        " & strEcf.dVLR_BRUTO.ToString().Replace(",", ".") & ", " & strEcf.dVLR_NAO_FISCAL.ToString().Replace(",", ".") & "," & vbCrLf & _
                "        " & strEcf.dQTD_CANCELADO.ToString().Replace(",", ".") & ", " & strEcf.dVLR_ACRESCIMO.ToString().Replace(",", ".") & "," & vbCrLf & _
                "        " & strEcf.dVLR_CANCELAMENTO.ToString().Replace(",", ".") & "," & strEcf.dVLR_DESCONTO.ToString().Replace(",", ".") & "," & vbCrLf & _
                "        '" & DobraAspas(strEcf.sNRO_REDUCAOZ) & "','" & DobraAspas(strEcf.sNRO_SERIE) & "','" & DobraAspas(strEcf.sNRO_FABRICACAO) & "'," & vbCrLf & _
                "        '" & DobraAspas(strEcf.sCCF_INICIAL) & "','" & DobraAspas(strEcf.sCCF_FINAL) & "'" & vbCrLf & _
                "     ) " & vbCrLf & _
                "  END" & vbCrLf & _
                "  ELSE" & vbCrLf & _
                "  BEGIN" & vbCrLf & _
                "     UPDATE TB_ECF SET" & vbCrLf & _
                "        DTA_REDUCAO='" & DobraAspas(strEcf.sDTA_REDUCAO) & "'," & vbCrLf & _
                "        COO_INICIAL='" & DobraAspas(strEcf.sCOO_INICIAL) & "'," & vbCrLf & _
                "        COO_FINAL='" & DobraAspas(strEcf.sCOO_FINAL) & "'," & vbCrLf & _
                "        NRO_REINICIO='" & DobraAspas(strEcf.sNRO_REINICIO) & "'," & vbCrLf & _
                "        COO_REDUCAOZ='" & DobraAspas(strEcf.sCOO_REDUCAOZ) & "'," & vbCrLf & _
                "        NRO_VENDA_INICIAL='" & DobraAspas(strEcf.sNRO_VENDA_INICIAL) & "'," & vbCrLf & _
                "        NRO_VENDA_FINAL='" & DobraAspas(strEcf.sNRO_VENDA_FINAL) & "'," & vbCrLf & _
                "        NRO_GTINICIAL=" & strEcf.dNRO_GTINICIAL.ToString().Replace(",", ".") & "," & vbCrLf & _
                "        NRO_GTFINAL=" & strEcf.dNRO_GTFINAL.ToString().Replace(",", ".") & "," & vbCrLf & _
                "        VLR_BRUTO=" & strEcf.dVLR_BRUTO.ToString().Replace(",", ".") & ", " & vbCrLf & _
                "        VLR_NAO_FISCAL=" & strEcf.dVLR_NAO_FISCAL.ToString().Replace(",", ".") & "," & vbCrLf & _
                "        QTD_CANCELADO=" & strEcf.dQTD_CANCELADO.ToString().Replace(",", ".") & "," & vbCrLf & _
                "        VLR_ACRESCIMO=" & strEcf.dVLR_ACRESCIMO.ToString().Replace(",", ".") & "," & vbCrLf & _
                "        VLR_CANCELAMENTO=" & strEcf.dVLR_CANCELAMENTO.ToString().Replace(",", ".") & "," & vbCrLf & _
                "        VLR_DESCONTO=" & strEcf.dVLR_DESCONTO.ToString().Replace(",", ".") & "," & vbCrLf & _
                "        NRO_REDUCAOZ= '" & DobraAspas(strEcf.sNRO_REDUCAOZ) & "'," & vbCrLf & _
                "        NRO_SERIE= '" & DobraAspas(strEcf.sNRO_SERIE) & "'," & vbCrLf & _
                "        NRO_FABRICACAO= '" & DobraAspas(strEcf.sNRO_FABRICACAO) & "'," & vbCrLf & _
                "        CCF_INICIAL= '" & DobraAspas(strEcf.sCCF_INICIAL) & "'," & vbCrLf & _
                "        CCF_FINAL= '" & DobraAspas(strEcf.sCCF_FINAL) & "'" & vbCrLf & _
                "     WHERE DTA_ECF='" & DobraAspas(strEcf.sDTA_ECF) & "'" & vbCrLf & _
                "        AND NRO_TERMINAL='" & DobraAspas(strEcf.sNRO_TERMINAL) & "' AND COD_LOJA='" & DobraAspas(strEcf.sCOD_LOJA) & "'" & vbCrLf & _
                "  END" & vbCrLf

        Catch ex As Exception
            sSqlGeral = String.Empty
        End Try
        Return sSqlGeral
    End Function

    ''' <summary>
    ''' Returns a query for the latest TB_ECF row of one store and terminal dated on or before
    ''' sDtMov. TOP 1 with ORDER BY DTA_ECF DESC picks that row. Nullable counters and values come
    ''' back as 0. Two extra columns describe sales of the day sDtaVda on the same store and
    ''' terminal.
    ''' </summary>
    Public Shared Function SelectDadosEcf(ByVal sDtMov As String, ByVal sCodLoja As String, ByVal sNroTerminal As String, sDtaVda As String) As String
        ' sDtaVda is compared with CONVERT(VARCHAR, ..., 112), which renders a datetime as eight
        ' digits (year, month, day) without separators, so the caller must pass that form.
        ' VLR_VENDA_DIARIA sums quantity times item value over 'V' movement items. A null quantity
        ' counts as 1 and a null value as 0, so items of 2 x 5.00 and null x 3.00 total 13.00. A
        ' day with no sales gives 0. NRO_ULTIMO_COO is the COO of that day's latest sale, or 0
        ' when there is none. Both subqueries correlate on the outer row's store and terminal.
        Dim sSql As String = " SELECT TOP 1 " & vbCrLf & _
             " DTA_ECF, " & vbCrLf & _
             " NRO_TERMINAL, " & vbCrLf & _
             " COD_LOJA, " & vbCrLf & _
             " NRO_SERIE, " & vbCrLf & _
             " DTA_REDUCAO, " & vbCrLf & _
             " ISNULL(NRO_REINICIO,0) AS NRO_REINICIO, " & vbCrLf & _
             " COO_INICIAL, " & vbCrLf & _
             " COO_FINAL, " & vbCrLf & _
             " COO_REDUCAOZ, " & vbCrLf & _
             " NRO_VENDA_INICIAL, " & vbCrLf & _
             " NRO_VENDA_FINAL, " & vbCrLf & _
             " NRO_GTINICIAL, " & vbCrLf & _
             " NRO_GTFINAL, " & vbCrLf & _
             " ISNULL(VLR_BRUTO,0) AS VLR_BRUTO, " & vbCrLf & _
             " ISNULL(VLR_NAO_FISCAL,0) AS VLR_NAO_FISCAL, " & vbCrLf & _
             " ISNULL(QTD_CANCELADO,0) AS QTD_CANCELADO, " & vbCrLf & _
             " ISNULL(VLR_ACRESCIMO,0) AS VLR_ACRESCIMO, " & vbCrLf & _
             " ISNULL(VLR_CANCELAMENTO,0) AS VLR_CANCELAMENTO, " & vbCrLf & _
             " ISNULL(VLR_DESCONTO,0) AS VLR_DESCONTO, " & vbCrLf & _
             " ISNULL(NRO_REDUCAOZ,0) AS NRO_REDUCAOZ, " & vbCrLf & _
             " NRO_FABRICACAO, " & vbCrLf & _
             " CCF_INICIAL, " & vbCrLf & _
             " CCF_FINAL, " & vbCrLf & _
             " ISNULL((SELECT SUM(ISNULL(QTD_PEDIDO,1) * ISNULL(VLR_ITEM,0)) " & vbCrLf & _
             " 		   FROM TB_VENDAS  " & vbCrLf & _
             " 		   LEFT OUTER JOIN TB_ITENS_MOVIMENTACAO ON " & vbCrLf & _
             " 		   TB_ITENS_MOVIMENTACAO.COD_LOJA = TB_VENDAS.COD_LOJA AND " & vbCrLf & _
             " 		   TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO = TB_VENDAS.DTA_HRA_VENDA AND " & vbCrLf & _
             " 		   TB_ITENS_MOVIMENTACAO.NRO_MOVIMENTACAO = TB_VENDAS.NRO_VENDA AND " & vbCrLf & _
             " 		   TB_ITENS_MOVIMENTACAO.FLG_MOVIMENTACAO = 'V'  " & vbCrLf & _
             " 		   WHERE  " & vbCrLf & _
             " 		   TB_VENDAS.COD_LOJA = TB_ECF.COD_LOJA AND  " & vbCrLf & _
             " 		   CONVERT(VARCHAR,TB_VENDAS.DTA_HRA_VENDA,112) = '" & DobraAspas(sDtaVda) & "' AND " & vbCrLf & _
             " 		   TB_VENDAS.COD_TERMINAL = TB_ECF.NRO_TERMINAL),0) AS VLR_VENDA_DIARIA, " & vbCrLf & _
             " ISNULL((SELECT TOP 1 COO " & vbCrLf & _
             " 		   FROM TB_VENDAS  " & vbCrLf & _
             " 		   WHERE  " & vbCrLf & _
             " 		   TB_VENDAS.COD_LOJA = TB_ECF.COD_LOJA AND  " & vbCrLf & _
             " 		   CONVERT(VARCHAR,TB_VENDAS.DTA_HRA_VENDA,112) = '" & DobraAspas(sDtaVda) & "' AND " & vbCrLf & _
             " 		   TB_VENDAS.COD_TERMINAL = TB_ECF.NRO_TERMINAL " & vbCrLf & _
             " 		   ORDER BY DTA_HRA_VENDA DESC),0) AS NRO_ULTIMO_COO " & vbCrLf & _
             " FROM TB_ECF " & vbCrLf & _
             " WHERE " & vbCrLf & _
             " DTA_ECF <= '" & DobraAspas(sDtMov) & "' AND " & vbCrLf & _
             " COD_LOJA = '" & DobraAspas(sCodLoja) & "' AND " & vbCrLf & _
             " NRO_TERMINAL = '" & DobraAspas(sNroTerminal) & "' " & vbCrLf & _
             " ORDER BY DTA_ECF DESC " & vbCrLf

        Return sSql
    End Function


    ''' <summary>
    ''' Returns a query for the sale number, CCF and COO of every sale of one store and cash
    ''' register on the day sData. bFinal only changes the sort direction.
    ''' </summary>
    Public Shared Function SelectNumVenda(ByVal sCaixa As String, ByVal sData As String, ByVal sLoja As String, ByVal bFinal As Boolean, TpOrder As String) As String
        Dim sSQL As String
        Try
            ' The day is covered by appending 00:00:00 and 23:59:59 to sData, so sData must be a
            ' date text the server can read with a time appended. TpOrder is written into ORDER BY
            ' unchanged and unescaped, so it must be a column name or list from this SELECT. An
            ' empty TpOrder leaves a bare ORDER BY.
            sSQL = "SELECT " & vbCrLf & _
                   "NRO_VENDA, CCF, COO " & vbCrLf & _
                   "FROM " & vbCrLf & _
                   "TB_VENDAS " & vbCrLf & _
                   "WHERE " & vbCrLf & _
                   "COD_LOJA='" & DobraAspas(sLoja) & "'" & vbCrLf & _
                   " AND " & vbCrLf & _
                   "COD_CAIXA='" & DobraAspas(sCaixa) & "'" & vbCrLf & _
                   " AND " & vbCrLf & _
                   "DTA_HRA_VENDA>='" & DobraAspas(sData) & " 00:00:00' AND " & vbCrLf & _
                   "DTA_HRA_VENDA<='" & DobraAspas(sData) & " 23:59:59' " & vbCrLf & _
                   "ORDER BY " & vbCrLf & _
                   "" & TpOrder & " "
            ' With bFinal set, DESC applies to the last item of TpOrder. Example: TpOrder "COO"
            ' gives ORDER BY COO DESC, and the first row is the day's highest COO. Without bFinal
            ' the first row is the lowest.
            If bFinal Then
                sSQL += "DESC"
            End If
        Catch ex As Exception
            sSQL = String.Empty
        End Try
        Return sSQL
    End Function

    ''' <summary>
    ''' Same query as SelectNumVenda, except sales are filtered on COD_TERMINAL instead of
    ''' COD_CAIXA.
    ''' </summary>
    Public Shared Function SelectNumVendaWithTerminal(ByVal sTerminal As String, ByVal sData As String, ByVal sLoja As String, ByVal bFinal As Boolean, TpOrder As String) As String
        Dim sSQL As String
        Try
            sSQL = "SELECT " & vbCrLf & _
                   "NRO_VENDA, CCF, COO " & vbCrLf & _
                   "FROM " & vbCrLf & _
                   "TB_VENDAS " & vbCrLf & _
                   "WHERE " & vbCrLf & _
                   "COD_LOJA='" & DobraAspas(sLoja) & "'" & vbCrLf & _
                   " AND " & vbCrLf & _
                   "COD_TERMINAL='" & DobraAspas(sTerminal) & "'" & vbCrLf & _
                   " AND " & vbCrLf & _
                   "DTA_HRA_VENDA>='" & DobraAspas(sData) & " 00:00:00' AND " & vbCrLf & _
                   "DTA_HRA_VENDA<='" & DobraAspas(sData) & " 23:59:59' " & vbCrLf & _
                   "ORDER BY " & vbCrLf & _
                   "" & TpOrder & " "
            If bFinal Then
                sSQL += "DESC"
            End If
        Catch ex As Exception
            sSQL = String.Empty
        End Try
        Return sSQL
    End Function

#End Region


#Region "Produtos Cat"


    ''' <summary>
    ''' Returns the product catalog query for one store. It combines basic product data with stock,
    ''' principal fiscal operation, manufacturer and storage location, adds filters derived from
    ''' strSelecao, and orders the result by description.
    ''' </summary>
    Public Shared Function SelectCatProd(ByVal strSelecao As ProPublicas.PadraoSelecao) As String
        Dim sSql As String
        Dim sWhere As String = String.Empty
        Try
            ' FLG_PRINCIPAL = 'S' sits in the ON clause, not in a WHERE. A product with no
            ' principal fiscal operation still appears, with null tax columns and a PER_TRIBUTACAO
            ' of 0.
            sSql = "SELECT " & vbCrLf & _
                   " TB_PRODUTO_BASICO.COD_PRODUTO, " & vbCrLf & _
                   " TB_PRODUTO_BASICO.DSC_PRODUTO, " & vbCrLf & _
                   " TB_PRODUTO_BASICO.COD_FABRICANTE, " & vbCrLf & _
                   " TB_FABRICANTE.DSC_FANTASIA, " & vbCrLf & _
                   " TB_ENDERECO_PRODUTO.DSC_ENDERECO_PRODUTO, " & vbCrLf & _
                   " ISNULL(TB_PRODUTO_ESTOQUE.QTA_ESTOQUE,0) AS QTA_ESTOQUE, " & vbCrLf & _
                   " ISNULL(TB_PRODUTO_ESTOQUE.QTA_ESTOQUE_MINIMO,0) AS QTA_ESTOQUE_MINIMO, " & vbCrLf & _
                   " ISNULL(TB_PRODUTO_ESTOQUE.VALOR_COMPRA,0) AS VALOR_COMPRA, " & vbCrLf & _
                   " ISNULL(TB_PRODUTO_ESTOQUE.VALOR_VENDA,0) AS VALOR_VENDA, " & vbCrLf & _
                   " TB_PRODUTO_ESTOQUE.STATUS_PRODUTO, " & vbCrLf & _
                   " TB_PRODUTO_ESTOQUE.CURVA_ABCQ, " & vbCrLf & _
                   " TB_PRODUTO_ESTOQUE.CURVA_ABCV, " & vbCrLf & _
                   " TB_PRODUTO_ESTOQUE.CURVA_RANKQ, " & vbCrLf & _
                   " TB_PRODUTO_ESTOQUE.CURVA_RANKV, " & vbCrLf & _
                   " TB_PRODUTO_ESTOQUE.COD_ENDERECO_PRODUTO, " & vbCrLf & _
                   " TB_OPERACAO_FISCAL.COD_TRIBUTACAO, " & vbCrLf & _
                   " TB_OPERACAO_FISCAL.COD_SITUACAO, " & vbCrLf & _
                   " ISNULL(TB_OPERACAO_FISCAL.PER_TRIBUTACAO,0) AS PER_TRIBUTACAO " & vbCrLf & _
                   " FROM TB_PRODUTO_BASICO " & vbCrLf & _
                   " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE ON " & vbCrLf & _
                   " TB_PRODUTO_ESTOQUE.COD_PRODUTO = TB_PRODUTO_BASICO.COD_PRODUTO " & vbCrLf & _
                   " LEFT OUTER JOIN TB_OPERACAO_FISCAL ON " & vbCrLf & _
                   " TB_OPERACAO_FISCAL.COD_CLASSIFICACAO = TB_PRODUTO_BASICO.COD_CLASSIFICACAO AND " & vbCrLf & _
                   " TB_OPERACAO_FISCAL.FLG_PRINCIPAL = 'S' " & vbCrLf & _
                   " LEFT OUTER JOIN TB_FABRICANTE ON " & vbCrLf & _
                   " TB_FABRICANTE.COD_FABRICANTE = TB_PRODUTO_BASICO.COD_FABRICANTE " & vbCrLf & _
                   " LEFT OUTER JOIN TB_ENDERECO_PRODUTO ON " & vbCrLf & _
                   " TB_ENDERECO_PRODUTO.COD_ENDERECO_PRODUTO = TB_PRODUTO_ESTOQUE.COD_ENDERECO_PRODUTO " & vbCrLf

            ' Whatever RetornaSelecao leaves in sWhere is appended right after the joins, so it
            ' must begin with its own WHERE keyword when it adds conditions.
            Call RetornaSelecao(sWhere, strSelecao, False)

            sSql &= sWhere
            ' The base text holds no uppercase WHERE, so this test only finds one that came from
            ' sWhere. The store filter is then joined with AND, or opens the clause itself.
            ' Example: an empty sWhere produces WHERE TB_PRODUTO_ESTOQUE.COD_LOJA = @CODLOJA. The
            ' search is case-sensitive, so a lowercase where from sWhere would not be seen.
            If sSql.IndexOf("WHERE") >= 0 Then
                sSql &= " AND " & vbCrLf
            Else
                sSql &= " WHERE " & vbCrLf
            End If
            ' The filter tests a column of the left-joined stock table, so only products that have
            ' a stock row for @CODLOJA are returned. The caller binds @CODLOJA.
            sSql &= " TB_PRODUTO_ESTOQUE.COD_LOJA = @CODLOJA " & vbCrLf & _
                    " ORDER BY DSC_PRODUTO "

        Catch ex As Exception
            ' An empty string is returned if building the text throws, including inside
            ' RetornaSelecao.
            sSql = ""
        End Try
        Return sSql
    End Function


#End Region

#Region "Enviar Email"
    Public Shared Function PegaLoja() As String
        Dim sSQL As String
        Try
            sSQL = " SELECT " & vbCrLf & _
                   " COD_LOJA, " & vbCrLf & _
                   " DSC_LOJA, " & vbCrLf & _
                   " NRO_DDD, " & vbCrLf & _
                   " NRO_TELEFONE " & vbCrLf & _
                   " FROM TB_EMPRESAS " & vbCrLf & _
                   " WHERE " & vbCrLf & _
                   " COD_LOJA = @CODLOJA "
        Catch ex As Exception
            sSQL = String.Empty
        End Try
        Return sSQL
    End Function

    Public Shared Function PegaQtd() As String
        Dim sSQL As String
        Try
            sSQL = " SELECT " & vbCrLf & _
                   " TB_PRODUTO_BASICO.DSC_PRODUTO, " & vbCrLf & _
                   " TB_PRODUTO_ESTOQUE.COD_PRODUTO, " & vbCrLf & _
                   " TB_PRODUTO_ESTOQUE.COD_LOJA, " & vbCrLf & _
                   " ISNULL(TB_PRODUTO_ESTOQUE.QTA_ESTOQUE,0) AS QTA_ESTOQUE , " & vbCrLf & _
                   " ISNULL(TB_PRODUTO_ESTOQUE.VALOR_VENDA,0) AS VALOR_VENDA , " & vbCrLf & _
                   " ISNULL(TB_PRODUTO_ESTOQUE.VALOR_PMU,0) AS VALOR_PMU , " & vbCrLf & _
                   " ISNULL(TB_PRODUTO_ESTOQUE.VALOR_COMPRA,0) AS VALOR_COMPRA , " & vbCrLf & _
                   " ISNULL(TB_PRODUTO_ESTOQUE.QTA_EMBALAGEM,0) AS QTA_EMBALAGEM , " & vbCrLf & _
                   " ISNULL(TB_PRODUTO_ESTOQUE.FLAG_CONTROLE,'N') AS FLAG_CONTROLE , " & vbCrLf & _
                   " TB_EMPRESAS.DSC_LOJA, " & vbCrLf & _
                   " TB_EMPRESAS.NRO_DDD, " & vbCrLf & _
                   " TB_EMPRESAS.NRO_TELEFONE  " & vbCrLf & _
                   " FROM TB_PRODUTO_ESTOQUE " & vbCrLf & _
                   " LEFT OUTER JOIN TB_EMPRESAS ON " & vbCrLf & _
                   " TB_EMPRESAS.COD_LOJA = TB_PRODUTO_ESTOQUE.COD_LOJA " & vbCrLf & _
                   " LEFT OUTER JOIN TB_PRODUTO_BASICO ON " & vbCrLf & _
                   " TB_PRODUTO_BASICO.COD_PRODUTO = TB_PRODUTO_ESTOQUE.COD_PRODUTO " & vbCrLf & _
                   " WHERE " & vbCrLf & _
                   " TB_PRODUTO_ESTOQUE.COD_PRODUTO = @CODPRODUTO " & vbCrLf & _
                   " ORDER BY DSC_LOJA "

        Catch ex As Exception
            sSQL = String.Empty
        End Try
        Return sSQL
    End Function


    ''' <summary>
    ''' Returns an UPDATE that sets QTD_DIAS to 0 for one store. Unlike most builders here it has no
    ''' Try, so an exception reaches the caller.
    ''' </summary>
    Public Shared Function AtualizaBloqueio(ByVal sCodLoja As String) As String
        Dim sSQL As String
        sSQL = "UPDATE TB_EMPRESAS SET QTD_DIAS = 0 WHERE COD_LOJA = '" & DobraAspas(sCodLoja) & "'"
        Return sSQL
    End Function

    Public Shared Function AtualizaClassificacao() As String
        Dim sSQL As String
        Try
            sSQL = " UPDATE TB_CLASSIFICACAO SET " & vbCrLf & _
                       " DSC_CLASSIFICACAO = @DSCCLASSIFICACAO, " & vbCrLf & _
                       " DTA_ULT_ALTERACAO = GETDATE() " & vbCrLf & _
                       " WHERE " & vbCrLf & _
                       " COD_CLASSIFICACAO = @CODCLASSIFICACAO "
        Catch ex As Exception
            sSQL = String.Empty
        End Try
        Return sSQL
    End Function

    ''' <summary>
    ''' Returns an UPDATE that rewrites description, batch, quantities, status, three discounts and
    ''' sale value of one order-product line. The line is located by product, order id, order
    ''' number, store and CFOP. There is no Try, so errors reach the caller.
    ''' </summary>
    Public Shared Function AtualizaPedidoProduo(sCodLoja As String, sDscProd As String, sNroLindt As String, dQtaAten As Decimal, dQtaEmb As Decimal, dQtaped As Decimal, dQtaPend As Decimal, sStatus As String, dVlrDesc1 As Decimal, dVlrDesc2 As Decimal, dVlrDesc3 As Decimal, dVenda As Decimal, sCodProd As String, iIdePed As Integer, sNroPed As String, sNroCfop As String) As String
        Dim sSQL As String

        ' Decimals are written unquoted with any decimal comma turned into a point, so 1,5 becomes
        ' 1.5. iIdePed is an Integer and is placed inside quotes without escaping, which leaves
        ' the server to convert the text for the comparison.
        sSQL = " UPDATE TB_PEDIDO_PRODUTO SET " & vbCrLf & _
               " DSC_PRODUTO = '" & DobraAspas(sDscProd) & "', " & vbCrLf & _
               " NRO_LINDT = '" & DobraAspas(sNroLindt) & "', " & vbCrLf & _
               " QTA_ATENDIDA = " & dQtaAten.ToString().Replace(",", ".") & ", " & vbCrLf & _
               " QTA_EMBALAGEM = " & dQtaEmb.ToString().Replace(",", ".") & ", " & vbCrLf & _
               " QTA_PEDIDA = " & dQtaped.ToString().Replace(",", ".") & ", " & vbCrLf & _
               " QTA_PENDENTE = " & dQtaPend.ToString().Replace(",", ".") & ", " & vbCrLf & _
               " STATUS_PEDIDO_PRODUTO = '" & DobraAspas(sStatus) & "', " & vbCrLf & _
               " VLR_DESC1 = " & dVlrDesc1.ToString().Replace(",", ".") & ", " & vbCrLf & _
               " VLR_DESC2 = " & dVlrDesc2.ToString().Replace(",", ".") & ", " & vbCrLf & _
               " VLR_DESC3 = " & dVlrDesc3.ToString().Replace(",", ".") & ", " & vbCrLf & _
               " VLR_VENDA = " & dVenda.ToString().Replace(",", ".") & vbCrLf & _
               " WHERE " & vbCrLf & _
               " COD_PRODUTO = '" & DobraAspas(sCodProd) & "' AND " & vbCrLf & _
               " IDE_PEDIDO = '" & iIdePed & "' AND " & vbCrLf & _
               " NRO_PEDIDO = '" & DobraAspas(sNroPed) & "' AND " & vbCrLf & _
               " COD_LOJA = '" & DobraAspas(sCodLoja) & "' AND " & vbCrLf & _
               " NRO_CFOP = '" & DobraAspas(sNroCfop) & "'  " & vbCrLf

        Return sSQL
    End Function

#End Region

#Region "NFE"
    ''' <summary>
    ''' Returns a batch that records the status of one NFe number for a store, series and model. It
    ''' also settles the other blank-status rows of that store, series and model: lower numbers are
    ''' marked 'X' and higher numbers are deleted. The first branch runs when the number is new, the
    ''' second when it already exists.
    ''' </summary>
    Public Shared Function AtuNfe(ByVal sNRO_NFE As String,
                                  ByVal sCOD_LOJA As String,
                                  ByVal sSTS_NFE As String,
                                  ByVal sNRO_SERIE As String,
                                  ByVal sNRO_MODELO As String) As String

        ' Each argument is escaped once here and then reused in many literals below. Escaping
        ' again at each use would double already-doubled quotes.
        sNRO_NFE = DobraAspas(sNRO_NFE)
        sCOD_LOJA = DobraAspas(sCOD_LOJA)
        sSTS_NFE = DobraAspas(sSTS_NFE)
        sNRO_SERIE = DobraAspas(sNRO_SERIE)
        sNRO_MODELO = DobraAspas(sNRO_MODELO)

        ' New-number branch: the row is inserted with the given status and GETDATE(). Series,
        ' model and number are compared through CONVERT(INT, ...), so they must be numeric text or
        ' the batch fails at run time. Example: blank rows 103, 104 and 106 exist and 105 arrives,
        ' so 103 and 104 become 'X', 106 is deleted and 105 is inserted. The new row itself is
        ' neither lower nor higher, so it keeps its status.
        Dim sSQL As String = " IF NOT EXISTS(SELECT NRO_NFE FROM TB_NFE  " & vbCrLf &
                             " 			           WHERE  " & vbCrLf &
                             " 			           NRO_NFE = '" & sNRO_NFE & "' AND  " & vbCrLf &
                             " 			           COD_LOJA = '" & sCOD_LOJA & "' AND  " & vbCrLf &
                             " 			           NRO_SERIE = '" & sNRO_SERIE & "' AND  " & vbCrLf &
                             " 			           NRO_MODELO = '" & sNRO_MODELO & "') " & vbCrLf &
                             " BEGIN " & vbCrLf &
                             " 		INSERT INTO TB_NFE ( " & vbCrLf &
                             " 			       NRO_NFE, " & vbCrLf &
                             " 			       COD_LOJA, " & vbCrLf &
                             " 			       STS_NFE, " & vbCrLf &
                             " 			       NRO_SERIE, " & vbCrLf &
                             " 			       NRO_MODELO, " & vbCrLf &
                             " 			       DTA_ULT_ALTERACAO) " & vbCrLf &
                             " 			       VALUES( " & vbCrLf &
                             " 			       '" & sNRO_NFE & "', " & vbCrLf &
                             " 		          '" & sCOD_LOJA & "', " & vbCrLf &
                             " 			       '" & sSTS_NFE & "', " & vbCrLf &
                             " 			       '" & sNRO_SERIE & "', " & vbCrLf &
                             " 			       '" & sNRO_MODELO & "', " & vbCrLf &
                             " 			      GETDATE()) " & vbCrLf &
                             "                UPDATE TB_NFE SET STS_NFE = 'X' " & vbCrLf &
                             "                       WHERE " & vbCrLf &
                             "                       COD_LOJA = '" & sCOD_LOJA & "' AND " & vbCrLf &
                             "                       STS_NFE = '' AND " & vbCrLf &
                             "                       NRO_SERIE = CONVERT(INT,'" & sNRO_SERIE & "') AND " & vbCrLf &
                             "                       NRO_MODELO = CONVERT(INT,'" & sNRO_MODELO & "') AND " & vbCrLf &
                             "                       CONVERT(INT,NRO_NFE) < CONVERT(INT,'" & sNRO_NFE & "')" & vbCrLf &
                             "                DELETE TB_NFE " & vbCrLf &
                             "                       WHERE " & vbCrLf &
                             "                       COD_LOJA = '" & sCOD_LOJA & "' AND " & vbCrLf &
                             "                       STS_NFE = '' AND " & vbCrLf &
                             "                       NRO_SERIE = CONVERT(INT,'" & sNRO_SERIE & "') AND " & vbCrLf &
                             "                       NRO_MODELO = CONVERT(INT,'" & sNRO_MODELO & "') AND " & vbCrLf &
                             "                       CONVERT(INT,NRO_NFE) > CONVERT(INT,'" & sNRO_NFE & "')" & vbCrLf &
                             " END " & vbCrLf
        ' The ELSE must come after the insert branch's END and before the matching BEGIN, because
        ' T-SQL pairs IF/ELSE around these two blocks.
        sSQL += " ELSE " & vbCrLf &
                " BEGIN " & vbCrLf
        ' Existing-number branch: the row receives sSTS_NFE only while its status is still blank,
        ' so an already set status is kept. The lower/higher cleanup then runs as in the insert
        ' branch, using the same number as the pivot.
        sSQL += "                UPDATE TB_NFE SET STS_NFE = '" & sSTS_NFE & "' " & vbCrLf &
                "                       WHERE " & vbCrLf &
                "                       COD_LOJA = '" & sCOD_LOJA & "' AND " & vbCrLf &
                "                       STS_NFE = '' AND " & vbCrLf &
                "                       NRO_SERIE = CONVERT(INT,'" & sNRO_SERIE & "') AND " & vbCrLf &
                "                       NRO_MODELO = CONVERT(INT,'" & sNRO_MODELO & "') AND " & vbCrLf &
                "                       CONVERT(INT,NRO_NFE) = CONVERT(INT,'" & sNRO_NFE & "')" & vbCrLf &
                "                UPDATE TB_NFE SET STS_NFE = 'X' " & vbCrLf &
                "                       WHERE " & vbCrLf &
                "                       COD_LOJA = '" & sCOD_LOJA & "' AND " & vbCrLf &
                "                       STS_NFE = '' AND " & vbCrLf &
                "                       NRO_SERIE = CONVERT(INT,'" & sNRO_SERIE & "') AND " & vbCrLf &
                "                       NRO_MODELO = CONVERT(INT,'" & sNRO_MODELO & "') AND " & vbCrLf &
                "                       CONVERT(INT,NRO_NFE) < CONVERT(INT,'" & sNRO_NFE & "')" & vbCrLf &
                "                DELETE TB_NFE " & vbCrLf &
                "                       WHERE " & vbCrLf &
                "                       COD_LOJA = '" & sCOD_LOJA & "' AND " & vbCrLf &
                "                       STS_NFE = '' AND " & vbCrLf &
                "                       NRO_SERIE = CONVERT(INT,'" & sNRO_SERIE & "') AND " & vbCrLf &
                "                       NRO_MODELO = CONVERT(INT,'" & sNRO_MODELO & "') AND " & vbCrLf &
                "                       CONVERT(INT,NRO_NFE) > CONVERT(INT,'" & sNRO_NFE & "')" & vbCrLf
        ' Closes the ELSE block. Without it the batch would not parse.
        sSQL += " END "

        Return sSQL
    End Function

#End Region

End Class
