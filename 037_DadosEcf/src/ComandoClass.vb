''' <summary>
''' SQL of the ECF data screen. It builds text only and runs nothing. The store and terminal that
''' the screen hands in are placed inside quotes with their single quotes doubled; the search of one
''' reading takes @CODLOJA, @DTAECF (yyyymmdd) and @NROTERMINAL from the command's parameters.
''' </summary>
Public Class ComandoClass

    ''' <summary>The store's terminals, code and description, in code order.</summary>
    Public Shared Function SelectTerminal(ByVal sCodLoja As String) As String
        Return " SELECT COD_TERMINAL, DSC_TERMINAL " & vbCrLf &
               " FROM TB_TERMINAL " & vbCrLf &
               " WHERE COD_LOJA = '" & Aspas(sCodLoja) & "' " & vbCrLf &
               " ORDER BY COD_TERMINAL "
    End Function

    ''' <summary>The date of the terminal's latest reading (DTA_ECF); no row when it has none.</summary>
    Public Shared Function SelectDadosECFUltimaData(ByVal sNroTerminal As String, ByVal sCodLoja As String) As String
        Return " SELECT TOP 1 DTA_ECF " & vbCrLf &
               " FROM TB_ECF " & vbCrLf &
               " WHERE COD_LOJA = '" & Aspas(sCodLoja) & "' AND " & vbCrLf &
               " NRO_TERMINAL = '" & Aspas(sNroTerminal) & "' " & vbCrLf &
               " ORDER BY DTA_ECF DESC "
    End Function

    ''' <summary>The header of one reading: counters and totals of the store, day and terminal.</summary>
    Public Shared Function SelectECF() As String
        Return " SELECT NRO_SERIE, DTA_REDUCAO, " & vbCrLf &
               " ISNULL(NRO_REINICIO, '0') AS NRO_REINICIO, " & vbCrLf &
               " COO_INICIAL, COO_FINAL, COO_REDUCAOZ, " & vbCrLf &
               " NRO_VENDA_INICIAL, NRO_VENDA_FINAL, " & vbCrLf &
               " ISNULL(NRO_GTINICIAL, 0) AS NRO_GTINICIAL, " & vbCrLf &
               " ISNULL(NRO_GTFINAL, 0) AS NRO_GTFINAL, " & vbCrLf &
               " ISNULL(VLR_BRUTO, 0) AS VLR_BRUTO, " & vbCrLf &
               " ISNULL(VLR_NAO_FISCAL, 0) AS VLR_NAO_FISCAL, " & vbCrLf &
               " ISNULL(QTD_CANCELADO, 0) AS QTD_CANCELADO, " & vbCrLf &
               " ISNULL(VLR_ACRESCIMO, 0) AS VLR_ACRESCIMO, " & vbCrLf &
               " ISNULL(VLR_CANCELAMENTO, 0) AS VLR_CANCELAMENTO, " & vbCrLf &
               " ISNULL(VLR_DESCONTO, 0) AS VLR_DESCONTO, " & vbCrLf &
               " ISNULL(NRO_REDUCAOZ, '0') AS NRO_REDUCAOZ " & vbCrLf &
               " FROM TB_ECF " & vbCrLf &
               " WHERE COD_LOJA = @CODLOJA AND " & vbCrLf &
               " DTA_ECF = @DTAECF AND " & vbCrLf &
               " NRO_TERMINAL = @NROTERMINAL "
    End Function

    ''' <summary>The sales and tax per rate of the same reading, in code and rate order.</summary>
    Public Shared Function SelectDadosEcf() As String
        Return " SELECT COD_TRIBUTADO, " & vbCrLf &
               " PER_TRIBUTACAO, " & vbCrLf &
               " ISNULL(VLR_VENDA, 0) AS VLR_VENDA, " & vbCrLf &
               " ISNULL(VLR_ICM, 0) AS VLR_ICM " & vbCrLf &
               " FROM TB_DADOS_ECF " & vbCrLf &
               " WHERE COD_LOJA = @CODLOJA AND " & vbCrLf &
               " DTA_ECF = @DTAECF AND " & vbCrLf &
               " NRO_TERMINAL = @NROTERMINAL " & vbCrLf &
               " ORDER BY COD_TRIBUTADO, PER_TRIBUTACAO "
    End Function

    Private Shared Function Aspas(ByVal sValor As String) As String
        Return If(sValor, String.Empty).Replace("'", "''")
    End Function

End Class
