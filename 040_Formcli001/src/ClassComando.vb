''' <summary>
''' SQL text of the customer register. The callers hand values in, not a command, so the values are
''' written into the text with their quotes doubled.
''' </summary>
Public Class ClassComando

    ''' <summary>The document type of code sCodigo (the customer's default, "2").</summary>
    Public Shared Function TipoDoc(ByVal sCodigo As String) As String
        Return " SELECT COD_TIPO_DOCUMENTO, DSC_TIPO_DOCUMENTO FROM TB_TIPO_DOCUMENTO " & vbNewLine &
               " WHERE COD_TIPO_DOCUMENTO = '" & Texto(sCodigo) & "'"
    End Function

    ''' <summary>The customer group of code sCodGrupo.</summary>
    Public Shared Function Grupo(ByVal sCodGrupo As String) As String
        Return " SELECT COD_GRUPO, DSC_GRUPO FROM TB_GRUPO WHERE COD_GRUPO = '" & Texto(sCodGrupo) & "'"
    End Function

    ''' <summary>The customers' credit conditions; an empty sCodigo lists them all, by code.</summary>
    Public Shared Function SelectCondicaoCliente(ByVal sCodigo As String) As String
        Return " SELECT COD_CONDICAO_CLIENTE, DSC_CONDICAO_CLIENTE FROM TB_CONDICAO_CLIENTE " & vbNewLine &
               If(Trim(sCodigo) = String.Empty, "", " WHERE COD_CONDICAO_CLIENTE = '" & Texto(sCodigo) & "'") &
               " ORDER BY COD_CONDICAO_CLIENTE"
    End Function

    ''' <summary>The customers' risk classes; an empty sCodigo lists them all, by code.</summary>
    Public Shared Function SelectRiscoCliente(ByVal sCodigo As String) As String
        Return " SELECT COD_RISCO_CLIENTE, DSC_RISCO_CLIENTE FROM TB_RISCO_CLIENTE " & vbNewLine &
               If(Trim(sCodigo) = String.Empty, "", " WHERE COD_RISCO_CLIENTE = '" & Texto(sCodigo) & "'") &
               " ORDER BY COD_RISCO_CLIENTE"
    End Function

    ''' <summary>The customer's outside program and its parameter (@CODCLIENTE, @DSCEXTERNO, @DSCPARAMETRO).</summary>
    Public Shared Function AtualizaExterno() As String
        Return " UPDATE TB_CLIENTE SET DSC_EXTERNO = @DSCEXTERNO, DSC_PARAMETRO = @DSCPARAMETRO WHERE COD_CLIENTE = @CODCLIENTE"
    End Function

    ''' <summary>
    ''' Each customer and store with credit sales (open, paid by a billable means) between sDtInicio
    ''' and sDtFinal (yyyyMMdd HH:mm:ss), with the customer's due date, interest and grace; VENDAS
    ''' and TITULOS start at zero for the caller to fill.
    ''' </summary>
    Public Shared Function Vendas_Loja(ByVal sDtInicio As String, ByVal sDtFinal As String) As String
        Return " SELECT DISTINCT TB_CLIENTE.COD_CLIENTE, TB_CLIENTE.NOME_FANTASIA, TB_VENDAS.COD_LOJA, TB_EMPRESAS.DSC_LOJA, " & vbNewLine &
               " TB_CLIENTE.DTA_VENCIMENTO, ISNULL(TB_CLIENTE.JUROS_DIA, 0) AS JUROS_DIA, ISNULL(TB_CLIENTE.DIAS_CARENCIA, 0) AS DIAS_CARENCIA, " & vbNewLine &
               " CAST(0 AS DECIMAL(15,2)) AS VENDAS, CAST(0 AS DECIMAL(15,2)) AS TITULOS " & vbNewLine &
               VendasDoCliente(sDtInicio, sDtFinal) &
               " ORDER BY TB_VENDAS.COD_LOJA, TB_CLIENTE.NOME_FANTASIA"
    End Function

    ''' <summary>The customer's credit sales in the store between sDtInicial and sDtFinal, each with its billable amount (VLR_PAGO).</summary>
    Public Shared Function Vendas(ByVal sCodLoja As String, ByVal sCodCli As String, ByVal sDtInicial As String, ByVal sDtFinal As String) As String
        Return " SELECT TB_VENDAS.NRO_VENDA, TB_VENDAS.DTA_HRA_VENDA, TB_CLIENTE.DTA_VENCIMENTO, " & vbNewLine &
               " ISNULL(TB_CLIENTE.JUROS_DIA, 0) AS JUROS_DIA, ISNULL(TB_CLIENTE.DIAS_CARENCIA, 0) AS DIAS_CARENCIA, " & vbNewLine &
               " ISNULL(TB_PAGAMENTOS.VLR_PAGAMENTO, 0) AS VLR_PAGO " & vbNewLine &
               VendasDoCliente(sDtInicial, sDtFinal) &
               " AND TB_VENDAS.COD_LOJA = '" & Texto(sCodLoja) & "' AND TB_CLIENTE.COD_CLIENTE = '" & Texto(sCodCli) & "'"
    End Function

    Private Shared Function VendasDoCliente(ByVal sDtInicio As String, ByVal sDtFinal As String) As String
        Return " FROM TB_CLIENTE " & vbNewLine &
               " INNER JOIN TB_DADOS_VENDAS ON TB_DADOS_VENDAS.COD_CLIENTE = TB_CLIENTE.COD_CLIENTE AND TB_DADOS_VENDAS.FLG_DADOS_VENDAS = 'I' " & vbNewLine &
               " INNER JOIN TB_VENDAS ON TB_VENDAS.NRO_VENDA = TB_DADOS_VENDAS.NRO_VENDA AND TB_VENDAS.DTA_HRA_VENDA = TB_DADOS_VENDAS.DTA_HRA_VENDA AND " & vbNewLine &
               " TB_VENDAS.COD_LOJA = TB_DADOS_VENDAS.COD_LOJA AND TB_VENDAS.STS_VENDA = TB_DADOS_VENDAS.STS_VENDA " & vbNewLine &
               " INNER JOIN TB_PAGAMENTOS ON TB_PAGAMENTOS.COD_CLIENTE = TB_DADOS_VENDAS.COD_CLIENTE AND TB_PAGAMENTOS.DTA_HRA_MOVIMENTACAO = TB_VENDAS.DTA_HRA_VENDA AND " & vbNewLine &
               " TB_PAGAMENTOS.COD_CONSUMIDOR = TB_DADOS_VENDAS.COD_CONSUMIDOR AND TB_PAGAMENTOS.COD_LOJA = TB_VENDAS.COD_LOJA " & vbNewLine &
               " INNER JOIN TB_MEIOS_PAGTO ON TB_MEIOS_PAGTO.COD_MEIO_PAGTO = TB_PAGAMENTOS.COD_MEIO_PAGAMENTO " & vbNewLine &
               " LEFT OUTER JOIN TB_EMPRESAS ON TB_EMPRESAS.COD_LOJA = TB_VENDAS.COD_LOJA " & vbNewLine &
               " WHERE TB_VENDAS.STS_VENDA = 'A' AND TB_MEIOS_PAGTO.FLAG_FATURAVEL = 'S' AND " & vbNewLine &
               " TB_VENDAS.DTA_HRA_VENDA BETWEEN '" & Texto(sDtInicio) & "' AND '" & Texto(sDtFinal) & "' "
    End Function

    Private Shared Function Texto(ByVal sValor As String) As String
        Return ("" & sValor).Replace("'", "''")
    End Function

End Class
