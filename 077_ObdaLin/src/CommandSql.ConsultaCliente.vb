' Builds SQL Server command text and returns it as strings; nothing here opens a connection or
' runs a command, so execution is left to callers. Most functions are SELECTs over one table,
' often limited to a store through @CODLOJA and to rows changed since a moment through
' @DTAULTALTERACAO, so a caller can fetch only what changed since its last read. Named
' placeholders like these must be added to the caller's SqlCommand before it runs. Other values
' arrive as arguments and are written into the text as literals, with each single quote doubled.
' Every function builds its text inside Try and returns String.Empty when anything throws, so an
' empty result means there is no usable command. The functions share no state and may be called in
' any order.
Imports Conexao
Imports Auxiliares
Imports System.Data.SqlClient
Imports System.Data

Partial Public Class CommandSql

#Region "Autori2"
    Public Shared Function Autori2() As String
        Dim strRetorno As String

        Try
            ' The opening parenthesis wraps all the pieces, which are joined by the SQL +
            ' operator, into one string expression. The last line names that expression ACESSO.
            ' Every appended piece ends with + except that last one.
            strRetorno = "SELECT ("
            ' Positions 1 to 10 are always 'N'.
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            ' Positions 11 to 17 hold the lookups for ID_MODULO 350 to 356, in that order. Each
            ' subquery yields 'S' when an access row exists for that store, module and user. With
            ' no row it yields NULL, the comparison with 'S' is not true, and the CASE gives 'N'.
            ' If more than one row matched, the scalar subquery would raise an error when the
            ' query runs. The whole query therefore relies on at most one row per store, module
            ' and user.
            strRetorno += vbNewLine & " CASE WHEN (SELECT 'S' FROM TB_ACESSOS " & _
                                        " WHERE " & _
                                        " COD_LOJA = @CODLOJA AND " & _
                                        " ID_MODULO = 350 AND " & _
                                        " COD_USUARIO_SISTEMA = @CODUSUARIOSISTEMA) = 'S' THEN 'S' ELSE 'N' END  + "
            strRetorno += vbNewLine & " CASE WHEN (SELECT 'S' FROM TB_ACESSOS " & _
                                        " WHERE " & _
                                        " COD_LOJA = @CODLOJA AND " & _
                                        " ID_MODULO = 351 AND " & _
                                        " COD_USUARIO_SISTEMA = @CODUSUARIOSISTEMA) = 'S' THEN 'S' ELSE 'N' END  + "
            strRetorno += vbNewLine & " CASE WHEN (SELECT 'S' FROM TB_ACESSOS " & _
                                        " WHERE " & _
                                        " COD_LOJA = @CODLOJA AND " & _
                                        " ID_MODULO = 352 AND " & _
                                        " COD_USUARIO_SISTEMA = @CODUSUARIOSISTEMA) = 'S' THEN 'S' ELSE 'N' END  + "
            strRetorno += vbNewLine & " CASE WHEN (SELECT 'S' FROM TB_ACESSOS " & _
                                        " WHERE " & _
                                        " COD_LOJA = @CODLOJA AND " & _
                                        " ID_MODULO = 353 AND " & _
                                        " COD_USUARIO_SISTEMA = @CODUSUARIOSISTEMA) = 'S' THEN 'S' ELSE 'N' END  + "
            strRetorno += vbNewLine & " CASE WHEN (SELECT 'S' FROM TB_ACESSOS " & _
                                        " WHERE " & _
                                        " COD_LOJA = @CODLOJA AND " & _
                                        " ID_MODULO = 354 AND " & _
                                        " COD_USUARIO_SISTEMA = @CODUSUARIOSISTEMA) = 'S' THEN 'S' ELSE 'N' END  + "
            strRetorno += vbNewLine & " CASE WHEN (SELECT 'S' FROM TB_ACESSOS " & _
                                        " WHERE " & _
                                        " COD_LOJA = @CODLOJA AND " & _
                                        " ID_MODULO = 355 AND " & _
                                        " COD_USUARIO_SISTEMA = @CODUSUARIOSISTEMA) = 'S' THEN 'S' ELSE 'N' END  + "
            strRetorno += vbNewLine & " CASE WHEN (SELECT 'S' FROM TB_ACESSOS " & _
                            " WHERE " & _
                            " COD_LOJA = @CODLOJA AND " & _
                            " ID_MODULO = 356 AND " & _
                            " COD_USUARIO_SISTEMA = @CODUSUARIOSISTEMA) = 'S' THEN 'S' ELSE 'N' END  + "
            ' Positions 18 to 20 are always 'N', and the ID_MODULO 369 lookup below fills position
            ' 21.
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & " CASE WHEN (SELECT 'S' FROM TB_ACESSOS " & _
                                         " WHERE " & _
                                         " COD_LOJA = @CODLOJA AND " & _
                                         " ID_MODULO = 369 AND " & _
                                         " COD_USUARIO_SISTEMA = @CODUSUARIOSISTEMA) = 'S' THEN 'S' ELSE 'N' END  + "
            ' Positions 22 to 40 are always 'N'; the ID_MODULO 409 lookup below is position 41.
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & " CASE WHEN (SELECT 'S' FROM TB_ACESSOS " & _
                                        " WHERE " & _
                                        " COD_LOJA = @CODLOJA AND " & _
                                        " ID_MODULO = 409 AND " & _
                                        " COD_USUARIO_SISTEMA = @CODUSUARIOSISTEMA) = 'S' THEN 'S' ELSE 'N' END  + "
            ' Positions 42 to 90 are always 'N'.
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            ' ID_MODULO 510 and 511 fill positions 91 and 92, and positions 93 to 152 after them
            ' are always 'N'.
            strRetorno += vbNewLine & " CASE WHEN (SELECT 'S' FROM TB_ACESSOS " & _
                                    " WHERE " & _
                                    " COD_LOJA = @CODLOJA AND " & _
                                    " ID_MODULO = 510 AND " & _
                                    " COD_USUARIO_SISTEMA = @CODUSUARIOSISTEMA) = 'S' THEN 'S' ELSE 'N' END  + "
            strRetorno += vbNewLine & " CASE WHEN (SELECT 'S' FROM TB_ACESSOS " & _
                        " WHERE " & _
                        " COD_LOJA = @CODLOJA AND " & _
                        " ID_MODULO = 511 AND " & _
                        " COD_USUARIO_SISTEMA = @CODUSUARIOSISTEMA) = 'S' THEN 'S' ELSE 'N' END  + "
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            strRetorno += vbNewLine & "'N' +"
            ' This last piece has no trailing + and closes the expression. The 141 constant 'N'
            ' pieces plus the 11 lookups give the 152 characters.
            strRetorno += vbNewLine & "'N' ) AS ACESSO"
            strRetorno += vbNewLine

        Catch ex As Exception
            strRetorno = String.Empty
        End Try

        Return strRetorno
    End Function

