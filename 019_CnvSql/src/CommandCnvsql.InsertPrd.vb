' Produces the T-SQL text used to insert fiscal-operation, product, stock, note, promotion and lot
' rows into SQL Server tables. Every method is Shared and only returns a command string; nothing
' here runs it. The caller must bind each named @ parameter before executing, except in
' InsertNota, which embeds its values as quoted literals, and InsertPrdest, which mixes both.
' Several statements wrap the INSERT in IF NOT EXISTS so an existing row is left alone; the rest
' insert whenever they are run. Every INSERT stamps DTA_ULT_ALTERACAO with the server's GETDATE(),
' and any exception while building a string is caught and turned into an empty string, so callers
' should treat an empty result as failure.
Imports System.Data.SqlClient
Imports Auxiliares

Partial Public Class CommandCnvsql
    ''' <summary>
    ''' Unguarded insert into TB_MVA with five bound parameters; nothing here checks for an existing
    ''' row, so a caller that must avoid duplicates has to check first.
    ''' </summary>
    Public Shared Function InsertMVA() As String
        Try
            InsertMVA = " INSERT INTO TB_MVA (" & _
    " COD_MVA, " & _
    " DSC_MVA, " & _
    " PER_ESTADUAL, " & _
    " PER_INTER_ESTADUAL, " & _
    " COD_LOJA, " & _
    " DTA_ULT_ALTERACAO) " & _
    "VALUES( " & _
    " @CODMVA, " & _
    " @DSCMVA, " & _
    " @PERESTADUAL, " & _
    " @PERINTERESTADUAL, " & _
    " @CODLOJA, " & _
    " GETDATE()) "
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Builds a guarded insert for one TB_NOTA row with every value embedded as text instead of
    ''' parameters, so the result runs without binding anything. Each argument has its single quotes
    ''' doubled (A'B becomes A''B) to keep the value inside its quoted literal. The full sDtaNota
    ''' goes into both DTA_HRA_NOTA and DTA_EMISSAO, and FLAG_SITUACAO and DSC_ADICIONAL always get
    ''' the fixed values 'F' and 'CNVSQL'.
    ''' </summary>
    Public Shared Function InsertNota(sCodLoja As String, sCodRelaciona As String, sDtaNota As String, sNroCnpj As String, sNroNota As String, sFlgRel As String) As String
        Try
            ' The duplicate check matches store, relation code, CNPJ, note number, relation flag
            ' and only the day of DTA_HRA_NOTA: style 112 renders that column as yyyymmdd, so the
            ' first eight characters of sDtaNota must be in that same form. A sDtaNota shorter
            ' than eight characters, or Nothing, makes Substring throw, and the Catch then returns
            ' an empty string.
            InsertNota = " IF NOT EXISTS(SELECT NRO_NOTA FROM TB_NOTA  " & vbCrLf & _
            "							  WHERE  " & vbCrLf & _
            "							  COD_LOJA = '" & Replace(sCodLoja, "'", "''") & "' AND  " & vbCrLf & _
            "							  COD_RELACIONA = '" & Replace(sCodRelaciona, "'", "''") & "' AND  " & vbCrLf & _
            "							  CONVERT(VARCHAR,DTA_HRA_NOTA,112) = '" & Replace(sDtaNota.Substring(0, 8), "'", "''") & "' AND  " & vbCrLf & _
            "							  NRO_CNPJ = '" & Replace(sNroCnpj, "'", "''") & "' AND  " & vbCrLf & _
            "							  NRO_NOTA = '" & Replace(sNroNota, "'", "''") & "' AND " & vbCrLf & _
            "							  FLAG_RELACIONA = '" & Replace(sFlgRel, "'", "''") & "') " & vbCrLf & _
            " BEGIN " & vbCrLf & _
            " " & vbCrLf & _
            "			INSERT INTO TB_NOTA ( " & vbCrLf & _
            "					COD_LOJA,  " & vbCrLf & _
            "					COD_RELACIONA,  " & vbCrLf & _
            "					NRO_CNPJ, " & vbCrLf & _
            "					DTA_HRA_NOTA, " & vbCrLf & _
            "					DTA_EMISSAO, " & vbCrLf & _
            "					NRO_NOTA, " & vbCrLf & _
            "					FLAG_RELACIONA, " & vbCrLf & _
            "					FLAG_SITUACAO, " & vbCrLf & _
            "					DSC_ADICIONAL, " & vbCrLf & _
            "					DTA_ULT_ALTERACAO) " & vbCrLf & _
            "					VALUES( " & vbCrLf & _
            "					'" & Replace(sCodLoja, "'", "''") & "', " & vbCrLf & _
            "					'" & Replace(sCodRelaciona, "'", "''") & "', " & vbCrLf & _
            "					'" & Replace(sNroCnpj, "'", "''") & "', " & vbCrLf & _
            "					'" & Replace(sDtaNota, "'", "''") & "', " & vbCrLf & _
            "					'" & Replace(sDtaNota, "'", "''") & "', " & vbCrLf & _
            "					'" & Replace(sNroNota, "'", "''") & "', " & vbCrLf & _
            "					'" & Replace(sFlgRel, "'", "''") & "', " & vbCrLf & _
            "					'F', " & vbCrLf & _
            "					'CNVSQL', " & vbCrLf & _
            "					GETDATE()) " & vbCrLf & _
            " END " & vbCrLf

        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Builds a guarded insert into TB_OPERACAO_FISCAL in three appends (IF header, INSERT, END)
    ''' that must stay in this order for the batch to parse.
    ''' </summary>
    Public Shared Function InsertOperacao() As String
        Try
            ' A row is skipped when one already exists with the same classification, operation
            ' type flag, CFOP, operation flag, CGCPF flag and store; these parameters use the FLAG
            ' prefix, unlike the FLG names used by the entry and exit variants below.
            InsertOperacao = " IF NOT EXISTS (SELECT COD_CLASSIFICACAO FROM TB_OPERACAO_FISCAL WHERE " & _
    " COD_CLASSIFICACAO = @CODCLASSIFICACAO AND " & _
    " FLG_TIPO_OPERACAO = @FLAGTIPOOPERACAO AND " & _
    " IDE_CFOP = @IDECFOP AND " & _
    " FLG_OPERACAO = @FLAGOPERACAO AND " & _
    " FLG_CGCPF = @FLAGCGCPF AND " & _
    " COD_LOJA = @CODLOJA ) " & vbCrLf & _
    " BEGIN " & vbCrLf
            ' Columns and VALUES match by position, so a new column needs its value at the same
            ' place. COD_MVA is filled from @IDEMVA, so the caller must add a parameter with that
            ' exact name.
            InsertOperacao = InsertOperacao & " INSERT INTO TB_OPERACAO_FISCAL( " & vbCrLf & _
    " COD_CLASSIFICACAO," & vbCrLf & _
    " COD_TRIBUTACAO," & vbCrLf & _
    " PER_TRIBUTACAO," & vbCrLf & _
    " COD_SITUACAO," & vbCrLf & _
    " PER_SITUACAO," & vbCrLf & _
    " FLG_TIPO_OPERACAO," & vbCrLf & _
    " FLG_OPERACAO," & vbCrLf & _
    " COD_ORIGEM," & vbCrLf & _
    " COD_MVA," & vbCrLf & _
    " FLG_CGCPF," & vbCrLf & _
    " VLR_IPI," & vbCrLf & _
    " DSC_OPERACAO," & vbCrLf & _
    " FLG_DEFAULT," & vbCrLf & _
    " FLG_PRINCIPAL," & vbCrLf & _
    " FLG_ESTADO," & vbCrLf & _
    " COD_PIS," & vbCrLf & _
    " COD_COFINS," & vbCrLf & _
    " FLG_PIS," & vbCrLf & _
    " FLG_COFINS," & vbCrLf & _
    " COD_LOJA," & vbCrLf & _
    " IDE_CFOP," & vbCrLf & _
    " DTA_ULT_ALTERACAO)" & vbCrLf & _
    " VALUES( " & vbCrLf & _
    " @CODCLASSIFICACAO," & vbCrLf & _
    " @CODTRIBUTACAO," & vbCrLf & _
    " @PERTRIBUTACAO," & vbCrLf & _
    " @CODSITUACAO," & vbCrLf & _
    " @PERSITUACAO," & vbCrLf & _
    " @FLAGTIPOOPERACAO," & vbCrLf & _
    " @FLAGOPERACAO," & vbCrLf & _
    " @CODORIGEM," & vbCrLf & _
    " @IDEMVA," & vbCrLf & _
    " @FLAGCGCPF," & vbCrLf & _
    " @VLRIPI," & vbCrLf & _
    " @DSCOPERACAO," & vbCrLf & _
    " @FLAGDEFAULT," & vbCrLf & _
    " @FLAGPRINCIPAL," & vbCrLf & _
    " @FLAGESTADO," & vbCrLf & _
    " @CODPIS," & vbCrLf & _
    " @CODCOFINS," & vbCrLf & _
    " @FLAGPIS," & vbCrLf & _
    " @FLAGCOFINS," & vbCrLf & _
    " @CODLOJA," & vbCrLf & _
    " @IDECFOP," & vbCrLf & _
    " GETDATE())" & vbCrLf
            ' Closes the BEGIN opened by the IF NOT EXISTS header.
            InsertOperacao = InsertOperacao & " END " & vbCrLf
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Entry-side fiscal-operation insert with the same six-column existence check. Operation type,
    ''' operation flag, description, PIS and COFINS values come from ENT-suffixed parameters, while
    ''' classification, store, CFOP, CGCPF, default, state, taxation, situation and origin share
    ''' their names with InserirOperacaoSaida, so one command holding both sets of parameters can
    ''' run either text.
    ''' </summary>
    Public Shared Function InserirOperacaoEntrada() As String
        Try
            ' FLG_PRINCIPAL is always written as 'N' here. Unlike InsertOperacao, COD_MVA and
            ' VLR_IPI are absent from the column list, so this statement supplies no value for
            ' them.
            InserirOperacaoEntrada = " IF NOT EXISTS (SELECT COD_CLASSIFICACAO FROM TB_OPERACAO_FISCAL " & vbCrLf & _
                                    "										WHERE " & vbCrLf & _
                                    "										COD_CLASSIFICACAO = @CODCLASSIFICACAO AND " & vbCrLf & _
                                    "										COD_LOJA = @CODLOJA AND " & vbCrLf & _
                                    "										IDE_CFOP = @IDECFOP AND " & vbCrLf & _
                                    "										FLG_TIPO_OPERACAO = @FLGTIPOOPERACAOENT AND" & vbCrLf & _
                                    "										FLG_OPERACAO = @FLGOPERACAOENT AND " & vbCrLf & _
                                    "										FLG_CGCPF = @FLGCGCPF )" & vbCrLf & _
                                    " BEGIN" & vbCrLf & _
                                    "		INSERT INTO TB_OPERACAO_FISCAL(" & vbCrLf & _
                                    "					COD_CLASSIFICACAO," & vbCrLf & _
                                    "					IDE_CFOP," & vbCrLf & _
                                    "					FLG_TIPO_OPERACAO," & vbCrLf & _
                                    "					FLG_OPERACAO," & vbCrLf & _
                                    "					FLG_CGCPF," & vbCrLf & _
                                    "					FLG_PRINCIPAL," & vbCrLf & _
                                    "					DTA_ULT_ALTERACAO," & vbCrLf & _
                                    "					FLG_DEFAULT," & vbCrLf & _
                                    "					DSC_OPERACAO," & vbCrLf & _
                                    "					FLG_ESTADO," & vbCrLf & _
                                    "					COD_TRIBUTACAO," & vbCrLf & _
                                    "					PER_TRIBUTACAO," & vbCrLf & _
                                    "					COD_SITUACAO," & vbCrLf & _
                                    "					PER_SITUACAO, " & vbCrLf & _
                                    "              COD_LOJA, " & vbCrLf & _
                                    "              COD_PIS, " & vbCrLf & _
                                    "              FLG_PIS, " & vbCrLf & _
                                    "              COD_COFINS, " & vbCrLf & _
                                    "              FLG_COFINS, " & vbCrLf & _
                                    "              COD_ORIGEM)" & vbCrLf & _
                                    "					VALUES(" & vbCrLf & _
                                    "					@CODCLASSIFICACAO," & vbCrLf & _
                                    "					@IDECFOP," & vbCrLf & _
                                    "					@FLGTIPOOPERACAOENT," & vbCrLf & _
                                    "					@FLGOPERACAOENT," & vbCrLf & _
                                    "					@FLGCGCPF," & vbCrLf & _
                                    "					'N'," & vbCrLf & _
                                    "					GETDATE()," & vbCrLf & _
                                    "					@FLGDEFAULT," & vbCrLf & _
                                    "					@DSCOPERACAOENT," & vbCrLf & _
                                    "					@FLGESTADO," & vbCrLf & _
                                    "					@CODTRIBUTACAO," & vbCrLf & _
                                    "					@PERTRIBUTACAO," & vbCrLf & _
                                    "					@CODSITUACAO," & vbCrLf & _
                                    "					@PERSITUACAO, " & vbCrLf & _
                                    "              @CODLOJA, " & vbCrLf & _
                                    "              @CODPISENT, " & vbCrLf & _
                                    "              @FLGPISENT, " & vbCrLf & _
                                    "              @CODCOFINSENT, " & vbCrLf & _
                                    "              @FLGCOFINSENT, " & vbCrLf & _
                                    "              @CODORIGEM)" & vbCrLf & _
                                    "					" & vbCrLf & _
                                    " END" & vbCrLf
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Exit-side fiscal-operation insert with the same existence check as the entry variant but
    ''' unsuffixed parameter names. The text is built in four appends, each ending inside the column
    ''' or value list, so they must stay in order; each later piece starts with vbCrLf to separate
    ''' it from the one before.
    ''' </summary>
    Public Shared Function InserirOperacaoSaida() As String
        Try

            InserirOperacaoSaida = " IF NOT EXISTS (SELECT COD_CLASSIFICACAO FROM TB_OPERACAO_FISCAL " & vbCrLf & _
                                    "										WHERE " & vbCrLf & _
                                    "										COD_CLASSIFICACAO = @CODCLASSIFICACAO AND " & vbCrLf & _
                                    "										COD_LOJA = @CODLOJA AND " & vbCrLf & _
                                    "										IDE_CFOP = @IDECFOP AND " & vbCrLf & _
                                    "										FLG_TIPO_OPERACAO = @FLGTIPOOPERACAO AND" & vbCrLf & _
                                    "										FLG_OPERACAO = @FLGOPERACAO AND " & vbCrLf & _
                                    "										FLG_CGCPF = @FLGCGCPF )" & vbCrLf & _
                                    " BEGIN" & vbCrLf & _
                                    "		INSERT INTO TB_OPERACAO_FISCAL(" & vbCrLf & _
                                    "					COD_CLASSIFICACAO," & vbCrLf & _
                                    "					IDE_CFOP," & vbCrLf & _
                                    "					FLG_TIPO_OPERACAO," & vbCrLf & _
                                    "					FLG_OPERACAO," & vbCrLf & _
                                    "					FLG_CGCPF," & vbCrLf & _
                                    "					FLG_PRINCIPAL," & vbCrLf & _
                                    "					DTA_ULT_ALTERACAO," & vbCrLf & _
                                    "					FLG_DEFAULT," & vbCrLf & _
                                    "					DSC_OPERACAO," & vbCrLf & _
                                    "					FLG_ESTADO," & vbCrLf & _
                                    "					COD_TRIBUTACAO," & vbCrLf & _
                                    "					PER_TRIBUTACAO," & vbCrLf & _
                                    "					COD_SITUACAO," & vbCrLf & _
                                    "					PER_SITUACAO, " & vbCrLf & _
                                    "              COD_LOJA, " & vbCrLf & _
                                    "              COD_PIS, " & vbCrLf & _
                                    "              FLG_PIS, " & vbCrLf & _
                                    "              COD_COFINS, " & vbCrLf & _
                                    "              FLG_COFINS,"

            ' FLG_PRINCIPAL is decided at insert time. The subquery looks for any row with the
            ' same classification and store already marked 'S', whatever its CFOP or flags. If one
            ' exists the new row gets 'N'; if none does the subquery yields NULL, NULL = 'S' is
            ' not true, and the new row gets 'S'. So the first operation stored this way for a
            ' classification in a store becomes the principal one.
            InserirOperacaoSaida = InserirOperacaoSaida & vbCrLf & _
                                   "              COD_ORIGEM ) " & vbCrLf & _
                                    "					VALUES(" & vbCrLf & _
                                    "					@CODCLASSIFICACAO," & vbCrLf & _
                                    "					@IDECFOP," & vbCrLf & _
                                    "					@FLGTIPOOPERACAO," & vbCrLf & _
                                    "					@FLGOPERACAO," & vbCrLf & _
                                    "					@FLGCGCPF," & vbCrLf & _
                                    "					(CASE WHEN (SELECT TOP 1 ISNULL(FLG_PRINCIPAL, 'N') FROM TB_OPERACAO_FISCAL " & _
                                    " WHERE " & _
                                    " COD_CLASSIFICACAO = @CODCLASSIFICACAO AND " & _
                                    " COD_LOJA = @CODLOJA AND " & _
                                    " FLG_PRINCIPAL = 'S') = 'S' THEN 'N' ELSE 'S' END),"

            ' Continues the VALUES list from DTA_ULT_ALTERACAO; positions must keep matching the
            ' column list built above.
            InserirOperacaoSaida = InserirOperacaoSaida & vbCrLf & _
                                   "					GETDATE()," & vbCrLf & _
                                    "					@FLGDEFAULT," & vbCrLf & _
                                    "					@DSCOPERACAO," & vbCrLf & _
                                    "					@FLGESTADO," & vbCrLf & _
                                    "					@CODTRIBUTACAO," & vbCrLf & _
                                    "					@PERTRIBUTACAO," & vbCrLf & _
                                    "					@CODSITUACAO," & vbCrLf & _
                                    "					@PERSITUACAO, " & vbCrLf & _
                                    "              @CODLOJA, " & vbCrLf & _
                                    "              @CODPIS, " & vbCrLf & _
                                    "              @FLGPIS, " & vbCrLf & _
                                    "              @CODCOFINS, " & vbCrLf & _
                                    "              @FLGCOFINS, "

            ' Closes the VALUES list and the BEGIN block opened by the existence check.
            InserirOperacaoSaida = InserirOperacaoSaida & vbCrLf & _
                                   "              @CODORIGEM)" & vbCrLf & _
                                    "					" & vbCrLf & _
                                    " END" & vbCrLf
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function


    Public Shared Function InsertPrdbas() As String
        Try

            InsertPrdbas = " IF NOT EXISTS (SELECT COD_PRODUTO FROM TB_PRODUTO_BASICO " & _
    " WHERE " & _
    " COD_PRODUTO = @CODPRODUTO) " & vbCrLf & _
    " BEGIN " & vbCrLf

            InsertPrdbas = InsertPrdbas & "INSERT INTO TB_PRODUTO_BASICO (" & vbCrLf & _
    " COD_PRODUTO, " & vbCrLf & _
    " COD_LINHA_PRODUTO, " & vbCrLf & _
    " COD_ATRIBUTO_1, " & vbCrLf & _
    " COD_ATRIBUTO_2, " & vbCrLf & _
    " COD_FABRICANTE, " & vbCrLf & _
    " COD_UNIDADE, " & vbCrLf & _
    " DSC_PRODUTO, " & vbCrLf & _
    " DSC_TECNICO, " & vbCrLf & _
    " COD_GRUPO_PRODUTO, " & vbCrLf & _
    " COD_TIPO_PRODUTO, " & vbCrLf & _
    " QTA_INFO, " & vbCrLf & _
    " COD_CLASSIFICACAO, " & vbCrLf & _
    " FLAG_ARREDONDAMENTO, " & vbCrLf & _
    " FLAG_PROPRIO, " & vbCrLf & _
    " DTA_ULT_ALTERACAO, " & vbCrLf & _
    " COD_UNIDADE_MEDIDA, " & vbCrLf & _
    " DTA_INCLUSAO, " & vbCrLf & _
    " DSC_CEST ) " & vbCrLf & _
    " VALUES (" & vbCrLf & _
    " @CODPRODUTO, " & vbCrLf & _
    " @CODLINHAPRODUTO, " & vbCrLf & _
    " @CODATRIBUTO1, " & vbCrLf & _
    " @CODATRIBUTO2, " & vbCrLf & _
    " @CODFABRICANTE, " & vbCrLf & _
    " @CODUNIDADE, " & vbCrLf & _
    " @DSCPRODUTO, " & vbCrLf & _
    " @DSCTECNICO, " & vbCrLf & _
    " @CODGRUPOPRODUTO, " & vbCrLf & _
    " @CODTIPOPRODUTO, " & vbCrLf & _
    " @QTAINFO, " & vbCrLf & _
    " @CODCLASSIFICACAO, " & vbCrLf & _
    " @FLAGARREDONDAMENTO, " & vbCrLf & _
    " @FLAGPROPRIO, " & vbCrLf & _
    " GETDATE(), " & vbCrLf & _
    " @CODUNIDADEMEDIDA,  GETDATE(), " & vbCrLf & _
    " @DSCCEST) " & vbCrLf
            InsertPrdbas = InsertPrdbas & " END " & vbCrLf
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Unguarded insert of one alternative code for a product and store; every execution adds a
    ''' row.
    ''' </summary>
    Public Shared Function InsertPrdcod() As String
        Try
            InsertPrdcod = " INSERT INTO TB_CODIGO_ALTERNATIVO( " & _
    " COD_PRODUTO, " & _
    " COD_ALTERNATIVO, " & _
    " DSC_ALTERNATIVO, " & _
    " COD_FABRICANTE, " & _
    " COD_LOJA, " & _
    " STATUS_ALTERNATIVO, " & _
    " DTA_ULT_ALTERACAO) " & _
    " VALUES ( " & _
    " @CODPRODUTO, " & _
    " @CODALTERNATIVO, " & _
    " @DSCALTERNATIVO, " & _
    " @CODFABRICANTE, " & _
    " @CODLOJA, " & _
    " @STATUSALTERNATIVO, " & _
    " GETDATE()) "
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Unguarded insert of a detail entry; InsertPrdRel writes the rows that pair a COD_DETALHE
    ''' with a COD_PRODUTO.
    ''' </summary>
    Public Shared Function InsertPrdDet() As String
        Try
            InsertPrdDet = " INSERT INTO TB_PRODUTO_DETALHE ( " & _
    " COD_DETALHE, " & _
    " DSC_DETALHE, " & _
    " STATUS_DETALHE, " & _
    " DSC_OBS1, " & _
    " DTA_ULT_ALTERACAO) " & _
    " VALUES ( " & _
    " @CODDETALHE, " & _
    " @DSCDETALHE, " & _
    " @STATUSDETALHE, " & _
    " @DSCOBS1, " & _
    " GETDATE()) "
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    Public Shared Function InsertPrdest(ByVal sCodLoja() As String) As String
        Try
            ' Starts empty so each loop pass can append its own IF...END block.
            InsertPrdest = String.Empty
            For i As Integer = 0 To sCodLoja.Length - 1
                Dim qtaEstoque As String = String.Empty
                ' Only the store matching the cod_loja of Publicas.drEmpresa gets the bound
                ' @QTAESTOQUE; every other store is seeded with zero. For example, with sCodLoja =
                ' {"1", "2"} and a current store code of "1", the block for store 1 writes
                ' @QTAESTOQUE and the block for store 2 writes 0. Codes are compared as exact
                ' strings, so "01" does not match "1".
                If sCodLoja(i).ToString = Publicas.drEmpresa("cod_loja").ToString Then
                    qtaEstoque = "@QTAESTOQUE"
                Else
                    ' The Integer 0 becomes the string "0" on assignment and lands in the SQL as a
                    ' bare numeric literal.
                    qtaEstoque = 0
                End If
                ' The store code is embedded as a quoted literal with single quotes doubled,
                ' because it changes from block to block, while @CODPRODUTO stays a parameter
                ' shared by every block in the batch.
                InsertPrdest = InsertPrdest & " If Not EXISTS (Select COD_PRODUTO FROM TB_PRODUTO_ESTOQUE " & _
    " WHERE " & _
    " COD_PRODUTO = @CODPRODUTO " & _
    "And " & _
    " COD_LOJA = '" & Replace(sCodLoja(i), "'", "''") & "' ) " & vbCrLf & _
    " BEGIN " & vbCrLf

                ' Column and value lists match by position. FLAG_ETIQUETA is filled from
                ' @FLAGIMPRIME and DTA_ALTERACAO_VALOR from @DTAALTERACAOVENDA, so those are the
                ' parameter names the caller must supply.
                InsertPrdest = InsertPrdest & " Insert Into TB_PRODUTO_ESTOQUE (" & vbCrLf & _
    "COD_PRODUTO, " & vbCrLf & _
    "COD_LOJA, " & vbCrLf & _
    "DTA_COMPRA, " & vbCrLf & _
    "DTA_ATUAL, " & vbCrLf & _
    "DTA_VALIDADE, " & vbCrLf & _
    "FLAG_MAXIMO, " & vbCrLf & _
    "PORCENTO_DESCONTO, " & vbCrLf & _
    "DESCONTO_MAXIMO, " & vbCrLf & _
    "VALOR_PRECO_ANTERIOR, " & vbCrLf & _
    "VALOR_VENDA, " & vbCrLf & _
    "VALOR_DESCONTO_1, " & vbCrLf & _
    "VALOR_COMPRA, " & vbCrLf & _
    "COD_ENDERECO_PRODUTO, " & vbCrLf & _
    "CURVA_ABCQ, " & vbCrLf & _
    "CURVA_ABCV, " & vbCrLf & _
    "CURVA_RANKQ, " & vbCrLf & _
    "CURVA_RANKV, " & vbCrLf & _
    "DTA_ESTOQUE_ZERADO, " & vbCrLf & _
    "DTA_ULTIMA_COMPRA, " & vbCrLf & _
    "DTA_ULTIMA_ENTRADA, " & vbCrLf & _
    "DTA_ULTIMA_VENDA, " & vbCrLf & _
    "FLAG_ENDERECO, " & vbCrLf & _
    "QTA_DEMANDA_CALCULADA, " & vbCrLf & _
    "QTA_DEMANDA_INFORMADA, " & vbCrLf & _
    "QTA_EMPE, " & vbCrLf & _
    "QTA_FALTA, " & vbCrLf & _
    "QTA_ESTOQUE, " & vbCrLf & _
    "QTA_ESTOQUE_MINIMO, " & vbCrLf & _
    "QTA_PENDENTE, " & vbCrLf & _
    "VALOR_PMU, " & vbCrLf & _
    "COD_LOTE, " & vbCrLf & _
    "FLAG_ETIQUETA, " & vbCrLf & _
    "FLAG_CONTROLE, " & vbCrLf & _
    "DTA_ALTERACAO_VALOR, " & vbCrLf & _
    "DTA_ULT_ALTERACAO, " & vbCrLf & _
    "QTA_EMBALAGEM, " & vbCrLf & _
    "PER_MARGEM, " & vbCrLf & _
    "PER_CONVERSOR, " & vbCrLf & _
    "STATUS_PRODUTO, " & vbCrLf & _
    "FLAG_KIT " & vbCrLf & _
        ") Values (" & vbCrLf & _
    "@CODPRODUTO, " & vbCrLf & _
    "'" & Replace(sCodLoja(i), "'", "''") & "', " & vbCrLf & _
    "@DTACOMPRA, " & vbCrLf & _
    "@DTAATUAL, " & vbCrLf & _
    "@DTAVALIDADE, " & vbCrLf & _
    "@FLAGMAXIMO, " & vbCrLf & _
    "@PORCENTODESCONTO, " & vbCrLf & _
    "@DESCONTOMAXIMO, " & vbCrLf & _
    "@VALORPRECOANTERIOR, " & vbCrLf & _
    "@VALORVENDA, " & vbCrLf & _
    "@VALORDESCONTO1, " & vbCrLf & _
    "@VALORCOMPRA, " & vbCrLf & _
    "@CODENDERECOPRODUTO, " & vbCrLf & _
    "@CURVAABCQ, " & vbCrLf & _
    "@CURVAABCv, " & vbCrLf & _
    "@CURVARANKQ, " & vbCrLf & _
    "@CURVARANKV, " & vbCrLf & _
    "@DTAESTOQUEZERADO, " & vbCrLf & _
    "@DTAULTIMACOMPRA, " & vbCrLf & _
    "@DTAULTIMAENTRADA, " & vbCrLf & _
    "@DTAULTIMAVENDA, " & vbCrLf & _
    "@FLAGENDERECO, " & vbCrLf & _
    "@QTADEMANDACALCULADA, " & vbCrLf & _
    "@QTADEMANDAINFORMADA, " & vbCrLf & _
    "@QTAEMPE, " & vbCrLf & _
    "@QTAFALTA, " & vbCrLf & _
    qtaEstoque & ", " & vbCrLf & _
    "@QTAESTOQUEMINIMO, " & vbCrLf & _
    "@QTAPENDENTE, " & vbCrLf & _
    "@VALORPMU, " & vbCrLf & _
    "@CODLOTE, " & vbCrLf & _
    "@FLAGIMPRIME, " & vbCrLf & _
    "@FLAGCONTROLE, " & vbCrLf & _
    "@DTAALTERACAOVENDA, " & vbCrLf & _
    "GETDATE(), " & vbCrLf & _
    "@QTAEMBALAGEM, " & vbCrLf & _
    "@PERMARGEM , " & vbCrLf & _
    "@PERCONVERSOR, " & vbCrLf & _
    "@STATUSPRODUTO, " & vbCrLf & _
    "@FLAGKIT ) " & vbCrLf
                ' Closes this store's BEGIN block before the next iteration appends another IF.
                InsertPrdest = InsertPrdest & " END " & vbCrLf
            Next
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Unguarded insert linking a product to a manufacturer for one store, with its status value.
    ''' </summary>
    Public Shared Function InsertPrdFor() As String
        Try
            InsertPrdFor = " INSERT INTO TB_PRODUTO_FORNECEDOR( " & _
    " COD_PRODUTO, " & _
    " COD_FABRICANTE, " & _
    " COD_LOJA, " & _
    " STATUS_PROFAB, " & _
    " DTA_ULT_ALTERACAO) " & _
    " VALUES ( " & _
    " @CODPRODUTO, " & _
    " @CODFABRICANTE, " & _
    " @CODLOJA, " & _
    " @STATUSPROFAB, " & _
    " GETDATE()) "
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    Public Shared Function InsertPrdKit() As String
        Try
            InsertPrdKit = " INSERT INTO TB_KIT ( " & _
    " COD_KIT, " & _
    " COD_PRODUTO, " & _
    " QTA_PEDIDO, " & _
    " COD_LOJA, " & _
    " DTA_ULT_ALTERACAO) " & _
    " VALUES ( " & _
    " @CODKIT, " & _
    " @CODPRODUTO, " & _
    " @QTAPEDIDO, " & _
    " @CODLOJA, " & _
    " GETDATE()) "
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Unguarded insert of a product's entry in a promotion, with discount, final value and the two
    ''' quantity fields.
    ''' </summary>
    Public Shared Function InsertPrdprcp() As String
        Try
            InsertPrdprcp = " INSERT INTO TB_PROMO_PRODUTO( " & _
    " COD_PRODUTO, " & _
    " COD_PROMOCAO, " & _
    " NRO_DESCONTO, " & _
    " STATUS_PRODUTO, " & _
    " VLR_FINAL, " & _
    " QTD_COMPRE, " & _
    " QTD_PAGUE, " & _
    " DTA_ULT_ALTERACAO) " & _
    " VALUES ( " & _
    " @CODPRODUTO, " & _
    " @CODPROMOCAO, " & _
    " @NRODESCONTO, " & _
    " @STATUSPRODUTO, " & _
    " @VLRFINAL, " & _
    " @QTDCOMPRE, " & _
    " @QTDPAGUE, " & _
    " GETDATE()) "
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Same shape as InsertPrdprcp but keyed by product line rather than product, and without final
    ''' value or quantities.
    ''' </summary>
    Public Shared Function InsertPrdprcpLinha() As String
        Try
            InsertPrdprcpLinha = " INSERT INTO TB_PROMO_LINHA( " & _
    " COD_LINHA_PRODUTO, " & _
    " COD_PROMOCAO, " & _
    " NRO_DESCONTO, " & _
    " STATUS_PRODUTO, " & _
    " DTA_ULT_ALTERACAO) " & _
    " VALUES ( " & _
    " @CODLINHAPRODUTO, " & _
    " @CODPROMOCAO, " & _
    " @NRODESCONTO, " & _
    " @STATUSPRODUTO, " & _
    " GETDATE()) "
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Inserts a promotion-to-store link. InsertPrdprdcpb already emits this same statement after
    ''' creating the promotion, so running both for one promotion and store inserts the link twice.
    ''' </summary>
    Public Shared Function InsertPrdprcpbloja() As String
        Try
            InsertPrdprcpbloja = " INSERT INTO TB_PROMO_LOJA ( " & _
    " COD_LOJA, " & _
    " COD_PROMOCAO, " & _
    " DTA_ULT_ALTERACAO) " & _
    " VALUES ( " & _
    " @CODLOJA, " & _
    " @CODPROMOCAO, " & _
    " GETDATE()) "
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    Public Shared Function InsertPrdprdcpb() As String
        Try
            InsertPrdprdcpb = " INSERT INTO TB_PROMOCAO ( " & _
    " COD_PROMOCAO, " & _
    " DSC_PROMOCAO, " & _
    " DTA_FIMVAL, " & _
    " DTA_INIVAL, " & _
    " STATUS_PROMOCAO, " & _
    " FLAG_TABELA, " & _
    " FLAG_IDENTIFICA, " & _
    " FLAG_CRM, " & _
    " FLAG_CLI, " & _
    " FLAG_PROMOCAO, " & _
    " FLAG_SHARE, " & _
    " PER_INDICE, " & _
    " DTA_ULT_ALTERACAO) " & _
    " VALUES ( " & _
    " @CODPROMOCAO, " & _
    " @DSCPROMOCAO, " & _
    " @DTAFIMVAL, " & _
    " @DTAINIVAL, " & _
    " @STATUSPROMOCAO, " & _
    " @FLAGTABELA, " & _
    " @FLAGIDENTIFICA, " & _
    " @FLAGCRM, " & _
    " @FLAGCLI, " & _
    " @FLAGPROMOCAO, " & _
    " @FLAGSHARE, " & _
    " @PERINDICE, " & _
    " GETDATE()) " & _
    " INSERT INTO TB_PROMO_LOJA ( " & _
    " COD_LOJA, " & _
    " COD_PROMOCAO, " & _
    " DTA_ULT_ALTERACAO) " & _
    " VALUES ( " & _
    " @CODLOJA, " & _
    " @CODPROMOCAO, " & _
    " GETDATE()) "
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Unguarded insert pairing a product with a detail code, flag and quantity; DTA_ULT_DETALHE
    ''' comes from the caller, and only DTA_ULT_ALTERACAO uses the server clock.
    ''' </summary>
    Public Shared Function InsertPrdRel() As String
        Try
            InsertPrdRel = " INSERT INTO TB_PRODUTO_RELACIONA ( " & _
    " COD_PRODUTO, " & _
    " COD_DETALHE, " & _
    " FLAG_DETALHE, " & _
    " QTA_DETALHE, " & _
    " DTA_ULT_DETALHE, " & _
    " DTA_ULT_ALTERACAO) " & _
    " VALUES ( " & _
    " @CODPRODUTO, " & _
    " @CODDETALHE, " & _
    " @FLAGDETALHE, " & _
    " @QTADETALHE, " & _
    " @DTAULTDETALHE, " & _
    " GETDATE()) "
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Builds a TB_LOTE insert by appending one column per statement, then one value per statement;
    ''' both sequences must keep the same order because VALUES matches columns by position.
    ''' </summary>
    Public Shared Function InsertPrdVenc() As String
        Try
            InsertPrdVenc = " INSERT INTO TB_LOTE ( " & _
            " STATUS_LOTE ,"
            InsertPrdVenc = InsertPrdVenc & " QTA_LOTE, "
            InsertPrdVenc = InsertPrdVenc & " DTA_VENCIMENTO, "
            InsertPrdVenc = InsertPrdVenc & " DTA_FABRICACAO, "
            InsertPrdVenc = InsertPrdVenc & " DTA_ULT_ALTERACAO, "
            InsertPrdVenc = InsertPrdVenc & " NRO_MOVIMENTACAO, "
            InsertPrdVenc = InsertPrdVenc & " DTA_MOVIMENTACAO, "
            InsertPrdVenc = InsertPrdVenc & " QTA_ENTRADA, "
            InsertPrdVenc = InsertPrdVenc & " COD_PRODUTO, "
            InsertPrdVenc = InsertPrdVenc & " NRO_LOTE, "
            ' The column list closes here and VALUES opens with 'A', so every new lot starts with
            ' that STATUS_LOTE regardless of caller input.
            InsertPrdVenc = InsertPrdVenc & " COD_LOJA)" & vbCrLf & _
            " VALUES (" & vbCrLf & _
            " 'A',"
            InsertPrdVenc = InsertPrdVenc & " @QTALOTE,"
            InsertPrdVenc = InsertPrdVenc & " @DTAVENCIMENTO,"
            InsertPrdVenc = InsertPrdVenc & " @DTAFABRICACAO,"
            ' DTA_ULT_ALTERACAO and, two appends later, DTA_MOVIMENTACAO both take the server's
            ' GETDATE(), so the movement date is the insert time rather than a caller value.
            InsertPrdVenc = InsertPrdVenc & " GETDATE(),"
            InsertPrdVenc = InsertPrdVenc & " @NROMOVIMENTACAO,"
            InsertPrdVenc = InsertPrdVenc & " GETDATE(),"
            InsertPrdVenc = InsertPrdVenc & " @QTAENTRADA,"
            InsertPrdVenc = InsertPrdVenc & " @CODPRODUTO, "
            InsertPrdVenc = InsertPrdVenc & " @NROLOTE,"
            ' Closes VALUES; this statement has no existence guard, so running it again for the
            ' same lot adds another row.
            InsertPrdVenc = InsertPrdVenc & " @CODLOJA)"
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function
End Class
