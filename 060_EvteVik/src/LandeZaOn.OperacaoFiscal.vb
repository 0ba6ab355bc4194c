' Builds SQL Server statements for fiscal operations, remote fiscal product data and store
' configuration. Each function returns text for the caller to execute and runs nothing itself.
' String arguments are placed between single quotes after passing through TextoSql, except where
' noted. InserirOperacao and UpdateFiscal keep the FLG_PRINCIPAL flag of TB_OPERACAO_FISCAL by
' clearing it on related rows before writing the new value, so their statements must run in the
' order written. Comunicacao reads from TB_PRODUTO_FISCAL_REMOTO and Dados from TB_PRODUTO_BASICO,
' and both add entry-operation PIS and COFINS columns ending in _E.
Imports System.Data.SqlClient

Partial Public Class LandeZaOn

    ''' <summary>
    ''' Returns an UPDATE followed by an INSERT on TB_OPERACAO_FISCAL. The UPDATE sets FLG_PRINCIPAL
    ''' to 'N' on rows with the same classification, FLG_TIPO_OPERACAO, FLG_OPERACAO, FLG_CGCPF,
    ''' FLG_ESTADO and COD_LOJA. It runs whatever sFLG_PRINCIPAL holds. The INSERT then adds the new
    ''' row with FLG_PRINCIPAL taken from sFLG_PRINCIPAL. Because the UPDATE runs first, it never
    ''' touches the inserted row.
    ''' </summary>
    Public Shared Function InserirOperacao(sCOD_CLASSIFICACAO As String,
                                                sCOD_CFOP As String,
                                                sCOD_TRIBUTACAO As String,
                                                sCOD_SITUACAO As String,
                                                sFLG_TIPO_OPERACAO As String,
                                                sFLG_OPERACAO As String,
                                                sCOD_ORIGEM As String,
                                                dPER_TRIBUTACAO As Decimal,
                                                dPER_SITUACAO As Decimal,
                                                sFLG_CGCPF As String,
                                                sFLG_PRINCIPAL As String,
                                                sFLG_ESTADO As String,
                                                dVLR_IPI As Decimal,
                                                sDSC_OPERACAO As String,
                                                sFLG_DEFAULT As String,
                                                sCOD_PIS As String,
                                                sFLG_PIS As String,
                                                sCOD_COFINS As String,
                                                sFLG_COFINS As String,
                                                sCOD_LOJA As String) As String

        Dim sSql As String

        ' Each string argument becomes the unquoted keyword NULL when empty, or a quoted literal
        ' otherwise, so the INSERT stores a real NULL for blanks. A Nothing string compares equal
        ' to String.Empty in VB and also becomes NULL. In the UPDATE's WHERE, a column compared
        ' with NULL is never true under default ANSI_NULLS, so one empty key argument makes the
        ' UPDATE change no rows.
        If sCOD_CLASSIFICACAO = String.Empty Then
            sCOD_CLASSIFICACAO = "NULL"
        Else
            ' The value of sCOD_CLASSIFICACAO is compared with DSC_CLASSIFICACAO below, and the
            ' COD_CLASSIFICACAO of the matching row is what gets stored.
            sCOD_CLASSIFICACAO = "'" & TextoSql(sCOD_CLASSIFICACAO) & "'"
        End If

        If sCOD_CFOP = String.Empty Then
            sCOD_CFOP = "NULL"
        Else
            ' The value of sCOD_CFOP is matched against TB_CFOP.COD_CFOP, and the matching row's
            ' IDE_CFOP is what gets stored.
            sCOD_CFOP = "'" & TextoSql(sCOD_CFOP) & "'"
        End If

        If sCOD_TRIBUTACAO = String.Empty Then
            sCOD_TRIBUTACAO = "NULL"
        Else
            sCOD_TRIBUTACAO = "'" & TextoSql(sCOD_TRIBUTACAO) & "'"
        End If

        If sCOD_SITUACAO = String.Empty Then
            sCOD_SITUACAO = "NULL"
        Else
            sCOD_SITUACAO = "'" & TextoSql(sCOD_SITUACAO) & "'"
        End If

        If sFLG_TIPO_OPERACAO = String.Empty Then
            sFLG_TIPO_OPERACAO = "NULL"
        Else
            sFLG_TIPO_OPERACAO = "'" & TextoSql(sFLG_TIPO_OPERACAO) & "'"
        End If

        If sFLG_OPERACAO = String.Empty Then
            sFLG_OPERACAO = "NULL"
        Else
            sFLG_OPERACAO = "'" & TextoSql(sFLG_OPERACAO) & "'"
        End If

        If sCOD_ORIGEM = String.Empty Then
            sCOD_ORIGEM = "NULL"
        Else
            sCOD_ORIGEM = "'" & TextoSql(sCOD_ORIGEM) & "'"
        End If

        If sFLG_CGCPF = String.Empty Then
            sFLG_CGCPF = "NULL"
        Else
            sFLG_CGCPF = "'" & TextoSql(sFLG_CGCPF) & "'"
        End If

        If sFLG_PRINCIPAL = String.Empty Then
            sFLG_PRINCIPAL = "NULL"
        Else
            sFLG_PRINCIPAL = "'" & TextoSql(sFLG_PRINCIPAL) & "'"
        End If

        If sFLG_ESTADO = String.Empty Then
            sFLG_ESTADO = "NULL"
        Else
            sFLG_ESTADO = "'" & TextoSql(sFLG_ESTADO) & "'"
        End If

        If sDSC_OPERACAO = String.Empty Then
            sDSC_OPERACAO = "NULL"
        Else
            sDSC_OPERACAO = "'" & TextoSql(sDSC_OPERACAO) & "'"
        End If

        If sFLG_DEFAULT = String.Empty Then
            sFLG_DEFAULT = "NULL"
        Else
            sFLG_DEFAULT = "'" & TextoSql(sFLG_DEFAULT) & "'"
        End If

        If sCOD_PIS = String.Empty Then
            sCOD_PIS = "NULL"
        Else
            sCOD_PIS = "'" & TextoSql(sCOD_PIS) & "'"
        End If

        If sFLG_PIS = String.Empty Then
            sFLG_PIS = "NULL"
        Else
            sFLG_PIS = "'" & TextoSql(sFLG_PIS) & "'"
        End If

        If sCOD_COFINS = String.Empty Then
            sCOD_COFINS = "NULL"
        Else
            sCOD_COFINS = "'" & TextoSql(sCOD_COFINS) & "'"
        End If

        If sFLG_COFINS = String.Empty Then
            sFLG_COFINS = "NULL"
        Else
            sFLG_COFINS = "'" & TextoSql(sFLG_COFINS) & "'"
        End If

        If sCOD_LOJA = String.Empty Then
            sCOD_LOJA = "NULL"
        Else
            sCOD_LOJA = "'" & TextoSql(sCOD_LOJA) & "'"
        End If

        ' The classification is found by TOP 1 over DSC_CLASSIFICACAO. If no description matches,
        ' the subquery yields NULL and no row is demoted.
        sSql = " UPDATE TB_OPERACAO_FISCAL SET " & vbNewLine _
             & " FLG_PRINCIPAL = 'N', " & vbNewLine _
             & " DTA_ULT_ALTERACAO = GETDATE() " & vbNewLine _
             & " WHERE " & vbNewLine _
             & " COD_CLASSIFICACAO = (SELECT TOP 1 COD_CLASSIFICACAO FROM TB_CLASSIFICACAO WHERE DSC_CLASSIFICACAO = " & sCOD_CLASSIFICACAO & ") AND " & vbNewLine _
             & " FLG_TIPO_OPERACAO= " & sFLG_TIPO_OPERACAO & " AND " & vbNewLine _
             & " FLG_OPERACAO= " & sFLG_OPERACAO & " AND " & vbNewLine _
             & " FLG_CGCPF= " & sFLG_CGCPF & " AND " & vbNewLine _
             & " FLG_ESTADO= " & sFLG_ESTADO & " AND " & vbNewLine _
             & " COD_LOJA= " & sCOD_LOJA & " " & vbNewLine
        ' Both subqueries in VALUES yield NULL when nothing matches, so the row is still inserted,
        ' with NULL COD_CLASSIFICACAO or IDE_CFOP. The decimals are written with ToString and any
        ' comma replaced by a period. Under a culture with comma decimals, 12,5 becomes 12.5, a
        ' valid SQL numeric literal.
        sSql += " INSERT INTO TB_OPERACAO_FISCAL( " & vbNewLine _
              & " COD_CLASSIFICACAO, " & vbNewLine _
              & " IDE_CFOP, " & vbNewLine _
              & " COD_TRIBUTACAO, " & vbNewLine _
              & " COD_SITUACAO, " & vbNewLine _
              & " FLG_TIPO_OPERACAO, " & vbNewLine _
              & " FLG_OPERACAO, " & vbNewLine _
              & " COD_ORIGEM, " & vbNewLine _
              & " PER_TRIBUTACAO, " & vbNewLine _
              & " PER_SITUACAO, " & vbNewLine _
              & " FLG_CGCPF, " & vbNewLine _
              & " FLG_PRINCIPAL, " & vbNewLine _
              & " FLG_ESTADO, " & vbNewLine _
              & " VLR_IPI, " & vbNewLine _
              & " DSC_OPERACAO, " & vbNewLine _
              & " FLG_DEFAULT, " & vbNewLine _
              & " COD_PIS, " & vbNewLine _
              & " FLG_PIS, " & vbNewLine _
              & " COD_COFINS, " & vbNewLine _
              & " FLG_COFINS, " & vbNewLine _
              & " COD_LOJA, " & vbNewLine _
              & " DTA_ULT_ALTERACAO) " & vbNewLine _
              & " VALUES( " & vbNewLine _
              & " (SELECT TOP 1 COD_CLASSIFICACAO FROM TB_CLASSIFICACAO WHERE DSC_CLASSIFICACAO = " & sCOD_CLASSIFICACAO & "), " & vbNewLine _
              & " (SELECT TOP 1 IDE_CFOP FROM TB_CFOP WHERE COD_CFOP = " & sCOD_CFOP & "), " & vbNewLine _
              & " " & sCOD_TRIBUTACAO & ", " & vbNewLine _
              & " " & sCOD_SITUACAO & ", " & vbNewLine _
              & " " & sFLG_TIPO_OPERACAO & ", " & vbNewLine _
              & " " & sFLG_OPERACAO & ", " & vbNewLine _
              & " " & sCOD_ORIGEM & ", " & vbNewLine _
              & dPER_TRIBUTACAO.ToString.Replace(",", ".") & ", " & vbNewLine _
              & dPER_SITUACAO.ToString.Replace(",", ".") & ", " & vbNewLine _
              & " " & sFLG_CGCPF & ", " & vbNewLine _
              & " " & sFLG_PRINCIPAL & ", " & vbNewLine _
              & " " & sFLG_ESTADO & ", " & vbNewLine _
              & " " & dVLR_IPI.ToString.Replace(",", ".") & ", " & vbNewLine _
              & " " & sDSC_OPERACAO & ", " & vbNewLine _
              & " " & sFLG_DEFAULT & ", " & vbNewLine _
              & " " & sCOD_PIS & ", " & vbNewLine _
              & " " & sFLG_PIS & ", " & vbNewLine _
              & " " & sCOD_COFINS & ", " & vbNewLine _
              & " " & sFLG_COFINS & ", " & vbNewLine _
              & " " & sCOD_LOJA & ", " & vbNewLine _
              & " GETDATE()) " & vbNewLine

        InserirOperacao = sSql
    End Function
    ''' <summary>
    ''' Returns the TB_OPERACAO_FISCAL rows for one key: the classification looked up by
    ''' description, the four flags and the store. Unlike InserirOperacao, empty arguments are not
    ''' turned into NULL; they become '' and match only rows that hold an empty string. If the
    ''' description matches nothing, the subquery gives NULL and no row is returned.
    ''' </summary>
    Public Shared Function Operacaofiscal(sCOD_CLASSIFICACAO As String,
                                                sFLG_TIPO_OPERACAO As String,
                                                sFLG_OPERACAO As String,
                                                sFLG_CGCPF As String,
                                                sFLG_ESTADO As String,
                                                sCOD_LOJA As String) As String

        Dim sSql As String
        sSql = " SELECT " & vbNewLine _
         & " COD_CLASSIFICACAO, " & vbNewLine _
         & " IDE_CFOP, " & vbNewLine _
         & " COD_TRIBUTACAO, " & vbNewLine _
         & " COD_SITUACAO, " & vbNewLine _
         & " FLG_TIPO_OPERACAO, " & vbNewLine _
         & " FLG_OPERACAO, " & vbNewLine _
         & " COD_ORIGEM, " & vbNewLine _
         & " COD_MVA, " & vbNewLine _
         & " PER_TRIBUTACAO, " & vbNewLine _
         & " PER_SITUACAO, " & vbNewLine _
         & " FLG_CGCPF, " & vbNewLine _
         & " FLG_PRINCIPAL, " & vbNewLine _
         & " FLG_ESTADO, " & vbNewLine _
         & " VLR_IPI, " & vbNewLine _
         & " DSC_OPERACAO, " & vbNewLine _
         & " FLG_DEFAULT, " & vbNewLine _
         & " COD_PIS, " & vbNewLine _
         & " FLG_PIS, " & vbNewLine _
         & " COD_COFINS, " & vbNewLine _
         & " FLG_COFINS, " & vbNewLine _
         & " COD_LOJA " & vbNewLine _
         & " FROM TB_OPERACAO_FISCAL " & vbNewLine _
         & " WHERE " & vbNewLine _
         & " COD_CLASSIFICACAO = (SELECT TOP 1 COD_CLASSIFICACAO FROM TB_CLASSIFICACAO WHERE DSC_CLASSIFICACAO = '" & TextoSql(sCOD_CLASSIFICACAO) & "') AND " & vbNewLine _
         & " FLG_TIPO_OPERACAO= '" & TextoSql(sFLG_TIPO_OPERACAO) & "' AND " & vbNewLine _
         & " FLG_OPERACAO= '" & TextoSql(sFLG_OPERACAO) & "' AND " & vbNewLine _
         & " FLG_CGCPF= '" & TextoSql(sFLG_CGCPF) & "' AND " & vbNewLine _
         & " FLG_ESTADO= '" & TextoSql(sFLG_ESTADO) & "' AND " & vbNewLine _
         & " COD_LOJA= '" & TextoSql(sCOD_LOJA) & "' " & vbNewLine

        Operacaofiscal = sSql
    End Function
    Public Shared Function UpdateFiscal(sVal As String) As String
        Dim sSql As String


        ' @FLGPRINC holds the flag written by the last UPDATE. It is 'S' only when @FLAGPRINCIPAL
        ' is 'S', and 'N' for any other value, including NULL.
        sSql = "DECLARE @FLGPRINC" & sVal & " VARCHAR(1) " & vbNewLine
        ' When the row becomes principal, every operation of the same store and classification is
        ' first set to 'N', whatever its other flags. After the following UPDATE, only the matched
        ' rows carry 'S' within that classification and store.
        sSql &= " IF (@FLAGPRINCIPAL" & sVal & " = 'S') " & vbNewLine _
              & " BEGIN " & vbNewLine _
              & vbTab & vbTab & "SELECT @FLGPRINC" & sVal & " = 'S'  " & vbNewLine _
              & "    UPDATE TB_OPERACAO_FISCAL SET " & vbNewLine _
              & "           FLG_PRINCIPAL = 'N', " & vbNewLine _
              & "           DTA_ULT_ALTERACAO = GETDATE() " & vbNewLine _
              & "           WHERE " & vbNewLine _
              & "           COD_LOJA = @CODLOJA AND " & vbNewLine _
              & "           COD_CLASSIFICACAO = @CODCLASSIFICACAO" & sVal & " " & vbNewLine _
              & " END " & vbNewLine _
              & " ELSE " & vbNewLine _
              & " BEGIN" & vbTab & " " & vbNewLine _
              & vbTab & " SELECT @FLGPRINC" & sVal & " = 'N' " & vbNewLine _
              & " END " & vbNewLine
        ' The target row is found by the variables ending in ANT for type, operation and CGCPF,
        ' together with @FLAGESTADO, the classification and the store.
        sSql &= " UPDATE TB_OPERACAO_FISCAL SET " & vbNewLine _
             & " FLG_PRINCIPAL = @FLGPRINC" & sVal & vbNewLine _
             & " WHERE " _
             & " COD_CLASSIFICACAO = @CODCLASSIFICACAO" & sVal & " AND " _
             & " FLG_TIPO_OPERACAO = @FLAGTIPOOPERACAOANT" & sVal & " AND " _
             & " FLG_OPERACAO = @FLAGOPERACAOANT" & sVal & " AND " _
             & " FLG_CGCPF = @FLAGCGCPFANT" & sVal & " AND " _
             & " FLG_ESTADO = @FLAGESTADO" & sVal & " AND " _
             & " COD_LOJA = @CODLOJA " & vbNewLine

        UpdateFiscal = sSql
    End Function
    ''' <summary>
    ''' Returns products from TB_PRODUTO_FISCAL_REMOTO of the given stores whose FLG_STATUS_REMOTO
    ''' equals sStatus, ordered by product description. Fiscal values come from the remote row
    ''' itself. The _E columns come from a non-principal entry operation of the product's
    ''' classification in that store.
    ''' </summary>
    Public Shared Function Comunicacao(sLoja As String, sStatus As String) As String
        Dim sSql As String

        sSql = " SELECT   " & vbNewLine _
              & " TB_EMPRESAS.COD_LOJA,   " & vbNewLine _
              & " TB_EMPRESAS.DSC_LOJA,   " & vbNewLine _
              & " TB_PRODUTO_BASICO.COD_PRODUTO,   " & vbNewLine _
              & " TB_PRODUTO_BASICO.DSC_PRODUTO,   " & vbNewLine _
              & " TB_PRODUTO_BASICO.COD_LINHA_PRODUTO,   " & vbNewLine
        sSql += " TB_CLASSIFICACAO.COD_CLASSIFICACAO,   " & vbNewLine _
              & " ISNULL(TB_PRODUTO_FISCAL_REMOTO.DSC_CLASSIFICACAO,'') AS DSC_CLASSIFICACAO,   " & vbNewLine _
              & " ISNULL(F.DSC_FANTASIA,'INDETERMINADO') AS DSC_FANTASIA,   " & vbNewLine _
              & " ISNULL(TB_LINHA_PRODUTO.DSC_LINHA_PRODUTO,'INDETERMINADO') AS DSC_LINHA_PRODUTO,   " & vbNewLine _
              & " ISNULL(TB_PRODUTO_FISCAL_REMOTO.COD_PIS,'') AS COD_PIS,   " & vbNewLine _
              & " ISNULL(TB_PRODUTO_FISCAL_REMOTO.PER_PIS,0) AS PER_PIS,   " & vbNewLine _
              & " ISNULL(TB_PRODUTO_FISCAL_REMOTO.COD_COFINS,'') AS COD_COFINS,   " & vbNewLine _
              & " ISNULL(TB_PRODUTO_FISCAL_REMOTO.PER_COFINS,0) AS PER_COFINS,   " & vbNewLine _
              & " TB_PRODUTO_FISCAL_REMOTO.COD_TRIBUTACAO,   " & vbNewLine _
              & " ISNULL(TB_TRIBUTACAO.DSC_TRIBUTACAO,'') AS DSC_TRIBUTACAO,   " & vbNewLine _
              & " ISNULL(TB_PRODUTO_FISCAL_REMOTO.PER_TRIBUTACAO,0) AS PER_TRIBUTACAO,   " & vbNewLine _
              & " TB_PRODUTO_FISCAL_REMOTO.COD_SITUACAO,   " & vbNewLine _
              & " ISNULL(TB_PRODUTO_FISCAL_REMOTO.PER_SITUACAO,0) AS PER_SITUACAO," & vbNewLine _
              & " ISNULL(TB_PRODUTO_FISCAL_REMOTO.COD_GRUPO_PRODUTO,'') AS COD_GRUPO_PRODUTO, " & vbNewLine _
              & " ISNULL(TB_PRODUTO_FISCAL_REMOTO.COD_CFOP_FORA,'') AS COD_CFOP_FORA, " & vbNewLine

        ' OP is a non-principal operation with FLG_OPERACAO 'E'. Tying its IDE_CFOP to the TOP 1
        ' such row limits OP to rows sharing one CFOP, so entry operations with different CFOPs do
        ' not multiply a product's rows. PER_PIS_E and PER_COFINS_E come from the TB_PIS and
        ' TB_COFINS rows matched on OP's code and flag.
        sSql += " ISNULL(OP.COD_PIS,'') AS COD_PIS_E,   " & vbNewLine _
              & " ISNULL(P.PER_PIS,0) AS PER_PIS_E,   " & vbNewLine _
              & " ISNULL(OP.COD_COFINS,'') AS COD_COFINS_E,   " & vbNewLine _
              & " ISNULL(C.PER_COFINS,0) AS PER_COFINS_E   " & vbNewLine _
              & " FROM TB_PRODUTO_FISCAL_REMOTO   " & vbNewLine _
              & " LEFT OUTER JOIN TB_PRODUTO_BASICO   ON " & vbNewLine _
              & " TB_PRODUTO_BASICO.COD_PRODUTO = TB_PRODUTO_FISCAL_REMOTO.COD_PRODUTO " & vbNewLine _
              & " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE ON   " & vbNewLine _
              & " TB_PRODUTO_ESTOQUE.COD_PRODUTO = TB_PRODUTO_BASICO.COD_PRODUTO AND  " & vbNewLine _
              & " TB_PRODUTO_ESTOQUE.COD_LOJA = TB_PRODUTO_FISCAL_REMOTO.COD_LOJA " & vbNewLine _
              & " LEFT OUTER JOIN TB_OPERACAO_FISCAL ON   " & vbNewLine _
              & " TB_OPERACAO_FISCAL.COD_CLASSIFICACAO = TB_PRODUTO_BASICO.COD_CLASSIFICACAO AND   " & vbNewLine _
              & " TB_OPERACAO_FISCAL.COD_LOJA = TB_PRODUTO_ESTOQUE.COD_LOJA AND   " & vbNewLine _
              & " TB_OPERACAO_FISCAL.FLG_PRINCIPAL = 'S'   " & vbNewLine _
              & " LEFT OUTER JOIN TB_OPERACAO_FISCAL OP ON   " & vbNewLine _
              & " OP.COD_CLASSIFICACAO = TB_PRODUTO_BASICO.COD_CLASSIFICACAO AND   " & vbNewLine _
              & " OP.COD_LOJA = TB_PRODUTO_ESTOQUE.COD_LOJA AND   " & vbNewLine _
              & " OP.FLG_PRINCIPAL = 'N' AND  " & vbNewLine _
              & " OP.FLG_OPERACAO = 'E' AND  " & vbNewLine _
              & " OP.IDE_CFOP = (SELECT TOP 1 OP1.IDE_CFOP FROM TB_OPERACAO_FISCAL OP1 WHERE OP1.COD_CLASSIFICACAO = TB_PRODUTO_BASICO.COD_CLASSIFICACAO AND OP1.COD_LOJA = TB_PRODUTO_ESTOQUE.COD_LOJA AND OP1.FLG_PRINCIPAL = 'N' AND OP1.FLG_OPERACAO = 'E')  " & vbNewLine _
              & " LEFT OUTER JOIN TB_EMPRESAS ON   " & vbNewLine _
              & " TB_EMPRESAS.COD_LOJA = TB_PRODUTO_ESTOQUE.COD_LOJA   " & vbNewLine _
              & " LEFT OUTER JOIN TB_FABRICANTE F ON   " & vbNewLine _
              & " F.COD_FABRICANTE = TB_PRODUTO_BASICO.COD_FABRICANTE   " & vbNewLine _
              & " LEFT OUTER JOIN TB_LINHA_PRODUTO ON   " & vbNewLine _
              & " TB_LINHA_PRODUTO.COD_LINHA_PRODUTO = TB_PRODUTO_BASICO.COD_LINHA_PRODUTO   " & vbNewLine _
              & " LEFT OUTER JOIN TB_PIS P ON   " & vbNewLine _
              & " P.COD_PIS = OP.COD_PIS AND   " & vbNewLine _
              & " P.FLAG_PIS = OP.FLG_PIS   " & vbNewLine _
              & " LEFT OUTER JOIN TB_COFINS C ON   " & vbNewLine _
              & " C.COD_COFINS = OP.COD_COFINS AND   " & vbNewLine _
              & " C.FLAG_COFINS = OP.FLG_COFINS   " & vbNewLine
        ' The classification code is found by matching the remote row's DSC_CLASSIFICACAO against
        ' TB_CLASSIFICACAO, taking TOP 1 when descriptions repeat.
        sSql += " LEFT OUTER JOIN TB_PIS ON   " & vbNewLine _
              & " TB_PIS.COD_PIS = TB_PRODUTO_FISCAL_REMOTO.COD_PIS AND   " & vbNewLine _
              & " TB_PIS.FLAG_PIS = 'S' " & vbNewLine _
              & " LEFT OUTER JOIN TB_COFINS ON   " & vbNewLine _
              & " TB_COFINS.COD_COFINS = TB_PRODUTO_FISCAL_REMOTO.COD_COFINS AND   " & vbNewLine _
              & " TB_COFINS.FLAG_COFINS = 'S'  " & vbNewLine _
              & " LEFT OUTER JOIN TB_TRIBUTACAO ON   " & vbNewLine _
              & " TB_TRIBUTACAO.COD_TRIBUTACAO = TB_PRODUTO_FISCAL_REMOTO.COD_TRIBUTACAO " & vbNewLine _
              & " LEFT OUTER JOIN TB_CLASSIFICACAO ON   " & vbNewLine _
              & " TB_CLASSIFICACAO.COD_CLASSIFICACAO = (SELECT TOP 1 COD_CLASSIFICACAO FROM TB_CLASSIFICACAO WHERE DSC_CLASSIFICACAO = TB_PRODUTO_FISCAL_REMOTO.DSC_CLASSIFICACAO)   " & vbNewLine
        ' The sLoja string goes into IN (...) as given, without TextoSql or added quotes, so it
        ' must already be a comma-separated list of quoted values. Only sStatus passes through
        ' TextoSql.
        sSql &= " WHERE " & vbNewLine _
             & " TB_PRODUTO_FISCAL_REMOTO.COD_LOJA IN (" & sLoja & ") AND " & vbNewLine _
             & " TB_PRODUTO_FISCAL_REMOTO.FLG_STATUS_REMOTO = '" & TextoSql(sStatus) & "' " & vbNewLine _
             & " ORDER BY DSC_PRODUTO " & vbNewLine

        Comunicacao = sSql

    End Function


    ''' <summary>
    ''' Returns every product joined to each of its TB_PRODUTO_ESTOQUE store rows; there is no
    ''' WHERE. A product without a stock row appears once, with NULL store columns. PIS, COFINS and
    ''' COD_TRIBUTACAO come from the operation with FLG_PRINCIPAL 'S' for the product's
    ''' classification and store. The _E columns come from a non-principal entry operation chosen as
    ''' in Comunicacao. Two principal operations for one classification and store produce two rows
    ''' for the product.
    ''' </summary>
    Public Shared Function Dados() As String

        Dim sSql As String

        sSql = "  SELECT  " & vbNewLine _
             & "  TB_EMPRESAS.COD_LOJA,  " & vbNewLine _
             & "  TB_EMPRESAS.DSC_LOJA,  " & vbNewLine _
             & "  TB_PRODUTO_BASICO.COD_PRODUTO,  " & vbNewLine _
             & "  TB_PRODUTO_BASICO.DSC_PRODUTO,  " & vbNewLine _
             & "  TB_PRODUTO_BASICO.COD_LINHA_PRODUTO,  " & vbNewLine _
             & "  TB_PRODUTO_BASICO.COD_CLASSIFICACAO,  " & vbNewLine _
             & "  ISNULL(TB_CLASSIFICACAO.DSC_CLASSIFICACAO,'') AS DSC_CLASSIFICACAO,  " & vbNewLine _
             & "  ISNULL(F.DSC_FANTASIA,'INDETERMINADO') AS DSC_FANTASIA,  " & vbNewLine _
             & "  ISNULL(TB_LINHA_PRODUTO.DSC_LINHA_PRODUTO,'INDETERMINADO') AS DSC_LINHA_PRODUTO,  " & vbNewLine _
             & "  ISNULL(TB_OPERACAO_FISCAL.COD_PIS,'') AS COD_PIS,  " & vbNewLine _
             & "  ISNULL(TB_PIS.PER_PIS,0) AS PER_PIS,  " & vbNewLine _
             & "  ISNULL(TB_OPERACAO_FISCAL.COD_COFINS,'') AS COD_COFINS,  " & vbNewLine _
             & "  ISNULL(TB_COFINS.PER_COFINS,0) AS PER_COFINS,  " & vbNewLine _
             & "  TB_OPERACAO_FISCAL.COD_TRIBUTACAO,  " & vbNewLine _
             & "  ISNULL(TB_TRIBUTACAO.DSC_TRIBUTACAO,'') AS DSC_TRIBUTACAO,  " & vbNewLine _
             & "  ISNULL(TB_OPERACAO_FISCAL.PER_TRIBUTACAO,0) AS PER_TRIBUTACAO,  " & vbNewLine _
             & "  TB_OPERACAO_FISCAL.COD_SITUACAO,  " & vbNewLine _
             & "  ISNULL(TB_OPERACAO_FISCAL.PER_SITUACAO,0) AS PER_SITUACAO,  " & vbNewLine _
             & "  ISNULL(OP.COD_PIS,'') AS COD_PIS_E,  " & vbNewLine _
             & "  ISNULL(P.PER_PIS,0) AS PER_PIS_E,  " & vbNewLine _
             & "  ISNULL(OP.COD_COFINS,'') AS COD_COFINS_E,  " & vbNewLine _
             & "  ISNULL(C.PER_COFINS,0) AS PER_COFINS_E, " & vbNewLine _
             & "  ISNULL(TB_PRODUTO_BASICO.COD_UNIDADE, '') AS COD_UNIDADE " & vbNewLine _
             & "  FROM TB_PRODUTO_BASICO  " & vbNewLine _
             & "  LEFT OUTER JOIN TB_PRODUTO_ESTOQUE ON  " & vbNewLine _
             & "  TB_PRODUTO_ESTOQUE.COD_PRODUTO = TB_PRODUTO_BASICO.COD_PRODUTO  " & vbNewLine _
             & "  LEFT OUTER JOIN TB_OPERACAO_FISCAL ON  " & vbNewLine _
             & "  TB_OPERACAO_FISCAL.COD_CLASSIFICACAO = TB_PRODUTO_BASICO.COD_CLASSIFICACAO AND  " & vbNewLine _
             & "  TB_OPERACAO_FISCAL.COD_LOJA = TB_PRODUTO_ESTOQUE.COD_LOJA AND  " & vbNewLine _
             & "  TB_OPERACAO_FISCAL.FLG_PRINCIPAL = 'S' " & vbNewLine _
             & "  LEFT OUTER JOIN TB_OPERACAO_FISCAL OP ON  " & vbNewLine _
             & "  OP.COD_CLASSIFICACAO = TB_PRODUTO_BASICO.COD_CLASSIFICACAO AND  " & vbNewLine _
             & "  OP.COD_LOJA = TB_PRODUTO_ESTOQUE.COD_LOJA AND  " & vbNewLine _
             & "  OP.FLG_PRINCIPAL = 'N' AND " & vbNewLine _
             & "  OP.FLG_OPERACAO = 'E' AND " & vbNewLine _
             & "  OP.IDE_CFOP = (SELECT TOP 1 OP1.IDE_CFOP FROM TB_OPERACAO_FISCAL OP1 WHERE OP1.COD_CLASSIFICACAO = TB_PRODUTO_BASICO.COD_CLASSIFICACAO AND OP1.COD_LOJA = TB_PRODUTO_ESTOQUE.COD_LOJA AND OP1.FLG_PRINCIPAL = 'N' AND OP1.FLG_OPERACAO = 'E') " & vbNewLine _
             & "  LEFT OUTER JOIN TB_EMPRESAS ON  " & vbNewLine _
             & "  TB_EMPRESAS.COD_LOJA = TB_PRODUTO_ESTOQUE.COD_LOJA  " & vbNewLine _
             & "  LEFT OUTER JOIN TB_FABRICANTE F ON  " & vbNewLine _
             & "  F.COD_FABRICANTE = TB_PRODUTO_BASICO.COD_FABRICANTE  " & vbNewLine _
             & "  LEFT OUTER JOIN TB_LINHA_PRODUTO ON  " & vbNewLine _
             & "  TB_LINHA_PRODUTO.COD_LINHA_PRODUTO = TB_PRODUTO_BASICO.COD_LINHA_PRODUTO  " & vbNewLine _
             & "  LEFT OUTER JOIN TB_PIS ON  " & vbNewLine _
             & "  TB_PIS.COD_PIS = TB_OPERACAO_FISCAL.COD_PIS AND  " & vbNewLine _
             & "  TB_PIS.FLAG_PIS = TB_OPERACAO_FISCAL.FLG_PIS  " & vbNewLine _
             & "  LEFT OUTER JOIN TB_PIS P ON  " & vbNewLine _
             & "  P.COD_PIS = OP.COD_PIS AND  " & vbNewLine _
             & "  P.FLAG_PIS = OP.FLG_PIS  " & vbNewLine _
             & "  LEFT OUTER JOIN TB_COFINS ON  " & vbNewLine _
             & "  TB_COFINS.COD_COFINS = TB_OPERACAO_FISCAL.COD_COFINS AND  " & vbNewLine _
             & "  TB_COFINS.FLAG_COFINS = TB_OPERACAO_FISCAL.FLG_COFINS  " & vbNewLine _
             & "  LEFT OUTER JOIN TB_COFINS C ON  " & vbNewLine _
             & "  C.COD_COFINS = OP.COD_COFINS AND  " & vbNewLine _
             & "  C.FLAG_COFINS = OP.FLG_COFINS  " & vbNewLine _
             & "  LEFT OUTER JOIN TB_CLASSIFICACAO ON  " & vbNewLine _
             & "  TB_CLASSIFICACAO.COD_CLASSIFICACAO = TB_PRODUTO_BASICO.COD_CLASSIFICACAO  " & vbNewLine _
             & "  LEFT OUTER JOIN TB_TRIBUTACAO ON  " & vbNewLine _
             & "  TB_TRIBUTACAO.COD_TRIBUTACAO = TB_OPERACAO_FISCAL.COD_TRIBUTACAO " & vbNewLine

        Dados = sSql

    End Function

    ''' <summary>
    ''' Returns a DELETE that removes every TB_PRODUTO_FISCAL_REMOTO row of one store.
    ''' </summary>
    Public Shared Function DeleteProdutoRemoto(sCodLoja As String)

        Dim sSql As String

        sSql = "DELETE TB_PRODUTO_FISCAL_REMOTO WHERE COD_LOJA = '" & TextoSql(sCodLoja) & "'"

        DeleteProdutoRemoto = sSql

    End Function

    ''' <summary>
    ''' Returns every TB_CONFIGURACAO row of one store, across all sections, keys and terminals.
    ''' </summary>
    Public Shared Function Configuracao(sCodLoja As String) As String

        Dim sSql As String

        sSql = " SELECT " & vbNewLine _
             & " COD_LOJA, " & vbNewLine _
             & " DSC_SECAO, " & vbNewLine _
             & " DSC_CHAVE, " & vbNewLine _
             & " FLG_TIPO, " & vbNewLine _
             & " DSC_VALOR, " & vbNewLine _
             & " COD_TERMINAL " & vbNewLine _
             & " FROM TB_CONFIGURACAO " & vbNewLine _
             & " WHERE " & vbNewLine _
             & " COD_LOJA = '" & TextoSql(sCodLoja) & "' " & vbNewLine

        Configuracao = sSql

    End Function


    ''' <summary>
    ''' Returns a DELETE of one store's configuration rows for a section, type and terminal,
    ''' followed by an INSERT into TB_DELETADO that records the removal. DSC_CHAVE is not part of
    ''' the condition, so every key in that section is removed. The INSERT runs even when the DELETE
    ''' matched no rows.
    ''' </summary>
    Public Shared Function DeleteConfiguracao(sCodLoja As String, sDscSecao As String, sFlgTipo As String, sCodTerminal As String) As String

        Dim sSql As String

        sSql = " DELETE " & vbNewLine _
             & " TB_CONFIGURACAO " & vbNewLine _
             & " WHERE " & vbNewLine _
             & " COD_LOJA = '" & TextoSql(sCodLoja) & "' AND  " & vbNewLine _
             & " DSC_SECAO = '" & TextoSql(sDscSecao) & "' AND  " & vbNewLine _
             & " FLG_TIPO = '" & TextoSql(sFlgTipo) & "' AND  " & vbNewLine _
             & " COD_TERMINAL = '" & TextoSql(sCodTerminal) & "' " & vbNewLine
        ' COD_DELETADO joins the terminal and the type, each followed by a semicolon: terminal T1
        ' and type X give T1;X;. DTA_DELETADO concatenates GETDATE() in style 112 and style 108,
        ' giving yyyymmdd hh:mi:ss text. FLG_DELETADO 'G' and IDE_SEQFIS 1 are constants.
        sSql += " INSERT INTO TB_DELETADO( " & vbNewLine _
              & " COD_DELETADO,  " & vbNewLine _
              & " FLG_DELETADO,  " & vbNewLine _
              & " IDE_SEQFIS,  " & vbNewLine _
              & " COD_LOJA,  " & vbNewLine _
              & " DSC_DELETADO, " & vbNewLine _
              & " DTA_DELETADO) " & vbNewLine _
              & " VALUES( " & vbNewLine _
              & " '" & TextoSql(sCodTerminal) & ";" & TextoSql(sFlgTipo) & ";',  " & vbNewLine _
              & " 'G',  " & vbNewLine _
              & " 1,  " & vbNewLine _
              & " '" & TextoSql(sCodLoja) & "',  " & vbNewLine _
              & " '" & TextoSql(sDscSecao) & "', " & vbNewLine _
              & " CONVERT(VARCHAR,GETDATE(),112) + ' ' + CONVERT(VARCHAR,GETDATE(),108)) " & vbNewLine

        DeleteConfiguracao = sSql

    End Function

    ''' <summary>
    ''' Returns a query listing every product address code and description. If an exception is
    ''' raised while the text is built, String.Empty is returned instead of the exception
    ''' propagating.
    ''' </summary>
    Public Shared Function EnderecoProduto() As String

        Dim sSql As String

        Try
            sSql = " SELECT  " & vbNewLine _
                   & " COD_ENDERECO_PRODUTO, " & vbNewLine _
                   & " DSC_ENDERECO_PRODUTO " & vbNewLine _
                   & " FROM TB_ENDERECO_PRODUTO " & vbNewLine

        Catch ex As Exception
            sSql = String.Empty
        End Try

        Return sSql

    End Function

End Class
