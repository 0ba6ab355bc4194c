' Builds SQL command text for maintaining manufacturers and their related data: searches, inserts,
' updates and deactivation of manufacturer rows, FTP and e-mail transfer settings, the records and
' fields of a file layout, a postal-code lookup and financial titles. No function runs anything;
' each only returns a string for a caller to execute. Some queries embed values as quoted literals
' passed through Literal, and others contain @-named placeholders that the caller must bind before
' running. Layout records are numbered per FTP entry and layout flag, and deleting one record
' leaves a gap that AlteraRegistro closes one record at a time. Where a builder has a Try, its
' Catch turns a failure into an empty string.
Imports Auxiliares

''' <summary>
''' Holds no fields and has only Shared members, so calls share no state and need no instance.
''' </summary>
Public Class CommandFabricante

    ''' <summary>
    ''' Returns one of four SELECT shapes chosen by cTipo: "A" lists manufacturers linked to one
    ''' product, "B" looks a manufacturer up by CNPJCPF, "C" reads the full record with state and
    ''' type descriptions, and "S" reads a short record. Matching on cTipo ignores case, so "c"
    ''' behaves like "C". Any other letter leaves the result at String.Empty. sCodProduto is used
    ''' only by "A" and bPessoas only by "C".
    ''' </summary>
    Public Shared Function Fabricante(ByVal sPesquisa As String, ByVal cTipo As Char, Optional ByVal sCodProduto As String = "", Optional ByVal bPessoas As Boolean = False) As String
        ' Chooses between an exact match on the manufacturer code and a prefix match on the
        ' fantasy name in cases "A", "C" and "S"; case "B" ignores it.
        Dim bCodigo As Boolean = False
        ' Gives an unmatched cTipo an empty result instead of Nothing, so callers can test for
        ' String.Empty in every failure path.
        Fabricante = String.Empty

        Try
            ' Only the True result of Publicas.objAUX.TestNumero for the search text switches the
            ' WHERE clause to the code column; anything else falls back to the name prefix.
            If Publicas.objAUX.TestNumero(sPesquisa) Then bCodigo = True
            Select Case cTipo.ToString.ToUpper
                Case "A"
                    ' Starts from TB_PRODUTO_FORNECEDOR so every product link row is listed even
                    ' when no TB_FABRICANTE row matches; such rows carry NULL fantasy and
                    ' corporate names.
                    Fabricante = " SELECT " & _
                                 " TB_FABRICANTE.COD_FABRICANTE, " & _
                                 " TB_FABRICANTE.DSC_FANTASIA, " & _
                                 " TB_FABRICANTE.DSC_RAZAO, " & _
                                 " TB_PRODUTO_FORNECEDOR.COD_PRODUTO, " & _
                                 " TB_PRODUTO_FORNECEDOR.STATUS_PROFAB " & _
                                 " FROM TB_PRODUTO_FORNECEDOR " & _
                                 " LEFT OUTER JOIN TB_FABRICANTE ON " & _
                                 " TB_FABRICANTE.COD_FABRICANTE = TB_PRODUTO_FORNECEDOR.COD_FABRICANTE "
                    ' Example: if TestNumero accepts "123", the filter becomes COD_FABRICANTE =
                    ' '123'; for "Abc " the text is trimmed and the filter becomes DSC_FANTASIA
                    ' LIKE 'Abc%', matching every name that starts with Abc.
                    If bCodigo Then
                        Fabricante += " WHERE " & _
                                      " TB_PRODUTO_FORNECEDOR.COD_FABRICANTE = '" & Literal(Trim(sPesquisa)) & "' "
                    Else
                        Fabricante += " WHERE " & _
                                      " TB_FABRICANTE.DSC_FANTASIA LIKE '" & Literal(Trim(sPesquisa)) & "%' "
                    End If
                    ' The product filter is always added, so an empty sCodProduto produces
                    ' COD_PRODUTO = '' rather than dropping the condition.
                    Fabricante += " AND TB_PRODUTO_FORNECEDOR.COD_PRODUTO = '" & Literal(Trim(sCodProduto)) & "' "
                    ' Excludes product links whose manufacturer code is blank; SQL Server ignores
                    ' trailing spaces when comparing, so an empty code is excluded as well.
                    Fabricante += " AND TB_PRODUTO_FORNECEDOR.COD_FABRICANTE <> ' ' "
                Case "B"
                    ' Searches only by the exact trimmed CNPJCPF text, with no prefix match,
                    ' whatever TestNumero would say about the input.
                    Fabricante = " SELECT " & _
                                 " DSC_FANTASIA, " & _
                                 " CNPJCPF " & _
                                 " FROM TB_FABRICANTE " & _
                                 " WHERE " & _
                                 " CNPJCPF = '" & Literal(Trim(sPesquisa)) & "' "
                    Fabricante += " AND COD_FABRICANTE <> ' ' "
                Case "C"
                    ' Joins TB_UF and TB_TIPO_FABRICANTE with outer joins so a manufacturer with
                    ' an unknown state or type is still returned, with DSC_UF or
                    ' DSC_TIPO_FABRICANTE as NULL.
                    Fabricante = " SELECT " & _
                                  " TB_FABRICANTE.COD_FABRICANTE, " & _
                                  " TB_FABRICANTE.COD_INTERNO, " & _
                                  " TB_FABRICANTE.DSC_BAIRRO, " & _
                                  " TB_FABRICANTE.DSC_ESPECIALISTA, " & _
                                  " TB_FABRICANTE.DSC_ENDERECO, " & _
                                  " TB_FABRICANTE.DSC_FANTASIA, " & _
                                  " TB_FABRICANTE.DSC_MUNICIPIO, " & _
                                  " TB_FABRICANTE.DSC_RAZAO, " & _
                                  " TB_FABRICANTE.COD_ORGAO, " & _
                                  " TB_FABRICANTE.COD_ORGAOUF, " & _
                                  " TB_FABRICANTE.NRO_CEP, " & _
                                  " TB_FABRICANTE.CNPJCPF, " & _
                                  " TB_FABRICANTE.INSCRICAO_ESTADUAL, " & _
                                  " TB_FABRICANTE.DTA_VALIDADE, " & _
                                  " TB_FABRICANTE.DDD_FAX, " & _
                                  " TB_FABRICANTE.NRO_FAX, " & _
                                  " TB_FABRICANTE.DDD_TELEFONE, " & _
                                  " TB_FABRICANTE.NRO_TELEFONE, " & _
                                  " TB_FABRICANTE.STATUS_FABRICANTE, " & _
                                  " TB_FABRICANTE.COD_TIPO_FABRICANTE, " & _
                                  " TB_FABRICANTE.FLAG_PRECO, " & _
                                  " TB_FABRICANTE.FLAG_CADASTRO, " & _
                                  " TB_FABRICANTE.FLAG_PEDIDO, " & _
                                  " TB_FABRICANTE.FLAG_NOTA, " & _
                                  " TB_FABRICANTE.FLAG_SISTEMA_PRECO, " & _
                                  " TB_FABRICANTE.FLAG_SISTEMA_PEDIDO, " & _
                                  " TB_FABRICANTE.FLAG_SISTEMA_NOTA, " & _
                                  " TB_FABRICANTE.DSC_PRECO, " & _
                                  " TB_FABRICANTE.DSC_PRECO, " & _
                                  " TB_FABRICANTE.DSC_PEDIDO_PROGRAMA, " & _
                                  " TB_FABRICANTE.DSC_PEDIDO_ENVIAR, " & _
                                  " TB_FABRICANTE.DSC_NOTA, " & _
                                  " TB_FABRICANTE.DSC_PEDIDO_RECEBER, " & _
                                  " TB_FABRICANTE.DDD_CELULAR, " & _
                                  " TB_FABRICANTE.NRO_CELULAR," & _
                                  " TB_FABRICANTE.NRO_AGENCIA, " & _
                                  " TB_FABRICANTE.NRO_CONTA, " & _
                                  " TB_FABRICANTE.DSC_EMAIL, " & _
                                  " TB_FABRICANTE.DSC_SITE, " & _
                                  " TB_FABRICANTE.UF, " & _
                                  " TB_FABRICANTE.NRO_BANCO, " & _
                                  " TB_FABRICANTE.FLAG_CONSIGNADO, " & _
                                  " TB_FABRICANTE.FLAG_ESTOQUE, " & _
                                  " TB_TIPO_FABRICANTE.DSC_TIPO_FABRICANTE, " & _
                                  " TB_FABRICANTE.FLAG_PEDIDO_TXT, " & vbCrLf & _
                                  " TB_FABRICANTE.DSC_PARAMETRO_ENVIAR, " & vbCrLf & _
                                  " TB_FABRICANTE.DSC_PARAMETRO_RECEBER, " & vbCrLf & _
                                  " TB_UF.DSC_UF " & _
                                  " FROM TB_FABRICANTE " & _
                                  " LEFT OUTER JOIN TB_UF ON " & _
                                  " TB_UF.UF = TB_FABRICANTE.UF " & _
                                  " LEFT OUTER JOIN TB_TIPO_FABRICANTE ON " & _
                                  " TB_FABRICANTE.COD_TIPO_FABRICANTE =  TB_TIPO_FABRICANTE.COD_TIPO_FABRICANTE"
                    ' The WHERE is added only after both joins, so the code and name filters apply
                    ' to the joined rows.
                    If bCodigo Then
                        Fabricante += " WHERE " & _
                                      " TB_FABRICANTE.COD_FABRICANTE = '" & Literal(Trim(sPesquisa)) & "' "
                    Else
                        Fabricante += " WHERE " & _
                                      " TB_FABRICANTE.DSC_FANTASIA LIKE '" & Literal(Trim(sPesquisa)) & "%' "
                    End If
                    Fabricante += " AND COD_FABRICANTE <> ' ' "
                    ' bPessoas splits the same table into two lists: True keeps only type codes
                    ' 'O' and 'C', False keeps everything else.
                    If bPessoas Then
                        Fabricante += " AND TB_FABRICANTE.COD_TIPO_FABRICANTE IN ('O','C')  "
                    Else
                        ' Under NOT IN a row whose COD_TIPO_FABRICANTE is NULL yields unknown and
                        ' is dropped, so manufacturers with no type appear in neither list.
                        Fabricante += " AND TB_FABRICANTE.COD_TIPO_FABRICANTE NOT IN ('O','C')  "
                    End If
                Case "S"
                    ' Returns only the identity, document, invoice-related and state columns,
                    ' using the same code or name-prefix search as case "C" but with no type
                    ' filter.
                    Fabricante = " SELECT " & _
                                 " COD_FABRICANTE, " & _
                                 " DSC_FANTASIA, " & _
                                 " DSC_RAZAO, " & _
                                 " CNPJCPF, " & _
                                 " FLAG_NOTA, " & _
                                 " DSC_NOTA, " & _
                                 " UF, " & _
                                 " INSCRICAO_ESTADUAL " & _
                                 " FROM TB_FABRICANTE "
                    If bCodigo Then
                        Fabricante += " WHERE " & _
                                      " COD_FABRICANTE = '" & Literal(Trim(sPesquisa)) & "' "
                    Else
                        Fabricante += " WHERE " & _
                                      " DSC_FANTASIA LIKE '" & Literal(Trim(sPesquisa)) & "%' "
                    End If
                    ' Applies the same blank-code exclusion as the other cases.
                    Fabricante += " AND COD_FABRICANTE <> ' ' "
            End Select
        Catch ex As Exception
            ' Any exception while building the text yields an empty string instead of a partial
            ' query.
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Finds a manufacturer by its internal code within one manufacturer type, with both values
    ''' inserted as quoted literals. Unlike Fabricante, the inputs are not trimmed, so surrounding
    ''' spaces become part of the match. There is no Try, so a failure propagates to the caller.
    ''' </summary>
    Public Shared Function CodigoInterno(ByVal sCodInt As String, ByVal sCodTipoFab As String) As String
        ' TOP 1 returns at most one row even if several manufacturers share the same type and
        ' internal code.
        CodigoInterno = " SELECT TOP 1 " & vbCrLf & _
                        " COD_FABRICANTE, " & vbCrLf & _
                        " DSC_FANTASIA, " & vbCrLf & _
                        " CNPJCPF " & vbCrLf & _
                        " FROM TB_FABRICANTE " & vbCrLf & _
                        " WHERE " & vbCrLf & _
                        " COD_TIPO_FABRICANTE = '" & Literal(sCodTipoFab) & "' AND " & vbCrLf & _
                        " COD_INTERNO = '" & Literal(sCodInt) & "'"
    End Function

    Public Shared Function InsertFabricante() As String
        Try
            ' Column and value lists pair up by position, so a column added to one list needs its
            ' value at the same place in the other. STATUS_FABRICANTE is fixed at 'A' for new rows
            ' and DTA_ULT_ALTERACAO is stamped by the server with GETDATE().
            InsertFabricante = "Insert into tb_fabricante ( " & _
                           " COD_FABRICANTE, " & _
                           " DSC_FANTASIA, " & _
                           " COD_TIPO_FABRICANTE, " & _
                           " DSC_RAZAO, " & _
                           " COD_INTERNO, " & _
                           " DSC_ESPECIALISTA, " & _
                           " DDD_FAX, " & _
                           " NRO_FAX, " & _
                           " DDD_TELEFONE, " & _
                           " NRO_TELEFONE, " & _
                           " DDD_CELULAR, " & _
                           " NRO_CELULAR, " & _
                           " NRO_BANCO, " & _
                           " NRO_CONTA, " & _
                           " NRO_AGENCIA, " & _
                           " CNPJCPF, " & _
                           " INSCRICAO_ESTADUAL, " & _
                           " COD_ORGAO, " & _
                           " COD_ORGAOUF, " & _
                           " DSC_ENDERECO, " & _
                           " DSC_BAIRRO, " & _
                           " NRO_CEP, " & _
                           " DSC_MUNICIPIO, " & _
                           " UF, " & _
                           " DSC_EMAIL, " & _
                           " DSC_SITE, " & _
                           " STATUS_FABRICANTE, " & _
                           " FLAG_PRECO, " & _
                           " FLAG_CADASTRO, " & _
                           " FLAG_SISTEMA_PRECO, " & _
                           " DSC_PRECO, " & _
                           " FLAG_PEDIDO, " & _
                           " FLAG_SISTEMA_PEDIDO, " & _
                           " DSC_PEDIDO_ENVIAR, " & _
                           " DSC_PEDIDO_RECEBER, " & _
                           " FLAG_NOTA, " & _
                           " DSC_NOTA, " & _
                           " FLAG_CONSIGNADO, " & _
                           " FLAG_SISTEMA_NOTA, " & _
                           " DSC_PEDIDO_PROGRAMA, " & _
                           " DTA_ULT_ALTERACAO, " & _
                           " FLAG_ESTOQUE, " & _
                           " FLAG_PEDIDO_TXT, " & _
                           " DSC_PARAMETRO_ENVIAR, " & _
                           " DSC_PARAMETRO_RECEBER " & _
                           " ) Values ( " & _
                           " @CODFABRICANTE, " & _
                           " @DSCFANTASIA, " & _
                           " @CODTIPOFABRICANTE, " & _
                           " @DSCRAZAO, " & _
                           " @CODINTERNO, " & _
                           " @DSCESPECIALISTA, " & _
                           " @DDDFAX, " & _
                           " @NROFAX, " & _
                           " @DDDTELEFONE, " & _
                           " @NROTELEFONE, " & _
                           " @DDDCELULAR, " & _
                           " @NROCELULAR, " & _
                           " @NROBANCO, " & _
                           " @NROCONTA, " & _
                           " @NROAGENCIA, " & _
                           " @CNPJ, " & _
                           " @INSCRICAOESTADUAL, " & _
                           " @CODORGAO, " & _
                           " @CODORGAOUF, " & _
                           " @DSCENDERECO, " & _
                           " @DSCBAIRRO, " & _
                           " @NROCEP, " & _
                           " @DSCMUNICIPIO, " & _
                           " @CODUF, " & _
                           " @DSCEMAIL, " & _
                           " @DSCSITE, " & _
                           " 'A', " & _
                           " @FLAGPRECO, " & _
                           " @FLAGCADASTRO, " & _
                           " @FLAGSISTEMAPRECO, " & _
                           " @DSCPRECO, " & _
                           " @FLAGPEDIDO, " & _
                           " @FLAGSISTEMAPEDIDO, " & _
                           " @DSCPEDIDOENVIAR, " & _
                           " @DSCPEDIDORECEBER, " & _
                           " @FLAGNOTA, " & _
                           " @DSCNOTA, " & _
                           " @FLAGCONSIGNADO, " & _
                           " @FLAGSISTEMANOTA, " & _
                           " @DSCPEDIDOPROGRAMA," & _
                           " GETDATE(), " & _
                           " @FLAGESTOQUE, " & _
                           " @FLAGPEDIDOTXT, " & _
                           " @DSCPARAMETROENVIAR, " & _
                           " @DSCPARAMETRORECEBER" & _
                           ") "

        Catch ex As Exception
            ' Returns an empty string if building the text fails.
            Return String.Empty
        End Try
    End Function

    Public Shared Function UpdateFabricante() As String
        Try
            ' STATUS_FABRICANTE is not in the SET list, so editing a manufacturer never changes
            ' its status; only DesativarFabricante does. The code itself appears only in WHERE and
            ' cannot be changed here.
            UpdateFabricante = " UPDATE TB_FABRICANTE SET " & _
                               " DSC_FANTASIA = @DSCFANTASIA, " & _
                               " COD_TIPO_FABRICANTE = @CODTIPOFABRICANTE, " & _
                               " DSC_RAZAO = @DSCRAZAO, " & _
                               " COD_INTERNO = @CODINTERNO, " & _
                               " DSC_ESPECIALISTA = @DSCESPECIALISTA, " & _
                               " DDD_FAX = @DDDFAX, " & _
                               " NRO_FAX = @NROFAX, " & _
                               " DDD_TELEFONE = @DDDTELEFONE, " & _
                               " NRO_TELEFONE = @NROTELEFONE, " & _
                               " DDD_CELULAR = @DDDCELULAR, " & _
                               " NRO_CELULAR = @NROCELULAR, " & _
                               " NRO_BANCO = @NROBANCO, " & _
                               " NRO_CONTA = @NROCONTA, " & _
                               " NRO_AGENCIA = @NROAGENCIA, " & _
                               " CNPJCPF = @CNPJ, " & _
                               " INSCRICAO_ESTADUAL = @INSCRICAOESTADUAL, " & _
                               " COD_ORGAO = @CODORGAO, " & _
                               " COD_ORGAOUF = @CODORGAOUF, " & _
                               " DSC_ENDERECO = @DSCENDERECO, " & _
                               " DSC_BAIRRO = @DSCBAIRRO, " & _
                               " NRO_CEP = @NROCEP, " & _
                               " DSC_MUNICIPIO = @DSCMUNICIPIO, " & _
                               " UF = @CODUF, " & _
                               " DSC_EMAIL = @DSCEMAIL, " & _
                               " DSC_SITE = @DSCSITE, " & _
                               " FLAG_PRECO = @FLAGPRECO, " & _
                               " FLAG_CADASTRO = @FLAGCADASTRO, " & _
                               " FLAG_SISTEMA_PRECO = @FLAGSISTEMAPRECO, " & _
                               " DSC_PRECO = @DSCPRECO, " & _
                               " FLAG_PEDIDO = @FLAGPEDIDO, " & _
                               " FLAG_SISTEMA_PEDIDO = @FLAGSISTEMAPEDIDO, " & _
                               " DSC_PEDIDO_ENVIAR = @DSCPEDIDOENVIAR, " & _
                               " DSC_PEDIDO_RECEBER = @DSCPEDIDORECEBER, " & _
                               " DSC_NOTA = @DSCNOTA, " & _
                               " FLAG_NOTA = @FLAGNOTA, " & _
                               " FLAG_CONSIGNADO = @FLAGCONSIGNADO, " & _
                               " FLAG_SISTEMA_NOTA =  @FLAGSISTEMANOTA, " & _
                               " DSC_PEDIDO_PROGRAMA = @DSCPEDIDOPROGRAMA, " & _
                               " DTA_ULT_ALTERACAO=GETDATE(), " & _
                               " FLAG_ESTOQUE = @FLAGESTOQUE, " & _
                               " FLAG_PEDIDO_TXT = @FLAGPEDIDOTXT, " & _
                               " DSC_PARAMETRO_ENVIAR = @DSCPARAMETROENVIAR, " & _
                               " DSC_PARAMETRO_RECEBER = @DSCPARAMETRORECEBER " & _
                               " WHERE " & _
                               " COD_FABRICANTE = @CODFABRICANTE "
        Catch ex As Exception
            ' Returns an empty string if building the text fails.
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Has no As clause, so the string is returned typed as Object.
    ''' </summary>
    Public Shared Function DesativarFabricante()
        Try
            ' Despite the name, the new status comes from the bound @STATUS value, so the same
            ' text can set any status; the change time is refreshed on every call.
            DesativarFabricante = " UPDATE TB_FABRICANTE SET " & vbCrLf & _
                                  " STATUS_FABRICANTE = @STATUS, " & vbCrLf & _
                                  " DTA_ULT_ALTERACAO = GETDATE() " & vbCrLf & _
                                  " WHERE " & vbCrLf & _
                                  " COD_FABRICANTE = @CODFABRICANTE " & vbCrLf
        Catch ex As Exception
            ' Returns an empty string if building the text fails.
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Lists product lines ordered by description, optionally narrowed to one line code.
    ''' </summary>
    Public Shared Function LinhaProduto(ByVal sCodLinha As String) As String
        Try
            LinhaProduto = " SELECT " & _
                           " COD_LINHA_PRODUTO, " & _
                           " DSC_LINHA_PRODUTO, " & _
                           " PER_DESCONTO, " & _
                           " FLAG_DESCONTO " & _
                           " FROM TB_LINHA_PRODUTO "
            ' VB treats Nothing as equal to String.Empty in this comparison, so both Nothing and
            ' "" list every product line.
            If sCodLinha <> String.Empty Then
                LinhaProduto += " WHERE " & _
                                " COD_LINHA_PRODUTO = '" & Literal(sCodLinha) & "'"
            End If
            ' ORDER BY is appended after the optional WHERE so the clauses stay in valid SQL
            ' order.
            LinhaProduto += " ORDER BY DSC_LINHA_PRODUTO "

        Catch ex As Exception
            ' Returns an empty string if building the text fails.
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Returns the next free record number for one FTP entry and layout flag, bound through four
    ''' parameters.
    ''' </summary>
    Public Shared Function MaxRegistro() As String
        Try
            ' ISNULL turns the empty set into 0, so a layout with no records yields 1; records 1,
            ' 2 and 3 yield 4. The gap left by a deletion is not reused unless AlteraRegistro has
            ' closed it.
            MaxRegistro = " SELECT " & _
                          " (ISNULL(MAX(QTA_REGISTRO),0) + 1) AS QTA_MAX " & _
                          " FROM TB_ARQUIVO_LAYOUT " & _
                          " LEFT OUTER JOIN TB_ARQUIVO_FTP ON " & _
                          " TB_ARQUIVO_FTP.IDE_ARQUIVO_FTP = TB_ARQUIVO_LAYOUT.COD_ARQUIVO_FTP " & _
                          " WHERE " & _
                          " COD_ARQUIVO_FTP = @CODARQUIVOFTP AND " & _
                          " FLAG_ARQUIVO_LAYOUT = @FLAGARQUIVOLAYOUT AND " & _
                          " COD_FABRICANTE = @CODFABRICANTE AND " & _
                          " FLAG_ARQUIVO_FTP = @FLAGARQUIVOFTP "

        Catch ex As Exception
            ' Returns an empty string if building the text fails.
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Returns a T-SQL batch that finds the first unused numeric manufacturer code at or above
    ''' iInicial and returns it as COD_FABRICANTE.
    ''' </summary>
    Public Shared Function CodMaxFabricante(ByVal iInicial As Integer) As String
        Try
            ' Each pass looks up the current number as text. When no row matches, the subquery
            ' yields NULL, NULL <> '' is not true, and the loop stops at that number. Example:
            ' starting at 100 with codes 100 and 101 in use and 102 free, the batch returns 102.
            ' Past 9999999 the loop breaks and returns the number reached, which is not checked
            ' for availability.
            CodMaxFabricante = " declare @count as bigint, @codFab as varchar " & vbCrLf & _
                               " select @count = " & iInicial & ", @codfab = '1' " & vbCrLf & _
                               " while @codfab <> '' " & vbCrLf & _
                               " begin " & vbCrLf & _
                               " select @codfab = (select top 1 cod_FABRICANTE from TB_FABRICANTE where COD_FABRICANTE = convert(varchar,@count)) " & vbCrLf & _
                               vbTab & "   if @codfab <> '' " & vbCrLf & _
                               vbTab & "   begin " & vbCrLf & _
                               vbTab & vbTab & "      select @count = @count + 1  " & vbCrLf & _
                               "    End " & vbCrLf & _
                               "    if @count > 9999999 " & vbCrLf & _
                               "    begin " & vbCrLf & _
                               "       break " & vbCrLf & _
                               "    end " & vbCrLf & _
                               " End " & vbCrLf & _
                               " SELECT @count AS COD_FABRICANTE " & vbCrLf

        Catch ex As Exception
            ' Returns an empty string if building the text fails.
            Return String.Empty
        End Try
    End Function

    Public Shared Function SelectFtp() As String
        Try
            ' Passwords are converted to VARBINARY(MAX) and read back through CONVERT(VARCHAR(MAX)),
            ' so the whole text survives the round trip. A NULL timer, passive flag or
            ' communication flag comes back as 0, 'N' or 'F'.
            SelectFtp = " SELECT " & _
                        " IDE_ARQUIVO_FTP, " & _
                        " COD_FABRICANTE, " & _
                        " DSC_ARQUIVO_FTP, " & _
                        " CONVERT(VARCHAR(MAX),PWD_ARQUIVO_FTP) AS PWD_ARQUIVO_FTP, " & _
                        " DSC_ARQUIVO, " & _
                        " DSC_USUARIO, " & _
                        " FLAG_ARQUIVO_FTP, " & _
                        " DSC_CAMINHO, " & _
                        " DTA_ULT_ALTERACAO, " & _
                        "  ISNULL(TMP_COMUNICACAO,0) AS TMP_COMUNICACAO, " & _
                        " ISNULL(FLG_PASSIVE,'N') AS FLG_PASSIVE, " & _
                        " ISNULL(FLG_COMUNICACAO,'F') AS FLG_COMUNICACAO " & _
                        " FROM TB_ARQUIVO_FTP " & _
                        " WHERE " & _
                        " COD_FABRICANTE = @CODFABRICANTE AND " & _
                        " FLAG_ARQUIVO_FTP = @FLAGARQUIVOFTP "
        Catch ex As Exception
            ' Returns an empty string if building the text fails.
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Builds a batch that inserts an FTP entry for a manufacturer and flag only when none exists
    ''' yet. All text values go in as quoted literals and iTimer as a bare number.
    ''' </summary>
    Public Shared Function InsertFtp(ByVal sCodFab As String, ByVal sFtp As String, ByVal sPwd As String, ByVal sArquivo As String, ByVal sFlag As String, ByVal sUsuario As String, ByVal sCaminho As String, ByVal iTimer As Integer, ByVal sPassive As String, ByVal sFlgComunicacao As String) As String
        Try
            ' When a row for the same manufacturer and flag already exists, the batch does nothing
            ' and does not update it; changing an existing entry goes through UpdateFtp with its
            ' IDE_ARQUIVO_FTP.
            InsertFtp = " IF Not EXISTS (SELECT COD_FABRICANTE FROM TB_ARQUIVO_FTP WHERE COD_FABRICANTE = '" & Literal(sCodFab) & "' AND FLAG_ARQUIVO_FTP = '" & Literal(sFlag) & "') " & vbCrLf & _
                        " BEGIN " & vbCrLf
            ' The password is stored as VARBINARY(MAX) from the quoted text, matching the CONVERT
            ' back to VARCHAR in SelectFtp.
            InsertFtp += " INSERT INTO TB_ARQUIVO_FTP( " & vbCrLf & _
                        " COD_FABRICANTE, " & vbCrLf & _
                        " DSC_ARQUIVO_FTP, " & vbCrLf & _
                        " PWD_ARQUIVO_FTP, " & vbCrLf & _
                        " DSC_ARQUIVO, " & vbCrLf & _
                        " FLAG_ARQUIVO_FTP, " & vbCrLf & _
                        " DSC_USUARIO, " & vbCrLf & _
                        " DSC_CAMINHO, " & vbCrLf & _
                        " DTA_ULT_ALTERACAO, " & vbCrLf & _
                        " TMP_COMUNICACAO, " & vbCrLf & _
                        " FLG_PASSIVE, " & vbCrLf & _
                        " FLG_COMUNICACAO) " & vbCrLf & _
                        " VALUES( " & vbCrLf & _
                        "'" & Literal(sCodFab) & "', " & vbCrLf & _
                        "'" & Literal(sFtp) & "', " & vbCrLf & _
                        " CONVERT(VARBINARY(MAX), '" & Literal(sPwd) & "'), " & vbCrLf & _
                        "'" & Literal(sArquivo) & "', " & vbCrLf & _
                        "'" & Literal(sFlag) & "', " & vbCrLf & _
                        "'" & Literal(sUsuario) & "', " & vbCrLf & _
                        "'" & Literal(sCaminho) & "', " & vbCrLf & _
                        " GETDATE(), " & vbCrLf & _
                        iTimer & ", " & vbCrLf & _
                        "'" & Literal(sPassive) & "', " & vbCrLf & _
                        "'" & Literal(sFlgComunicacao) & "')" & vbCrLf
            ' Closes the BEGIN opened by the IF NOT EXISTS guard; the guard and END must be
            ' changed together.
            InsertFtp += " END " & vbCrLf


        Catch ex As Exception
            ' Returns an empty string if building the text fails.
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Rewrites every column of one FTP entry identified by iIde, including its manufacturer and
    ''' flag, and refreshes the change date.
    ''' </summary>
    Public Shared Function UpdateFtp(ByVal sCodFab As String, ByVal sFtp As String, ByVal sPwd As String, ByVal sArquivo As String, ByVal sFlag As String, ByVal iIde As Integer, ByVal sUsuario As String, ByVal sCaminho As String, ByVal iTimer As Integer, ByVal sPassive As String, ByVal sFlgComunicacao As String) As String
        Try
            ' Unlike InsertFtp there is no existence guard; if no row has this IDE_ARQUIVO_FTP the
            ' UPDATE simply affects zero rows.
            UpdateFtp = " UPDATE TB_ARQUIVO_FTP SET " & _
                        " COD_FABRICANTE = '" & Literal(sCodFab) & "' , " & _
                        " DSC_ARQUIVO_FTP = '" & Literal(sFtp) & "' , " & _
                        " PWD_ARQUIVO_FTP = CONVERT(VARBINARY(MAX),'" & Literal(sPwd) & "') , " & _
                        " DSC_ARQUIVO = '" & Literal(sArquivo) & "' , " & _
                        " FLAG_ARQUIVO_FTP = '" & Literal(sFlag) & "', " & _
                        " DSC_USUARIO = '" & Literal(sUsuario) & "', " & _
                        " DSC_CAMINHO = '" & Literal(sCaminho) & "', " & _
                        " DTA_ULT_ALTERACAO = GETDATE(), " & _
                        " TMP_COMUNICACAO = " & iTimer & ", FLG_PASSIVE = '" & Literal(sPassive) & "', FLG_COMUNICACAO = '" & Literal(sFlgComunicacao) & "' WHERE " & _
                        " IDE_ARQUIVO_FTP =" & iIde & vbCrLf

        Catch ex As Exception
            ' Returns an empty string if building the text fails.
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Builds an insert-or-update batch for the single e-mail setting of a manufacturer, keyed only
    ''' by sCodFab.
    ''' </summary>
    Public Shared Function InsertArquivoEmail(ByVal sEmail As String, ByVal sPwd As String, ByVal sSmtp As String, ByVal sDest As String, ByVal sCodFab As String) As String
        Try
            ' The IF/ELSE makes the batch write one row per manufacturer: the first call inserts,
            ' later calls update in place. This differs from InsertFtp, which leaves an existing
            ' row untouched.
            InsertArquivoEmail = " IF NOT EXISTS(SELECT COD_FABRICANTE FROM TB_ARQUIVO_EMAIL WHERE COD_FABRICANTE = '" & Literal(sCodFab) & "') " & vbCrLf & _
                                 " BEGIN " & vbCrLf
            ' As with FTP passwords, the e-mail password is stored as VARBINARY(MAX) and read back
            ' by SelectArquivoEmail with CONVERT to VARCHAR(MAX).
            InsertArquivoEmail += " INSERT INTO TB_ARQUIVO_EMAIL( " & vbCrLf & _
                                 " DSC_ARQUIVO_EMAIL, " & vbCrLf & _
                                 " PWD_ARQUIVO_EMAIL, " & vbCrLf & _
                                 " SMTP_ARQUIVO_EMAIL, " & vbCrLf & _
                                 " DSC_DESTINATARIO_EMAIL, " & vbCrLf & _
                                 " COD_FABRICANTE) " & vbCrLf & _
                                 " VALUES( " & vbCrLf & _
                                 " '" & Literal(sEmail) & "' , " & vbCrLf & _
                                 " CONVERT(VARBINARY(MAX), '" & Literal(sPwd) & "') , " & vbCrLf & _
                                 " '" & Literal(sSmtp) & "' , " & vbCrLf & _
                                 " '" & Literal(sDest) & "' , " & vbCrLf & _
                                 " '" & Literal(sCodFab) & "' ) " & vbCrLf
            ' Ends the insert branch and opens the update branch for a manufacturer that already
            ' has a row.
            InsertArquivoEmail += " END " & vbCrLf & _
                                  " ELSE " & vbCrLf & _
                                  " BEGIN " & vbCrLf
            ' Updates every stored column except COD_FABRICANTE, which is the key in WHERE.
            InsertArquivoEmail += " UPDATE TB_ARQUIVO_EMAIL SET " & vbCrLf & _
                                  " DSC_ARQUIVO_EMAIL = '" & Literal(sEmail) & "' , " & vbCrLf & _
                                  " PWD_ARQUIVO_EMAIL = CONVERT(VARBINARY(MAX),'" & Literal(sPwd) & "') , " & vbCrLf & _
                                  " SMTP_ARQUIVO_EMAIL = '" & Literal(sSmtp) & "' , " & vbCrLf & _
                                  " DSC_DESTINATARIO_EMAIL = '" & Literal(sDest) & "' " & vbCrLf & _
                                  " WHERE " & vbCrLf & _
                                  " COD_FABRICANTE = '" & Literal(sCodFab) & "' " & vbCrLf
            InsertArquivoEmail += " END " & vbCrLf
        Catch ex As Exception
            ' Returns an empty string if building the text fails.
            Return String.Empty
        End Try
    End Function

    Public Shared Function SelectArquivoEmail() As String
        Try
            SelectArquivoEmail = " SELECT " & _
                                 " DSC_ARQUIVO_EMAIL, " & _
                                 " CONVERT(VARCHAR(MAX),PWD_ARQUIVO_EMAIL) AS PWD_ARQUIVO_EMAIL, " & _
                                 " SMTP_ARQUIVO_EMAIL " & _
                                 " FROM TB_ARQUIVO_EMAIL " & _
                                 " WHERE " & _
                                 " COD_FABRICANTE = @CODFABRICANTE "
        Catch ex As Exception
            ' Returns an empty string if building the text fails.
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Lists the fields available for a layout, ordered by description.
    ''' </summary>
    Public Shared Function SelectCampos() As String
        Try
            ' Fields whose FLAG_CAMPO is 'F' are returned whatever @FLAGCAMPO holds. A NULL
            ' IDE_CAMPO comes back as 9999 and a NULL QTA_CAMPO as 0.
            SelectCampos = " SELECT " & _
                           " COD_CAMPO, " & _
                           " DSC_CAMPO, " & _
                           " FLAG_CAMPO, " & _
                           " FLAG_TIPO, " & _
                           " DSC_TABELA, " & _
                           " DSC_CAMPO_TABELA, " & _
                           " DSC_TABELA_AUXILIAR, " & _
                           " ISNULL(QTA_CAMPO,0) AS QTA_CAMPO, " & _
                           " ISNULL(IDE_CAMPO,9999) AS IDE_CAMPO " & _
                           " FROM TB_CAMPOS " & _
                           " WHERE " & _
                           " FLAG_CAMPO=@FLAGCAMPO OR " & _
                           " FLAG_CAMPO = 'F' " & _
                           " ORDER BY DSC_CAMPO "
        Catch ex As Exception
            ' Returns an empty string if building the text fails.
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Reads the field rows of one layout record for a manufacturer, in the sequence order they
    ''' were given.
    ''' </summary>
    Public Shared Function SelectCamposReg() As String
        Try
            ' TB_CAMPOS is outer-joined, so a layout row whose field code is missing there still
            ' appears with NULL field columns, except IDE_CAMPO (9999) and QTA_CAMPO (0).
            ' Positions, length, decimals and sequence also default to 0 when NULL.
            SelectCamposReg = " SELECT " & _
                              " COD_ARQUIVO_FTP, " & _
                              " TB_CAMPOS.DSC_CAMPO, " & _
                              " TB_CAMPOS.COD_CAMPO, " & _
                              " TB_CAMPOS.FLAG_CAMPO, " & _
                              " TB_CAMPOS.FLAG_TIPO, " & _
                              " TB_CAMPOS.DSC_TABELA, " & _
                              " TB_CAMPOS.DSC_CAMPO_TABELA, " & _
                              " TB_CAMPOS.DSC_TABELA_AUXILIAR, " & _
                              " ISNULL(TB_CAMPOS.IDE_CAMPO,9999) AS IDE_CAMPO, " & _
                              " ISNULL(TB_CAMPOS.QTA_CAMPO,0) AS QTA_CAMPO, " & _
                              " DSC_DESCRICAO, " & _
                              " ISNULL(NUM_INICIO,0) AS NUM_INICIO, " & _
                              " ISNULL(NUM_FINAL,0) AS NUM_FINAL, " & _
                              " ISNULL(NUM_TAMANHO,0) AS NUM_TAMANHO, " & _
                              " FLAG_COMPLETAR, " & _
                              " FLAG_ALINHAR, " & _
                              " ISNULL(QTA_CASAS,0) AS QTA_CASAS, " & _
                              " FLAG_DECIMAL, " & _
                              " FLAG_ARQUIVO_LAYOUT, " & _
                              " FLAG_REGISTRO, " & _
                              " TB_ARQUIVO_LAYOUT.QTA_REGISTRO, " & _
                              " COD_FABRICANTE, " & _
                              " ISNULL(NUM_SEQ,0) AS NUM_SEQ " & _
                              " FROM TB_ARQUIVO_LAYOUT " & _
                              " LEFT OUTER JOIN TB_ARQUIVO_FTP ON " & _
                              " TB_ARQUIVO_FTP.IDE_ARQUIVO_FTP = TB_ARQUIVO_LAYOUT.COD_ARQUIVO_FTP " & _
                              " LEFT OUTER JOIN TB_CAMPOS ON " & _
                              " TB_CAMPOS.COD_CAMPO = TB_ARQUIVO_LAYOUT.COD_CAMPO " & _
                              " WHERE " & _
                              "  COD_FABRICANTE = @CODFABRICANTE AND " & _
                              " FLAG_ARQUIVO_LAYOUT = @FLAGARQUIVOLAYOUT AND " & _
                              " QTA_REGISTRO = @QTAREGISTRO " & _
                              " ORDER BY NUM_SEQ "
        Catch ex As Exception
            ' Returns an empty string if building the text fails.
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Deletes every field row of one record of one FTP entry and layout flag. The later records
    ''' keep their numbers, leaving a gap that AlteraRegistro closes.
    ''' </summary>
    Public Shared Function DeletaRegistro(ByVal sCodftp As String, ByVal iRegistro As Integer, ByVal sFlagArquivo As String) As String
        Try
            ' The FTP entry and layout flag go in as quoted literals and the record number as a
            ' bare integer, while AlteraRegistro takes the flag as a bound parameter.
            DeletaRegistro = " DELETE " & _
                             " TB_ARQUIVO_LAYOUT " & _
                             " WHERE " & _
                             " COD_ARQUIVO_ftp='" & Literal(sCodftp) & "' AND " & _
                             " QTA_REGISTRO =" & iRegistro & " AND " & vbCrLf & _
                             " FLAG_ARQUIVO_LAYOUT ='" & Literal(sFlagArquivo) & "' "
        Catch ex As Exception
            ' Returns an empty string if building the text fails.
            Return String.Empty
        End Try
    End Function

    Public Shared Function AlteraRegistro(ByVal sCodFtp As String, ByVal iRegistro As Integer) As String
        Try
            ' The filter is FTP entry, record number and the layout flag bound as
            ' @FLAGARQUIVOLAYOUT, the same rows DeletaRegistro removes. To close a gap after deleting
            ' record 2 of 1..4, call this for 3 and then 4. Running 4 first would turn it into 3,
            ' and the next call would then move both rows to 2.
            AlteraRegistro = " UPDATE TB_ARQUIVO_LAYOUT SET " & _
                             " QTA_REGISTRO = QTA_REGISTRO - 1 " & _
                             " WHERE " & _
                             " COD_ARQUIVO_FTP='" & Literal(sCodFtp) & "' AND " & _
                             " FLAG_ARQUIVO_LAYOUT = @FLAGARQUIVOLAYOUT AND " & _
                             " QTA_REGISTRO =" & iRegistro & vbCrLf
        Catch ex As Exception
            ' Returns an empty string if building the text fails.
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Updates the layout-specific settings of one field row. Positions and length are passed as
    ''' strings and stored as quoted text.
    ''' </summary>
    Public Shared Function UpdateCamposReg(ByVal sFixo As String, ByVal iInicio As String, ByVal iFinal As String, ByVal iTamanho As String, ByVal sCompletar As String, ByVal sAlinha As String, ByVal iCasas As Integer, ByVal sCasas As String, ByVal sLayout As String, ByVal iRegistro As Integer, ByVal sCodArqFtp As String, ByVal sCodCampo As String, ByVal iInicioAnt As String, ByVal iFinalAnt As String) As String
        Try
            ' The row is found by its previous start and end (iInicioAnt, iFinalAnt) because the
            ' new ones may differ. Example: moving a field from positions 1-5 to 6-10 passes "1"
            ' and "5" as the old values and "6" and "10" as the new ones. NUM_SEQ is not part of
            ' the match, so duplicate rows at the same old positions would all be updated.
            UpdateCamposReg = " UPDATE TB_ARQUIVO_LAYOUT SET " & _
                              " DSC_DESCRICAO ='" & Literal(sFixo) & "', " & _
                              " NUM_INICIO ='" & Literal(iInicio) & "', " & _
                              " NUM_FINAL ='" & Literal(iFinal) & "', " & _
                              " NUM_TAMANHO ='" & Literal(iTamanho) & "', " & _
                              " FLAG_COMPLETAR ='" & Literal(sCompletar) & "', " & _
                              " FLAG_ALINHAR ='" & Literal(sAlinha) & "', " & _
                              " QTA_CASAS =" & iCasas & ", " & _
                              " FLAG_DECIMAL ='" & Literal(sCasas) & "' " & _
                              " WHERE  " & _
                              " FLAG_ARQUIVO_LAYOUT = '" & Literal(sLayout) & "' AND " & _
                              " QTA_REGISTRO =" & iRegistro & " AND " & _
                              " COD_ARQUIVO_FTP ='" & Literal(sCodArqFtp) & "' AND " & _
                              " COD_CAMPO = '" & Literal(sCodCampo) & "' AND " & _
                              " NUM_INICIO = '" & Literal(iInicioAnt) & "' AND " & _
                              " NUM_FINAL = '" & Literal(iFinalAnt) & "' " & vbCrLf
        Catch ex As Exception
            ' Returns an empty string if building the text fails.
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Deletes one field row, matching its positions, record, field, sequence and FTP entry.
    ''' </summary>
    Public Shared Function DeleteCamposReg(ByVal iRegistro As Integer, ByVal sCodCampo As String, ByVal sCodftp As String, ByVal iSeq As Integer, ByVal iInicio As String, ByVal iFinal As String) As String
        Try
            ' No layout flag is part of the match, so identical rows under different layout flags
            ' of the same FTP entry are deleted together.
            DeleteCamposReg = " DELETE " & _
                              " TB_ARQUIVO_LAYOUT " & _
                              " WHERE " & _
                              " NUM_INICIO ='" & Literal(iInicio) & "' AND " & _
                              " NUM_FINAL ='" & Literal(iFinal) & "' AND " & _
                              " QTA_REGISTRO =" & iRegistro & " AND " & _
                              " COD_CAMPO = '" & Literal(sCodCampo) & "' AND " & _
                              " NUM_SEQ = " & iSeq & " AND " & _
                              " COD_ARQUIVO_FTP = '" & Literal(sCodftp) & "' " & vbCrLf
        Catch ex As Exception
            ' Returns an empty string if building the text fails.
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Has no As clause, so the string is returned typed as Object. sCodCampo is ByRef but is only
    ''' read here.
    ''' </summary>
    Public Shared Function InsertRegistro(ByVal sCodFtp As String, ByRef sCodCampo As String, ByVal sDscDescricao As String, ByVal iNumInicio As String, ByVal iNumFinal As String, ByVal sFlagCompletar As String, ByVal sFlagAlinha As String, ByVal iQtaCasas As Integer, ByVal sFlagDecimal As String, ByVal sFlagArquivoLayout As String, ByVal sFlagRegistro As String, ByVal iQtaRegistro As Integer, ByVal iTamanho As String, ByVal iSeq As Integer)
        Try
            ' The guard skips the insert when the same field already sits at the same start and
            ' end in the same record of the same FTP entry. Layout flag, sequence and other
            ' settings are not compared, so such a row is not inserted a second time even when
            ' those differ.
            InsertRegistro = "IF NOT EXISTS (SELECT " & _
                             "COD_CAMPO FROM TB_ARQUIVO_LAYOUT " & _
                             " WHERE  " & _
                             " COD_ARQUIVO_FTP = '" & Literal(sCodFtp) & "' AND " & _
                             "  COD_CAMPO = '" & Literal(sCodCampo) & "' AND " & _
                             "  NUM_INICIO = '" & Literal(iNumInicio) & "' AND " & _
                             "  NUM_FINAL = '" & Literal(iNumFinal) & "' AND " & _
                             "  QTA_REGISTRO = " & iQtaRegistro & ")  " & _
                             "BEGIN " & vbCrLf
            ' Column and value lists pair up by position; the quantity of decimals, record number
            ' and sequence are bare integers, and the rest are quoted.
            InsertRegistro &= " INSERT INTO TB_ARQUIVO_LAYOUT(" & _
                              " COD_ARQUIVO_FTP, " & _
                              " COD_CAMPO, " & _
                              " DSC_DESCRICAO, " & _
                              " NUM_INICIO, " & _
                              " NUM_FINAL, " & _
                              " NUM_TAMANHO, " & _
                              " FLAG_COMPLETAR, " & _
                              " FLAG_ALINHAR, " & _
                              " QTA_CASAS, " & _
                              " FLAG_DECIMAL, " & _
                              " FLAG_ARQUIVO_LAYOUT, " & _
                              " FLAG_REGISTRO, " & _
                              " QTA_REGISTRO, " & _
                              " NUM_SEQ ) " & _
                              " VALUES(" & _
                              " '" & Literal(sCodFtp) & "', '" & Literal(sCodCampo) & "', " & _
                              "'" & Literal(sDscDescricao) & "', " & _
                              "'" & Literal(iNumInicio) & "', " & _
                              "'" & Literal(iNumFinal) & "', " & _
                              "'" & Literal(iTamanho) & "', " & _
                              "'" & Literal(sFlagCompletar) & "', " & _
                              "'" & Literal(sFlagAlinha) & "', " & _
                              iQtaCasas & ", " & _
                              "'" & Literal(sFlagDecimal) & "', " & _
                              "'" & Literal(sFlagArquivoLayout) & "', " & _
                              "'" & Literal(sFlagRegistro) & "', " & _
                              iQtaRegistro & ", " & iSeq & ") " & vbCrLf
            ' Closes the BEGIN opened by the existence guard.
            InsertRegistro &= " END "
        Catch ex As Exception
            ' Returns an empty string if building the text fails.
            Return String.Empty
        End Try
    End Function

    Public Shared Function CEP() As String
        Try
            CEP = " SELECT " & _
                  " NRO_CEP " & _
                  " FROM TB_CEP " & _
                  " WHERE " & _
                  " NRO_CEP = @NROCEP "
        Catch ex As Exception
            ' Returns an empty string if building the text fails.
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Lists the distinct record numbers of one layout for a manufacturer in ascending order.
    ''' </summary>
    Public Shared Function SelectRegistroUnico(ByVal bQtaRegistro As Boolean) As String
        Try
            SelectRegistroUnico = " SELECT " & _
                                  " DISTINCT QTA_REGISTRO " & _
                                  " FROM TB_ARQUIVO_LAYOUT " & _
                                  " LEFT OUTER JOIN TB_ARQUIVO_FTP ON " & _
                                  " TB_ARQUIVO_FTP.IDE_ARQUIVO_FTP = TB_ARQUIVO_LAYOUT.COD_ARQUIVO_FTP " & _
                                  " WHERE  " & _
                                  " COD_ARQUIVO_FTP = @CODARQUIVOFTP AND " & _
                                  " FLAG_ARQUIVO_LAYOUT = @FLAGARQUIVOLAYOUT AND " & _
                                  " COD_FABRICANTE = @CODFABRICANTE AND " & _
                                  " FLAG_ARQUIVO_FTP = @FLAGARQUIVOFTP "
            If bQtaRegistro Then
                ' With bQtaRegistro True only records after @QTAREGISTRO are listed. Example:
                ' after deleting record 2 of 1..4, binding 2 yields 3 then 4, the ascending order
                ' in which AlteraRegistro must be applied.
                SelectRegistroUnico += " AND QTA_REGISTRO > @QTAREGISTRO "
            End If
            ' ORDER BY is appended after the optional filter so the clauses stay in valid SQL
            ' order.
            SelectRegistroUnico += " ORDER BY QTA_REGISTRO "

        Catch ex As Exception
            ' Returns an empty string if building the text fails.
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Has no As clause, so the string is returned typed as Object.
    ''' </summary>
    Public Shared Function SelectTitulosFabricante(ByVal bFabricante As Boolean)
        Try
            ' Only titles flagged 'F' are read. NULL discount, amount and payment values come back
            ' as 0, and VLR_DESCONCO is renamed VLR_DESC, so readers must use the aliases.
            SelectTitulosFabricante = " SELECT " & _
                                      " DTA_EMISSAO, " & _
                                      " NRO_TITULO, " & _
                                      " NRO_PARATU, " & _
                                      " NRO_PEDIDO, " & _
                                      " ISNULL(VLR_DESCONCO,0) AS VLR_DESC, " & _
                                      " ISNULL(VLR_TITULO,0) AS VLR_TITULO, " & _
                                      " ISNULL(VLR_PAGAMENTO,0) AS VLR_PGT, " & _
                                      " DTA_VENCIMENTO " & _
                                      " FROM TB_TITULO_FINANCEIRO " & _
                                      " WHERE " & _
                                      " FLG_TITULO_FINANCEIRO = 'F' "
            ' Without this filter every 'F' title of every related party is returned.
            If bFabricante Then
                ' This placeholder is named @COD_FABRICANTE, with an underscore, unlike the
                ' @CODFABRICANTE used elsewhere in this class, so the caller must bind it under
                ' this exact name.
                SelectTitulosFabricante &= " AND COD_RELACIONADO = @COD_FABRICANTE "
            End If
            ' ORDER BY is appended after the optional filter so the clauses stay in valid SQL
            ' order.
            SelectTitulosFabricante &= " ORDER BY DTA_EMISSAO"
        Catch ex As Exception
            ' Returns an empty string if building the text fails.
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Prepares a value for placement between single quotes in the built SQL.
    ''' </summary>
    Private Shared Function Literal(ByVal sValor As String) As String
        ' A Nothing value becomes an empty string, so a missing argument turns into '' in the
        ' query instead of raising an exception.
        If sValor Is Nothing Then Return String.Empty
        ' Doubling each single quote keeps it inside the SQL string literal: d'Água becomes
        ' d''Água, which SQL Server reads back as d'Água.
        Return sValor.Replace("'", "''")
    End Function

End Class