#End Region
#Region "Baixa_Lote"
    ''' <summary>
    ''' Builds an UPDATE that subtracts dQta from the lot quantity and overwrites the lot status for
    ''' one product, store and lot number. Those three keys and the status are embedded as quoted
    ''' literals. The statement touches whichever TB_LOTE rows match all three keys, and when
    ''' nothing matches it updates nothing without raising an error. The subtraction is applied as
    ''' given: a dQta larger than the stored quantity leaves QTA_LOTE negative unless the database
    ''' refuses it, and a negative dQta raises the quantity.
    ''' </summary>
    Public Shared Function Baixa_Lote(ByVal sCodProd As String, _
                                      ByVal sCodLoja As String, _
                                      ByVal sCodLote As String, _
                                      ByVal sStatus As String, _
                                      ByVal dQta As Decimal) As String
        Dim strComando As String

        Try
            ' The decimal is printed with the current culture and any comma is then turned into a
            ' point, because SQL reads numeric literals with a point. Under a culture that uses
            ' commas, 2.5 prints as 2,5, becomes 2.5, and gives QTA_LOTE = QTA_LOTE - 2.5.
            strComando = " UPDATE TB_LOTE SET " & _
                                " QTA_LOTE = QTA_LOTE - " & dQta.ToString.Replace(",", ".") & ", " & _
                                " STATUS_LOTE = '" & Replace(sStatus, "'", "''") & "' " & _
                            " WHERE " & _
                                " COD_PRODUTO = '" & Replace(sCodProd, "'", "''") & "' AND " & _
                                " COD_LOJA = '" & Replace(sCodLoja, "'", "''") & "' AND " & _
                                " NRO_LOTE = '" & Replace(sCodLote, "'", "''") & "' "
        Catch ex As Exception
            strComando = String.Empty
        End Try

        Return strComando
    End Function

#End Region
#Region "Balanca"
    Public Shared Function Balanca(ByVal bData As Boolean) As String
        Dim strRetorno As String
        Try
            strRetorno = " SELECT " & _
                            " COD_BALANCA, " & _
                            " COD_LOJA, " & _
                            " DSC_BALANCA, " & _
                            " FLG_PADRAO, " & _
                            " DSC_AUXILIAR, " & _
                            " DTA_ULT_ALTERACAO " & _
                        " FROM TB_BALANCA " & _
                        " WHERE COD_LOJA = @CODLOJA "

            If bData Then
                strRetorno += " AND DTA_ULT_ALTERACAO >= @DTAULTALTERACAO "
            End If

        Catch ex As Exception
            strRetorno = String.Empty
        End Try

        Return strRetorno
    End Function

#End Region
#Region "Bancos"
    Public Shared Function Bancos() As String
        Dim strRetorno As String

        Try
            ' ISNULL turns a missing NRO_DIAPRC, NRO_DIAS, PER_TAXA_FINANCEIRA or VLR_LIMITE into
            ' 0, so readers of those four columns get a number instead of DBNull. The other
            ' columns can still be NULL.
            strRetorno = "SELECT COD_BANCO," & vbNewLine & _
                         "  DSC_BANCO," & _
                         "  IDE_TRANSACAO," & _
                         "  NRO_CGCPF," & _
                         "  NRO_MAQUINA," & _
                         "  STS_BANCO," & _
                         "  ISNULL(NRO_DIAPRC,0) AS NRO_DIAPRC," & _
                         "  ISNULL(NRO_DIAS,0) AS NRO_DIAS," & _
                         "  ISNULL(PER_TAXA_FINANCEIRA,0) AS PER_TAXA_FINANCEIRA," & _
                         "  ISNULL(VLR_LIMITE,0) AS VLR_LIMITE," & _
                         "  FLG_TIPO," & _
                         "  INS_ESTADUAL," & _
                         "  NRO_DDD," & _
                         "  NRO_FONE," & _
                         "  DSC_ENDERECO," & _
                         "  DSC_BAIRRO," & _
                         "  DSC_CIDADE," & _
                         "  DSC_COMPLEMENTO, " & _
                         "  NRO_CEP," & _
                         "  UF," & _
                         "  DSC_CONTATO," & _
                         "  DSC_EMAIL, COD_CARTAO " & vbNewLine & _
                         "  FROM TB_BANCO " & vbNewLine & _
                         "     WHERE   DTA_ULT_ALTERACAO >= @DTAULTALTERACAO "

        Catch ex As Exception
            strRetorno = String.Empty
        End Try

        Return strRetorno

    End Function

