' Builds SQL Server statement text for the CommandCnvsql class. It offers a sales upsert, filtered
' lookups that splice caller values into the text as quoted literals, and fixed lookups that leave
' @-named placeholders for the caller to bind. The methods are Shared and keep no state of their
' own; only Classificacao reads outside state, the current store code in ProPublicas.sCodLoja.
' Most methods wrap the build in Try/Catch and return an empty string on any exception, so a
' caller must treat an empty result as "no statement" before running it. Values are mostly
' embedded by doubling single quotes inside a quoted literal, and DBNull inputs become the bare
' keyword NULL.
Imports Almevik
Imports System.Text.RegularExpressions

Partial Public Class CommandCnvsql

#Region "INSERT"

    ''' <summary>
    ''' Retorna o SQL para inserir ou atualizar a TB_VENDAS
    ''' </summary>
    Public Shared Function InsertVda(sNRO_VENDA, _
                                    sDTA_HRA_VENDA, _
                                    sCOD_LOJA, _
                                    sSTS_VENDA, _
                                    sCOD_CAIXA, _
                                    sFLG_COMISSAO, _
                                    sCOO, _
                                    sCCF, _
                                    dPER_FATURA, _
                                    dPER_DSC_CAIXA, _
                                    dVLR_VENDA) As String

        Dim strSQL As String

        ' The Try covers both the value conversions and the assembly. Any exception raised while
        ' converting or concatenating leaves the function returning an empty string instead of
        ' partial SQL.
        Try

            ' The parameters are untyped Objects that are overwritten in place with their SQL
            ' literal form. DBNull becomes the unquoted keyword NULL. Anything else is turned to
            ' text, each apostrophe is doubled and the result is wrapped in quotes, so O'K becomes
            ' 'O''K'. Only DBNull.Value is tested, so a Nothing argument does not take the NULL
            ' branch.
            If sNRO_VENDA Is DBNull.Value Then
                sNRO_VENDA = "NULL"
            Else
                sNRO_VENDA = "'" & Replace(CStr(sNRO_VENDA), "'", "''") & "'"
            End If

            ' The date goes in as quoted text. The existence checks below compare it with
            ' CONVERT(VARCHAR, DTA_HRA_VENDA, 112), which yields the eight-digit yyyymmdd form.
            ' The caller's value must therefore be in that form for an existing sale to be found.
            ' The INSERT stores the same text in DTA_HRA_VENDA.
            If sDTA_HRA_VENDA Is DBNull.Value Then
                sDTA_HRA_VENDA = "NULL"
            Else
                sDTA_HRA_VENDA = "'" & Replace(CStr(sDTA_HRA_VENDA), "'", "''") & "'"
            End If

            If sCOD_LOJA Is DBNull.Value Then
                sCOD_LOJA = "NULL"
            Else
                sCOD_LOJA = "'" & Replace(CStr(sCOD_LOJA), "'", "''") & "'"
            End If

            If sSTS_VENDA Is DBNull.Value Then
                sSTS_VENDA = "NULL"
            Else
                sSTS_VENDA = "'" & Replace(CStr(sSTS_VENDA), "'", "''") & "'"
            End If

            If sCOD_CAIXA Is DBNull.Value Then
                sCOD_CAIXA = "NULL"
            Else
                sCOD_CAIXA = "'" & Replace(CStr(sCOD_CAIXA), "'", "''") & "'"
            End If

            If sFLG_COMISSAO Is DBNull.Value Then
                sFLG_COMISSAO = "NULL"
            Else
                sFLG_COMISSAO = "'" & Replace(CStr(sFLG_COMISSAO), "'", "''") & "'"
            End If

            ' COO and CCF are passed through LiteralNumerico and are not quoted, unlike the code
            ' columns above.
            If sCOO Is DBNull.Value Then
                sCOO = "NULL"
            Else
                sCOO = LiteralNumerico(sCOO)
            End If

            If sCCF Is DBNull.Value Then
                sCCF = "NULL"
            Else
                sCCF = LiteralNumerico(sCCF)
            End If

            ' The decimal values are first turned to text with the current culture. Swapping the
            ' comma for a dot turns a value such as 12,5 into 12.5 before LiteralNumerico receives
            ' it.
            If dPER_FATURA Is DBNull.Value Then
                dPER_FATURA = "NULL"
            Else
                dPER_FATURA = LiteralNumerico(dPER_FATURA.ToString.Replace(",", "."))
            End If

            If dPER_DSC_CAIXA Is DBNull.Value Then
                dPER_DSC_CAIXA = "NULL"
            Else
                dPER_DSC_CAIXA = LiteralNumerico(dPER_DSC_CAIXA.ToString.Replace(",", "."))
            End If

            If dVLR_VENDA Is DBNull.Value Then
                dVLR_VENDA = "NULL"
            Else
                dVLR_VENDA = LiteralNumerico(dVLR_VENDA.ToString.Replace(",", "."))
            End If


            ' A sale is identified by NRO_VENDA, COD_LOJA and the calendar day of DTA_HRA_VENDA;
            ' style 112 drops the time of day. If any of these three became NULL, the "= NULL"
            ' test matches no row, so NOT EXISTS holds and the INSERT branch runs.
            strSQL = " IF NOT EXISTS (SELECT TOP 1 NRO_VENDA " & _
                     " FROM TB_VENDAS " & _
                    " WHERE " & _
                    " NRO_VENDA = " & sNRO_VENDA & " AND " & _
                    " COD_LOJA = " & sCOD_LOJA & " AND " & _
                    " CONVERT(VARCHAR,DTA_HRA_VENDA,112) = " & sDTA_HRA_VENDA & " )" & vbCrLf & _
                    " BEGIN " & vbCrLf

            ' The column list and the VALUES list are positional and must stay in the same order.
            ' A column added to one list has to be added to the other at the same place.
            strSQL = strSQL & " INSERT INTO TB_VENDAS" & _
                    "( " & _
                    " NRO_VENDA, " & _
                    " DTA_HRA_VENDA, " & _
                    " COD_LOJA, " & _
                    " STS_VENDA, " & _
                    " COD_CAIXA ," & _
                    " FLG_COMISSAO, " & _
                    " COO, " & _
                    " CCF ," & _
                    " PER_FATURA, " & _
                    " PER_DSC_CAIXA, " & _
                    " VLR_VENDA" & _
                    ") " & _
                    " VALUES (" & _
                    " " & sNRO_VENDA & ", " & _
                    sDTA_HRA_VENDA & ", " & _
                    sCOD_LOJA & ", " & _
                    sSTS_VENDA & ", " & _
                    sCOD_CAIXA & ", " & _
                    sFLG_COMISSAO & ", " & _
                    sCOO & ", " & _
                    sCCF & ", " & _
                    dPER_FATURA & ", " & _
                    dPER_DSC_CAIXA & ", " & _
                    dVLR_VENDA & _
                    ") " & vbCrLf

            strSQL = strSQL & " END " & vbCrLf

            ' This branch runs only when a row with the key already exists. It reads the status of
            ' the first matching row and updates only when that status is not Q or T. For example,
            ' a stored 'A' with a new 'Q' becomes 'Q', while a stored 'Q' or 'T' is left
            ' untouched. A stored NULL status makes NOT IN unknown, so that row is not updated
            ' either.
            strSQL = strSQL & "ELSE IF (SELECT TOP 1 STS_VENDA " & _
                         " FROM TB_VENDAS " & _
                        " WHERE " & _
                        " NRO_VENDA = " & sNRO_VENDA & " AND " & _
                        " COD_LOJA = " & sCOD_LOJA & " AND " & _
                        " CONVERT(VARCHAR,DTA_HRA_VENDA,112) = " & sDTA_HRA_VENDA & " ) NOT IN ('Q','T') " & vbCrLf & _
                        " BEGIN " & vbCrLf

            ' For an existing sale only STS_VENDA is changed, and every other value passed in is
            ' ignored. The UPDATE touches every row matching the key, not just the single row read
            ' by TOP 1 above.
            strSQL = strSQL & " UPDATE TB_VENDAS SET " & vbCrLf & _
                        " STS_VENDA = " & sSTS_VENDA & " " & vbCrLf & _
                        " WHERE " & _
                        " NRO_VENDA = " & sNRO_VENDA & " AND " & _
                        " COD_LOJA = " & sCOD_LOJA & " AND " & _
                        " CONVERT(VARCHAR,DTA_HRA_VENDA,112) = " & sDTA_HRA_VENDA & "" & vbCrLf

            strSQL = strSQL & " END " & vbCrLf

        Catch ex As Exception
            ' An empty string is the failure signal to callers. No partial statement is returned.
            strSQL = String.Empty
        End Try


        Return strSQL

    End Function

#End Region

#Region "SELECT"

    ''' <summary>
    ''' Retorna o SQL para buscar a classificação
    ''' </summary>
    ''' <param name="sCodClassificacao">Codigo Classificação</param>
    ''' <param name="sDscClassificacao">Descrição Classificação</param>
    ''' <param name="sDtaAlteracao">Data Alteração</param>
    Public Shared Function Classificacao(sCodClassificacao As String, _
                                          sDscClassificacao As String, _
                                          sDtaAlteracao As String) As String

        Dim strSQL As String

        Try

            ' @PRINCIPAL is a plain text marker, not a bound parameter. It is swapped for a
            ' subquery only after every filter has been appended.
            strSQL = " SELECT COD_CLASSIFICACAO, " & _
                     " DSC_CLASSIFICACAO, " & _
                     " DTA_ULT_ALTERACAO, " & _
                     " @PRINCIPAL " & _
                     " FROM TB_CLASSIFICACAO "

            ' Each filter opens the WHERE clause if none exists yet, and otherwise joins with AND.
            ' The IndexOf test works only because the @PRINCIPAL subquery, which has its own
            ' WHERE, is spliced in last. For example, code 01 plus description LEIT gives WHERE
            ' COD_CLASSIFICACAO = '01' AND DSC_CLASSIFICACAO LIKE 'LEIT%'.
            If sCodClassificacao <> String.Empty Then
                If strSQL.IndexOf("WHERE") >= 0 Then
                    strSQL += " AND COD_CLASSIFICACAO = '" & Replace(sCodClassificacao, "'", "''") & "' "
                Else
                    strSQL += " WHERE " & _
                              " COD_CLASSIFICACAO = '" & Replace(sCodClassificacao, "'", "''") & "' "
                End If
            End If

            ' The description is matched as a prefix: the trailing % lets LEIT match any
            ' description that starts with LEIT.
            If sDscClassificacao <> String.Empty Then
                If strSQL.IndexOf("WHERE") >= 0 Then
                    strSQL += " AND DSC_CLASSIFICACAO LIKE '" & Replace(sDscClassificacao, "'", "''") & "%' "
                Else
                    strSQL += " WHERE " & _
                              " DSC_CLASSIFICACAO LIKE '" & Replace(sDscClassificacao, "'", "''") & "%' "
                End If
            End If

            ' The date is compared as a quoted literal and the bound is inclusive, so rows changed
            ' on or after that value are returned.
            If sDtaAlteracao <> String.Empty Then
                If strSQL.IndexOf("WHERE") >= 0 Then
                    strSQL += " AND DTA_ULT_ALTERACAO >= '" & Replace(sDtaAlteracao, "'", "''") & "' "
                Else
                    strSQL += " WHERE " & _
                              " DTA_ULT_ALTERACAO >= '" & Replace(sDtaAlteracao, "'", "''") & "' "
                End If
            End If

            strSQL += " ORDER BY DSC_CLASSIFICACAO "

            ' The marker becomes a correlated subquery. It yields 'S' when TB_OPERACAO_FISCAL has
            ' a row for this classification and the current store flagged 'S'; otherwise ISNULL
            ' turns the empty result into 'N'. The store code is read from ProPublicas.sCodLoja
            ' when the method runs, so that value must be set beforehand.
            strSQL = strSQL.Replace("@PRINCIPAL", " ISNULL((SELECT TOP 1 FLG_PRINCIPAL " & _
                                                            " FROM TB_OPERACAO_FISCAL " & _
                                                            " WHERE " & _
                                                            " COD_CLASSIFICACAO = TB_CLASSIFICACAO.COD_CLASSIFICACAO AND " & _
                                                            " COD_LOJA = '" & Replace(ProPublicas.sCodLoja, "'", "''") & "' AND " & _
                                                            " FLG_PRINCIPAL = 'S'),'N') AS PRINCIPAL")

        Catch ex As Exception
            strSQL = String.Empty
        End Try


        Return strSQL

    End Function

    ''' <summary>
    ''' Retorna o SQL do próximo código de dependente do cliente
    ''' </summary>
    ''' <param name="sCodCliente">Codigo Cliente</param>
    Public Shared Function CodigoDep(sCodCliente As String) As String

        Dim strSQL As String

        ' The next dependant code is the highest numeric COD_DEPENDENTE plus one. For example,
        ' codes 1, 2 and X give 3, because ISNUMERIC drops X. With no numeric code, MAX returns
        ' NULL and NULL + 1 stays NULL, so the single result row holds NULL. Unlike most methods
        ' here, this one has no Try/Catch.
        strSQL = " SELECT  " & vbCrLf & _
                 " MAX(CAST(COD_DEPENDENTE AS INT)) + 1 AS COD_DEPENDENTE " & vbCrLf & _
                 " FROM TB_CONSUMIDOR_SEC  " & vbCrLf & _
                 " WHERE " & vbCrLf & _
                 " COD_CLIENTE = '" & Replace(sCodCliente, "'", "''") & "' AND " & vbCrLf & _
                 " COD_CONSUMIDOR = COD_CONSUMIDOR_RELAC AND " & vbCrLf & _
                 " ISNUMERIC(COD_DEPENDENTE) = 1 " & vbCrLf

        Return strSQL

    End Function

    ''' <summary>
    ''' Retorna o sql para as datas das tabelas 
    ''' </summary>
    Public Shared Function Down(sCodloja As String) As String

        Dim strSQL As String

        Try

            ' Returns the TB_DOWN date columns for one store code. The column order is fixed, so
            ' any caller that reads the result by position depends on this order.
            strSQL = " SELECT " & vbCrLf & _
                     " COD_LOJA, " & vbCrLf & _
                     " DTA_EMPBAS, " & vbCrLf & _
                     " DTA_TABADM, " & vbCrLf & _
                     " DTA_TABABC, " & vbCrLf & _
                     " DTA_TABCTBCO, " & vbCrLf & _
                     " DTA_TABPARC, " & vbCrLf & _
                     " DTA_TABDIV, " & vbCrLf & _
                     " DTA_PRDBAS, " & vbCrLf & _
                     " DTA_PRDEST, " & vbCrLf & _
                     " DTA_ESTOQUE, " & vbCrLf & _
                     " DTA_FORBAS, " & vbCrLf & _
                     " DTA_PRDCOD, " & vbCrLf & _
                     " DTA_PRDKIT, " & vbCrLf & _
                     " DTA_PRDDET, " & vbCrLf & _
                     " DTA_PRDREL, " & vbCrLf & _
                     " DTA_PRDVENC, " & vbCrLf & _
                     " DTA_PROMOCAO, " & vbCrLf & _
                     " DTA_VENCOM, " & vbCrLf & _
                     " DTA_DBUSER, " & vbCrLf & _
                     " DTA_VENESTR, " & vbCrLf & _
                     " DTA_PRDPSI, " & vbCrLf & _
                     " DTA_CEP, " & vbCrLf & _
                     " DTA_DBCLILH, " & vbCrLf & _
                     " DTA_NOTAS " & vbCrLf & _
                     " FROM TB_DOWN " & vbCrLf & _
                     " WHERE " & vbCrLf & _
                     " COD_LOJA = '" & Replace(sCodloja, "'", "''") & "' " & vbCrLf


        Catch ex As Exception
            strSQL = String.Empty
        End Try


        Return strSQL

    End Function

