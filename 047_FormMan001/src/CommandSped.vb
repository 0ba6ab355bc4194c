' Builds SQL Server command text for fiscal notes in TB_NOTA, their item rows in
' TB_ITENS_MOVIMENTACAO, and the lookups a note form needs: fiscal operations, the other party of
' the note (manufacturer, client or store), products, and the items already saved for a note. No
' method runs anything; each returns a string that the caller executes, and the caller must attach
' every @-named parameter in that text. Several statements use the same parameter names, such as
' @CODLOJA, @NRONOTA, @NROCNPJ and @DTAHRANOTA, so a header insert and its item inserts can share
' one parameter set. Values passed as method arguments are written straight into the text instead:
' strings go through SqlTexto, and decimals have the comma replaced with a period. Most builders
' return an empty string when building fails, but AtivaCheck rethrows the error.
Imports Auxiliares
Imports Almevik

''' <summary>
''' The class holds no fields and every member is Shared, so each call builds its text from its
''' arguments alone and the calls can be made in any order.
''' </summary>
Public Class CommandSped

    Public Shared Function InserirNota() As String
        Try
            ' The column list has no line breaks, while the VALUES list has Environment.NewLine
            ' after each item; the server ignores this whitespace. DTA_ULT_ALTERACAO is filled on
            ' the server by GETDATE(), so the caller supplies no parameter for it.
            Return " INSERT INTO TB_NOTA ( COD_LOJA, " & _
                                            " COD_RELACIONA, " & _
                                            " COD_FRETE, " & _
                                            " DSC_ADICIONAL, " & _
                                            " DSC_ENDERECO_TRANS, " & _
                                            " DSC_FANTASIA_TRANS, " & _
                                            " DSC_INSCRICAO_TRANS, " & _
                                            " DSC_MARCA_TRANS, " & _
                                            " DSC_MUNICIPIO_TRANS, " & _
                                            " DTA_EMISSAO, " & _
                                            " DTA_HRA_NOTA, " & _
                                            " FLAG_SITUACAO, " & _
                                            " KEY_ELETRONICA, " & _
                                            " NRO_CFOP, " & _
                                            " NRO_CNPJ, " & _
                                            " NRO_CNPJ_TRANS, " & _
                                            " NRO_MODELO, " & _
                                            " NRO_NOTA, " & _
                                            " NRO_SERIE, " & _
                                            " NRO_TRANS, " & _
                                            " PLC_VEICULO, " & _
                                            " QTA_PRODUTO, " & _
                                            " QTA_ITENS, " & _
                                            " QTA_TRANS, " & _
                                            " QTA_PESO_LIQUIDO, " & _
                                            " QTA_PESO_BRUTO, " & _
                                            " UF_NOTA, " & _
                                            " UF_TRANS, " & _
                                            " UF_ENDERECO, " & _
                                            " VLR_BASE, " & _
                                            " VLR_BASE_RETIDA, " & _
                                            " VLR_BRUTO, " & _
                                            " VLR_DESCONTO, " & _
                                            " VLR_FRETE, " & _
                                            " VLR_FRETE_TRANS, " & _
                                            " VLR_LIQUIDO, " & _
                                            " VLR_ICMS, " & _
                                            " VLR_ISENTO, " & _
                                            " VLR_NOTA, " & _
                                            " VLR_OUTROS, " & _
                                            " VLR_REPASSE, " & _
                                            " VLR_SUBSTITUICAO, " & _
                                            " VLR_SUBSTITUIDO, " & _
                                            " FLAG_RELACIONA, " & _
                                            " COD_USUARIO_SISTEMA, " & _
                                            " VLR_IPI, " & _
                                            " VLR_DESCONTO_GERAL, DTA_ULT_ALTERACAO) " & _
                                            " Values (  @CODLOJA, " & Environment.NewLine & _
                                                       " @CODRELACIONA, " & Environment.NewLine & _
                                                       " @CODFRETE, " & Environment.NewLine & _
                                                       " @DSCADICIONAL, " & Environment.NewLine & _
                                                       " @DSCENDERECOTRANS, " & Environment.NewLine & _
                                                       " @DSCFANTASIATRANS, " & Environment.NewLine & _
                                                       " @DSCINSCRICAOTRANS, " & Environment.NewLine & _
                                                       " @DSCMARCATRANS, " & Environment.NewLine & _
                                                       " @DSCMUNICIPIOTRANS, " & Environment.NewLine & _
                                                       " @DTAEMISSAO, " & Environment.NewLine & _
                                                       " @DTAHRANOTA, " & Environment.NewLine & _
                                                       " @FLGSITUACAO, " & Environment.NewLine & _
                                                       " @KEYELETRONICA, " & Environment.NewLine & _
                                                       " @NROCFOP, " & Environment.NewLine & _
                                                       " @NROCNPJ, " & Environment.NewLine & _
                                                       " @NROCNPJTRANS, " & Environment.NewLine & _
                                                       " @NROMODELO, " & Environment.NewLine & _
                                                       " @NRONOTA, " & Environment.NewLine & _
                                                       " @NROSERIE, " & Environment.NewLine & _
                                                       " @NROTRANS, " & Environment.NewLine & _
                                                       " @PLCVEICULO, " & Environment.NewLine & _
                                                       " @QTAPRODUTO," & Environment.NewLine & _
                                                       " @QTAITENS," & Environment.NewLine & _
                                                       " @QTATRANS," & Environment.NewLine & _
                                                       " @QTAPESOLIQUIDO," & Environment.NewLine & _
                                                       " @QTAPESOBRUTO," & Environment.NewLine & _
                                                       " @UFNOTA, " & Environment.NewLine & _
                                                       " @UFTRANS, " & Environment.NewLine & _
                                                       " @UFENDERECO, " & Environment.NewLine & _
                                                       " @VLRBASE," & Environment.NewLine & _
                                                       " @VLRBASERETIDA," & Environment.NewLine & _
                                                       " @VLRBRUTO," & Environment.NewLine & _
                                                       " @VLRDESCONTO," & Environment.NewLine & _
                                                       " @VLRFRETE," & Environment.NewLine & _
                                                       " @VLRFRETETRANS," & Environment.NewLine & _
                                                       " @VLRLIQUIDO," & Environment.NewLine & _
                                                       " @VLRICMS," & Environment.NewLine & _
                                                       " @VLRISENTO," & Environment.NewLine & _
                                                       " @VLRNOTA," & Environment.NewLine & _
                                                       " @VLROUTROS," & Environment.NewLine & _
                                                       " @VLRREPASSE," & Environment.NewLine & _
                                                       " @VLRSUBSTITUICAO," & Environment.NewLine & _
                                                       " @VLRSUBSTITUIDO," & Environment.NewLine & _
                                                       " @FLGRELACIONA, " & Environment.NewLine & _
                                                       " @CODUSUARIO, " & Environment.NewLine & _
                                                       " @VLRIPI, " & Environment.NewLine & _
                                                       " @VLRDESCONTOGERAL," & Environment.NewLine & _
                                                       " GETDATE()) "
        Catch ex As Exception
            ' An empty string tells the caller that building failed. Executing it runs no
            ' statement, so a caller can test for String.Empty before sending it.
            Return String.Empty
        End Try
    End Function
    Public Shared Function InsertProdutoNota(ByVal sCodProd As String, _
                                              ByVal dPerDsc As Decimal, _
                                              ByVal dPerTri As Decimal, _
                                              ByVal dVlrBase As Decimal, _
                                              ByVal dVlrICMS As Decimal, _
                                              ByVal dVlrIpi As Decimal, _
                                              ByVal dVlrItem As Decimal, _
                                              ByVal dVlrLiq As Decimal, _
                                              ByVal dVlrSubs As Decimal, _
                                              ByVal IdeSeq As Integer, _
                                              ByVal sCnpj As String, _
                                              ByVal sCodTri As String, _
                                              ByVal sNroCfop As String, _
                                              ByVal sNroNota As String, _
                                              ByVal sDscProd As String, _
                                              ByVal dEntrada As Decimal, _
                                              ByVal dQtdEmb As Decimal, _
                                              ByVal dQtdPed As Decimal, _
                                              ByVal dVlrMVA As Decimal, _
                                              ByVal dVlrPmu As Decimal, _
                                              ByVal sCodUni As String, _
                                              ByVal sCodSit As String, _
                                              ByVal sFlgOpe As String, _
                                              ByVal sDtMov As String) As String

        Try
            ' The column list and the VALUES list pair up by position. dPerDsc fills
            ' VLR_DESC_TOTAL, dPerTri fills PER_TRIBUTACAO, dVlrPmu fills VLR_PMU and dQtdEmb
            ' fills QTD_EMBALAGEM. Each Decimal is turned into text with the current culture, and
            ' any comma is replaced by a period because SQL numeric literals use a period; under a
            ' comma culture, 1234,56 becomes 1234.56. FLG_MOVIMENTACAO is always written as 'N'.
            ' IdeSeq is an Integer, so it is joined into the text unquoted with no separator
            ' handling.
            Return " INSERT INTO TB_ITENS_MOVIMENTACAO ( " & Environment.NewLine & _
                            " NRO_CGCPF, " & Environment.NewLine & _
                            " NRO_MOVIMENTACAO, " & Environment.NewLine & _
                            " NRO_CFOP, " & Environment.NewLine & _
                            " COD_PRODUTO, " & Environment.NewLine & _
                            " QTD_PEDIDO, " & Environment.NewLine & _
                            " VLR_ITEM, " & Environment.NewLine & _
                            " VLR_DESC_TOTAL, " & Environment.NewLine & _
                            " VLR_BASE, " & Environment.NewLine & _
                            " VLR_SUBSTITUICAO, " & Environment.NewLine & _
                            " VLR_IPI, " & Environment.NewLine & _
                            " PER_TRIBUTACAO, " & Environment.NewLine & _
                            " COD_TRIBUTACAO, " & Environment.NewLine & _
                            " DSC_PRODUTO, " & Environment.NewLine & _
                            " COD_UNIDADE, " & Environment.NewLine & _
                            " COD_SITUACAO, " & Environment.NewLine & _
                            " VLR_LIQUIDO, " & Environment.NewLine & _
                            " VLR_ICMS, " & Environment.NewLine & _
                            " VLR_MVA, " & Environment.NewLine & _
                            " COD_LOJA, " & Environment.NewLine & _
                            " DTA_MOVIMENTACAO, " & Environment.NewLine & _
                            " FLG_MOVIMENTACAO, " & Environment.NewLine & _
                            " IDE_SEQFIS, " & Environment.NewLine & _
                            " FLG_OPERACAO, " & Environment.NewLine & _
                            " VLR_PMU, " & Environment.NewLine & _
                            " QTD_EMBALAGEM, " & Environment.NewLine & _
                            " DTA_ULT_ALTERACAO) " & Environment.NewLine & _
                            " VALUES ( " & Environment.NewLine & _
                            " @NROCNPJ, " & Environment.NewLine & _
                            " @NRONOTA, " & Environment.NewLine & _
                            " '" & SqlTexto(sNroCfop) & "', " & Environment.NewLine & _
                            " '" & SqlTexto(sCodProd) & "', " & Environment.NewLine & _
                            " " & dQtdPed.ToString.Replace(",", ".") & ", " & Environment.NewLine & _
                            " " & dVlrItem.ToString.Replace(",", ".") & "," & Environment.NewLine & _
                            " " & dPerDsc.ToString.Replace(",", ".") & ", " & Environment.NewLine & _
                            " " & dVlrBase.ToString.Replace(",", ".") & ", " & Environment.NewLine & _
                            " " & dVlrSubs.ToString.Replace(",", ".") & ", " & Environment.NewLine & _
                            " " & dVlrIpi.ToString.Replace(",", ".") & ", " & Environment.NewLine & _
                            " " & dPerTri.ToString.Replace(",", ".") & ", " & Environment.NewLine & _
                            " '" & SqlTexto(sCodTri) & "', " & Environment.NewLine & _
                            " '" & SqlTexto(sDscProd) & "', " & Environment.NewLine & _
                            " '" & SqlTexto(sCodUni) & "', " & Environment.NewLine & _
                            " '" & SqlTexto(sCodSit) & "', " & Environment.NewLine & _
                            " " & dVlrLiq.ToString.Replace(",", ".") & ", " & Environment.NewLine & _
                            " " & dVlrICMS.ToString.Replace(",", ".") & ", " & Environment.NewLine & _
                            " " & dVlrMVA.ToString.Replace(",", ".") & ", " & Environment.NewLine & _
                            " @CODLOJA, " & Environment.NewLine & _
                            " @DTAHRANOTA, " & Environment.NewLine & _
                            " 'N', " & Environment.NewLine & _
                            " " & IdeSeq & ", " & Environment.NewLine & _
                            " '" & SqlTexto(sFlgOpe) & "', " & Environment.NewLine & _
                            " " & dVlrPmu.ToString.Replace(",", ".") & ", " & Environment.NewLine & _
                            " " & dQtdEmb.ToString.Replace(",", ".") & ", " & Environment.NewLine & _
                            " GETDATE()) " & Environment.NewLine
        Catch ex As Exception
            ' As in InserirNota, a failure gives an empty string rather than a partial statement.
            Return String.Empty
        End Try
    End Function
    Public Shared Function SelectCFOP(ByVal stipo As String) As String
        Try
            ' TB_CFOP is joined with LEFT OUTER JOIN on IDE_CFOP, so an operation with no matching
            ' CFOP row is still returned, with COD_CFOP as NULL. There is no ORDER BY, so rows
            ' come back in whatever order the server produces.
            Return "SELECT TB_OPERACAO_FISCAL.COD_CLASSIFICACAO, " & Environment.NewLine & _
                        " TB_CFOP.COD_CFOP," & Environment.NewLine & _
                        " TB_OPERACAO_FISCAL.COD_TRIBUTACAO," & Environment.NewLine & _
                        " TB_OPERACAO_FISCAL.COD_SITUACAO," & Environment.NewLine & _
                        " TB_OPERACAO_FISCAL.FLG_TIPO_OPERACAO, " & Environment.NewLine & _
                        " TB_OPERACAO_FISCAL.FLG_OPERACAO, " & Environment.NewLine & _
                        " TB_OPERACAO_FISCAL.COD_ORIGEM, " & Environment.NewLine & _
                        " TB_OPERACAO_FISCAL.COD_MVA, " & Environment.NewLine & _
                        " TB_OPERACAO_FISCAL.PER_TRIBUTACAO, " & Environment.NewLine & _
                        " TB_OPERACAO_FISCAL.PER_SITUACAO, " & Environment.NewLine & _
                        " TB_OPERACAO_FISCAL.FLG_CGCPF, " & Environment.NewLine & _
                        " TB_OPERACAO_FISCAL.FLG_ESTADO, " & Environment.NewLine & _
                        " TB_OPERACAO_FISCAL.VLR_IPI, " & Environment.NewLine & _
                        " TB_OPERACAO_FISCAL.DSC_OPERACAO, " & Environment.NewLine & _
                        " TB_OPERACAO_FISCAL.FLG_DEFAULT, " & Environment.NewLine & _
                        " TB_OPERACAO_FISCAL.COD_PIS, " & Environment.NewLine & _
                        " TB_OPERACAO_FISCAL.FLG_PIS, " & Environment.NewLine & _
                        " TB_OPERACAO_FISCAL.COD_COFINS, " & Environment.NewLine & _
                        " TB_OPERACAO_FISCAL.FLG_COFINS" & Environment.NewLine & _
                        " FROM TB_OPERACAO_FISCAL " & Environment.NewLine & _
                        " LEFT OUTER JOIN TB_CFOP" & Environment.NewLine & _
                        " ON TB_CFOP.IDE_CFOP=TB_OPERACAO_FISCAL.IDE_CFOP" & Environment.NewLine & _
                        " WHERE TB_OPERACAO_FISCAL.COD_CLASSIFICACAO=@CODCLASSIFICACAO " & Environment.NewLine & _
                        " AND TB_OPERACAO_FISCAL.FLG_TIPO_OPERACAO='" & SqlTexto(stipo) & "' " & Environment.NewLine & _
                        " AND TB_OPERACAO_FISCAL.COD_LOJA=@CODLOJA"

        Catch ex As Exception
            ' Returns an empty string on failure, like the other builders.
            Return String.Empty
        End Try

    End Function
    ''' <summary>
    ''' Returns the lookup query for the other party of a note. sTipo 'F' searches TB_FABRICANTE,
    ''' 'C' searches TB_CLIENTE and 'L' searches TB_EMPRESAS; any other value gives an empty string.
    ''' The three branches alias their columns to the same names (DSC_FANTASIA, INSCRICAO_ESTADUAL,
    ''' NRO_CNPJ, UF), so a caller can read the result the same way whichever table was searched.
    ''' </summary>
    Public Shared Function SelectRelaciona(ByVal sTipo As String, ByVal sPesquisa As String) As String
        Try
            ' bNum and bCodAlter together choose one of three filters, and every branch uses the
            ' same choice: name prefix, exact code, or exact CNPJ/CPF.
            Dim bNum As Boolean = False
            Dim bCodAlter As Boolean = False

            ' If Publicas.objAUX.TestNumero accepts the search text, it is matched exactly. If it
            ' also has 11 or more characters, it is compared with the CNPJ/CPF column instead of
            ' the code column. So '123' is compared with the code column, an 11-digit value is
            ' compared with the CNPJ/CPF column, and 'ABC' becomes a name prefix search.
            If Publicas.objAUX.TestNumero(sPesquisa) Then
                bNum = True
                ' Len counts the untrimmed text, but the query uses Trim, so leading or trailing
                ' spaces count toward the 11-character limit. A 9-digit code with two trailing
                ' spaces is therefore searched as a CNPJ/CPF.
                If Len(sPesquisa) >= 11 Then
                    bCodAlter = True
                End If

            End If

            ' Each Case builds its own SELECT and returns it at once, so nothing after the Select
            ' Case runs on those paths.
            Select Case sTipo
                Case "F"
                    ' COD_FABRICANTE, DSC_FANTASIA and INSCRICAO_ESTADUAL already have the shared
                    ' names in this table; only CNPJCPF needs the alias NRO_CNPJ.
                    Dim sSql As String = "SELECT" & Environment.NewLine & _
                         " COD_FABRICANTE," & Environment.NewLine & _
                         " DSC_FANTASIA, " & Environment.NewLine & _
                         " INSCRICAO_ESTADUAL," & Environment.NewLine & _
                         " DSC_RAZAO, " & Environment.NewLine & _
                         " COD_TIPO_FABRICANTE," & Environment.NewLine & _
                         " FLAG_NOTA," & Environment.NewLine & _
                         " DSC_NOTA, " & Environment.NewLine & _
                         " (CNPJCPF) AS NRO_CNPJ," & Environment.NewLine & _
                         " UF " & Environment.NewLine & _
                         " FROM TB_FABRICANTE " & Environment.NewLine

                    ' All three manufacturer filters also require STATUS_FABRICANTE='A', so
                    ' manufacturers with any other status are never found.
                    If bNum Then
                        If bCodAlter Then
                            ' This is exact equality, so the stored CNPJCPF must be written
                            ' exactly like the trimmed search text.
                            sSql &= " WHERE" & Environment.NewLine & _
                                     " CNPJCPF='" & SqlTexto(Trim(sPesquisa)) & "' " & Environment.NewLine & _
                                     " AND STATUS_FABRICANTE='A'" & Environment.NewLine
                        Else
                            ' A shorter number is taken as the manufacturer code and compared as
                            ' quoted text, so '007' and '7' are different searches.
                            sSql &= " WHERE" & Environment.NewLine & _
                                    " COD_FABRICANTE='" & SqlTexto(Trim(sPesquisa)) & "' " & Environment.NewLine & _
                                    " AND STATUS_FABRICANTE='A'" & Environment.NewLine
                        End If
                    Else
                        ' Non-numeric text becomes a prefix search: 'ABC' turns into LIKE 'ABC%'
                        ' and matches names that start with ABC. SqlTexto only doubles quotes, so
                        ' a % or _ typed in the search keeps its LIKE meaning.
                        sSql &= " WHERE" & Environment.NewLine & _
                                " DSC_FANTASIA LIKE  '" & SqlTexto(Trim(sPesquisa)) & "%' " & Environment.NewLine & _
                                " AND STATUS_FABRICANTE='A'" & Environment.NewLine
                    End If

                    Return sSql

                ' Client search. TB_TIPO_CLIENTE is joined only to add DSC_TIPO_CLIENTE, and
                ' because the join is LEFT OUTER, clients whose type code has no match are still
                ' listed.
                Case "C"


                    ' NOME_FANTASIA is selected twice, once under its own name and once as
                    ' DSC_FANTASIA. INSC_ESTADUAL and CNPJ_CPF are renamed to the names the other
                    ' branches use.
                    Dim sSql As String = "SELECT" & Environment.NewLine & _
                        " TB_CLIENTE.COD_CLIENTE," & Environment.NewLine & _
                        " TB_CLIENTE.NOME_FANTASIA, " & Environment.NewLine & _
                        " (TB_CLIENTE.NOME_FANTASIA) AS DSC_FANTASIA," & Environment.NewLine & _
                        " (TB_CLIENTE.INSC_ESTADUAL) AS INSCRICAO_ESTADUAL," & Environment.NewLine & _
                        " TB_CLIENTE.RAZAO_SOCIAL, " & Environment.NewLine & _
                        " TB_CLIENTE.COD_TIPO_CLIENTE," & Environment.NewLine & _
                        " TB_TIPO_CLIENTE.DSC_TIPO_CLIENTE, " & Environment.NewLine & _
                        " TB_CLIENTE.STATUS_CLIENTE, " & Environment.NewLine & _
                        " (TB_CLIENTE.CNPJ_CPF) AS NRO_CNPJ," & Environment.NewLine & _
                        " TB_CLIENTE.UF " & Environment.NewLine & _
                        " FROM TB_CLIENTE " & Environment.NewLine & _
                        " LEFT OUTER JOIN TB_TIPO_CLIENTE" & Environment.NewLine & _
                        " ON TB_CLIENTE.COD_TIPO_CLIENTE=TB_TIPO_CLIENTE.COD_TIPO_CLIENTE" & Environment.NewLine

                    ' Same three-way choice as the manufacturer branch; each filter is also
                    ' limited to STATUS_CLIENTE='A'.
                    If bNum Then
                        If bCodAlter Then
                            sSql &= " WHERE" & Environment.NewLine & _
                                     " TB_CLIENTE.CNPJ_CPF='" & SqlTexto(Trim(sPesquisa)) & "' " & Environment.NewLine & _
                                     " AND TB_CLIENTE.STATUS_CLIENTE='A'" & Environment.NewLine
                        Else
                            sSql &= " WHERE" & Environment.NewLine & _
                                    " TB_CLIENTE.COD_CLIENTE='" & SqlTexto(Trim(sPesquisa)) & "' " & Environment.NewLine & _
                                    " AND TB_CLIENTE.STATUS_CLIENTE='A'" & Environment.NewLine
                        End If
                    Else
                        ' Prefix search on the client's NOME_FANTASIA. For example, 'SUPER'
                        ' matches every active client whose name starts with SUPER.
                        sSql &= " WHERE" & Environment.NewLine & _
                                " NOME_FANTASIA LIKE  '" & SqlTexto(Trim(sPesquisa)) & "%' " & Environment.NewLine & _
                                " AND TB_CLIENTE.STATUS_CLIENTE='A'" & Environment.NewLine

                    End If

                    Return sSql

                ' Store search. Unlike the manufacturer and client branches, it applies no status
                ' filter. Instead it always excludes the row whose COD_LOJA equals
                ' ProPublicas.sCodLoja.
                Case "L"

                    Dim sSql As String = "SELECT" & Environment.NewLine & _
                        " COD_LOJA," & Environment.NewLine & _
                        " DSC_LOJA, " & Environment.NewLine & _
                        " DSC_RAZAO_SOCIAL," & Environment.NewLine & _
                        " (DSC_INSCRICAO_ESTADUAL) AS INSCRICAO_ESTADUAL," & Environment.NewLine & _
                        " DSC_FANTASIA, " & Environment.NewLine & _
                        " FLAG_EMPRESA," & Environment.NewLine & _
                        " COD_RAMO, " & Environment.NewLine & _
                        " NRO_CNPJ," & Environment.NewLine & _
                        " UF " & Environment.NewLine & _
                        " FROM TB_EMPRESAS " & Environment.NewLine
                    ' The same numeric/length test picks NRO_CNPJ, COD_LOJA or a DSC_FANTASIA
                    ' prefix.
                    If bNum Then
                        If bCodAlter Then
                            sSql &= " WHERE" & Environment.NewLine & _
                                     " NRO_CNPJ='" & SqlTexto(Trim(sPesquisa)) & "' " & Environment.NewLine

                        Else
                            sSql &= " WHERE" & Environment.NewLine & _
                                    " COD_LOJA='" & SqlTexto(Trim(sPesquisa)) & "' " & Environment.NewLine
                        End If
                    Else
                        sSql &= " WHERE" & Environment.NewLine & _
                                " DSC_FANTASIA LIKE  '" & SqlTexto(Trim(sPesquisa)) & "%' " & Environment.NewLine
                    End If

                    ' This is appended after whichever WHERE the branch chose, so the exclusion is
                    ' ANDed with that filter. Every path of this branch writes a WHERE first, so
                    ' the leading AND always follows a condition.
                    sSql &= " AND  COD_LOJA<>'" & SqlTexto(ProPublicas.sCodLoja) & "' " & Environment.NewLine


                    Return sSql

                ' Any sTipo other than 'F', 'C' or 'L' returns an empty string, which looks the
                ' same to the caller as a failure.
                Case Else

                    Return String.Empty

            End Select

        Catch ex As Exception
            ' Returns an empty string when the number test or string building throws.
            Return String.Empty
        End Try
    End Function
    Public Shared Function SelectNota(ByVal btipo As Boolean, ByVal sTipo As String) As String
        Try

            ' Numeric columns are wrapped in ISNULL(...,0) under their own names, so the caller
            ' reads 0 instead of NULL for missing quantities and amounts; text and date columns
            ' come back as stored. The column list ends without a comma, so each sTipo branch
            ' below starts its extra columns with one.
            Dim sSql As String = "SELECT TB_NOTA.COD_LOJA," & Environment.NewLine & _
            " TB_NOTA.COD_RELACIONA," & Environment.NewLine & _
            " TB_NOTA.COD_FRETE," & Environment.NewLine & _
            " TB_NOTA.COD_MAQ," & Environment.NewLine & _
            " TB_NOTA.DSC_ADICIONAL," & Environment.NewLine & _
            " TB_NOTA.DSC_BAIRRO," & Environment.NewLine & _
            " TB_NOTA.DSC_COMPLEMENTO_TRANS," & Environment.NewLine & _
            " TB_NOTA.DSC_ENDERECO_TRANS," & Environment.NewLine & _
            " TB_NOTA.DSC_FANTASIA_TRANS," & Environment.NewLine & _
            " TB_NOTA.DSC_INSCRICAO_TRANS," & Environment.NewLine & _
            " TB_NOTA.DSC_MARCA_TRANS," & Environment.NewLine & _
            " TB_NOTA.DSC_MUNICIPIO_TRANS," & Environment.NewLine & _
            " TB_NOTA.DTA_EMISSAO," & Environment.NewLine & _
            " TB_NOTA.DTA_HRA_NOTA," & Environment.NewLine & _
            " TB_NOTA.DTA_VENCIMENTO," & Environment.NewLine & _
            " TB_NOTA.FLAG_SITUACAO," & Environment.NewLine & _
            " TB_NOTA.FLAG_RELACIONA," & Environment.NewLine & _
            " TB_NOTA.IDE_PEDIDO," & Environment.NewLine & _
            " TB_NOTA.IDE_NOTA," & Environment.NewLine & _
            " TB_NOTA.KEY_ELETRONICA," & Environment.NewLine & _
            " TB_NOTA.KEY_VALIDACAO," & Environment.NewLine & _
            " TB_NOTA.NRO_CEP," & Environment.NewLine & _
            " TB_NOTA.NRO_CFOP," & Environment.NewLine & _
            " TB_NOTA.NRO_CNPJ," & Environment.NewLine & _
            " TB_NOTA.NRO_CNPJ_TRANS," & Environment.NewLine & _
            " TB_NOTA.NRO_FONE_TRANS," & Environment.NewLine & _
            " TB_NOTA.NRO_MODELO," & Environment.NewLine & _
            " TB_NOTA.NRO_NOTA," & Environment.NewLine & _
            " TB_NOTA.NRO_PERIODO," & Environment.NewLine & _
            " TB_NOTA.NRO_SERIE," & Environment.NewLine & _
            " TB_NOTA.NRO_SSERIE," & Environment.NewLine & _
            " TB_NOTA.NRO_TRANS," & Environment.NewLine & _
            " TB_NOTA.PLC_VEICULO," & Environment.NewLine & _
            " ISNULL(TB_NOTA.QTA_PRODUTO,0) AS QTA_PRODUTO, " & Environment.NewLine & _
            " ISNULL(TB_NOTA.QTA_ITENS,0) AS QTA_ITENS," & Environment.NewLine & _
            " ISNULL(TB_NOTA.QTA_PARCELA,0) AS QTA_PARCELA," & Environment.NewLine & _
            " ISNULL(TB_NOTA.QTA_TRANS,0) AS QTA_TRANS," & Environment.NewLine & _
            " ISNULL(TB_NOTA.QTA_PESO_LIQUIDO,0) AS QTA_PESO_LIQUIDO," & Environment.NewLine & _
            " ISNULL(TB_NOTA.QTA_PESO_BRUTO,0) AS QTA_PESO_BRUTO," & Environment.NewLine & _
            " TB_NOTA.UF_NOTA," & Environment.NewLine & _
            " TB_NOTA.UF_TRANS," & Environment.NewLine & _
            " TB_NOTA.UF_ENDERECO," & Environment.NewLine & _
            " ISNULL(TB_NOTA.VLR_BASE,0) AS VLR_BASE," & Environment.NewLine & _
            " ISNULL(TB_NOTA.VLR_BASE_RETIDA,0) AS VLR_BASE_RETIDA," & Environment.NewLine & _
            " ISNULL(TB_NOTA.VLR_BRUTO,0) AS VLR_BRUTO," & Environment.NewLine & _
            " ISNULL(TB_NOTA.VLR_DESCONTO,0) AS VLR_DESCONTO," & Environment.NewLine & _
            " ISNULL(TB_NOTA.VLR_DESPESAS,0) AS VLR_DESPESAS," & Environment.NewLine & _
            " ISNULL(TB_NOTA.VLR_FRETE,0) AS VLR_FRETE," & Environment.NewLine & _
            " ISNULL(TB_NOTA.VLR_FRETE_TRANS,0) AS VLR_FRETE_TRANS," & Environment.NewLine & _
            " ISNULL(TB_NOTA.VLR_LIQUIDO,0) AS VLR_LIQUIDO," & Environment.NewLine & _
            " ISNULL(TB_NOTA.VLR_ICMS,0) AS VLR_ICMS," & Environment.NewLine & _
            " ISNULL(TB_NOTA.VLR_ISENTO,0) AS VLR_ISENTO," & Environment.NewLine & _
            " ISNULL(TB_NOTA.VLR_NOTA,0) AS VLR_NOTA," & Environment.NewLine & _
            " ISNULL(TB_NOTA.VLR_OUTROS,0) AS VLR_OUTROS," & Environment.NewLine & _
            " ISNULL(TB_NOTA.VLR_PARCELA,0) AS VLR_PARCELA," & Environment.NewLine & _
            " ISNULL(TB_NOTA.VLR_REPASSE,0) AS VLR_REPASSE," & Environment.NewLine & _
            " ISNULL(TB_NOTA.VLR_SUBSTITUICAO,0) AS VLR_SUBSTITUICAO," & Environment.NewLine & _
            " ISNULL(TB_NOTA.VLR_SEGU,0) AS VLR_SEGU," & Environment.NewLine & _
            " ISNULL(TB_NOTA.VLR_IPI, 0) AS VLR_IPI, " & _
            " ISNULL(TB_NOTA.VLR_DESCONTO_GERAL, 0) AS VLR_DESCONTO_GERAL, " & _
            "ISNULL(TB_NOTA.VLR_SUBSTITUIDO,0) AS VLR_SUBSTITUIDO," & Environment.NewLine & _
            " TB_NOTA.COD_USUARIO_SISTEMA," & Environment.NewLine & _
            " TB_NOTA.DTA_ULT_ALTERACAO" & Environment.NewLine
            ' Each branch adds a DESCRICAO column, an INSCRICAO_ESTADUAL column, the FROM clause
            ' with a LEFT OUTER JOIN on COD_RELACIONA, and the WHERE for the store and
            ' FLAG_RELACIONA. Because the join is LEFT OUTER, a note whose related row no longer
            ' exists is still listed, with DESCRICAO as NULL.
            Select Case sTipo
                Case "C"
                    ' Only the client branch wraps the state registration in ISNULL(...,''); the
                    ' manufacturer and store branches can return NULL in that column.
                    sSql &= ", (TB_CLIENTE.NOME_FANTASIA) AS DESCRICAO, " & Environment.NewLine & _
                            " ISNULL(TB_CLIENTE.INSC_ESTADUAL,'') AS INSCRICAO_ESTADUAL " & Environment.NewLine & _
                            " FROM TB_NOTA" & Environment.NewLine & _
                            " LEFT OUTER JOIN TB_CLIENTE ON" & Environment.NewLine & _
                            " TB_CLIENTE.COD_CLIENTE =TB_NOTA.COD_RELACIONA " & Environment.NewLine & _
                            " WHERE TB_NOTA.COD_LOJA=@CODLOJA AND " & Environment.NewLine & _
                            " TB_NOTA.FLAG_RELACIONA='C' " & Environment.NewLine
                ' Manufacturer notes are those with FLAG_RELACIONA 'F', joined to TB_FABRICANTE by
                ' COD_FABRICANTE.
                Case "F"
                    sSql &= ", (TB_FABRICANTE.DSC_FANTASIA) AS DESCRICAO," & Environment.NewLine & _
                            " TB_FABRICANTE.INSCRICAO_ESTADUAL" & Environment.NewLine & _
                            " FROM TB_NOTA" & Environment.NewLine & _
                            " LEFT OUTER JOIN TB_FABRICANTE ON" & Environment.NewLine & _
                            " TB_FABRICANTE.COD_FABRICANTE =TB_NOTA.COD_RELACIONA " & Environment.NewLine & _
                            " WHERE TB_NOTA.COD_LOJA=@CODLOJA  AND " & Environment.NewLine & _
                            " TB_NOTA.FLAG_RELACIONA='F' " & Environment.NewLine
                ' Store notes accept FLAG_RELACIONA 'L' or 'T', so both kinds appear in one list,
                ' joined to TB_EMPRESAS by COD_LOJA.
                Case "L"
                    sSql &= ", (TB_EMPRESAS.DSC_FANTASIA) AS DESCRICAO, " & Environment.NewLine & _
                            " (TB_EMPRESAS.DSC_INSCRICAO_ESTADUAL) AS INSCRICAO_ESTADUAL " & Environment.NewLine & _
                            " FROM TB_NOTA" & Environment.NewLine & _
                            " LEFT OUTER JOIN TB_EMPRESAS ON" & Environment.NewLine & _
                            " TB_EMPRESAS.COD_LOJA =TB_NOTA.COD_RELACIONA " & Environment.NewLine & _
                            " WHERE TB_NOTA.COD_LOJA=@CODLOJA AND " & Environment.NewLine & _
                            " TB_NOTA.FLAG_RELACIONA IN ('L','T')" & Environment.NewLine

            End Select
            ' Appended with AND because each branch above has already opened the WHERE clause.
            If btipo Then
                sSql &= " AND TB_NOTA.NRO_NOTA=@NRONOTA "
            End If
            ' The ORDER BY is the last clause, so any further filter has to be added before this
            ' line.
            sSql = sSql & " ORDER BY NRO_NOTA"

            Return sSql
        Catch ex As Exception
            ' Returns an empty string on failure, like the other builders.
            Return String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Returns the product search for one store. sCodLoja and sCodFab are written into the join
    ''' conditions. The search is by the alternative code of manufacturer sCodFab when bCodAlter is
    ''' True; by exact code for sTipo 'C' or exact description for 'D'; and, when sTipo is empty, by
    ''' code or description prefix depending on whether the text is numeric.
    ''' </summary>
    Public Shared Function SelectProduto(ByVal sCodLoja As String, _
                                          ByVal sPesquisa As String, _
                                          ByVal bCodAlter As Boolean, _
                                          ByVal sCodFab As String, _
                                          Optional ByVal sTipo As String = "") As String
        ' ISNULL supplies 0 for most quantities and prices but 1 for QTA_EMBALAGEM and
        ' PER_CONVERSOR, so those two never come back as 0 when unset.
        ' TB_PRODUTO_ESTOQUE.COD_PRODUTO repeats TB_PRODUTO_BASICO.COD_PRODUTO under the same
        ' column name, and PER_TRIBUTACAO is returned as TRIBUTACAO.
        Try

            ' TB_PRODUTO_ESTOQUE is joined only for the store in sCodLoja. TB_OPERACAO_FISCAL is
            ' joined only through rows with FLG_PRINCIPAL='S' for the product's classification in
            ' that store, TB_MVA through that operation's COD_MVA, and TB_CODIGO_ALTERNATIVO only
            ' for manufacturer sCodFab. If any of these joins finds more than one row, the product
            ' appears once per matching row.
            Dim sSql As String = "SELECT " & _
                                    " TB_PRODUTO_BASICO.COD_PRODUTO, " & _
                                    " TB_PRODUTO_BASICO.COD_LINHA_PRODUTO, " & _
                                    " TB_PRODUTO_BASICO.COD_ATRIBUTO_1, " & _
                                    " TB_PRODUTO_BASICO.COD_ATRIBUTO_2, " & _
                                    " TB_PRODUTO_BASICO.COD_FABRICANTE, " & _
                                    " TB_PRODUTO_BASICO.COD_UNIDADE, " & _
                                    " TB_PRODUTO_BASICO.DSC_PRODUTO, " & _
                                    " TB_PRODUTO_BASICO.DSC_TECNICO, " & _
                                    " TB_PRODUTO_BASICO.COD_GRUPO_PRODUTO, " & _
                                    " TB_PRODUTO_BASICO.COD_TIPO_PRODUTO, " & _
                                    " ISNULL(TB_PRODUTO_BASICO.QTA_INFO, 0) AS QTA_INFO, " & _
                                    " TB_PRODUTO_BASICO.DTA_ULT_ALTERACAO, " & _
                                    " TB_PRODUTO_BASICO.COD_CLASSIFICACAO, " & _
                                    " TB_PRODUTO_BASICO.FLAG_ARREDONDAMENTO, " & _
                                    " TB_PRODUTO_BASICO.FLAG_PROPRIO, " & _
                                    " TB_PRODUTO_BASICO.COD_UNIDADE_MEDIDA, " & _
                                    " TB_PRODUTO_ESTOQUE.COD_PRODUTO, " & _
                                    " TB_PRODUTO_ESTOQUE.COD_LOJA, " & _
                                    " TB_PRODUTO_ESTOQUE.DTA_COMPRA, " & _
                                    " TB_PRODUTO_ESTOQUE.DTA_ATUAL, " & _
                                    " TB_PRODUTO_ESTOQUE.DTA_VALIDADE, " & _
                                    " TB_PRODUTO_ESTOQUE.FLAG_MAXIMO, " & _
                                    " TB_PRODUTO_ESTOQUE.FLG_MARGEM, " & _
                                    " TB_PRODUTO_ESTOQUE.FLAG_KIT, " & _
                                    " ISNULL(TB_PRODUTO_ESTOQUE.PORCENTO_DESCONTO, 0) AS PORCENTO_DESCONTO, " & _
                                    " ISNULL(TB_PRODUTO_ESTOQUE.DESCONTO_MAXIMO,0) AS DESCONTO_MAXIMO, " & _
                                    " ISNULL(TB_PRODUTO_ESTOQUE.VALOR_PRECO_ANTERIOR,0) AS VALOR_PRECO_ANTERIOR, " & _
                                    " ISNULL(TB_PRODUTO_ESTOQUE.VALOR_VENDA, 0) AS VALOR_VENDA, " & _
                                    " ISNULL(TB_PRODUTO_ESTOQUE.VALOR_DESCONTO_1, 0) AS VALOR_DESCONTO_1, " & _
                                    " ISNULL(TB_PRODUTO_ESTOQUE.VALOR_COMPRA, 0) AS VALOR_COMPRA, " & _
                                    " TB_PRODUTO_ESTOQUE.COD_ENDERECO_PRODUTO, " & _
                                    " TB_OPERACAO_FISCAL.COD_SITUACAO, " & _
                                    " TB_PRODUTO_ESTOQUE.CURVA_ABCQ, " & _
                                    " TB_PRODUTO_ESTOQUE.CURVA_ABCV, " & _
                                    " TB_PRODUTO_ESTOQUE.CURVA_RANKQ, " & _
                                    " TB_PRODUTO_ESTOQUE.CURVA_RANKV, " & _
                                    " TB_PRODUTO_ESTOQUE.DTA_ESTOQUE_ZERADO, " & _
                                    " TB_PRODUTO_ESTOQUE.DTA_ULTIMA_COMPRA, " & _
                                    " TB_PRODUTO_ESTOQUE.DTA_ULTIMA_ENTRADA, " & _
                                    " TB_PRODUTO_ESTOQUE.DTA_ULTIMA_VENDA, " & _
                                    " TB_OPERACAO_FISCAL.COD_TRIBUTACAO, " & _
                                    " ISNULL(TB_OPERACAO_FISCAL.PER_TRIBUTACAO,0) AS TRIBUTACAO, " & _
                                    " TB_PRODUTO_ESTOQUE.FLAG_ENDERECO, " & _
                                    " ISNULL(TB_PRODUTO_ESTOQUE.QTA_DEMANDA_CALCULADA, 0) AS QTA_DEMANDA_CALCULADA, " & _
                                    " ISNULL(TB_PRODUTO_ESTOQUE.QTA_DEMANDA_INFORMADA, 0) AS QTA_DEMANDA_INFORMADA, " & _
                                    " ISNULL(TB_PRODUTO_ESTOQUE.QTA_EMPE, 0) AS QTA_EMPE, " & _
                                    " ISNULL(TB_PRODUTO_ESTOQUE.QTA_FALTA, 0) AS QTA_FALTA, " & _
                                    " ISNULL(TB_PRODUTO_ESTOQUE.QTA_ESTOQUE, 0) AS QTA_ESTOQUE, " & _
                                    " ISNULL(TB_PRODUTO_ESTOQUE.QTA_ESTOQUE_MINIMO, 0) AS QTA_ESTOQUE_MINIMO, " & _
                                    " ISNULL(TB_PRODUTO_ESTOQUE.QTA_PENDENTE, 0) AS QTA_PENDENTE, " & _
                                    " ISNULL(TB_PRODUTO_ESTOQUE.VALOR_PMU, 0) AS VALOR_PMU, " & _
                                    " ISNULL(TB_PRODUTO_ESTOQUE.VALOR_IPI,0) AS VALOR_IPI, " & _
                                    " TB_PRODUTO_ESTOQUE.COD_LOTE, " & _
                                    " TB_PRODUTO_ESTOQUE.FLAG_ETIQUETA, " & _
                                    " TB_PRODUTO_ESTOQUE.FLAG_CONTROLE, " & _
                                    " TB_PRODUTO_ESTOQUE.DTA_ALTERACAO_VALOR, " & _
                                    " TB_PRODUTO_ESTOQUE.DTA_ULT_ALTERACAO, " & _
                                    " ISNULL(TB_PRODUTO_ESTOQUE.QTA_EMBALAGEM,1) AS QTA_EMBALAGEM, " & _
                                    " TB_PRODUTO_ESTOQUE.PER_MARGEM, " & _
                                    " ISNULL(TB_PRODUTO_ESTOQUE.PER_CONVERSOR, 1) AS PER_CONVERSOR, " & _
                                    " TB_PRODUTO_ESTOQUE.STATUS_PRODUTO, " & _
                                    " TB_PRODUTO_DETALHE.DSC_DETALHE, " & _
                                    " TB_PRODUTO_DETALHE.DSC_OBS1, " & _
                                    " TB_PRODUTO_DETALHE.COD_DETALHE, " & _
                                    " TB_EMPRESAS.DSC_LOJA, " & _
                                    " TB_CODIGO_ALTERNATIVO.COD_ALTERNATIVO, " & _
                                    " ISNULL(TB_MVA.PER_ESTADUAL, 0 ) AS PER_ESTADUAL, " & _
                                    " ISNULL(TB_MVA.PER_INTER_ESTADUAL, 0) AS PER_INTER_ESTADUAL, " & _
                                    " TB_FABRICANTE.DSC_FANTASIA " & _
                                " FROM TB_PRODUTO_BASICO " & _
                                " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE ON " & _
                                " TB_PRODUTO_BASICO.COD_PRODUTO=TB_PRODUTO_ESTOQUE.COD_PRODUTO AND " & _
                                " TB_PRODUTO_ESTOQUE.COD_LOJA = '" & SqlTexto(Trim(sCodLoja)) & "' " & _
                                " LEFT OUTER JOIN TB_FABRICANTE ON " & _
                                " TB_FABRICANTE.COD_FABRICANTE=TB_PRODUTO_BASICO.COD_FABRICANTE " & _
                                " LEFT OUTER JOIN TB_PRODUTO_RELACIONA ON " & _
                                " TB_PRODUTO_BASICO.COD_PRODUTO = TB_PRODUTO_RELACIONA.COD_PRODUTO " & _
                                " LEFT OUTER JOIN TB_PRODUTO_DETALHE ON " & _
                                " TB_PRODUTO_RELACIONA.COD_DETALHE = TB_PRODUTO_DETALHE.COD_DETALHE " & _
                                " LEFT OUTER JOIN TB_EMPRESAS ON " & _
                                " TB_PRODUTO_ESTOQUE.COD_LOJA=TB_EMPRESAS.COD_LOJA " & _
                                " LEFT OUTER JOIN TB_OPERACAO_FISCAL ON " & _
                                " TB_OPERACAO_FISCAL.COD_CLASSIFICACAO = TB_PRODUTO_BASICO.COD_CLASSIFICACAO AND " & _
                                " TB_OPERACAO_FISCAL.FLG_PRINCIPAL = 'S' AND " & _
                                " TB_OPERACAO_FISCAL.COD_LOJA = TB_PRODUTO_ESTOQUE.COD_LOJA " & _
                                " LEFT OUTER JOIN TB_MVA ON " & _
                                " TB_MVA.COD_MVA = TB_OPERACAO_FISCAL.COD_MVA  AND " & _
                                " TB_MVA.COD_LOJA = TB_OPERACAO_FISCAL.COD_LOJA " & _
                                " LEFT OUTER JOIN TB_CODIGO_ALTERNATIVO ON " & _
                                " TB_PRODUTO_ESTOQUE.COD_PRODUTO = TB_CODIGO_ALTERNATIVO.COD_PRODUTO AND " & _
                                " TB_PRODUTO_ESTOQUE.COD_LOJA = TB_CODIGO_ALTERNATIVO.COD_LOJA AND " & _
                                " TB_CODIGO_ALTERNATIVO.COD_FABRICANTE = '" & SqlTexto(sCodFab) & "' "


            ' Every WHERE below also requires TB_PRODUTO_ESTOQUE.COD_LOJA to equal sCodLoja. As a
            ' result, products with no stock row in that store are dropped, even though the stock
            ' table is LEFT OUTER joined.
            If bCodAlter Then
                ' With bCodAlter, the search text is an alternative code. The join already limits
                ' TB_CODIGO_ALTERNATIVO to manufacturer sCodFab, so a code registered under
                ' another manufacturer is not found.
                sSql &= " WHERE " & _
                        " TB_CODIGO_ALTERNATIVO.COD_ALTERNATIVO = '" & SqlTexto(Trim(sPesquisa)) & "' " & _
                        " AND TB_PRODUTO_ESTOQUE.COD_LOJA = '" & SqlTexto(Trim(sCodLoja)) & "' "

            Else
                ' Without bCodAlter, sTipo chooses the filter; an empty sTipo, the default, keeps
                ' the free search.
                Select Case sTipo
                    Case ""
                        ' An empty sPesquisa lists every product with a stock row in the store.
                        ' The comparison uses the untrimmed text, so a search of only spaces is
                        ' not treated as empty here.
                        If sPesquisa <> "" Then
                            ' Text accepted by Publicas.objAUX.TestNumero is taken as an exact
                            ' product code: '123' gives COD_PRODUTO = '123'. Anything else is a
                            ' description prefix: 'PARAF' gives DSC_PRODUTO like 'PARAF%'.
                            If Publicas.objAUX.TestNumero(sPesquisa) Then
                                sSql &= " WHERE TB_PRODUTO_BASICO.COD_PRODUTO = '" & SqlTexto(Trim(sPesquisa)) & "' "
                            Else
                                sSql &= " WHERE DSC_PRODUTO like '" & SqlTexto(Trim(sPesquisa)) & "%' "
                            End If
                            ' The store condition follows both filters, so only products with a
                            ' stock row in sCodLoja are returned.
                            sSql &= " AND TB_PRODUTO_ESTOQUE.COD_LOJA = '" & SqlTexto(Trim(sCodLoja)) & "' "
                        Else
                            sSql &= " WHERE TB_PRODUTO_ESTOQUE.COD_LOJA = '" & SqlTexto(Trim(sCodLoja)) & "'"
                        End If
                    ' sTipo is upper-cased before matching, so 'c' and 'd' work like 'C' and 'D'.
                    ' An empty sTipo never reaches this point because Case "" takes it first.
                    Case Else
                        Select Case sTipo.ToUpper
                            Case "C"
                                ' Exact match on the product code, whether or not the text is
                                ' numeric.
                                sSql &= " WHERE  TB_PRODUTO_BASICO.COD_PRODUTO = '" & SqlTexto(Trim(sPesquisa)) & "' "
                            Case "D"
                                ' Exact equality on the full description, unlike the prefix search
                                ' used when sTipo is empty.
                                sSql &= " WHERE  TB_PRODUTO_BASICO.DSC_PRODUTO = '" & SqlTexto(Trim(sPesquisa)) & "' "
                        End Select

                        ' The store condition is added only if a WHERE has been written. The fixed
                        ' query text above contains no WHERE, so unless sCodFab itself contains
                        ' that word, this test is true exactly when 'C' or 'D' matched.
                        If sSql.IndexOf("WHERE") >= 0 Then
                            sSql &= " AND TB_PRODUTO_ESTOQUE.COD_LOJA = '" & SqlTexto(Trim(sCodLoja)) & "' "
                        End If

                End Select
            End If

            ' These closing filters apply to every path: only products whose stock row has
            ' STATUS_PRODUTO 'A' and FLAG_CONTROLE 'N' are listed, sorted by description. The
            ' leading AND expects a WHERE written above.
            sSql &= " AND STATUS_PRODUTO = 'A' AND  FLAG_CONTROLE='N' ORDER BY DSC_PRODUTO "

            Return sSql
        Catch ex As Exception
            ' Returns an empty string when building fails, including when the number test throws.
            Return String.Empty
        End Try
    End Function

    Public Shared Function SelectProdutoNota(ByVal sTipo As String, _
                                              ByVal sCodFab As String, _
                                              ByVal sMovTipo As String, _
                                              ByVal sFlgRel As String) As String
        Try
            ' As in the other selects, amounts and quantities come through ISNULL with 0, and
            ' QTD_EMBALAGEM with 1. The note's own ICMS is returned as VLR_ICMS_NOTA so it does
            ' not clash with the item's VLR_ICMS.
            Dim sSql As String = "SELECT " & Environment.NewLine & _
                                        " TB_ITENS_MOVIMENTACAO.COD_PRODUTO," & Environment.NewLine & _
                                        " TB_ITENS_MOVIMENTACAO.NRO_MOVIMENTACAO," & Environment.NewLine & _
                                        " TB_ITENS_MOVIMENTACAO.FLG_MOVIMENTACAO," & Environment.NewLine & _
                                        " TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO," & Environment.NewLine & _
                                        " TB_ITENS_MOVIMENTACAO.IDE_SEQFIS," & Environment.NewLine & _
                                        " TB_ITENS_MOVIMENTACAO.DSC_PRODUTO," & Environment.NewLine & _
                                        " ISNULL(TB_ITENS_MOVIMENTACAO.PER_DESC_1,0) AS PER_DESC_1," & Environment.NewLine & _
                                        " ISNULL(TB_ITENS_MOVIMENTACAO.PER_DESC_2,0) AS PER_DESC_2," & Environment.NewLine & _
                                        " ISNULL(TB_ITENS_MOVIMENTACAO.PER_DESC_3,0) AS PER_DESC_3," & Environment.NewLine & _
                                        " ISNULL(TB_ITENS_MOVIMENTACAO.VLR_DESC_1,0) AS VLR_DESC_1," & Environment.NewLine & _
                                        " ISNULL(TB_ITENS_MOVIMENTACAO.VLR_DESC_2,0) AS VLR_DESC_2," & Environment.NewLine & _
                                        " ISNULL(TB_ITENS_MOVIMENTACAO.VLR_DESC_3,0) AS VLR_DESC_3," & Environment.NewLine & _
                                        " ISNULL(TB_ITENS_MOVIMENTACAO.VLR_DESC_CAIXA,0) AS VLR_DESC_CAIXA," & Environment.NewLine & _
                                        " ISNULL(TB_ITENS_MOVIMENTACAO.VLR_DESC_TOTAL,0) AS VLR_DESC_TOTAL," & Environment.NewLine & _
                                        " TB_ITENS_MOVIMENTACAO.COD_VENDEDOR," & Environment.NewLine & _
                                        " ISNULL(TB_ITENS_MOVIMENTACAO.VLR_ITEM,0) AS VLR_ITEM," & Environment.NewLine & _
                                        " ISNULL(TB_ITENS_MOVIMENTACAO.VLR_LIQUIDO,0) AS VLR_LIQUIDO," & Environment.NewLine & _
                                        " ISNULL(TB_ITENS_MOVIMENTACAO.QTD_ESTOQUE,0) AS QTD_ESTOQUE," & Environment.NewLine & _
                                        " ISNULL(TB_ITENS_MOVIMENTACAO.QTD_ESTOQUE_ANTERIOR,0) AS QTD_ESTOQUE_ANTERIOR," & Environment.NewLine & _
                                        " ISNULL(TB_ITENS_MOVIMENTACAO.PER_REDUCAO,0) AS PER_REDUCAO," & Environment.NewLine & _
                                        " TB_ITENS_MOVIMENTACAO.NRO_CRM," & Environment.NewLine & _
                                        " TB_ITENS_MOVIMENTACAO.COD_OCORRENCIA_ESTOQUE," & Environment.NewLine & _
                                        " TB_ITENS_MOVIMENTACAO.FLG_PREMIO," & Environment.NewLine & _
                                        " TB_ITENS_MOVIMENTACAO.STS_ITEM_MOVIMENTACAO," & Environment.NewLine & _
                                        " TB_ITENS_MOVIMENTACAO.DIA_DURACAO," & Environment.NewLine & _
                                        " TB_ITENS_MOVIMENTACAO.DTA_DURACAO," & Environment.NewLine & _
                                        " TB_ITENS_MOVIMENTACAO.IDE_MAQUINA," & Environment.NewLine & _
                                        " ISNULL(TB_ITENS_MOVIMENTACAO.VLR_PMU,0) AS VLR_PMU," & Environment.NewLine & _
                                        " ISNULL(TB_ITENS_MOVIMENTACAO.VLR_COMPRA,0) AS VLR_COMPRA," & Environment.NewLine & _
                                        " ISNULL(TB_ITENS_MOVIMENTACAO.QTD_EMBALAGEM,1) AS QTD_EMBALAGEM," & Environment.NewLine & _
                                        " TB_ITENS_MOVIMENTACAO.DSC_CLASSIFICACAO," & Environment.NewLine & _
                                        " TB_ITENS_MOVIMENTACAO.NRO_CFOP," & Environment.NewLine & _
                                        " ISNULL(TB_ITENS_MOVIMENTACAO.VLR_IPI,0) AS VLR_IPI," & Environment.NewLine & _
                                        " TB_ITENS_MOVIMENTACAO.COD_TRIBUTACAO," & Environment.NewLine & _
                                        " TB_ITENS_MOVIMENTACAO.COD_UNIDADE," & Environment.NewLine & _
                                        " TB_ITENS_MOVIMENTACAO.COD_SITUACAO," & Environment.NewLine & _
                                        " ISNULL(TB_ITENS_MOVIMENTACAO.PER_TRIBUTACAO,0) AS PER_TRIBUTACAO," & Environment.NewLine & _
                                        " ISNULL(TB_ITENS_MOVIMENTACAO.PER_SITUACAO,0) AS PER_SITUACAO," & Environment.NewLine & _
                                        " ISNULL(TB_ITENS_MOVIMENTACAO.VLR_ICMS,0) AS VLR_ICMS," & Environment.NewLine & _
                                        " TB_ITENS_MOVIMENTACAO.COD_MVA," & Environment.NewLine & _
                                        " ISNULL(TB_ITENS_MOVIMENTACAO.VLR_MVA,0) AS VLR_MVA," & Environment.NewLine & _
                                        " TB_ITENS_MOVIMENTACAO.NRO_CGCPF," & Environment.NewLine & _
                                        " ISNULL(TB_ITENS_MOVIMENTACAO.QTD_ATENDIDO,0) AS QTD_ATENDIDO," & Environment.NewLine & _
                                        " ISNULL(TB_ITENS_MOVIMENTACAO.QTD_PEDIDO,0) AS QTD_PEDIDO," & Environment.NewLine & _
                                        " ISNULL(TB_ITENS_MOVIMENTACAO.QTD_RECEBIDO,0) AS QTD_RECEBIDO," & Environment.NewLine & _
                                        " TB_ITENS_MOVIMENTACAO.COD_ORIGEM," & Environment.NewLine & _
                                        " TB_ITENS_MOVIMENTACAO.FLG_CGCPF," & Environment.NewLine & _
                                        " TB_ITENS_MOVIMENTACAO.DSC_OPERACAO," & Environment.NewLine & _
                                        " TB_ITENS_MOVIMENTACAO.COD_PIS," & Environment.NewLine & _
                                        " TB_ITENS_MOVIMENTACAO.FLG_PIS," & Environment.NewLine & _
                                        " TB_ITENS_MOVIMENTACAO.COD_COFINS," & Environment.NewLine & _
                                        " TB_ITENS_MOVIMENTACAO.FLG_COFINS," & Environment.NewLine & _
                                        " TB_ITENS_MOVIMENTACAO.FLG_OPERACAO," & Environment.NewLine & _
                                        " ISNULL(TB_ITENS_MOVIMENTACAO.VLR_BASE,0) AS VLR_BASE," & Environment.NewLine & _
                                        " ISNULL(TB_ITENS_MOVIMENTACAO.VLR_SUBSTITUICAO,0) AS VLR_SUBSTITUICAO," & Environment.NewLine & _
                                        " TB_ITENS_MOVIMENTACAO.DTA_ULT_ALTERACAO," & Environment.NewLine & _
                                        " ISNULL(TB_NOTA.VLR_OUTROS,0) AS VLR_OUTROS," & Environment.NewLine & _
                                        " TB_NOTA.DTA_EMISSAO," & Environment.NewLine & _
                                        " TB_NOTA.IDE_NOTA," & Environment.NewLine & _
                                        " ISNULL(TB_NOTA.VLR_FRETE,0) AS VLR_FRETE," & Environment.NewLine & _
                                        " ISNULL(TB_NOTA.VLR_ISENTO,0) AS VLR_ISENTO," & Environment.NewLine & _
                                        " ISNULL(TB_NOTA.VLR_ICMS,0) AS VLR_ICMS_NOTA," & Environment.NewLine & _
                                        " ISNULL(TB_PRODUTO_ESTOQUE.QTA_ESTOQUE,0) AS QTA_ESTOQUE," & Environment.NewLine & _
                                        " TB_PRODUTO_ESTOQUE.FLAG_CONTROLE, " & Environment.NewLine & _
                                        " ISNULL(TB_MVA.PER_ESTADUAL, 0 ) AS PER_ESTADUAL, " & _
                                        " TB_PRODUTO_BASICO.COD_CLASSIFICACAO, " & _
                                        " ISNULL(TB_MVA.PER_INTER_ESTADUAL, 0) AS PER_INTER_ESTADUAL " & Environment.NewLine


            ' sTipo 'R' adds the alternative code column. It must be appended before the FROM, and
            ' the matching TB_CODIGO_ALTERNATIVO join below is added under the same condition so
            ' the column has a table to come from.
            Select Case sTipo
                Case "R"
                    sSql &= " , TB_CODIGO_ALTERNATIVO.COD_ALTERNATIVO" & Environment.NewLine
            End Select

            ' Items are matched to their note by number, store and calendar day. CONVERT style 112
            ' renders both dates as yyyymmdd text, so a note's DTA_HRA_NOTA joins to items on the
            ' same day even when the times of day differ.
            sSql &= " FROM TB_ITENS_MOVIMENTACAO " & Environment.NewLine & _
                    " LEFT OUTER JOIN TB_NOTA ON" & Environment.NewLine & _
                    " TB_NOTA.NRO_NOTA=TB_ITENS_MOVIMENTACAO.NRO_MOVIMENTACAO AND " & Environment.NewLine & _
                    " TB_NOTA.COD_LOJA=TB_ITENS_MOVIMENTACAO.COD_LOJA AND " & Environment.NewLine & _
                    " CONVERT(VARCHAR,TB_NOTA.DTA_HRA_NOTA,112) = CONVERT(VARCHAR,TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO,112) " & Environment.NewLine & _
                    " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE ON" & Environment.NewLine & _
                    " TB_PRODUTO_ESTOQUE.COD_PRODUTO=TB_ITENS_MOVIMENTACAO.COD_PRODUTO AND " & Environment.NewLine & _
                    " TB_PRODUTO_ESTOQUE.COD_LOJA=TB_ITENS_MOVIMENTACAO.COD_LOJA  " & Environment.NewLine & _
                    " LEFT OUTER JOIN TB_PRODUTO_BASICO ON" & Environment.NewLine & _
                    " TB_PRODUTO_BASICO.COD_PRODUTO=TB_ITENS_MOVIMENTACAO.COD_PRODUTO " & Environment.NewLine

            ' Joined only for 'R', and limited to the manufacturer in sCodFab, so each item gets
            ' only that manufacturer's alternative codes.
            Select Case sTipo
                Case "R"
                    sSql &= " LEFT OUTER JOIN TB_CODIGO_ALTERNATIVO ON " & _
                            " TB_ITENS_MOVIMENTACAO.COD_PRODUTO = TB_CODIGO_ALTERNATIVO.COD_PRODUTO AND " & _
                            " TB_ITENS_MOVIMENTACAO.COD_LOJA = TB_CODIGO_ALTERNATIVO.COD_LOJA AND " & _
                            " TB_CODIGO_ALTERNATIVO.COD_FABRICANTE = '" & SqlTexto(sCodFab) & "' "
            End Select

            ' TB_MVA is joined by the item's own COD_MVA and store. The WHERE compares
            ' DTA_MOVIMENTACAO with @DTAHRANOTA exactly, unlike the day-level join above, so the
            ' parameter must carry the same date and time the items were saved with.
            ' InsertProdutoNota writes @DTAHRANOTA into that column.
            sSql &= " LEFT OUTER JOIN TB_MVA ON " & Environment.NewLine & _
                            " TB_MVA.COD_MVA = TB_ITENS_MOVIMENTACAO.COD_MVA  AND " & Environment.NewLine & _
                            " TB_MVA.COD_LOJA = TB_ITENS_MOVIMENTACAO.COD_LOJA " & Environment.NewLine & _
                            " WHERE" & Environment.NewLine & _
                            " TB_ITENS_MOVIMENTACAO.NRO_MOVIMENTACAO=@NRONOTA AND" & Environment.NewLine & _
                            " TB_ITENS_MOVIMENTACAO.FLG_MOVIMENTACAO='" & SqlTexto(sMovTipo) & "' AND" & Environment.NewLine & _
                            " TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO=@DTAHRANOTA AND" & Environment.NewLine & _
                            " TB_ITENS_MOVIMENTACAO.COD_LOJA=@CODLOJA " & Environment.NewLine

            ' For 'V' nothing more is added, so items are returned even when no note row joined.
            ' Every other sTipo also requires the joined note to have IDE_NOTA = @IDENOTA and
            ' FLAG_RELACIONA = sFlgRel, which drops items with no matching note.
            Select Case sTipo
                Case "V"
                Case Else
                    ' COD_LOJA=@CODLOJA repeats a condition already in the WHERE above and does
                    ' not change the result.
                    sSql &= " AND TB_NOTA.IDE_NOTA=@IDENOTA AND" & Environment.NewLine & _
                            " TB_ITENS_MOVIMENTACAO.COD_LOJA=@CODLOJA AND" & Environment.NewLine & _
                            " TB_NOTA.FLAG_RELACIONA='" & SqlTexto(sFlgRel) & "' " & Environment.NewLine
            End Select
            ' IDE_SEQFIS returns items in the sequence they were numbered with, which
            ' InsertProdutoNota stores from its IdeSeq argument.
            sSql &= " ORDER BY IDE_SEQFIS"

            Return sSql
        Catch ex As Exception
            ' Returns an empty string on failure, like the other builders.
            Return String.Empty
        End Try
    End Function
    Public Shared Function SelectProdutoNota1(ByVal sTipo As String, _
                                            ByVal sCodFab As String, _
                                            ByVal sMovTipo As String, _
                                            ByVal sFlgRel As String) As String
        Try
            ' The column list is the same as SelectProdutoNota's, so callers can read either
            ' result with the same column names.
            Dim sSql As String = "SELECT " & Environment.NewLine & _
                                        " TB_ITENS_MOVIMENTACAO.COD_PRODUTO," & Environment.NewLine & _
                                        " TB_ITENS_MOVIMENTACAO.NRO_MOVIMENTACAO," & Environment.NewLine & _
                                        " TB_ITENS_MOVIMENTACAO.FLG_MOVIMENTACAO," & Environment.NewLine & _
                                        " TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO," & Environment.NewLine & _
                                        " TB_ITENS_MOVIMENTACAO.IDE_SEQFIS," & Environment.NewLine & _
                                        " TB_ITENS_MOVIMENTACAO.DSC_PRODUTO," & Environment.NewLine & _
                                        " ISNULL(TB_ITENS_MOVIMENTACAO.PER_DESC_1,0) AS PER_DESC_1," & Environment.NewLine & _
                                        " ISNULL(TB_ITENS_MOVIMENTACAO.PER_DESC_2,0) AS PER_DESC_2," & Environment.NewLine & _
                                        " ISNULL(TB_ITENS_MOVIMENTACAO.PER_DESC_3,0) AS PER_DESC_3," & Environment.NewLine & _
                                        " ISNULL(TB_ITENS_MOVIMENTACAO.VLR_DESC_1,0) AS VLR_DESC_1," & Environment.NewLine & _
                                        " ISNULL(TB_ITENS_MOVIMENTACAO.VLR_DESC_2,0) AS VLR_DESC_2," & Environment.NewLine & _
                                        " ISNULL(TB_ITENS_MOVIMENTACAO.VLR_DESC_3,0) AS VLR_DESC_3," & Environment.NewLine & _
                                        " ISNULL(TB_ITENS_MOVIMENTACAO.VLR_DESC_CAIXA,0) AS VLR_DESC_CAIXA," & Environment.NewLine & _
                                        " ISNULL(TB_ITENS_MOVIMENTACAO.VLR_DESC_TOTAL,0) AS VLR_DESC_TOTAL," & Environment.NewLine & _
                                        " TB_ITENS_MOVIMENTACAO.COD_VENDEDOR," & Environment.NewLine & _
                                        " ISNULL(TB_ITENS_MOVIMENTACAO.VLR_ITEM,0) AS VLR_ITEM," & Environment.NewLine & _
                                        " ISNULL(TB_ITENS_MOVIMENTACAO.VLR_LIQUIDO,0) AS VLR_LIQUIDO," & Environment.NewLine & _
                                        " ISNULL(TB_ITENS_MOVIMENTACAO.QTD_ESTOQUE,0) AS QTD_ESTOQUE," & Environment.NewLine & _
                                        " ISNULL(TB_ITENS_MOVIMENTACAO.QTD_ESTOQUE_ANTERIOR,0) AS QTD_ESTOQUE_ANTERIOR," & Environment.NewLine & _
                                        " ISNULL(TB_ITENS_MOVIMENTACAO.PER_REDUCAO,0) AS PER_REDUCAO," & Environment.NewLine & _
                                        " TB_ITENS_MOVIMENTACAO.NRO_CRM," & Environment.NewLine & _
                                        " TB_ITENS_MOVIMENTACAO.COD_OCORRENCIA_ESTOQUE," & Environment.NewLine & _
                                        " TB_ITENS_MOVIMENTACAO.FLG_PREMIO," & Environment.NewLine & _
                                        " TB_ITENS_MOVIMENTACAO.STS_ITEM_MOVIMENTACAO," & Environment.NewLine & _
                                        " TB_ITENS_MOVIMENTACAO.DIA_DURACAO," & Environment.NewLine & _
                                        " TB_ITENS_MOVIMENTACAO.DTA_DURACAO," & Environment.NewLine & _
                                        " TB_ITENS_MOVIMENTACAO.IDE_MAQUINA," & Environment.NewLine & _
                                        " ISNULL(TB_ITENS_MOVIMENTACAO.VLR_PMU,0) AS VLR_PMU," & Environment.NewLine & _
                                        " ISNULL(TB_ITENS_MOVIMENTACAO.VLR_COMPRA,0) AS VLR_COMPRA," & Environment.NewLine & _
                                        " ISNULL(TB_ITENS_MOVIMENTACAO.QTD_EMBALAGEM,1) AS QTD_EMBALAGEM," & Environment.NewLine & _
                                        " TB_ITENS_MOVIMENTACAO.DSC_CLASSIFICACAO," & Environment.NewLine & _
                                        " TB_ITENS_MOVIMENTACAO.NRO_CFOP," & Environment.NewLine & _
                                        " ISNULL(TB_ITENS_MOVIMENTACAO.VLR_IPI,0) AS VLR_IPI," & Environment.NewLine & _
                                        " TB_ITENS_MOVIMENTACAO.COD_TRIBUTACAO," & Environment.NewLine & _
                                        " TB_ITENS_MOVIMENTACAO.COD_UNIDADE," & Environment.NewLine & _
                                        " TB_ITENS_MOVIMENTACAO.COD_SITUACAO," & Environment.NewLine & _
                                        " ISNULL(TB_ITENS_MOVIMENTACAO.PER_TRIBUTACAO,0) AS PER_TRIBUTACAO," & Environment.NewLine & _
                                        " ISNULL(TB_ITENS_MOVIMENTACAO.PER_SITUACAO,0) AS PER_SITUACAO," & Environment.NewLine & _
                                        " ISNULL(TB_ITENS_MOVIMENTACAO.VLR_ICMS,0) AS VLR_ICMS," & Environment.NewLine & _
                                        " TB_ITENS_MOVIMENTACAO.COD_MVA," & Environment.NewLine & _
                                        " ISNULL(TB_ITENS_MOVIMENTACAO.VLR_MVA,0) AS VLR_MVA," & Environment.NewLine & _
                                        " TB_ITENS_MOVIMENTACAO.NRO_CGCPF," & Environment.NewLine & _
                                        " ISNULL(TB_ITENS_MOVIMENTACAO.QTD_ATENDIDO,0) AS QTD_ATENDIDO," & Environment.NewLine & _
                                        " ISNULL(TB_ITENS_MOVIMENTACAO.QTD_PEDIDO,0) AS QTD_PEDIDO," & Environment.NewLine & _
                                        " ISNULL(TB_ITENS_MOVIMENTACAO.QTD_RECEBIDO,0) AS QTD_RECEBIDO," & Environment.NewLine & _
                                        " TB_ITENS_MOVIMENTACAO.COD_ORIGEM," & Environment.NewLine & _
                                        " TB_ITENS_MOVIMENTACAO.FLG_CGCPF," & Environment.NewLine & _
                                        " TB_ITENS_MOVIMENTACAO.DSC_OPERACAO," & Environment.NewLine & _
                                        " TB_ITENS_MOVIMENTACAO.COD_PIS," & Environment.NewLine & _
                                        " TB_ITENS_MOVIMENTACAO.FLG_PIS," & Environment.NewLine & _
                                        " TB_ITENS_MOVIMENTACAO.COD_COFINS," & Environment.NewLine & _
                                        " TB_ITENS_MOVIMENTACAO.FLG_COFINS," & Environment.NewLine & _
                                        " TB_ITENS_MOVIMENTACAO.FLG_OPERACAO," & Environment.NewLine & _
                                        " ISNULL(TB_ITENS_MOVIMENTACAO.VLR_BASE,0) AS VLR_BASE," & Environment.NewLine & _
                                        " ISNULL(TB_ITENS_MOVIMENTACAO.VLR_SUBSTITUICAO,0) AS VLR_SUBSTITUICAO," & Environment.NewLine & _
                                        " TB_ITENS_MOVIMENTACAO.DTA_ULT_ALTERACAO," & Environment.NewLine & _
                                        " ISNULL(TB_NOTA.VLR_OUTROS,0) AS VLR_OUTROS," & Environment.NewLine & _
                                        " TB_NOTA.DTA_EMISSAO," & Environment.NewLine & _
                                        " TB_NOTA.IDE_NOTA," & Environment.NewLine & _
                                        " ISNULL(TB_NOTA.VLR_FRETE,0) AS VLR_FRETE," & Environment.NewLine & _
                                        " ISNULL(TB_NOTA.VLR_ISENTO,0) AS VLR_ISENTO," & Environment.NewLine & _
                                        " ISNULL(TB_NOTA.VLR_ICMS,0) AS VLR_ICMS_NOTA," & Environment.NewLine & _
                                        " ISNULL(TB_PRODUTO_ESTOQUE.QTA_ESTOQUE,0) AS QTA_ESTOQUE," & Environment.NewLine & _
                                        " TB_PRODUTO_ESTOQUE.FLAG_CONTROLE, " & Environment.NewLine & _
                                        " ISNULL(TB_MVA.PER_ESTADUAL, 0 ) AS PER_ESTADUAL, " & _
                                        " TB_PRODUTO_BASICO.COD_CLASSIFICACAO, " & _
                                        " ISNULL(TB_MVA.PER_INTER_ESTADUAL, 0) AS PER_INTER_ESTADUAL " & Environment.NewLine


            ' As in SelectProdutoNota, 'R' adds COD_ALTERNATIVO here and the matching join below.
            Select Case sTipo
                Case "R"
                    sSql &= " , TB_CODIGO_ALTERNATIVO.COD_ALTERNATIVO" & Environment.NewLine
            End Select

            ' This is exact equality on DTA_EMISSAO, so any difference in the time part stops the
            ' match. The note columns then come back NULL, or 0 where ISNULL applies.
            sSql &= " FROM TB_ITENS_MOVIMENTACAO " & Environment.NewLine & _
                    " LEFT OUTER JOIN TB_NOTA ON" & Environment.NewLine & _
                    " TB_NOTA.NRO_NOTA=TB_ITENS_MOVIMENTACAO.NRO_MOVIMENTACAO AND " & Environment.NewLine & _
                    " TB_NOTA.COD_LOJA=TB_ITENS_MOVIMENTACAO.COD_LOJA AND " & Environment.NewLine & _
                    " TB_NOTA.DTA_EMISSAO = TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO " & Environment.NewLine & _
                    " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE ON" & Environment.NewLine & _
                    " TB_PRODUTO_ESTOQUE.COD_PRODUTO=TB_ITENS_MOVIMENTACAO.COD_PRODUTO AND " & Environment.NewLine & _
                    " TB_PRODUTO_ESTOQUE.COD_LOJA=TB_ITENS_MOVIMENTACAO.COD_LOJA  " & Environment.NewLine & _
                    " LEFT OUTER JOIN TB_PRODUTO_BASICO ON" & Environment.NewLine & _
                    " TB_PRODUTO_BASICO.COD_PRODUTO=TB_ITENS_MOVIMENTACAO.COD_PRODUTO " & Environment.NewLine

            Select Case sTipo
                Case "R"
                    sSql &= " LEFT OUTER JOIN TB_CODIGO_ALTERNATIVO ON " & _
                            " TB_ITENS_MOVIMENTACAO.COD_PRODUTO = TB_CODIGO_ALTERNATIVO.COD_PRODUTO AND " & _
                            " TB_ITENS_MOVIMENTACAO.COD_LOJA = TB_CODIGO_ALTERNATIVO.COD_LOJA AND " & _
                            " TB_CODIGO_ALTERNATIVO.COD_FABRICANTE = '" & SqlTexto(sCodFab) & "' "
            End Select

            ' Filters items by @DTAEMISSAO, so rows are found only when the items'
            ' DTA_MOVIMENTACAO equals the value passed in that parameter.
            sSql &= " LEFT OUTER JOIN TB_MVA ON " & Environment.NewLine & _
                            " TB_MVA.COD_MVA = TB_ITENS_MOVIMENTACAO.COD_MVA  AND " & Environment.NewLine & _
                            " TB_MVA.COD_LOJA = TB_ITENS_MOVIMENTACAO.COD_LOJA " & Environment.NewLine & _
                            " WHERE" & Environment.NewLine & _
                            " TB_ITENS_MOVIMENTACAO.NRO_MOVIMENTACAO=@NRONOTA AND" & Environment.NewLine & _
                            " TB_ITENS_MOVIMENTACAO.FLG_MOVIMENTACAO='" & SqlTexto(sMovTipo) & "' AND" & Environment.NewLine & _
                            " TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO=@DTAEMISSAO AND" & Environment.NewLine & _
                            " TB_ITENS_MOVIMENTACAO.COD_LOJA=@CODLOJA " & Environment.NewLine

            ' 'V' again skips the note-level filter; every other value needs @IDENOTA and matches
            ' FLAG_RELACIONA against sFlgRel.
            Select Case sTipo
                Case "V"
                Case Else
                    sSql &= " AND TB_NOTA.IDE_NOTA=@IDENOTA AND" & Environment.NewLine & _
                            " TB_ITENS_MOVIMENTACAO.COD_LOJA=@CODLOJA AND" & Environment.NewLine & _
                            " TB_NOTA.FLAG_RELACIONA='" & SqlTexto(sFlgRel) & "' " & Environment.NewLine
            End Select
            sSql &= " ORDER BY IDE_SEQFIS"

            Return sSql
        Catch ex As Exception
            ' Returns an empty string on failure, like the other builders.
            Return String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Returns a batch that turns enforcement of the foreign key
    ''' TB_ITENS_CONTROLADO_TB_ITENS_MOVIMENTACAO_FK on (bAtiva True) or off (bAtiva False). No
    ''' return type is declared, so the result is typed Object and holds the String built here.
    ''' </summary>
    Public Shared Function AtivaCheck(ByVal bAtiva As Boolean)
        Try

            If bAtiva Then
                ' IF EXISTS against SYS.OBJECTS makes the batch do nothing when no object of that
                ' name exists. CHECK CONSTRAINT turns enforcement back on for later inserts and
                ' updates, without checking rows that changed while it was off.
                Return " IF EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME  = 'TB_ITENS_CONTROLADO_TB_ITENS_MOVIMENTACAO_FK') " & Environment.NewLine & _
                                " BEGIN " & Environment.NewLine & _
                                "      ALTER TABLE TB_ITENS_CONTROLADO " & Environment.NewLine & _
                                "         CHECK CONSTRAINT TB_ITENS_CONTROLADO_TB_ITENS_MOVIMENTACAO_FK " & Environment.NewLine & _
                                " END " & Environment.NewLine

            Else
                ' NOCHECK CONSTRAINT stops SQL Server enforcing the key for later changes. The
                ' setting is stored with the table, not the session, so it stays off until the
                ' True form of this batch is run.
                Return " IF EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME  = 'TB_ITENS_CONTROLADO_TB_ITENS_MOVIMENTACAO_FK') " & Environment.NewLine & _
                                " BEGIN " & Environment.NewLine & _
                                "      ALTER TABLE TB_ITENS_CONTROLADO " & Environment.NewLine & _
                                "         NOCHECK CONSTRAINT TB_ITENS_CONTROLADO_TB_ITENS_MOVIMENTACAO_FK " & Environment.NewLine & _
                                " END " & Environment.NewLine
            End If
        Catch ex As Exception
            ' Unlike the other builders, a failure here is rethrown with the method name added in
            ' front of the message. Only the message is kept; the original exception is not
            ' attached as InnerException.
            Throw New Exception("AtivaCheck" & Environment.NewLine & _
                                 ex.Message)
        End Try
    End Function
    Public Shared Function UpDateNota(ByVal sCodFab As String) As String
        Try

            ' sCodFab must be the code currently stored in COD_RELACIONA, since the new code goes
            ' through @CODRELACIONA; if they differ, no row matches. Columns missing from the SET
            ' list, such as COD_LOJA, FLAG_SITUACAO and FLAG_RELACIONA, keep their stored values.
            Return "UPDATE" & Environment.NewLine & _
                               " TB_NOTA SET" & Environment.NewLine & _
                               " COD_RELACIONA=@CODRELACIONA," & Environment.NewLine & _
                               " NRO_CNPJ=@NROCNPJ," & Environment.NewLine & _
                               " DTA_EMISSAO=@DTAEMISSAO," & Environment.NewLine & _
                               " DTA_HRA_NOTA=@DTAHRANOTA ," & Environment.NewLine & _
                               " NRO_NOTA=@NRONOTA," & Environment.NewLine & _
                               " NRO_SERIE=@NROSERIE," & Environment.NewLine & _
                               " NRO_MODELO=@NROMODELO," & Environment.NewLine & _
                               " UF_NOTA=@UFNOTA," & Environment.NewLine & _
                               " VLR_BASE=@VLRBASE," & Environment.NewLine & _
                               " VLR_ISENTO=@VLRISENTO," & Environment.NewLine & _
                               " VLR_ICMS=@VLRICMS," & Environment.NewLine & _
                               " VLR_BRUTO=@VLRBRUTO," & Environment.NewLine & _
                               " VLR_REPASSE=@VLRREPASSE," & Environment.NewLine & _
                               " VLR_LIQUIDO=@VLRLIQUIDO," & Environment.NewLine & _
                               " VLR_DESCONTO=@VLRDESCONTO," & Environment.NewLine & _
                               " VLR_BASE_RETIDA=@VLRBASERETIDA," & Environment.NewLine & _
                               " VLR_SUBSTITUICAO=@VLRSUBSTITUICAO," & Environment.NewLine & _
                               " VLR_SUBSTITUIDO=@VLRSUBSTITUIDO," & Environment.NewLine & _
                               " VLR_NOTA=@VLRNOTA," & Environment.NewLine & _
                               " VLR_OUTROS=@VLROUTROS," & Environment.NewLine & _
                               " VLR_FRETE_TRANS=@VLRFRETETRANS," & Environment.NewLine & _
                               " COD_FRETE=@CODFRETE," & Environment.NewLine & _
                               " DSC_ENDERECO_TRANS=@DSCENDERECOTRANS," & Environment.NewLine & _
                               " DSC_FANTASIA_TRANS=@DSCFANTASIATRANS," & Environment.NewLine & _
                               " DSC_INSCRICAO_TRANS=@DSCINSCRICAOTRANS," & Environment.NewLine & _
                               " DSC_MARCA_TRANS=@DSCMARCATRANS," & Environment.NewLine & _
                               " DSC_MUNICIPIO_TRANS=@DSCMUNICIPIOTRANS," & Environment.NewLine & _
                               " VLR_FRETE=@VLRFRETE," & Environment.NewLine & _
                               " QTA_ITENS=@QTAITENS," & Environment.NewLine & _
                               " QTA_PRODUTO=@QTAPRODUTO," & Environment.NewLine & _
                               " QTA_TRANS=@QTATRANS," & Environment.NewLine & _
                               " QTA_PESO_BRUTO=@QTAPESOBRUTO," & Environment.NewLine & _
                               " QTA_PESO_LIQUIDO=@QTAPESOLIQUIDO," & Environment.NewLine & _
                               " UF_ENDERECO=@UFENDERECO," & Environment.NewLine & _
                               " UF_TRANS=@UFTRANS," & Environment.NewLine & _
                               " NRO_CFOP=@NROCFOP," & Environment.NewLine & _
                               " NRO_CNPJ_TRANS=@NROCNPJTRANS," & Environment.NewLine & _
                               " NRO_TRANS=@NROTRANS," & Environment.NewLine & _
                               " PLC_VEICULO=@PLCVEICULO," & Environment.NewLine & _
                               " COD_USUARIO_SISTEMA=@CODUSUARIO," & Environment.NewLine & _
                               " DSC_ADICIONAL=@DSCADICIONAL," & Environment.NewLine & _
                               " VLR_IPI=@VLRIPI," & Environment.NewLine & _
                               " VLR_DESCONTO_GERAL=@VLRDESCONTOGERAL," & Environment.NewLine & _
                               " KEY_ELETRONICA=@KEYELETRONICA," & Environment.NewLine & _
                               " DTA_ULT_ALTERACAO=GETDATE()" & Environment.NewLine & _
                               " WHERE " & Environment.NewLine & _
                               " NRO_NOTA=@NRONOTAANT AND" & Environment.NewLine & _
                               " DTA_HRA_NOTA=@DTAHRAANT AND" & Environment.NewLine & _
                               " IDE_NOTA=@IDENOTA AND" & Environment.NewLine & _
                               " COD_RELACIONA='" & SqlTexto(sCodFab) & "' AND" & Environment.NewLine & _
                               " COD_LOJA=@CODLOJA" & Environment.NewLine

        Catch ex As Exception
            ' Returns an empty string on failure, like the other builders.
            Return String.Empty
        End Try
    End Function
    Public Shared Function UpDateItensMov(ByVal sCodProd As String, _
                                        ByVal dPerDsc As Decimal, _
                                        ByVal dPerTri As Decimal, _
                                        ByVal dVlrBase As Decimal, _
                                        ByVal dVlrICMS As Decimal, _
                                        ByVal dVlrIpi As Decimal, _
                                        ByVal dVlrItem As Decimal, _
                                        ByVal dVlrLiq As Decimal, _
                                        ByVal dVlrSubs As Decimal, _
                                        ByVal IdeSeq As Integer, _
                                        ByVal sCodTri As String, _
                                        ByVal sNroCfop As String, _
                                        ByVal sflgMov As String, _
                                        ByVal sCst As String) As String


        Try


            ' Commission rows are matched on the exact previous date and time in @DTAHRAANT, so
            ' they follow the item only if they were stored with that same value. IdeSeq is
            ' written between quotes in all three statements.
            Dim sSql As String = " UPDATE" & Environment.NewLine & _
                                " TB_ITENS_COMISSAO SET" & Environment.NewLine & _
                                " NRO_MOVIMENTACAO=@NRONOTA," & Environment.NewLine & _
                                " DTA_MOVIMENTACAO=@DTAHRANOTA," & Environment.NewLine & _
                                " DTA_ULT_ALTERACAO=GETDATE()" & Environment.NewLine & _
                                " WHERE  NRO_MOVIMENTACAO=@NRONOTAANT AND" & Environment.NewLine & _
                                " DTA_MOVIMENTACAO=@DTAHRAANT AND" & Environment.NewLine & _
                                " FLG_MOVIMENTACAO='" & SqlTexto(sflgMov) & "' AND" & Environment.NewLine & _
                                " IDE_SEQFIS='" & IdeSeq & "' AND" & Environment.NewLine & _
                                " COD_PRODUTO='" & SqlTexto(sCodProd) & "' AND" & Environment.NewLine & _
                                " COD_LOJA=@CODLOJA" & Environment.NewLine

            ' This statement does not touch DTA_ULT_ALTERACAO. It runs before the
            ' TB_ITENS_MOVIMENTACAO update, so for a moment these rows hold the new number while
            ' the item row still holds the old one. AtivaCheck toggles the constraint named after
            ' these two tables.
            sSql &= " UPDATE" & Environment.NewLine & _
                               " TB_ITENS_CONTROLADO SET" & Environment.NewLine & _
                               " NRO_MOVIMENTACAO=@NRONOTA," & Environment.NewLine & _
                               " DTA_MOVIMENTACAO=@DTAHRANOTA " & Environment.NewLine & _
                               " WHERE  NRO_MOVIMENTACAO=@NRONOTAANT AND" & Environment.NewLine & _
                               " DTA_MOVIMENTACAO=@DTAHRAANT AND" & Environment.NewLine & _
                               " FLG_MOVIMENTACAO='" & SqlTexto(sflgMov) & "' AND" & Environment.NewLine & _
                               " IDE_SEQFIS='" & IdeSeq & "' AND" & Environment.NewLine & _
                               " COD_PRODUTO='" & SqlTexto(sCodProd) & "' AND" & Environment.NewLine & _
                               " COD_LOJA=@CODLOJA" & Environment.NewLine


            ' Here the old date is compared by calendar day, with CONVERT style 112 on both sides,
            ' not exactly as in the two statements above. So an item saved with a different time
            ' on the same day still matches. As in InsertProdutoNota, dPerDsc is written to
            ' VLR_DESC_TOTAL and decimals get the comma-to-period swap; sCst goes to COD_SITUACAO.
            sSql &= " UPDATE" & Environment.NewLine & _
                               " TB_ITENS_MOVIMENTACAO SET" & Environment.NewLine & _
                               " VLR_DESC_TOTAL=" & dPerDsc.ToString.Replace(",", ".") & "," & Environment.NewLine & _
                               " VLR_LIQUIDO=" & dVlrLiq.ToString.Replace(",", ".") & "," & Environment.NewLine & _
                               " COD_TRIBUTACAO='" & SqlTexto(sCodTri) & "'," & Environment.NewLine & _
                               " PER_TRIBUTACAO=" & dPerTri.ToString.Replace(",", ".") & "," & Environment.NewLine & _
                               " VLR_ICMS=" & dVlrICMS.ToString.Replace(",", ".") & "," & Environment.NewLine & _
                               " VLR_IPI=" & dVlrIpi.ToString.Replace(",", ".") & "," & Environment.NewLine & _
                               " VLR_ITEM=" & dVlrItem.ToString.Replace(",", ".") & "," & Environment.NewLine & _
                               " VLR_BASE=" & dVlrBase.ToString.Replace(",", ".") & "," & Environment.NewLine & _
                               " NRO_CFOP='" & SqlTexto(sNroCfop) & "'," & Environment.NewLine & _
                               " VLR_SUBSTITUICAO=" & dVlrSubs.ToString.Replace(",", ".") & "," & Environment.NewLine & _
                               " COD_SITUACAO = '" & SqlTexto(sCst) & "'," & Environment.NewLine & _
                               " NRO_MOVIMENTACAO=@NRONOTA," & Environment.NewLine & _
                               " DTA_MOVIMENTACAO=@DTAHRANOTA," & Environment.NewLine & _
                               " NRO_CGCPF=@NROCNPJ," & Environment.NewLine & _
                               " DTA_ULT_ALTERACAO=GETDATE()" & Environment.NewLine & _
                               " WHERE  NRO_MOVIMENTACAO=@NRONOTAANT AND" & Environment.NewLine & _
                               " CONVERT(VARCHAR,DTA_MOVIMENTACAO,112) = CONVERT(VARCHAR,@DTAHRAANT,112) AND" & Environment.NewLine & _
                               " FLG_MOVIMENTACAO='" & SqlTexto(sflgMov) & "' AND" & Environment.NewLine & _
                               " IDE_SEQFIS='" & IdeSeq & "' AND" & Environment.NewLine & _
                               " COD_PRODUTO='" & SqlTexto(sCodProd) & "' AND" & Environment.NewLine & _
                               " COD_LOJA=@CODLOJA" & Environment.NewLine

            ' The three statements are separated only by line breaks. SQL Server runs them in
            ' order as one batch, and no transaction is opened here.
            Return sSql

        Catch ex As Exception
            ' Returns an empty string on failure, like the other builders.
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Doubles every single quote so that a value placed between quotes in the SQL stays one string
    ''' literal. For example, D'AGUA becomes D''AGUA, which the server reads back as D'AGUA. It does
    ''' not change values placed outside quotes or LIKE wildcards such as % and _.
    ''' </summary>
    Private Shared Function SqlTexto(ByVal sValor As String) As String
        Return Replace(sValor, "'", "''")
    End Function

End Class