#End Region
#Region "CadastraCliente"
    ''' <summary>
    ''' Worked example for the code expression: with existing COD_CLIENTE values '7', '12' and
    ''' 'ABC', only 7 and 12 pass ISNUMERIC, MAX gives 12, and the new client gets 13. With an empty
    ''' table, or only non-numeric codes, MAX is NULL, NULL + 1 stays NULL, and ISNULL yields 1. The
    ''' duplicate test compares CNPJ_CPF exactly as passed, so the same number written with and
    ''' without punctuation counts as two different clients.
    ''' </summary>
    Public Shared Function CadastraCliente(ByVal sNome As String, _
                                           ByVal sCpf As String, _
                                           ByVal sEnd As String, _
                                           ByVal sNro As String, _
                                           ByVal sBairro As String, _
                                           ByVal sCidade As String, _
                                           ByVal sCep As String, _
                                           ByVal sEstado As String, _
                                           ByVal sEmail As String, _
                                           ByVal sFone As String) As String
        Dim strRetorno As String
        Try
            ' The insert runs only when no client with this CNPJ_CPF exists. A duplicate executes
            ' without error and inserts nothing, so callers can learn the outcome only from the
            ' affected row count. The new COD_CLIENTE is MAX + 1 over the codes that ISNUMERIC
            ' accepts, or 1 when there are none. The name goes into both NOME_FANTASIA and
            ' RAZAO_SOCIAL. The flags, type, status, SENHA and FLAG_GERA_COD_DEPENDENTE are fixed
            ' values, and DTA_INCLUSAO takes the server clock. TB_CLIENTE has no column for sEmail.
            strRetorno = " IF NOT EXISTS(SELECT NOME_FANTASIA FROM TB_CLIENTE WHERE CNPJ_CPF = '" & Replace(sCpf, "'", "''") & "') " & vbNewLine & _
            " BEGIN " & vbNewLine & _
            " INSERT INTO TB_CLIENTE ( " & vbNewLine & _
            "                        COD_CLIENTE , " & vbNewLine & _
            "                        NOME_FANTASIA, " & vbNewLine & _
            "                        RAZAO_SOCIAL, " & vbNewLine & _
            "                        CNPJ_CPF, " & vbNewLine & _
            "                        NOME_LOGRADOURO, " & vbNewLine & _
            "                        NRO_IMOVEL, " & vbNewLine & _
            "                        BAIRRO, " & vbNewLine & _
            "                        MUNICIPIO, " & vbNewLine & _
            "                        NRO_CEP, " & vbNewLine & _
            "                        UF, " & vbNewLine & _
            "                        NRO_FONE, " & vbNewLine & _
            "                        DTA_INCLUSAO, " & vbNewLine & _
            "                        FLAG_LIMITE_CREDITO, " & vbNewLine & _
            "                        FLAG_VALOR_CORRIGIDO, " & vbNewLine & _
            "                        FLAG_DEBITO_CUPOM, " & vbNewLine & _
            "                        FLAG_TICKET_SIMPLIFICADO, " & vbNewLine & _
            "                        COD_TIPO_CLIENTE, " & vbNewLine & _
            "                        STATUS_CLIENTE, " & vbNewLine & _
            "                        SENHA, " & vbNewLine & _
            "                        FLAG_GERA_COD_DEPENDENTE) " & vbNewLine & _
            "                        VALUES (" & vbNewLine & _
            "                        ISNULL((SELECT MAX(CASE WHEN ISNUMERIC(COD_CLIENTE) = 1 THEN CAST(COD_CLIENTE AS INT) END) + 1 FROM TB_CLIENTE WHERE  ISNUMERIC(COD_CLIENTE) = 1),1) , " & vbNewLine & _
            "                        '" & Replace(sNome, "'", "''") & "', " & vbNewLine & _
            "                        '" & Replace(sNome, "'", "''") & "', " & vbNewLine & _
            "                        '" & Replace(sCpf, "'", "''") & "', " & vbNewLine & _
            "                        '" & Replace(sEnd, "'", "''") & "', " & vbNewLine & _
            "                        '" & Replace(sNro, "'", "''") & "', " & vbNewLine & _
            "                        '" & Replace(sBairro, "'", "''") & "', " & vbNewLine & _
            "                        '" & Replace(sCidade, "'", "''") & "', " & vbNewLine & _
            "                        '" & Replace(sCep, "'", "''") & "', " & vbNewLine & _
            "                        '" & Replace(sEstado, "'", "''") & "', " & vbNewLine & _
            "                        '" & Replace(sFone, "'", "''") & "', " & vbNewLine & _
            "                        GETDATE(), " & vbNewLine & _
            "                        'N', " & vbNewLine & _
            "                        'N', " & vbNewLine & _
            "                        'N', " & vbNewLine & _
            "                        'N', " & vbNewLine & _
            "                        1, " & vbNewLine & _
            "                        'A', " & vbNewLine & _
            "                        1, " & vbNewLine & _
            "                        'S') " & vbNewLine & _
            " END " & vbNewLine


        Catch ex As Exception
            strRetorno = String.Empty
        End Try

        Return strRetorno
    End Function
#End Region
#Region "CEP"
    Public Shared Function Cep(ByVal bData As Boolean) As String
        Dim strComando As String

        Try

            strComando = " SELECT " & vbNewLine & _
                          " NRO_CEP, " & vbNewLine & _
                          " DSC_ENDERECO, " & vbNewLine & _
                          " DSC_MUNICIPIO, " & vbNewLine & _
                          " UF, " & vbNewLine & _
                          " COD_MUNICIPIO, " & vbNewLine & _
                          " COD_USUARIO " & vbNewLine & _
                          " FROM TB_CEP " & vbNewLine

            If bData Then
                strComando += " WHERE " & vbNewLine & _
                              " DTA_ULT_ALTERACAO >= @DTAULTALTERACAO "
            End If

        Catch ex As Exception
            strComando = String.Empty
        End Try

        Return strComando
    End Function

#End Region
#Region "Cfop"
    Public Shared Function Cfop() As String
        Dim strRetorno As String

        Try
            strRetorno = " SELECT " & _
                            " IDE_CFOP, " & _
                            "COD_CFOP, " & _
                            " DSC_CFOP, " & _
                            " TIP_CFOP, " & _
                            " FLAG_CFOP " & _
                        " FROM TB_CFOP " & _
                        " WHERE DTA_ULT_ALTERACAO >= @DTAULTALTERACAO"

        Catch ex As Exception
            strRetorno = String.Empty
        End Try

        Return strRetorno
    End Function

#End Region
#Region "Classificacao"
    Public Shared Function Classificacao() As String
        Dim strComando As String
        Try
            strComando = " SELECT" & vbNewLine & _
                            " COD_CLASSIFICACAO, " & vbNewLine & _
                            " DSC_CLASSIFICACAO, " & vbNewLine & _
                            " DTA_ULT_ALTERACAO " & vbNewLine & _
                        " FROM TB_CLASSIFICACAO " & vbNewLine & _
                        " WHERE DTA_ULT_ALTERACAO >= @DTAULTALTERACAO " & vbNewLine & _
                        " ORDER BY DSC_CLASSIFICACAO "

        Catch ex As Exception
            strComando = String.Empty
        End Try

        Return strComando
    End Function
#End Region
#Region "Classificacao"
    ''' <summary>
    ''' Builds a lookup for exactly the COD_CLASSIFICACAO values found in dtNcm; any other columns
    ''' of the table are ignored. A Nothing table, or one without that column, throws inside Try and
    ''' so yields String.Empty.
    ''' </summary>
    Public Shared Function Classificacao(ByVal dtNcm As DataTable) As String
        Dim strComando As String
        Try
            strComando = String.Empty
            ' With zero rows the method returns String.Empty instead of emitting IN (), which SQL
            ' Server rejects as a syntax error. Callers must treat the empty result as nothing to
            ' run.
            If dtNcm.Rows.Count > 0 Then
                strComando = " SELECT" & vbNewLine & _
                              " COD_CLASSIFICACAO, " & vbNewLine & _
                              " DSC_CLASSIFICACAO, " & vbNewLine & _
                              " DTA_ULT_ALTERACAO " & vbNewLine & _
                             " FROM TB_CLASSIFICACAO " & vbNewLine & _
                             " WHERE COD_CLASSIFICACAO IN ("

                ' Each value is quoted with its single quotes doubled and separated from the one
                ' before by a comma, so rows holding 01, 02 and 03 produce IN ('01','02','03').
                ' Repeated codes stay repeated in the list, which IN accepts. A DBNull cell prints
                ' as an empty string and becomes ''.
                For i As Integer = 0 To dtNcm.Rows.Count - 1
                    With dtNcm.Rows(i)
                        If (i > 0) Then
                            strComando += ","
                        End If
                        strComando += "'" & Replace(.Item("COD_CLASSIFICACAO").ToString(), "'", "''") & "'"
                    End With
                Next

                strComando += ")"
            End If

        Catch ex As Exception
            strComando = String.Empty
        End Try

        Return strComando
    End Function
