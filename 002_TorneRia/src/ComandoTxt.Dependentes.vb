' ComandoTxt builds SQL command text for consumers and their dependents, promotions, client
' listings, suppliers, carriers, addresses and sales totals, and returns it as a string for the
' caller to run. No method here opens a connection or runs anything. Most statements use named @
' parameters that the caller must add under exactly those names, while ListaConvenio, Fornecedor,
' RelatDep, SelectFornecedor and Transportador splice values into the text as literals with single
' quotes doubled. Several methods pick a statement by a one-letter sTipo, and ListaConvenio reads
' its filters from the shared fields of Formrelcli, which must be set before the call. On an
' exception most methods return String.Empty, Transportador rethrows with its own name in the
' message, and Fornecedor and SelectFornecedor have no handler at all.
Partial Public Class ComandoTxt

    ''' <summary>
    ''' Returns one of four INSERT statements chosen by sTipo. "A" and "C" write the principal
    ''' record and "B" and "D" write the secondary record. Because the match goes through ToUpper,
    ''' "a" selects the same text as "A". A Nothing sTipo throws inside the Try, and the catch turns
    ''' that into String.Empty, the same result as an unknown letter. Callers should treat an empty
    ''' string as meaning there is no statement to run.
    ''' </summary>
    Public Shared Function Inserir_Dependente(ByVal sTipo As String) As String
        Try
            Select Case sTipo.ToUpper
                ' Principal record without an admission date. The sixteen columns pair in order
                ' with the sixteen parameters, so a column added here needs its parameter added at
                ' the same position.
                Case "A"
                    Inserir_Dependente = " INSERT INTO TB_CONSUMIDOR_PRINC " & vbNewLine &
                                              " (COD_CLIENTE," & vbNewLine &
                                              " COD_CONSUMIDOR," & vbNewLine &
                                              " DTA_CADASTRO," & vbNewLine &
                                              " NOME_LOGRADOURO," & vbNewLine &
                                              " NRO_IMOVEL," & vbNewLine &
                                              " COMPL_LOGR," & vbNewLine &
                                              " BAIRRO," & vbNewLine &
                                              " UF," & vbNewLine &
                                              " MUNICIPIO," & vbNewLine &
                                              " NRO_CEP," & vbNewLine &
                                              " NRO_FONE," & vbNewLine &
                                              " CPF," & vbNewLine &
                                              " COD_GRUPO," & vbNewLine &
                                              " COD_SETOR," & vbNewLine &
                                              " DTA_GENERICA," & vbNewLine &
                                              " TIPO_DATA " & vbNewLine &
                                              " ) VALUES (" & vbNewLine &
                                              " @CODCLI ," & vbNewLine &
                                              " @CODCONS ," & vbNewLine &
                                              " @DTACAD ," & vbNewLine &
                                              " @ENDERECO ," & vbNewLine &
                                              " @NUMERO ," & vbNewLine &
                                              " @COMPL ," & vbNewLine &
                                              " @BAIR ," & vbNewLine &
                                              " @ESTADO ," & vbNewLine &
                                              " @MUN ," & vbNewLine &
                                              " @CEP ," & vbNewLine &
                                              " @FONE ," & vbNewLine &
                                              " @CPF ," & vbNewLine &
                                              " @GRUPO ," & vbNewLine &
                                              " @SETOR ," & vbNewLine &
                                              " @DTAGEN ," & vbNewLine &
                                              " @TIPO )"
                ' Secondary record. DTA_ULT_ALTERACAO is filled by the server's GETDATE(), so the
                ' caller binds nine parameters, not ten. COD_DEPENDENTE takes its value from
                ' @DEPE, while case "D" reads the same column from @CODDEP, so the caller must use
                ' the name that matches the letter it passed.
                Case "B"
                    Inserir_Dependente = " INSERT INTO TB_CONSUMIDOR_SEC " & vbNewLine &
                                              " (COD_CLIENTE, " & vbNewLine &
                                              " COD_CONSUMIDOR, " & vbNewLine &
                                              " COD_CONSUMIDOR_RELAC, " & vbNewLine &
                                              " NOME_CONSUMIDOR, " & vbNewLine &
                                              " COD_TIPO_CONSUMIDOR, " & vbNewLine &
                                              " VLR_LIMITE, " & vbNewLine &
                                              " OBSERVACAO, " & vbNewLine &
                                              " FLAG_BLOQUEIO, " & vbNewLine &
                                              " COD_DEPENDENTE, DTA_ULT_ALTERACAO " & vbNewLine &
                                              " ) VALUES( " & vbNewLine &
                                              " @CODCLI ," & vbNewLine &
                                              " @CODCONS, " & vbNewLine &
                                              " @CODCONSREL, " & vbNewLine &
                                              " @CONSUMIDOR, " & vbNewLine &
                                              " @TIPOCONSUMIDOR, " & vbNewLine &
                                              " @VLRLIMITE ," & vbNewLine &
                                              " @OBSERVACAO, " & vbNewLine &
                                              " @BLOQUEIO, " & vbNewLine &
                                              " @DEPE, GETDATE())"
                ' Same as "A" plus DTA_ADMISSAO from @DTAADMISSAO, giving seventeen columns. This
                ' is the only insert variant that sets the admission date that
                ' Atualiza_Dependente("A") later updates.
                Case "C"
                    Inserir_Dependente = "INSERT INTO TB_CONSUMIDOR_PRINC " & vbNewLine &
                                              "(COD_CLIENTE," & vbNewLine &
                                              "COD_CONSUMIDOR," & vbNewLine &
                                              "DTA_CADASTRO," & vbNewLine &
                                              "NOME_LOGRADOURO," & vbNewLine &
                                              "NRO_IMOVEL," & vbNewLine &
                                              "COMPL_LOGR," & vbNewLine &
                                              "BAIRRO," & vbNewLine &
                                              "UF," & vbNewLine &
                                              "MUNICIPIO," & vbNewLine &
                                              "NRO_CEP," & vbNewLine &
                                              "NRO_FONE," & vbNewLine &
                                              "CPF," & vbNewLine &
                                              "COD_GRUPO," & vbNewLine &
                                              "COD_SETOR," & vbNewLine &
                                              "DTA_GENERICA," & vbNewLine &
                                              "DTA_ADMISSAO," & vbNewLine &
                                              "TIPO_DATA) " & vbNewLine &
                                              " VALUES " & vbNewLine &
                                              "(" & vbNewLine &
                                              "@CODCLI ," & vbNewLine &
                                              "@CODCONS ," & vbNewLine &
                                              "@DTACAD ," & vbNewLine &
                                              "@ENDERECO ," & vbNewLine &
                                              "@NUMERO ," & vbNewLine &
                                              "@COMPL ," & vbNewLine &
                                              "@BAIR ," & vbNewLine &
                                              "@ESTADO ," & vbNewLine &
                                              "@MUN ," & vbNewLine &
                                              "@CEP ," & vbNewLine &
                                              "@FONE ," & vbNewLine &
                                              "@CPF ," & vbNewLine &
                                              "@GRUPO ," & vbNewLine &
                                              "@SETOR ," & vbNewLine &
                                              "@DTAGEN ," & vbNewLine &
                                              "@DTAADMISSAO ," & vbNewLine &
                                              "@TIPO" & vbNewLine &
                                              ")"
                ' Same columns and order as "B", including the GETDATE() stamp. The only
                ' difference is that the dependent code is bound as @CODDEP instead of @DEPE.
                Case "D"
                    Inserir_Dependente = " INSERT INTO TB_CONSUMIDOR_SEC( " & vbNewLine &
                                          " COD_CLIENTE, " & vbNewLine &
                                          " COD_CONSUMIDOR, " & vbNewLine &
                                          " COD_CONSUMIDOR_RELAC, " & vbNewLine &
                                          " NOME_CONSUMIDOR, " & vbNewLine &
                                          " COD_TIPO_CONSUMIDOR, " & vbNewLine &
                                          " VLR_LIMITE, " & vbNewLine &
                                          " OBSERVACAO, " & vbNewLine &
                                          " FLAG_BLOQUEIO , " & vbNewLine &
                                          " COD_DEPENDENTE, " & vbNewLine &
                                          " DTA_ULT_ALTERACAO)" & vbNewLine &
                                          " VALUES (" & vbNewLine &
                                          " @CODCLI ," & vbNewLine &
                                          " @CODCONS, " & vbNewLine &
                                          " @CODCONSREL, " & vbNewLine &
                                          " @CONSUMIDOR, " & vbNewLine &
                                          " @TIPOCONSUMIDOR, " & vbNewLine &
                                          " @VLRLIMITE ," & vbNewLine &
                                          " @OBSERVACAO, " & vbNewLine &
                                          " @BLOQUEIO, " & vbNewLine &
                                          " @CODDEP, " & vbNewLine &
                                          " GETDATE())"
                ' Any other letter, including an empty string, gives an empty statement rather
                ' than an exception.
                Case Else
                    Inserir_Dependente = String.Empty
            End Select
        Catch ex As Exception
            Inserir_Dependente = String.Empty
        End Try
    End Function

    Public Shared Function Inserir_Promocao() As String
        Try
            Inserir_Promocao =
               " INSERT INTO TB_PROMOCAO (" & vbNewLine &
               " COD_PROMOCAO, " & vbNewLine &
               " DSC_PROMOCAO " & vbNewLine &
               " ) VALUES ( " & vbNewLine &
               " @CODPRO, " & vbNewLine &
               " @DSCPRO)"
        Catch ex As Exception
            Inserir_Promocao = String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Lists the type '4' clients with status A or B that have at least one row in
    ''' TB_CONSUMIDOR_PRINC, since the INNER JOIN drops clients with no such row. The join yields
    ''' one row per principal consumer, and the GROUP BY at the end folds these back to one row per
    ''' client. The optional filters read Formrelcli's fields and must be appended before the GROUP
    ''' BY, because they extend the WHERE clause.
    ''' </summary>
    Public Shared Function ListaConvenio() As String
        Try
            ListaConvenio =
                " SELECT                              " & vbNewLine &
                " C.COD_CLIENTE,                        " & vbNewLine &
                " C.NOME_FANTASIA                       " & vbNewLine &
                " FROM TB_CLIENTE C                     " & vbNewLine &
                " INNER JOIN TB_CONSUMIDOR_PRINC CP ON  " & vbNewLine &
                " CP.COD_CLIENTE = C.COD_CLIENTE        " & vbNewLine &
                " WHERE C.COD_TIPO_CLIENTE ='4' AND     " & vbNewLine &
                " C.STATUS_CLIENTE IN ('A','B')         " & vbNewLine
            ' In VB a Nothing string compares equal to String.Empty, so an unset sGrupo, like an
            ' empty one, adds no condition. The value goes in as a quoted literal with each '
            ' doubled, so O'K becomes 'O''K'.
            If Formrelcli.sGrupo <> String.Empty Then
                ListaConvenio = ListaConvenio & " AND C.COD_GRUPO = '" & Replace(Formrelcli.sGrupo, "'", "''") & "'" & vbNewLine
            End If
            If Formrelcli.sSetor <> String.Empty Then
                ListaConvenio = ListaConvenio & " AND  C.COD_SETOR = '" & Replace(Formrelcli.sSetor, "'", "''") & "'" & vbNewLine
            End If
            ' Only the words MASCULINO and FEMININO, in any letter case, map to the flag letters M
            ' and F. Any other non-empty text adds no sex filter and leaves both sexes in the
            ' list.
            If Formrelcli.sSexo <> String.Empty Then
                If Formrelcli.sSexo.ToUpper = "MASCULINO" Then
                    ListaConvenio = ListaConvenio & " AND C.FLAG_SEXO = 'M'" & vbNewLine
                ElseIf Formrelcli.sSexo.ToUpper = "FEMININO" Then
                    ListaConvenio = ListaConvenio & " AND C.FLAG_SEXO = 'F'" & vbNewLine
                End If
            End If
            ' Closes the statement after all filters. Grouping on the two selected columns is what
            ' removes the duplicates created by the join.
            ListaConvenio = ListaConvenio & " GROUP BY                              " & vbNewLine &
                " C.COD_CLIENTE,                        " & vbNewLine &
                " C.NOME_FANTASIA                       " & vbNewLine &
                " ORDER BY C.NOME_FANTASIA ASC          " & vbNewLine

        Catch ex As Exception
            ' A failure anywhere in building the text, such as one thrown while reading
            ' Formrelcli, yields an empty string, not a partial query.
            ListaConvenio = String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Finds manufacturers of types A, D or F by exact match. If TestNumero accepts sPesquisa the
    ''' match is on COD_FABRICANTE, and otherwise on DSC_FANTASIA. There is no Try, so any exception
    ''' reaches the caller.
    ''' </summary>
    Public Shared Function Fornecedor(ByVal sPesquisa As String) As String
        Fornecedor =
                " SELECT " & vbNewLine &
                " COD_FABRICANTE, " & vbNewLine &
                " DSC_FANTASIA " & vbNewLine &
                " FROM TB_FABRICANTE " & vbNewLine &
                " WHERE " & vbNewLine &
                " COD_TIPO_FABRICANTE IN ('A','D','F') "
        ' The test only decides which column gets compared. Either way the value is embedded as a
        ' quoted literal with its single quotes doubled, not bound as a parameter.
        If Auxiliares.Publicas.objAUX.TestNumero(sPesquisa) Then
            Fornecedor = Fornecedor & " AND COD_FABRICANTE = '" & Replace(sPesquisa, "'", "''") & "' "
        Else
            Fornecedor = Fornecedor & " AND DSC_FANTASIA = '" & Replace(sPesquisa, "'", "''") & "' "
        End If
        Fornecedor = Fornecedor & " ORDER BY DSC_FABRICANTE "
    End Function

    Public Shared Function Nome_Cliente() As String
        Try
            Nome_Cliente =
                " SELECT " & vbNewLine &
                " NOME_FANTASIA " & vbNewLine &
                " FROM TB_CLIENTE " & vbNewLine &
                " WHERE " & vbNewLine &
                " COD_CLIENTE = @CODCLIENTE"
        Catch ex As Exception
            Nome_Cliente = String.Empty
        End Try
    End Function


    ''' <summary>
    ''' Report of type '4' clients and their consumers. The chain of LEFT JOINs starts at
    ''' TB_CLIENTE, so a client with no principal consumer still appears once, with NULLs in the
    ''' consumer columns. Each matching TB_CONTATO row produces its own output row. When sCliente is
    ''' non-empty, its comma-separated codes restrict CP.COD_CLIENTE, which also drops clients with
    ''' no principal row. The method never assigns sCliente, so the ByRef argument comes back
    ''' unchanged.
    ''' </summary>
    Public Shared Function RelatDep(Optional ByRef sCliente As String = "") As String
        Try
            RelatDep = " SELECT                                      " & vbNewLine &
                " CP.COD_CONSUMIDOR AS COD_CLIENTE,           " & vbNewLine &
                " C.NOME_FANTASIA AS EMP_CONVENIO,            " & vbNewLine &
                " CP.COD_CLIENTE AS CLIENTE_CVN,              " & vbNewLine &
                " CS.NOME_CONSUMIDOR AS NOME_FANTASIA,        " & vbNewLine &
                " CP.CPF,                                     " & vbNewLine &
                " CP.DTA_CADASTRO AS DTA_INCLUSAO,            " & vbNewLine &
                " CP.COD_GRUPO,                               " & vbNewLine &
                " CP.COD_SETOR,                               " & vbNewLine &
                " CS.COD_TIPO_CONSUMIDOR AS COD_TIPO_CLIENTE, " & vbNewLine &
                " C.STATUS_CLIENTE,                           " & vbNewLine &
                " C.DTA_VENCIMENTO,                           " & vbNewLine &
                " '' AS VENCIMENTO,                           " & vbNewLine &
                " C.DIAS_CARENCIA AS DIAS_CARENCIA,           " & vbNewLine &
                " C.JUROS_DIA AS JUROS_DIA ,                  " & vbNewLine &
                " C.ENCARGOS,                                 " & vbNewLine &
                " C.FLAG_LIMITE_CREDITO,                      " & vbNewLine &
                " C.FLAG_VALOR_CORRIGIDO,                     " & vbNewLine &
                " ISNULL(CP.NRO_FONE,'') AS NRO_FONE,                                " & vbNewLine &
                "  '' AS NRO_DDD,                             " & vbNewLine &
                "  '' AS NRO_FAX,                             " & vbNewLine &
                "  '' AS NRO_CELULAR,                         " & vbNewLine &
                "  CO.NOME_CONTATO AS EMAIL,                  " & vbNewLine
            ' VLR_VENDA and VLR_SALDO are constants, so every row reports them as zero. ISNULL
            ' above turns a missing phone into an empty string.
            RelatDep = RelatDep &
                " 0.00 AS VLR_VENDA, " & vbNewLine &
                " 0.00 AS VLR_SALDO                            " & vbNewLine &
                " FROM TB_CLIENTE C                            " & vbNewLine &
                " LEFT OUTER JOIN TB_CONSUMIDOR_PRINC CP ON    " & vbNewLine &
                " C.COD_CLIENTE = CP.COD_CLIENTE               " & vbNewLine &
                " LEFT OUTER JOIN TB_CONSUMIDOR_SEC CS ON      " & vbNewLine &
                " CS.COD_CLIENTE = CP.COD_CLIENTE And          " & vbNewLine &
                " CS.COD_CONSUMIDOR = CP.COD_CONSUMIDOR        " & vbNewLine &
                " LEFT OUTER JOIN TB_CONTATO CO ON             " & vbNewLine &
                " CO.COD_CLIENTE = CS.COD_CLIENTE              " & vbNewLine &
                " WHERE                                        " & vbNewLine &
                " C.COD_TIPO_CLIENTE ='4'                      " & vbNewLine
            ' ListaInClientes quotes each code, so the caller can pass codes either bare or
            ' already in quotes.
            If sCliente <> "" Then
                RelatDep = RelatDep & " AND CP.COD_CLIENTE IN  ( " & ListaInClientes(sCliente) & ")" & vbNewLine
            End If
            RelatDep = RelatDep & " ORDER BY  C.NOME_FANTASIA ASC ,CS.NOME_CONSUMIDOR " & vbNewLine
        Catch ex As Exception
            RelatDep = String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Variant of the report restricted to principal consumers that have a phone, with an optional
    ''' range on DTA_CADASTRO. Because both overloads declare sCliente first and all parameters
    ''' optional, the arguments a caller passes decide which overload runs.
    ''' </summary>
    Public Shared Function RelatDep(Optional ByRef sCliente As String = "", Optional ByVal sDtInicio As String = "", Optional ByVal sDtFinal As String = "") As String
        Try
            RelatDep = " SELECT                                      " & vbNewLine &
                " CP.COD_CONSUMIDOR AS COD_CLIENTE,           " & vbNewLine &
                " C.NOME_FANTASIA AS EMP_CONVENIO,            " & vbNewLine &
                " CP.COD_CLIENTE AS CLIENTE_CVN,              " & vbNewLine &
                " CS.NOME_CONSUMIDOR AS NOME_FANTASIA,        " & vbNewLine &
                " CP.CPF,                                     " & vbNewLine &
                " CP.DTA_CADASTRO AS DTA_INCLUSAO,            " & vbNewLine &
                " CP.COD_GRUPO,                               " & vbNewLine &
                " CP.COD_SETOR,                               " & vbNewLine &
                " CS.COD_TIPO_CONSUMIDOR AS COD_TIPO_CLIENTE, " & vbNewLine &
                " C.STATUS_CLIENTE,                           " & vbNewLine &
                " C.DTA_VENCIMENTO,                           " & vbNewLine &
                " '' AS VENCIMENTO,                           " & vbNewLine &
                " C.DIAS_CARENCIA AS DIAS_CARENCIA,           " & vbNewLine &
                " C.JUROS_DIA AS JUROS_DIA ,                  " & vbNewLine &
                " C.ENCARGOS,                                 " & vbNewLine &
                " C.FLAG_LIMITE_CREDITO,                      " & vbNewLine &
                " C.FLAG_VALOR_CORRIGIDO,                     " & vbNewLine &
                " CP.NRO_FONE,                                " & vbNewLine &
                "  '' AS NRO_DDD,                             " & vbNewLine &
                "  '' AS NRO_FAX,                             " & vbNewLine &
                "  '' AS NRO_CELULAR,                         " & vbNewLine &
                "  CO.NOME_CONTATO AS EMAIL,                  " & vbNewLine
            ' The WHERE clause requires CP.NRO_FONE to be neither NULL nor empty. This also
            ' removes the rows the LEFT JOINs would produce for clients with no principal
            ' consumer, so in practice the outer joins to CP act like inner joins here. VLR_SALDO
            ' comes back as an empty string, and this variant has no VLR_VENDA column.
            RelatDep = RelatDep &
                " '' as VLR_SALDO                            " & vbNewLine &
                " FROM TB_CLIENTE C                            " & vbNewLine &
                " LEFT OUTER JOIN TB_CONSUMIDOR_PRINC CP ON    " & vbNewLine &
                " C.COD_CLIENTE = CP.COD_CLIENTE               " & vbNewLine &
                " LEFT OUTER JOIN TB_CONSUMIDOR_SEC CS ON      " & vbNewLine &
                " CS.COD_CLIENTE = CP.COD_CLIENTE And          " & vbNewLine &
                " CS.COD_CONSUMIDOR = CP.COD_CONSUMIDOR        " & vbNewLine &
                " LEFT OUTER JOIN TB_CONTATO CO ON             " & vbNewLine &
                " CO.COD_CLIENTE = CS.COD_CLIENTE              " & vbNewLine &
                " WHERE                                        " & vbNewLine &
                " CP.NRO_FONE IS NOT NULL AND                  " & vbNewLine &
                " CP.NRO_FONE <> '' AND                        " & vbNewLine &
                " C.COD_TIPO_CLIENTE ='4'                      " & vbNewLine
            ' The client filter is built the same way as in the single-parameter overload.
            If sCliente <> "" Then
                RelatDep = RelatDep & " AND CP.COD_CLIENTE IN  ( " & ListaInClientes(sCliente) & ")" & vbNewLine
            End If
            ' An empty date adds no condition. The end date includes its whole day.
            If sDtInicio <> "" Then
                ' The date text is embedded as a quoted literal, so the database's own
                ' string-to-date conversion decides whether the value is accepted.
                RelatDep = RelatDep & " AND CP.DTA_CADASTRO >= '" & Replace(sDtInicio, "'", "''") & "'" & vbNewLine
            End If
            If sDtFinal <> "" Then
                RelatDep = RelatDep & " AND CP.DTA_CADASTRO <= '" & Replace(sDtFinal, "'", "''") & " 23:59:59'" & vbNewLine
            End If
            RelatDep = RelatDep & " ORDER BY  C.NOME_FANTASIA ASC ,CS.NOME_CONSUMIDOR " & vbNewLine
        Catch ex As Exception
            RelatDep = String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Turns a comma-separated list into a SQL IN list with each element quoted exactly once. For
    ''' example, "12, 'AB', O'K" becomes '12','AB','O''K'.
    ''' </summary>
    Private Shared Function ListaInClientes(ByVal sLista As String) As String
        ' A comma inside a code always splits it, whether or not the code is quoted. An empty list
        ' or a trailing comma yields an empty element, which becomes ''.
        Dim partes() As String = sLista.Split(","c)
        For i As Integer = 0 To partes.Length - 1
            Dim sValor As String = partes(i).Trim
            ' An element already wrapped in quotes is unwrapped, and its doubled quotes are
            ' undone, so 'O''K' becomes O'K. The next step then escapes it again to 'O''K'.
            ' Without this, pre-quoted input would be quoted twice. A lone ' is shorter than two
            ' characters to strip, so it stays and is escaped to ''''.
            If sValor.Length >= 2 AndAlso sValor.StartsWith("'") AndAlso sValor.EndsWith("'") Then
                sValor = sValor.Substring(1, sValor.Length - 2).Replace("''", "'")
            End If
            ' Every ' inside the value is doubled before the value is wrapped, which keeps the
            ' literal closed at its own quotes.
            partes(i) = "'" & Replace(sValor, "'", "''") & "'"
        Next
        ' The elements are joined without spaces, in their original order. Duplicates are kept.
        Return String.Join(",", partes)
    End Function

    ''' <summary>
    ''' Fetches the supplier linked to one client through C.COD_FORNECEDOR. Because of the LEFT
    ''' JOIN, a client with no matching manufacturer gives one row with NULL code and description,
    ''' while an unknown client code gives no rows at all.
    ''' </summary>
    Public Shared Function SelectFornecedor(ByVal sCodCli As String) As String
        SelectFornecedor =
            " SELECT " & vbNewLine &
            " F.COD_FABRICANTE, " & vbNewLine &
            " F.DSC_FABRICANTE " & vbNewLine &
            " FROM TB_CLIENTE C " & vbNewLine &
            " LEFT OUTER JOIN TB_FABRICANTE F ON " & vbNewLine &
            " F.COD_FABRICANTE = C.COD_FORNECEDOR " & vbNewLine &
            " WHERE  C.COD_CLIENTE = '" & Replace(sCodCli, "'", "''") & "' "
    End Function

    ''' <summary>
    ''' Searches carriers, meaning manufacturers of type 'T', ordered by fantasy name. sTipo is
    ''' compared as given, without ToUpper, so "a" matches no case and yields every carrier. Any
    ''' exception is rethrown with the method name added to its message rather than swallowed.
    ''' </summary>
    Public Shared Function Transportador(ByVal sTipo As String, ByVal sPesquisa As String) As String
        Try
            Transportador =
                " SELECT " & vbNewLine &
                " COD_FABRICANTE, " & vbNewLine &
                " DSC_FANTASIA " & vbNewLine &
                " FROM TB_FABRICANTE " & vbNewLine &
                " WHERE " & vbNewLine &
                " COD_TIPO_FABRICANTE = 'T' " & vbNewLine
            ' "A" embeds the search text as a literal, while "B" and "C" expect the caller to bind
            ' @PESQUISA.
            Select Case sTipo
                Case "A"
                    ' A blank or all-space search adds no condition and lists all carriers. A
                    ' Nothing sPesquisa makes Trim throw, and the catch below rethrows that.
                    If sPesquisa.Trim = String.Empty Then

                    ElseIf Auxiliares.Publicas.objAUX.TestNumero(sPesquisa) Then
                        Transportador = Transportador & " AND COD_FABRICANTE = '" & Replace(sPesquisa, "'", "''") & "' "
                    Else
                        ' Non-numeric text matches as a prefix, so "TRANS" finds every name
                        ' starting with it. Only quotes are escaped, so a % or _ in the input
                        ' still acts as a LIKE wildcard.
                        Transportador = Transportador & " AND DSC_FANTASIA LIKE '" & Replace(sPesquisa, "'", "''") & "%'"
                    End If
                Case "B"
                    ' "B" is an exact name match and "C" is an exact code match, both on the bound
                    ' @PESQUISA value.
                    Transportador = Transportador & " AND DSC_FANTASIA = @PESQUISA "
                Case "C"
                    Transportador = Transportador & " AND COD_FABRICANTE = @PESQUISA "
            End Select
            Transportador = Transportador & " ORDER BY DSC_FANTASIA "
        Catch ex As Exception
            ' The new exception carries only the message text, not the original exception as its
            ' inner exception.
            Throw New Exception("Transportador - " & vbNewLine & ex.Message)
        End Try
    End Function

    Public Shared Function Atualiza_Endereco() As String
        Try
            Atualiza_Endereco =
               " UPDATE TB_ENDERECOS SET " & vbNewLine &
               " COD_TIPO_ENDERECO= @TIPOENDERECO," & vbNewLine &
               " NRO_CEP= @CEP," & vbNewLine &
               " NOME_LOGRADOURO= @ENDERECO," & vbNewLine &
               " NRO_IMOVEL= @NUMERO," & vbNewLine &
               " COMPL_LOGR= @COMPL," & vbNewLine &
               " BAIRRO= @BAIR," & vbNewLine &
               " MUNICIPIO= @MUN," & vbNewLine &
                                " NRO_FONE = @FONE " & vbNewLine &
                                " WHERE " & vbNewLine &
                                " COD_CLIENTE = @CODIGO AND " & vbNewLine &
                                " COD_TIPO_ENDERECO= @CODEND"

        Catch ex As Exception
            Atualiza_Endereco = String.Empty
        End Try
    End Function

    Public Shared Function Atualiza_Razao() As String
        Try
            Atualiza_Razao =
                " UPDATE TB_CLIENTE SET " & vbNewLine &
                " RAZAO_SOCIAL = @NOMERAZAO " & vbNewLine &
                " WHERE " & vbNewLine &
                " COD_CLIENTE = @CODCLIENTE"

        Catch ex As Exception
            Atualiza_Razao = String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Returns every address row of every client and store, since there is no WHERE clause, ordered
    ''' by address type only. Any narrowing to one client must happen after the rows are read.
    ''' </summary>
    Public Shared Function Endereco_Cliente() As String
        Try

            Endereco_Cliente =
                " SELECT " & vbNewLine &
                " COD_CLIENTE, " & vbNewLine &
                " COD_LOJA, " & vbNewLine &
                " COD_TIPO_ENDERECO, " & vbNewLine &
                " NRO_CEP, " & vbNewLine &
                " NOME_LOGRADOURO, " & vbNewLine &
                " NRO_IMOVEL, " & vbNewLine &
                " COMPL_LOGR, " & vbNewLine &
                " BAIRRO, " & vbNewLine &
                " MUNICIPIO, " & vbNewLine &
                " NRO_FONE " & vbNewLine &
                " FROM TB_ENDERECOS " & vbNewLine &
                " ORDER BY COD_TIPO_ENDERECO "

        Catch ex As Exception
            Endereco_Cliente = String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Deletes by client plus address type, so every row sharing that pair is removed.
    ''' </summary>
    Public Shared Function Deleta_Endereco() As String
        Try
            Deleta_Endereco =
                " DELETE TB_ENDERECOS " & vbNewLine &
                " WHERE " & vbNewLine &
                " COD_TIPO_ENDERECO = @CODTIPOENDERECO AND " & vbNewLine &
                " COD_CLIENTE = @CODCLIENTE "

        Catch ex As Exception
            Deleta_Endereco = String.Empty
        End Try
    End Function

    Public Shared Function Inserir_Endereco() As String
        Try
            Inserir_Endereco =
                " INSERT INTO TB_ENDERECOS( " & vbNewLine &
                " COD_TIPO_ENDERECO," & vbNewLine &
                " NRO_CEP," & vbNewLine &
                " NOME_LOGRADOURO," & vbNewLine &
                " NRO_IMOVEL," & vbNewLine &
                " COMPL_LOGR," & vbNewLine &
                " BAIRRO," & vbNewLine &
                " MUNICIPIO," & vbNewLine &
                " NRO_FONE," & vbNewLine &
                " COD_CLIENTE" & vbNewLine &
                " ) VALUES ( " & vbNewLine &
                " @TIPOENDERECO," & vbNewLine &
                " @CEP," & vbNewLine &
                " @ENDERECO," & vbNewLine &
                " @NUMERO," & vbNewLine &
                " @COMPL," & vbNewLine &
                " @BAIR," & vbNewLine &
                " @MUN," & vbNewLine &
                " @FONE, " & vbNewLine &
                " @CODIGO )"
        Catch ex As Exception
            Inserir_Endereco = String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Lookup list of address types sorted by description, with no parameters.
    ''' </summary>
    Public Shared Function Tipo_Endereco_Cliente() As String
        Try
            Tipo_Endereco_Cliente =
                "SELECT " & vbNewLine &
                " COD_TIPO_ENDERECO, " & vbNewLine &
                " DSC_TIPO_ENDERECO " & vbNewLine &
                " FROM TB_TIPO_ENDERECO " & vbNewLine &
                " ORDER BY DSC_TIPO_ENDERECO "
        Catch ex As Exception
            Tipo_Endereco_Cliente = String.Empty
        End Try
    End Function

    Public Shared Function Atualiza_Dependente(ByVal sTipo As String) As String
        Try
            Select Case sTipo.ToUpper
                ' Also sets DTA_ADMISSAO, so the caller must bind @DTAADMISSAO even for a record
                ' that was inserted with Inserir_Dependente("A") and has no admission date yet.
                Case "A"
                    Atualiza_Dependente = " UPDATE TB_CONSUMIDOR_PRINC SET " & vbNewLine &
                                            " DTA_CADASTRO = @DTACAD, " & vbNewLine &
                                            " NOME_LOGRADOURO = @ENDERECO, " & vbNewLine &
                                            " NRO_IMOVEL = @NUMERO, " & vbNewLine &
                                            " COMPL_LOGR =@COMPL, " & vbNewLine &
                                            " BAIRRO = @BAIR, " & vbNewLine &
                                            " UF = @ESTADO, " & vbNewLine &
                                            " MUNICIPIO = @MUN, " & vbNewLine &
                                            " NRO_CEP = @CEP, " & vbNewLine &
                                            " NRO_FONE =@FONE, " & vbNewLine &
                                            " CPF = @CPF, " & vbNewLine &
                                            " COD_GRUPO = @GRUPO, " & vbNewLine &
                                            " COD_SETOR = @SETOR, " & vbNewLine &
                                            " DTA_GENERICA = @DTAGEN, " & vbNewLine &
                                            " DTA_ADMISSAO = @DTAADMISSAO, " & vbNewLine &
                                            " TIPO_DATA = @TIPO " & vbNewLine &
                                            " WHERE " & vbNewLine &
                                            " COD_CLIENTE = @CODCLI AND " & vbNewLine &
                                            " COD_CONSUMIDOR = @CODCONS "
                ' COD_CONSUMIDOR_RELAC and COD_DEPENDENTE are not touched. DTA_ULT_ALTERACAO is
                ' restamped by the server on every update.
                Case "B"
                    Atualiza_Dependente = " UPDATE TB_CONSUMIDOR_SEC SET " & vbNewLine &
                                            " NOME_CONSUMIDOR = @CONSUMIDOR, " & vbNewLine &
                                            " COD_TIPO_CONSUMIDOR = @TIPOCONSUMIDOR, " & vbNewLine &
                                            " VLR_LIMITE = @VLRLIMITE, " & vbNewLine &
                                            " OBSERVACAO = @OBSERVACAO, " & vbNewLine &
                                            " FLAG_BLOQUEIO = @BLOQUEIO,  " & vbNewLine &
                                            " DTA_ULT_ALTERACAO=GETDATE()" & vbNewLine &
                                            " WHERE " & vbNewLine &
                                            " COD_CLIENTE = @CODCLI AND " & vbNewLine &
                                            " COD_CONSUMIDOR = @CODCONS"
                Case Else
                    Atualiza_Dependente = String.Empty
            End Select
        Catch ex As Exception
            Atualiza_Dependente = String.Empty
        End Try
    End Function

    Public Shared Function Atualiza_Valores(ByVal sTipo As String) As String
        Try
            Select Case sTipo.ToUpper
                ' "A" reads VALOR from TB_VENDAS by its own COD_CLIENTE column. The DESCONTO
                ' subquery filters on columns of both joined tables, so only items whose sale and
                ' 'I' data row both match are counted.
                Case "A"
                    Atualiza_Valores = " SELECT " & vbNewLine &
                        " SUM(VLR_VENDA) AS VALOR, " & vbNewLine &
                        " (SELECT SUM(VLR_DESC_CAIXA) + " & vbNewLine &
                        " SUM(VLR_DESC_1)+ " & vbNewLine &
                        " SUM(VLR_DESC_2)+ " & vbNewLine &
                        " SUM(VLR_DESC_3)" & vbNewLine &
                        " FROM TB_ITENS_MOVIMENTACAO " & vbNewLine &
                        " LEFT OUTER JOIN TB_VENDAS ON " & vbNewLine &
                        " TB_VENDAS.NRO_VENDA=TB_ITENS_MOVIMENTACAO.NRO_MOVIMENTACAO AND " & vbNewLine &
                        " TB_VENDAS.COD_LOJA=TB_ITENS_MOVIMENTACAO.COD_LOJA AND " & vbNewLine &
                        " TB_VENDAS.DTA_HRA_VENDA = TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO " & vbNewLine &
                        " LEFT OUTER JOIN TB_DADOS_VENDAS ON " & vbNewLine &
                        " TB_DADOS_VENDAS.NRO_VENDA = TB_VENDAS.NRO_VENDA AND " & vbNewLine &
                        " TB_DADOS_VENDAS.DTA_HRA_VENDA = TB_VENDAS.DTA_HRA_VENDA AND " & vbNewLine &
                        " TB_DADOS_VENDAS.COD_LOJA = TB_VENDAS.COD_LOJA AND " & vbNewLine &
                        " TB_DADOS_VENDAS.STS_VENDA = TB_VENDAS.STS_VENDA AND " & vbNewLine &
                        " TB_DADOS_VENDAS.FLG_DADOS_VENDAS = 'I' " & vbNewLine &
                        " WHERE " & vbNewLine &
                        " TB_ITENS_MOVIMENTACAO.FLG_MOVIMENTACAO = 'V' AND " & vbNewLine &
                        " STS_ITEM_MOVIMENTACAO = 'A' AND " & vbNewLine &
                        " TB_ITENS_MOVIMENTACAO.NRO_MOVIMENTACAO = TB_VENDAS.NRO_VENDA AND " & vbNewLine &
                        " TB_DADOS_VENDAS.COD_CLIENTE = @CODCLIENTE AND " & vbNewLine &
                        " TB_VENDAS.STS_VENDA='A') AS DESCONTO ," & vbNewLine &
                        " (SELECT SUM(VLR_TITULO) " & vbNewLine &
                        " FROM TB_TITULO_FINANCEIRO " & vbNewLine &
                        " WHERE " & vbNewLine &
                        " COD_RELACIONADO = @CODCLIENTE AND " & vbNewLine &
                        " STS_TITULO_FINANCEIRO = 'A' AND " & vbNewLine &
                        " FLG_TITULO_FINANCEIRO = 'C') AS TITULO " & vbNewLine &
                        " FROM TB_VENDAS " & vbNewLine &
                        " WHERE " & vbNewLine &
                        " COD_CLIENTE = @CODCLIENTE AND " & vbNewLine &
                        " STS_VENDA = 'A' "

                ' "B" takes the client from TB_DADOS_VENDAS instead. The WHERE clause on its
                ' COD_CLIENTE keeps only active sales that have an 'I' data row for that client.
                ' The DESCONTO and TITULO subqueries are identical to those in "A".
                Case "B"
                    Atualiza_Valores = " SELECT SUM(VLR_VENDA) AS VALOR, " & vbNewLine &
                                        " (SELECT SUM(VLR_DESC_CAIXA) + " & vbNewLine &
                                        " SUM(VLR_DESC_1) + " & vbNewLine &
                                        " SUM(VLR_DESC_2) + " & vbNewLine &
                                        " SUM(VLR_DESC_3) " & vbNewLine &
                                        " FROM TB_ITENS_MOVIMENTACAO " & vbNewLine &
                                        " LEFT OUTER JOIN TB_VENDAS ON " & vbNewLine &
                                        " TB_VENDAS.NRO_VENDA=TB_ITENS_MOVIMENTACAO.NRO_MOVIMENTACAO AND " & vbNewLine &
                                        " TB_VENDAS.COD_LOJA=TB_ITENS_MOVIMENTACAO.COD_LOJA AND " & vbNewLine &
                                        " TB_VENDAS.DTA_HRA_VENDA = TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO " & vbNewLine &
                                        " LEFT OUTER JOIN TB_DADOS_VENDAS ON " & vbNewLine &
                                        " TB_DADOS_VENDAS.NRO_VENDA = TB_VENDAS.NRO_VENDA AND " & vbNewLine &
                                        " TB_DADOS_VENDAS.DTA_HRA_VENDA = TB_VENDAS.DTA_HRA_VENDA AND " & vbNewLine &
                                        " TB_DADOS_VENDAS.COD_LOJA = TB_VENDAS.COD_LOJA AND " & vbNewLine &
                                        " TB_DADOS_VENDAS.STS_VENDA = TB_VENDAS.STS_VENDA AND " & vbNewLine &
                                        " TB_DADOS_VENDAS.FLG_DADOS_VENDAS = 'I' " & vbNewLine &
                                        " WHERE " & vbNewLine &
                                        " TB_ITENS_MOVIMENTACAO.FLG_MOVIMENTACAO = 'V' AND " & vbNewLine &
                                        " STS_ITEM_MOVIMENTACAO = 'A' AND " & vbNewLine &
                                        " TB_ITENS_MOVIMENTACAO.NRO_MOVIMENTACAO = TB_VENDAS.NRO_VENDA AND " & vbNewLine &
                                        " TB_DADOS_VENDAS.COD_CLIENTE = @CODCLIENTE AND " & vbNewLine &
                                        " TB_VENDAS.STS_VENDA='A') AS DESCONTO ," & vbNewLine &
                                        " (SELECT SUM(VLR_TITULO) " & vbNewLine &
                                        " FROM TB_TITULO_FINANCEIRO " & vbNewLine &
                                        " WHERE " & vbNewLine &
                                        " COD_RELACIONADO = @CODCLIENTE AND " & vbNewLine &
                                        " STS_TITULO_FINANCEIRO = 'A' AND " & vbNewLine &
                                        " FLG_TITULO_FINANCEIRO = 'C') AS TITULO " & vbNewLine &
                                        " FROM TB_VENDAS " & vbNewLine &
                                        " LEFT OUTER JOIN TB_DADOS_VENDAS ON " & vbNewLine &
                                        " TB_DADOS_VENDAS.NRO_VENDA = TB_VENDAS.NRO_VENDA AND " & vbNewLine &
                                        " TB_DADOS_VENDAS.DTA_HRA_VENDA = TB_VENDAS.DTA_HRA_VENDA AND " & vbNewLine &
                                        " TB_DADOS_VENDAS.COD_LOJA = TB_VENDAS.COD_LOJA AND " & vbNewLine &
                                        " TB_DADOS_VENDAS.STS_VENDA = TB_VENDAS.STS_VENDA AND " & vbNewLine &
                                        " TB_DADOS_VENDAS.FLG_DADOS_VENDAS = 'I' " & vbNewLine &
                                        " WHERE " & vbNewLine &
                                        " TB_DADOS_VENDAS.COD_CLIENTE = @CODCLIENTE AND " & vbNewLine &
                                        " TB_VENDAS.STS_VENDA = 'A'"
                ' Any other letter returns an empty string, as does an exception raised by ToUpper
                ' on a Nothing sTipo.
                Case Else
                    Atualiza_Valores = String.Empty
            End Select
        Catch ex As Exception
            Atualiza_Valores = String.Empty
        End Try
    End Function


End Class