#End Region

#Region "SELECT DA CONSULTA"


    ''' <summary>
    ''' Retorna o Sql de pesquisa na tabela TB_COFINS 
    ''' </summary>
    ''' <remarks>
    ''' @CODCOFINS, @FLAGCOFINS 
    ''' COD_COFINS, PER_COFINS, FLAG_COFINS, DTA_ULT_ALTERACAO 
    ''' </remarks>
    Public Shared Function SelecionaCofins() As String
        Dim strSQL As String
        Try

            ' Both @CODCOFINS and @FLAGCOFINS must be bound by the caller. ISNULL makes a missing
            ' rate read as 0 rather than NULL.
            strSQL = " SELECT " & _
                             " COD_COFINS," & _
                             " ISNULL(PER_COFINS,0) AS PER_COFINS," & _
                             " FLAG_COFINS," & _
                             " DTA_ULT_ALTERACAO " & _
                             " FROM TB_COFINS " & _
                             " WHERE " & _
                             " COD_COFINS = @CODCOFINS AND " & _
                             " FLAG_COFINS = @FLAGCOFINS "

        Catch ex As Exception
            strSQL = String.Empty
        End Try
        Return strSQL
    End Function


    ''' <summary>
    ''' Retorna o Sql de pesquisa na tabela TB_PIS 
    ''' </summary>
    ''' <remarks>
    ''' @CODPIS, @FLAGPIS 
    ''' COD_PIS, PER_PIS, FLAG_PIS, DTA_ULT_ALTERACAO 
    ''' </remarks>
    Public Shared Function SelecionaPis() As String
        Dim strSQL As String
        Try

            ' Same pattern as the COFINS lookup. @CODPIS and @FLAGPIS must be bound, and a NULL
            ' rate is returned as 0.
            strSQL = " SELECT " & _
                     " COD_PIS," & _
                     " ISNULL(PER_PIS,0) AS PER_PIS," & _
                     " FLAG_PIS," & _
                     " DTA_ULT_ALTERACAO " & _
                     " FROM TB_PIS " & _
                     " WHERE " & _
                     " COD_PIS = @CODPIS AND " & _
                     " FLAG_PIS = @FLAGPIS "

        Catch ex As Exception
            strSQL = String.Empty
        End Try
        Return strSQL
    End Function

    ''' <summary>
    ''' Retorna o Sql de pesquisa na tabela TB_ACOMP_PRODUTO 
    ''' </summary>
    ''' <remarks>
    ''' @CODACOMPPRODUTO 
    ''' COD_ACOMP_PRODUTO, DSC_ACOMP_PRODUTO, FLAG_ACOMP, COD_GRUPO_PRODUTO, DTA_ULT_ALTERACAO 
    ''' </remarks>
    Public Shared Function SelectAcomp()
        ' Both the function and strSQL are declared without a type, so the function returns an
        ' Object that holds the string. A caller compiled with strict typing must convert the
        ' result.
        Dim strSQL
        Try

            strSQL = " SELECT " & _
                     " COD_ACOMP_PRODUTO," & _
                     " DSC_ACOMP_PRODUTO," & _
                     " FLAG_ACOMP," & _
                     " COD_GRUPO_PRODUTO," & _
                     " DTA_ULT_ALTERACAO " & _
                     " FROM TB_ACOMP_PRODUTO " & _
                     " WHERE " & _
                     " COD_ACOMP_PRODUTO = @CODACOMPPRODUTO "


        Catch ex As Exception
            strSQL = String.Empty
        End Try
        Return strSQL
    End Function

    ''' <summary>
    ''' Retorna o Sql de pesquisa na tabela TB_APRESENTACAO 
    ''' </summary>
    ''' <remarks>
    ''' @CODAPRESENTACAO 
    ''' COD_APRESENTACAO, DSC_APRESENTACAO, COD_GRUPO_PRODUTO, DTA_ULT_ALTERACAO 
    ''' </remarks>
    Public Shared Function SelectApresentacao() As String
        Dim strSQL As String
        Try

            ' Only @CODAPRESENTACAO needs binding. The result includes the product group code.
            strSQL = " SELECT " & _
                         " COD_APRESENTACAO," & _
                         " DSC_APRESENTACAO," & _
                         " COD_GRUPO_PRODUTO," & _
                         " DTA_ULT_ALTERACAO " & _
                         " FROM TB_APRESENTACAO " & _
                         " WHERE " & _
                         " COD_APRESENTACAO = @CODAPRESENTACAO "

        Catch ex As Exception
            strSQL = String.Empty
        End Try
        Return strSQL
    End Function

    ''' <summary>
    ''' Retorna o Sql de pesquisa na tabela TB_ARQUIVO_MAGNETICO 
    ''' </summary>
    ''' <remarks>
    ''' @CODARQUIVOMAGNETICO  
    ''' COD_ARQUIVO_MAGNETICO, DSC_ARQUIVO_MAGNETICO, STATUS_ARQUIVO_MAGNETICO, COD_LOJA 
    ''' </remarks>
    Public Shared Function SelectArquivoMagnetico() As String
        Dim strSQL As String
        Try

            ' Filters on the code alone, even though COD_LOJA is among the returned columns.
            strSQL = " SELECT " & _
                     " COD_ARQUIVO_MAGNETICO," & _
                     " DSC_ARQUIVO_MAGNETICO," & _
                     " STATUS_ARQUIVO_MAGNETICO," & _
                     " COD_LOJA " & _
                     " FROM TB_ARQUIVO_MAGNETICO " & _
                     " WHERE " & _
                     " COD_ARQUIVO_MAGNETICO = @CODARQUIVOMAGNETICO "

        Catch ex As Exception
            strSQL = String.Empty
        End Try
        Return strSQL
    End Function

    ''' <summary>
    ''' Retorna o Sql de pesquisa na tabela TB_ATRIBUTO_1 
    ''' </summary>
    ''' <remarks>
    ''' @CODATRIBUTO1   
    ''' COD_ATRIBUTO_1, DSC_ATRIBUTO_1, DTA_ULT_ALTERACAO 
    ''' </remarks>
    Public Shared Function SelectAtributo1() As String
        Dim strSQL As String
        Try

            ' Single placeholder @CODATRIBUTO1. The second attribute table below follows the same
            ' shape with @CODATRIBUTO2.
            strSQL = " SELECT " & _
                     " COD_ATRIBUTO_1," & _
                     " DSC_ATRIBUTO_1," & _
                     " DTA_ULT_ALTERACAO " & _
                     " FROM TB_ATRIBUTO_1 " & _
                     " WHERE " & _
                     " COD_ATRIBUTO_1 = @CODATRIBUTO1 "

        Catch ex As Exception
            strSQL = String.Empty
        End Try
        Return strSQL
    End Function

    ''' <summary>
    ''' Retorna o Sql de pesquisa na tabela TB_ATRIBUTO_2
    ''' </summary>
    ''' <remarks>
    ''' @CODATRIBUTO2  
    ''' COD_ATRIBUTO_2, DSC_ATRIBUTO_2, DTA_ULT_ALTERACAO 
    ''' </remarks>
    Public Shared Function SelectAtributo2() As String
        Dim strSQL As String
        Try

            strSQL = " SELECT " & _
                     " COD_ATRIBUTO_2," & _
                     " DSC_ATRIBUTO_2," & _
                     " DTA_ULT_ALTERACAO " & _
                     " FROM TB_ATRIBUTO_2 " & _
                     " WHERE " & _
                     " COD_ATRIBUTO_2 = @CODATRIBUTO2 "

        Catch ex As Exception
            strSQL = String.Empty
        End Try
        Return strSQL
    End Function

    ''' <summary>
    ''' Retorna o Sql de pesquisa na tabela TB_BALANCA
    ''' </summary>
    ''' <remarks>
    ''' @DSCBALANCA  
    ''' COD_BALANCA,DSC_BALANCA,DSC_COMPLEMENTO,DSC_AUXILIAR,COD_LOJA,DTA_ULT_ALTERACAO 
    ''' </remarks>
    Public Shared Function SelectBalanca() As String
        Dim strSQL As String
        Try


            ' This lookup filters by description through @DSCBALANCA, not by COD_BALANCA.
            strSQL = " SELECT " & _
                     " COD_BALANCA," & _
                     " DSC_BALANCA," & _
                     " DSC_COMPLEMENTO," & _
                     " DSC_AUXILIAR," & _
                     " COD_LOJA," & _
                     " DTA_ULT_ALTERACAO " & _
                     " FROM TB_BALANCA " & _
                     " WHERE " & _
                     " DSC_BALANCA=@DSCBALANCA"

        Catch ex As Exception
            strSQL = String.Empty
        End Try
        Return strSQL
    End Function

    ''' <summary>
    ''' Retorna o Sql de pesquisa na tabela TB_BANCO 
    ''' </summary>
    ''' <remarks>   
    ''' @CODBANCO
    ''' COD_BANCO,DSC_BANCO,IDE_TRANSACAO,NRO_CGCPF,NRO_MAQUINA, 
    ''' STS_BANCO,NRO_DIAPRC,NRO_DIAS,PER_TAXA_FINANCEIRA,VLR_LIMITE, 
    ''' FLG_TIPO,INS_ESTADUAL,NRO_DDD,NRO_FONE,DSC_ENDERECO, 
    ''' DSC_BAIRRO,DSC_CIDADE,DSC_COMPLEMENTO,NRO_CEP,UF,
    ''' DSC_CONTATO,DSC_EMAIL 
    ''' </remarks>
    Public Shared Function SelectBanco() As String

        ' Built directly in the declaration with no Try/Catch. The caller binds only @CODBANCO.
        Dim strSQL As String = _
        "SELECT " & _
            "COD_BANCO," & _
            "DSC_BANCO," & _
            "IDE_TRANSACAO," & _
            "NRO_CGCPF," & _
            "NRO_MAQUINA," & _
            "STS_BANCO," & _
            "NRO_DIAPRC," & _
            "NRO_DIAS," & _
            "PER_TAXA_FINANCEIRA," & _
            "VLR_LIMITE," & _
            "FLG_TIPO," & _
            "INS_ESTADUAL," & _
            "NRO_DDD," & _
            "NRO_FONE," & _
            "DSC_ENDERECO," & _
            "DSC_BAIRRO," & _
            "DSC_CIDADE," & _
            "DSC_COMPLEMENTO," & _
            "NRO_CEP," & _
            "UF," & _
            "DSC_CONTATO," & _
            "DSC_EMAIL, " & _
            "UF " & _
        "FROM TB_BANCO WHERE COD_BANCO=@CODBANCO"

        Return strSQL

    End Function

    ''' <summary>
    ''' Retorna o Sql de pesquisa na tabela TB_CFOP 
    ''' </summary>
    ''' <remarks>
    ''' @CODCFOP 
    ''' IDE_CFOP, COD_CFOP, DSC_CFOP, TIP_CFOP, FLAG_CFOP, DTA_ULT_ALTERACAO 
    ''' </remarks>
    Public Shared Function SelectCfop() As String
        Dim strSQL As String
        Try

            ' The code is supplied through the @CODCFOP placeholder, while SelectCfopDsc embeds
            ' its argument as a quoted literal instead.
            strSQL = " SELECT " & _
                     " IDE_CFOP," & _
                     " COD_CFOP," & _
                     " DSC_CFOP," & _
                     " TIP_CFOP," & _
                     " FLAG_CFOP," & _
                     " DTA_ULT_ALTERACAO " & _
                     " FROM TB_CFOP " & _
                     " WHERE " & _
                     " COD_CFOP =@CODCFOP "

        Catch ex As Exception
            strSQL = String.Empty
        End Try
        Return strSQL
    End Function

    ''' <summary>
    ''' Retorna o Sql de pesquisa na tabela TB_CFOP 
    ''' </summary>
    ''' <remarks>
    ''' IDE_CFOP, COD_CFOP, DSC_CFOP, TIP_CFOP, FLAG_CFOP, DTA_ULT_ALTERACAO 
    ''' </remarks>
    Public Shared Function SelectCfopDsc(sDscCfop As String) As String
        Dim strSQL As String
        Try

            ' Returns the same columns as SelectCfop, but the argument is spliced into the text
            ' with its apostrophes doubled, so no parameter needs binding.
            strSQL = " SELECT " & _
                     " IDE_CFOP," & _
                     " COD_CFOP," & _
                     " DSC_CFOP," & _
                     " TIP_CFOP," & _
                     " FLAG_CFOP," & _
                     " DTA_ULT_ALTERACAO " & _
                     " FROM TB_CFOP " & _
                     " WHERE " & _
                     " COD_CFOP ='" & Replace(sDscCfop, "'", "''") & "' "

        Catch ex As Exception
            strSQL = String.Empty
        End Try
        Return strSQL
    End Function

    ''' <summary>
    ''' Retorna o SQL para buscar o cadastro de Cliente na TB_CLIENTE
    ''' </summary>
    Public Shared Function SelectCliente(sNome As String, sCnpjcpf As String) As String

        Dim strSQL As String
        ' Tracks whether at least one filter was added, so an unfiltered query is never returned.
        Dim bGerouSQL As Boolean = False

        Try

            strSQL = " SELECT " & _
                     " COD_CLIENTE " & _
                     " FROM TB_CLIENTE "

            ' Trim is used only for the emptiness test; the untrimmed name goes into the SQL. A
            ' name of only spaces adds no filter. A Nothing argument throws on Trim, and the Catch
            ' then returns an empty string.
            If sNome.Trim <> String.Empty Then
                bGerouSQL = True
                If strSQL.IndexOf("WHERE") < 0 Then
                    ' The name has its apostrophes removed rather than doubled, so A'B is compared
                    ' as 'AB'. The CNPJ/CPF value below doubles them instead.
                    strSQL += " WHERE " & _
                              " NOME_FANTASIA = '" & sNome.Replace("'", "") & "' "
                Else
                    ' The two filters are joined with OR, so a client matching either the trade
                    ' name or the document is returned. With both given the clause reads WHERE
                    ' NOME_FANTASIA = 'X' OR CNPJ_CPF = 'Y'.
                    strSQL += " OR " & _
                              " NOME_FANTASIA = '" & sNome.Replace("'", "") & "' "
                End If
            End If

            If sCnpjcpf.Trim <> String.Empty Then
                bGerouSQL = True
                If strSQL.IndexOf("WHERE") < 0 Then
                    strSQL += " WHERE " & _
                              " CNPJ_CPF = '" & Replace(sCnpjcpf, "'", "''") & "' "
                Else
                    strSQL += " OR " & _
                              " CNPJ_CPF = '" & Replace(sCnpjcpf, "'", "''") & "' "
                End If
            End If

            ' When both inputs are blank, the method returns an empty string instead of a query
            ' over the whole TB_CLIENTE table.
            If Not bGerouSQL Then
                strSQL = String.Empty
            End If

        Catch ex As Exception
            strSQL = String.Empty
        End Try


        Return strSQL

    End Function

    ''' <summary>
    ''' Retorna o Sql de pesquisa na tabela TB_CONSULTA_CHEQUE
    ''' </summary>
    Public Shared Function SelectConsultaCheque() As String
        Dim strSQL As String
        Try

            ' Both @CODCONSULTACHEQUE and @CODLOJA must be bound, and a row matches only when the
            ' code and the store agree.
            strSQL = " SELECT " & _
                     " COD_CONSULTA_CHEQUE," & _
                     " DSC_CONSULTA_CHEQUE," & _
                     " STATUS_CONSULTA_CHEQUE," & _
                     " COD_LOJA," & _
                     " DTA_ULT_ALTERACAO " & _
                     " FROM TB_CONSULTA_CHEQUE " & _
                     " WHERE COD_CONSULTA_CHEQUE=@CODCONSULTACHEQUE AND " & _
                     " COD_LOJA=@CODLOJA"

        Catch ex As Exception
            strSQL = String.Empty
        End Try
        Return strSQL
    End Function

    ''' <summary>
    ''' Retorna o Sql de pesquisa na tabela TB_DADOS_BANCO
    ''' </summary>
    Public Shared Function SelectConta() As String

        ' No Try/Catch here. The filter uses COD_LOJA even though that column is not selected, so
        ' the caller binds both @CODBANCO and @CODLOJA.
        Dim strSQL As String = "SELECT " & _
                                            "NRO_AGENCIA," & _
                                            "DIG_AGENCIA," & _
                                            "NRO_CONTA," & _
                                            "DIG_CONTA," & _
                                            "NRO_MODALIDADE," & _
                                            "NRO_CARTEIRA," & _
                                            "UF," & _
                                            "DSC_BAIRRO," & _
                                            "DSC_COMPLEMENTO," & _
                                            "DSC_ENDERECO," & _
                                            "DSC_MUNICIPIO," & _
                                            "NRO_CEP," & _
                                            "NRO_DDD," & _
                                            "NRO_TELEFONE," & _
                                            "NRO_DDD_FAX," & _
                                            "NRO_FAX," & _
                                            "DSC_EMAIL," & _
                                            "IDE_DADOS_BANCO," & _
                                            "VLR_SALDO," & _
                                            "NRO_DIAS," & _
                                            "VLR_INICIAL," & _
                                            "DSC_CONTATO," & _
                                            "STS_DADOS," & _
                                            "DTA_INICIAL," & _
                                            "COD_BANCO,UF " & _
                             "FROM TB_DADOS_BANCO " & _
                             "WHERE COD_BANCO=@CODBANCO AND " & _
                                   "COD_LOJA=@CODLOJA "

        Return strSQL

    End Function

    ''' <summary>
    ''' Retorna o Sql de pesquisa na tabela TB_CONSUMIDOR_SEC 
    ''' </summary>
    Public Shared Function SelectConsumidor(sCodCliente As String, sCodDependente As String) As String
        Dim strSQL As String
        Try

            ' Restricts to rows whose COD_CONSUMIDOR equals COD_CONSUMIDOR_RELAC, the same
            ' condition used by CodigoDep, SelectDep and SelectDependente.
            strSQL = " SELECT " & _
                     " COD_CONSUMIDOR ," & _
                     " COD_CLIENTE," & _
                     " COD_DEPENDENTE " & _
                     " FROM TB_CONSUMIDOR_SEC " & _
                     " WHERE " & _
                     " COD_CONSUMIDOR = COD_CONSUMIDOR_RELAC AND " & _
                     " COD_CLIENTE ='" & Replace(sCodCliente, "'", "''") & "' "

            ' The dependant filter is optional. In VB, Nothing compares equal to String.Empty, so
            ' both an empty string and Nothing skip it and return every such row for the client.
            If sCodDependente <> String.Empty Then
                strSQL += " AND COD_DEPENDENTE = '" & Replace(sCodDependente, "'", "''") & "' " & vbCrLf
            End If


        Catch ex As Exception
            strSQL = String.Empty
        End Try
        Return strSQL
    End Function

    ''' <summary>
    ''' Retorna o Sql de pesquisa na tabela TB_CREDIARIO
    ''' </summary>
    Public Shared Function SelectCrediario() As String
        Dim strSQL As String
        Try

            ' All four placeholders must be bound. The ISNULL calls affect only the returned
            ' values: the WHERE clause compares the raw columns, so rows with NULL in
            ' QTD_PARCELAS, QTD_PERIODO or NRO_INICIAL never match.
            strSQL = "SELECT" & vbCrLf & _
                     " COD_CREDIARIO," & vbCrLf & _
                     " ISNULL(QTD_PARCELAS,0) AS QTD_PARCELAS," & vbCrLf & _
                     " ISNULL(QTD_PERIODO,0) AS QTD_PERIODO," & vbCrLf & _
                     " ISNULL(NRO_INICIAL,0) AS NRO_INICIAL," & vbCrLf & _
                     " ISNULL(PER_JUROS,0) AS PER_JUROS," & vbCrLf & _
                     " ISNULL(VLR_MINIMO,0) AS VLR_MINIMO," & vbCrLf & _
                     " COD_USUARIO," & vbCrLf & _
                     " DTA_ULT_ALTERACAO" & vbCrLf & _
                     " FROM TB_CREDIARIO" & vbCrLf & _
                     " WHERE COD_LOJA=@CODLOJA AND" & vbCrLf & _
                     " QTD_PARCELAS=@QTDPARCELAS AND " & vbCrLf & _
                     " QTD_PERIODO=@QTDPERIODO AND " & vbCrLf & _
                     " NRO_INICIAL=@NROINICIAL "

        Catch ex As Exception
            strSQL = String.Empty
        End Try

        Return strSQL

    End Function

    ''' <summary>
    ''' Retorna o Sql de pesquisa na tabela TB_CURVAS
    ''' </summary>
    Public Shared Function SelectCurvas() As String
        Dim strSQL As String
        Try

            ' Three placeholders must be bound: @IDEABC, @FLGABC and @CODLOJA.
            strSQL = " SELECT " & _
                     " IDE_ABC," & _
                     " FLG_ABC," & _
                     " PER_ABC," & _
                     " COD_LOJA," & _
                     " DTA_ULT_ALTERACAO " & _
                     " FROM TB_CURVAS " & _
                     " WHERE " & _
                     " IDE_ABC=@IDEABC AND " & _
                     " FLG_ABC=@FLGABC AND " & _
                     " COD_LOJA=@CODLOJA"

        Catch ex As Exception
            strSQL = String.Empty
        End Try

        Return strSQL

    End Function

    ''' <summary>
    ''' Retorna o Sql de pesquisa na tabela TB_CONSUMIDOR_SEC
    ''' </summary>
    Public Shared Function SelectDep(sCodCli As String, sCodDep As String) As String
        Dim strSQL As String
        Try

            ' The client and dependant codes are embedded as quoted literals. The equality on
            ' COD_CONSUMIDOR_RELAC limits the result to self-related rows. SelectDepDep differs
            ' from this method only by using <> there.
            strSQL = " SELECT " & _
                     " COD_CONSUMIDOR " & _
                     " FROM TB_CONSUMIDOR_SEC " & _
                     " WHERE " & _
                     " COD_CLIENTE = '" & Replace(sCodCli, "'", "''") & "' AND " & _
                     " COD_DEPENDENTE = '" & Replace(sCodDep, "'", "''") & "' AND " & _
                     " COD_CONSUMIDOR = COD_CONSUMIDOR_RELAC"

        Catch ex As Exception
            strSQL = String.Empty
        End Try
        Return strSQL
    End Function

    ''' <summary>
    ''' Retorna o Sql de pesquisa na tabela TB_CONSUMIDOR_SEC 
    ''' </summary>
    Public Shared Function SelectDepDep(sCodCli As String, sCodDep As String) As String
        Dim strSQL As String
        Try

            ' Same lookup as SelectDep, but the <> test returns only rows whose COD_CONSUMIDOR
            ' differs from COD_CONSUMIDOR_RELAC.
            strSQL = " SELECT " & _
                     " COD_CONSUMIDOR " & _
                     " FROM TB_CONSUMIDOR_SEC " & _
                     " WHERE " & _
                     " COD_CLIENTE = '" & Replace(sCodCli, "'", "''") & "' AND " & _
                     " COD_DEPENDENTE = '" & Replace(sCodDep, "'", "''") & "' AND " & _
                     " COD_CONSUMIDOR <> COD_CONSUMIDOR_RELAC"

        Catch ex As Exception
            strSQL = String.Empty
        End Try
        Return strSQL
    End Function

    ''' <summary>
    ''' Retorna o Sql de pesquisa na tabela TB_CONSUMIDOR_SEC 
    ''' </summary>
    Public Shared Function SelectDependente(sCodCliente As String, sCodDep As String) As String

        Dim strSQL As String

        ' Uses the same filter as SelectDep but returns the dependant code and name. It has no
        ' Try/Catch, so exceptions reach the caller.
        strSQL = " SELECT  " & vbCrLf & _
                 " COD_DEPENDENTE, " & vbCrLf & _
                 " NOME_CONSUMIDOR " & vbCrLf & _
                 " FROM TB_CONSUMIDOR_SEC " & vbCrLf & _
                 " WHERE " & vbCrLf & _
                 " COD_CLIENTE = '" & Replace(sCodCliente, "'", "''") & "' AND " & vbCrLf & _
                 " COD_DEPENDENTE = '" & Replace(sCodDep, "'", "''") & "' AND " & vbCrLf & _
                 " COD_CONSUMIDOR = COD_CONSUMIDOR_RELAC " & vbCrLf

        Return strSQL

    End Function

    ''' <summary>
    ''' Retorna o Sql de pesquisa na tabela TB_ENDERECO_PRODUTO
    ''' </summary>
    ''' <remarks>
    ''' @CODENDERECOPRODUTO
    ''' COD_ENDERECO_PRODUTO,DSC_ENDERECO_PRODUTO,DTA_ULT_ALTERACAO 
    ''' </remarks>
    Public Shared Function SelectEndpr() As String
        Dim strSQL As String
        Try

            ' Single placeholder @CODENDERECOPRODUTO, with the description and last change date
            ' returned.
            strSQL = " SELECT " & _
                     " COD_ENDERECO_PRODUTO," & _
                     " DSC_ENDERECO_PRODUTO," & _
                     " DTA_ULT_ALTERACAO " & _
                     " FROM TB_ENDERECO_PRODUTO " & _
                     " WHERE " & _
                     " COD_ENDERECO_PRODUTO = @CODENDERECOPRODUTO "

        Catch ex As Exception
            strSQL = String.Empty
        End Try
        Return strSQL
    End Function

    ''' <summary>
    ''' Retorna o Sql de pesquisa na tabela TB_FABRICANTE
    ''' </summary>
    Public Shared Function SelectForbas() As String
        Dim strSQL As String
        Try

            ' Returns only the code and trade name, keyed by the @CODFABRICANTE placeholder.
            strSQL = "SELECT " & _
                     " COD_FABRICANTE, " & _
                     " DSC_FANTASIA " & _
                     " FROM TB_FABRICANTE " & _
                     " WHERE " & _
                     " COD_FABRICANTE = @CODFABRICANTE"

        Catch ex As Exception
            strSQL = String.Empty
        End Try
        Return strSQL
    End Function

    ''' <summary>
    ''' Retorna o Sql de pesquisa na tabela TB_GAVETAS
    ''' </summary>
    ''' <remarks>
    ''' @CODGAVETAS
    ''' COD_GAVETAS, DSC_GAVETAS, DTA_ULT_ALTERACAO 
    ''' </remarks>
    Public Shared Function SelectGavetas() As String
        Dim strSQL As String
        Try

            ' Single placeholder @CODGAVETAS. It follows the same fixed-lookup pattern as the
            ' methods above, returning an empty string if the build throws.
            strSQL = " SELECT " & _
                     " COD_GAVETAS," & _
                     " DSC_GAVETAS," & _
                     " DTA_ULT_ALTERACAO " & _
                     " FROM TB_GAVETAS " & _
                     " WHERE COD_GAVETAS=@CODGAVETAS"

        Catch ex As Exception
            strSQL = String.Empty
        End Try
        Return strSQL
    End Function


#End Region

End Class