#End Region
#Region "Cliente"
    Public Shared Function Cliente()
        Dim strRetorno

        Try
            ' The LEFT joins repeat a client once per matching consumer row. Because every
            ' selected column comes from C, DISTINCT folds those repeats back into one row per
            ' distinct client row. A client with no consumer rows can still qualify through its
            ' own date, since the NULL from CS only makes the second OR branch unknown.
            strRetorno = " SELECT DISTINCT C.COD_CLIENTE," & vbNewLine & _
                         " C.RAZAO_SOCIAL, C.CNPJ_CPF, C.NOME_FANTASIA, C.NRO_CEP, C.NOME_LOGRADOURO, C.NRO_IMOVEL, C.COMPLEMENTO, C.BAIRRO, C.MUNICIPIO, C.UF, C.PAIS, C.COD_LOJA, C.DTA_INCLUSAO," & vbNewLine & _
                         " C.INSC_ESTADUAL,  C.COD_TIPO_DOCUMENTO, C.NRO_DOCUMENTO, C.COD_GRUPO, C.COD_SETOR, C.COD_TIPO_CLIENTE, C.STATUS_CLIENTE, C.DTA_VENCIMENTO, ISNULL(C.DIAS_CARENCIA,0) AS DIAS_CARENCIA," & vbNewLine & _
                         " ISNULL(C.PERCT_FATURA,0) AS PERCT_FATURA, ISNULL(C.DESCONTO,0) AS DESCONTO, C.COD_TIPO_DESCONTO, C.COD_LIMITADOR_DESCONTO, C.COD_PROMOCAO, C.COD_SOBREPOSICAO_DESCONTO, ISNULL(C.JUROS_DIA,0) AS JUROS_DIA, ISNULL(C.ENCARGOS,0) AS ENCARGOS, C.FLAG_LIMITE_CREDITO, ISNULL(C.VLR_LIMITE_CREDITO,0) AS VLR_LIMITE_CREDITO," & vbNewLine & _
                         " C.FLAG_VALOR_CORRIGIDO, C.FLAG_DEBITO_CUPOM, ISNULL(C.DIAS_BACKUP,0) AS DIAS_BACKUP, C.COD_RESPONSAVEL, ISNULL(C.COMISSAO_VENDA,0) AS COMISSAO_VENDA, ISNULL(C.COMISSAO_ENTREGA,0) AS COMISSAO_ENTREGA, C.FLAG_TICKET_SIMPLIFICADO," & vbNewLine & _
                         " C.SENHA, C.NRO_FONE, C.NRO_FAX, C.NRO_CELULAR, C.NRO_DDD, C.DTA_NASCIMENTO, C.FLAG_FIXA_PROMOCAO, C.FLAG_MILHAGEM, C.COD_USER, C.DTA_ALTERACAO," & vbNewLine & _
                         " C.FLAG_SEXO, C.FLAG_GERA_COD_DEPENDENTE, C.COD_EXTERNO, C.FLG_PBM,  C.COD_SUFRAMA " & _
                         " FROM TB_CLIENTE C " & _
                         " LEFT OUTER JOIN TB_CONSUMIDOR_PRINC CP ON " & _
                         "   CP.COD_CLIENTE = C.COD_CLIENTE " & _
                         " LEFT OUTER JOIN TB_CONSUMIDOR_SEC CS ON " & _
                         "   CS.COD_CLIENTE = C.COD_CLIENTE " & _
                         "    WHERE   " & _
                         " C.DTA_ALTERACAO >= @DTAULTALTERACAO OR " & _
                         "CS.DTA_ULT_ALTERACAO >= @DTAULTALTERACAO" & vbNewLine

        Catch ex As Exception
            strRetorno = String.Empty
        End Try

        Return strRetorno

    End Function

#End Region
#Region "Cofins"
    Public Shared Function Cofins() As String
        Dim strRetorno As String

        Try
            strRetorno = " SELECT " & _
                        " COD_COFINS, " & _
                        " ISNULL(PER_COFINS,0) AS PER_COFINS, " & _
                        " FLAG_COFINS  " & _
                        " FROM TB_COFINS " & _
                        " WHERE DTA_ULT_ALTERACAO >= @DTAULTALTERACAO "


        Catch ex As Exception
            strRetorno = String.Empty
        End Try

        Return strRetorno
    End Function

#End Region
#Region "Conciliacao"
    ''' <summary>
    ''' Builds an UPDATE that sets FLG_CONCILIACAO to 'N' and QTD_CONCILIACAO to 0 for one product
    ''' in one store, both matched as quoted literals. With no matching TB_PRODUTO_ESTOQUE row the
    ''' statement changes nothing. Running it twice leaves the same result.
    ''' </summary>
    Public Shared Function Conciliacao(ByVal sCodProd As String, ByVal sCodLoja As String) As String
        Dim strComando As String

        Try
            strComando = " UPDATE TB_PRODUTO_ESTOQUE SET " & vbNewLine & _
                            " FLG_CONCILIACAO = 'N', " & vbNewLine & _
                            " QTD_CONCILIACAO = 0 " & vbNewLine & _
                            " WHERE " & vbNewLine & _
                            " COD_PRODUTO = '" & Replace(sCodProd, "'", "''") & "' AND " & vbNewLine & _
                            " COD_LOJA = '" & Replace(sCodLoja, "'", "''") & "'" & vbNewLine

        Catch ex As Exception
            strComando = String.Empty
        End Try

        Return strComando
    End Function

#End Region
#Region "Configuracao"
    Public Shared Function Configuracao(ByVal bData As Boolean) As String
        Dim strRetorno As String

        Try
            strRetorno = " SELECT COD_LOJA," & vbNewLine & _
                            " DSC_SECAO," & vbNewLine & _
                            " DSC_CHAVE," & vbNewLine & _
                            " FLG_TIPO," & vbNewLine & _
                            " DSC_VALOR," & vbNewLine & _
                            " COD_USUARIO_SISTEMA," & vbNewLine & _
                            " COD_TERMINAL " & vbNewLine & _
                            " FROM TB_CONFIGURACAO " & vbNewLine & _
                            " WHERE " & vbNewLine & _
                            " COD_LOJA=@CODLOJA " & vbNewLine

            If bData Then
                strRetorno += " AND DTA_ULT_ALTERACAO >= @DTAULTALTERACAO"
            End If

        Catch ex As Exception
            strRetorno = String.Empty
        End Try

        Return strRetorno
    End Function

#End Region
#Region "ConsultaCheque"
    Public Shared Function ConsultaCheque() As String
        Dim strRetorno As String

        Try
            strRetorno = " SELECT " & _
                          " COD_CONSULTA_CHEQUE, " & _
                          " DSC_CONSULTA_CHEQUE, " & _
                          " STATUS_CONSULTA_CHEQUE, " & _
                          " COD_LOJA, " & _
                          " DTA_ULT_ALTERACAO " & _
                      " FROM TB_CONSULTA_CHEQUE " & _
                      " WHERE COD_LOJA=@CODLOJA  " & _
                      " AND DTA_ULT_ALTERACAO >= @DTAULTALTERACAO "

        Catch ex As Exception
            strRetorno = String.Empty
        End Try

        Return strRetorno
    End Function

#End Region
#Region "Consumidor"
    ''' <summary>
    ''' Unlike the parameter-based reads, the cutoff arrives as text and is embedded as a quoted
    ''' literal. SQL Server converts it to a date using the connection's language and date-format
    ''' settings. A string it cannot convert makes the query fail when executed, not here.
    ''' </summary>
    Public Shared Function Consumidor(ByVal sdtOnline As String) As String
        Dim strRetorno As String

        Try
            ' The join keeps only secondary rows of the same client that relate to the main
            ' consumer and whose own COD_CONSUMIDOR equals COD_CONSUMIDOR_RELAC. The IS NOT NULL
            ' test then drops main consumers that have no such row, so this LEFT join returns the
            ' same rows as an inner join.
            strRetorno = " SELECT " & vbNewLine & _
                        " CP.DTA_CADASTRO," & vbNewLine & _
                        " CP.NOME_LOGRADOURO," & vbNewLine & _
                        " CP.NRO_IMOVEL," & vbNewLine & _
                        " CP.COMPL_LOGR," & vbNewLine & _
                        " CP.BAIRRO," & vbNewLine & _
                        " CP.MUNICIPIO," & vbNewLine & _
                        " CP.UF," & vbNewLine & _
                        " CP.NRO_CEP, " & vbNewLine & _
                        " CP.NRO_FONE," & vbNewLine & _
                        " CP.CPF," & vbNewLine & _
                        " CP.COD_GRUPO," & vbNewLine & _
                        " CP.COD_SETOR," & vbNewLine & _
                        " CP.DTA_GENERICA, " & vbNewLine & _
                        " CP.DTA_ADMISSAO,  " & vbNewLine & _
                        " CP.FLAG_MILHAGEM,  " & vbNewLine & _
                        " CP.TIPO_DATA,    " & vbNewLine & _
                        " CP.COD_CONSUMIDOR, " & vbNewLine & _
                        " CS.COD_CLIENTE,  " & vbNewLine & _
                        " CS.COD_LOJA, " & vbNewLine & _
                        " CS.COD_CONSUMIDOR,  " & vbNewLine & _
                        " CS.COD_CONSUMIDOR_RELAC, " & vbNewLine & _
                        " CS.NOME_CONSUMIDOR, " & vbNewLine & _
                        " CS.COD_TIPO_CONSUMIDOR,  " & vbNewLine & _
                        " ISNULL(CS.VLR_LIMITE,0) AS VLR_LIMITE, " & vbNewLine & _
                        " CS.OBSERVACAO, " & vbNewLine & _
                        " CS.FLAG_BLOQUEIO, " & vbNewLine & _
                        " CS.FLAG_LIMITE, " & vbNewLine & _
                        " CS.FLAG_MILHAGEM, " & vbNewLine & _
                        " CS.FLAG_SEXO, " & vbNewLine & _
                        " CS.COD_DEPENDENTE " & vbNewLine & _
                        " FROM TB_CONSUMIDOR_PRINC CP " & vbNewLine & _
                        " LEFT OUTER JOIN TB_CONSUMIDOR_SEC CS ON " & vbNewLine & _
                        " CS.COD_CLIENTE = CP.COD_CLIENTE AND " & vbNewLine & _
                        " CS.COD_CONSUMIDOR_RELAC = CP.COD_CONSUMIDOR AND " & vbNewLine & _
                        " CS.COD_CONSUMIDOR = CS.COD_CONSUMIDOR_RELAC " & vbNewLine & _
                        " WHERE " & vbNewLine & _
                        " CS.COD_CLIENTE IS NOT NULL " & vbNewLine

            ' VB compares Nothing as equal to String.Empty, so both skip the date condition and
            ' return every joined row. Any other text is added after the IS NOT NULL test with
            ' AND.
            If sdtOnline <> String.Empty Then
                strRetorno += " AND CS.DTA_ULT_ALTERACAO>= '" & Replace(sdtOnline, "'", "''") & "'"
            End If

        Catch ex As Exception
            strRetorno = String.Empty
        End Try

        Return strRetorno
    End Function

#End Region

#Region "ContaBanco"
    Public Shared Function ContaBanco() As String
        Dim strRetorno As String

        Try
            strRetorno = "SELECT NRO_AGENCIA," & _
                            " DIG_AGENCIA," & _
                            " NRO_CONTA," & _
                            " DIG_CONTA," & _
                            " NRO_MODALIDADE," & _
                            " NRO_CARTEIRA," & _
                            " UF," & _
                            " DSC_BAIRRO," & _
                            " DSC_COMPLEMENTO," & _
                            " DSC_ENDERECO," & _
                            " DSC_MUNICIPIO," & _
                            " NRO_CEP," & _
                            " NRO_DDD," & _
                            " NRO_TELEFONE," & _
                            " NRO_DDD_FAX," & _
                            " NRO_FAX," & _
                            " DSC_EMAIL," & _
                            " IDE_DADOS_BANCO," & _
                            " ISNULL(VLR_SALDO,0) AS VLR_SALDO," & _
                            " ISNULL(NRO_DIAS,0) AS NRO_DIAS," & _
                            " ISNULL(VLR_INICIAL,0) AS VLR_INICIAL," & _
                            " DSC_CONTATO," & _
                            " STS_DADOS," & _
                            " DTA_INICIAL," & _
                            " COD_BANCO," & _
                            " UF," & _
                            " FLG_TIPO," & _
                            " COD_LOJA " & _
                        " FROM TB_DADOS_BANCO " & _
                        " WHERE COD_LOJA=@CODLOJA  " & _
                        " AND DTA_ULT_ALTERACAO >= @DTAULTALTERACAO"

        Catch ex As Exception
            strRetorno = String.Empty
        End Try

        Return strRetorno
    End Function

#End Region
#Region "Contato"
    ''' <summary>
    ''' Reads TB_CONTATO for all clients and stores. When sDtOnline is empty or Nothing there is no
    ''' WHERE and the whole table returns. Otherwise the text is embedded as a quoted date literal
    ''' and converted by the server, as in Consumidor.
    ''' </summary>
    Public Shared Function Contato(ByVal sDtOnline As String) As String
        Dim strRetorno As String

        Try
            strRetorno = "SELECT " & vbNewLine & _
                         "  COD_CLIENTE," & vbNewLine & _
                         "  COD_LOJA," & vbNewLine & _
                         "  NOME_CONTATO," & vbNewLine & _
                         "  DSC_CONTATO," & vbNewLine & _
                         "  NS_CONTATO," & vbNewLine & _
                         "  COD_TIPO_CONTATO" & vbNewLine & _
                         "  FROM TB_CONTATO "

            If sDtOnline <> String.Empty Then
                strRetorno += "WHERE DTA_ULT_ALTERACAO>='" & Replace(sDtOnline, "'", "''") & "'"
            End If

        Catch ex As Exception
            strRetorno = String.Empty
        End Try

        Return strRetorno
    End Function

#End Region
#Region "Controlado"
    Public Shared Function Controlado(ByVal bData As Boolean) As String
        Dim strRetorno As String

        Try
            strRetorno = " SELECT   " & vbNewLine & _
                        "      COD_PRODUTO,  " & vbNewLine & _
                        "      COD_MS,  " & vbNewLine & _
                        "      COD_DCB,  " & vbNewLine & _
                        "      DSC_APRESENTACAO,  " & vbNewLine & _
                        "      DSC_SUBSTANCIA,  " & vbNewLine & _
                        "      COD_RECEITUARIO,  " & vbNewLine & _
                        "      COD_TIPO_LIVRO,  " & vbNewLine & _
                        "      DSC_LISTA,  " & vbNewLine & _
                        "      FLG_BMPO,  " & vbNewLine & _
                        "      FLG_MENSAL,  " & vbNewLine & _
                        "      STS_CONTROLADO,  " & vbNewLine & _
                        "      ISNULL(QTD_PADRAO,0) AS QTD_PADRAO," & vbNewLine & _
                        "      FLG_SNGPC,  " & vbNewLine & _
                        "      COD_LOJA " & vbNewLine & _
                        "   FROM TB_CONTROLADO   " & vbNewLine & _
                        "      WHERE COD_LOJA=@CODLOJA   " & vbNewLine

            If bData Then
                strRetorno += " AND  DTA_ULT_ALTERACAO >= @DTAMOVIMENTACAO "
            End If

            ' ORDER BY is appended last so that it follows the optional AND condition. Appending
            ' it earlier would put the date condition after ORDER BY and break the syntax.
            strRetorno += "  ORDER BY COD_PRODUTO " & vbNewLine

        Catch ex As Exception
            strRetorno = String.Empty
        End Try

        Return strRetorno
    End Function
#End Region
#Region "CliObs"
    ''' <summary>
    ''' Reads TB_CLI_OBS rows for every client and store unless sdtOnline is non-empty. That text
    ''' goes in as a quoted literal and behaves as in Contato for Nothing and for date conversion.
    ''' </summary>
    Public Shared Function CliObs(ByVal sdtOnline As String) As String
        Dim strRetorno As String

        Try
            strRetorno = " SELECT   " & _
                        "COD_CLIENTE,   " & _
                        "COD_LOJA,  " & _
                        "COD_TIPO_OBS,   " & _
                        "TEXTO" & " FROM TB_CLI_OBS" & vbNewLine


            If sdtOnline <> String.Empty Then
                strRetorno += " WHERE DTA_ULT_ALTERACAO>='" & Replace(sdtOnline, "'", "''") & "'"
            End If

        Catch ex As Exception
            strRetorno = String.Empty
        End Try

        Return strRetorno
    End Function

#End Region
#Region "Crediario"
    Public Shared Function Crediario() As String
        Dim strRetorno As String

        Try
            strRetorno = "SELECT COD_CREDIARIO, " & _
                        " ISNULL(QTD_PARCELAS,0) AS QTD_PARCELAS, " & _
                        " ISNULL(QTD_PERIODO,0) AS QTD_PERIODO, " & _
                        " ISNULL(NRO_INICIAL,0) AS NRO_INICIAL, " & _
                        " ISNULL(PER_JUROS,0) AS PER_JUROS," & _
                        " ISNULL(VLR_MINIMO,0) AS VLR_MINIMO, " & _
                        " COD_USUARIO," & _
                        " COD_LOJA " & _
                        " FROM TB_CREDIARIO  " & _
                        " WHERE  COD_LOJA=@CODLOJA  " & _
                        "AND DTA_ULT_ALTERACAO >= @DTAULTALTERACAO"

        Catch ex As Exception
            strRetorno = String.Empty
        End Try

        Return strRetorno
    End Function
#End Region
#Region "Curvas"
    Public Shared Function Curvas() As String
        Dim strRetorno As String

        Try

            strRetorno = " SELECT " & _
                          " IDE_ABC," & _
                          " FLG_ABC," & _
                          " ISNULL(PER_ABC,0) AS PER_ABC," & _
                          " COD_LOJA," & _
                          " DTA_ULT_ALTERACAO " & _
                      " FROM TB_CURVAS " & _
                      " WHERE  COD_LOJA=@CODLOJA " & _
                      " AND DTA_ULT_ALTERACAO >= @DTAULTALTERACAO "

        Catch ex As Exception
            strRetorno = String.Empty
        End Try

        Return strRetorno
    End Function

#End Region
#Region "DadosOperacao"
    ''' <summary>
    ''' Reads every TB_DADOS_OPERACAO row for one COD_CLASSIFICACAO and one store. Both values are
    ''' embedded as quoted literals, so no parameter binding is needed. The LEFT join takes COD_CFOP
    ''' from TB_CFOP through IDE_CFOP; a row with no matching TB_CFOP entry still returns, with
    ''' COD_CFOP NULL.
    ''' </summary>
    Public Shared Function DadosOperacao(ByVal sClassificacao As String, ByVal sLoja As String) As String
        Dim strComando As String

        Try
            ' PER_TRIBUTACAO and PER_DESONERADO default to 0 and FLG_DESONERADO to an empty
            ' string, so callers can test them without checking for DBNull. The other columns may
            ' still be NULL.
            strComando = " SELECT " & vbNewLine & _
                            "    COD_CLASSIFICACAO, " & vbNewLine & _
                            "    COD_TRIBUTACAO," & vbNewLine & _
                            "    COD_SITUACAO," & vbNewLine & _
                            "    FLG_TIPO_OPERACAO," & vbNewLine & _
                            "    FLG_OPERACAO," & vbNewLine & _
                            "    ISNULL(PER_TRIBUTACAO,0) AS PER_TRIBUTACAO," & vbNewLine & _
                            "    FLG_CGCPF," & vbNewLine & _
                            "    FLG_ESTADO," & vbNewLine & _
                            "    COD_LOJA," & vbNewLine & _
                            "    COD_PRODUTO," & vbNewLine & _
                            "    COD_CFOP, " & vbNewLine & _
                            "    ISNULL(PER_DESONERADO,0) AS PER_DESONERADO, " & vbNewLine & _
                            "    ISNULL(FLG_DESONERADO,'') AS FLG_DESONERADO " & vbNewLine & _
                            " FROM TB_DADOS_OPERACAO " & vbNewLine & _
                            "    LEFT OUTER JOIN TB_CFOP" & vbNewLine & _
                            "       ON TB_CFOP.IDE_CFOP = TB_DADOS_OPERACAO.IDE_CFOP " & vbNewLine & _
                            "    WHERE COD_CLASSIFICACAO='" & Replace(sClassificacao, "'", "''") & "' AND " & vbNewLine & _
                            "          COD_LOJA='" & Replace(sLoja, "'", "''") & "'" & vbNewLine

        Catch ex As Exception
            strComando = String.Empty
        End Try

        Return strComando
    End Function

#End Region
#Region "DbAccess"
    Public Shared Function DbAccess() As String
        Dim strComando As String

        Try
            strComando = "SELECT " & _
                         " COD_USUARIO_SISTEMA," & _
                         " ID_MODULO," & _
                         " COD_LOJA," & _
                         " ACESSO_TOTAL " & _
                         " FROM TB_ACESSOS " & _
                         " WHERE COD_LOJA = @CODLOJA " & _
                         "AND COD_USUARIO_SISTEMA = @CODUSUARIOSISTEMA"
        Catch ex As Exception
            strComando = String.Empty
        End Try
        Return strComando
    End Function

#End Region

End Class
