' Builds the SQL text for the program's lookup queries as shared functions that only return
' strings; none of them opens a connection or runs a command. Most return a fixed statement whose
' WHERE clause uses named placeholders such as @CODLOJA, so the caller must add a parameter with
' each of those names to its command before executing it. A few embed argument values directly,
' doubling every single quote first so the value stays inside its SQL literal. Three take a filter
' string whose "S;" and "T;" markers decide which extra placeholder conditions are appended. The
' Try blocks turn any exception into an empty string, or, in the filter builders, into whatever
' text had been built so far.
Partial Public Class StringConexao

    Public Shared Function SelecionaCofins() As String

        Try

            ' ISNULL maps a missing PER_COFINS to 0, so a reader converting the column to a number
            ' gets 0 rather than a database null. Each fragment starts or ends with a space, so
            ' tokens stay apart even where a line break is dropped.
            SelecionaCofins =
                " SELECT " & vbNewLine &
                " COD_COFINS, " & vbNewLine &
                " ISNULL(PER_COFINS,0) AS PER_COFINS, " & vbNewLine &
                " FLAG_COFINS, " & vbNewLine &
                " DTA_ULT_ALTERACAO " & vbNewLine &
                " FROM TB_COFINS " & vbNewLine &
                " WHERE " & vbNewLine &
                " COD_COFINS = @CODCOFINS AND " & vbNewLine &
                " FLAG_COFINS = @FLAGCOFINS "
        Catch ex As Exception

            ' Plain concatenation of literals gives little to fail here, but if anything does,
            ' callers get an empty string and must check for it before building a command from it.
            SelecionaCofins = String.Empty

        End Try

    End Function

    Public Shared Function SelecionaPis() As String

        Try

            SelecionaPis =
                " SELECT " & vbNewLine &
                " COD_PIS, " & vbNewLine &
                " ISNULL(PER_PIS,0) AS PER_PIS, " & vbNewLine &
                " FLAG_PIS, " & vbNewLine &
                " DTA_ULT_ALTERACAO " & vbNewLine &
                " FROM TB_PIS " & vbNewLine &
                " WHERE " & vbNewLine &
                " COD_PIS = @CODPIS AND " & vbNewLine &
                " FLAG_PIS = @FLAGPIS "
        Catch ex As Exception

            SelecionaPis = String.Empty

        End Try

    End Function

    ''' <summary>
    ''' Builds an existence check for one product line of one order. It selects only COD_PRODUTO, so
    ''' the caller learns whether a row matches all five keys: product, order id, order number,
    ''' store and CFOP. The values are embedded in the text rather than bound, so no parameters need
    ''' adding.
    ''' </summary>
    Public Shared Function SelecionaPedidoProduto(sCodLoja As String, sCodProd As String, iIdePed As Integer, sNroPed As String, sNroCfop As String)

        ' Each string argument passes through Replace, which doubles single quotes: a product code
        ' of AB'1 becomes 'AB''1', which the server reads back as AB'1. The integer order id is
        ' written inside quotes too, so 42 becomes '42'. There is no Try block here, so any
        ' exception reaches the caller.
        SelecionaPedidoProduto =
            " SELECT " & vbNewLine &
            " COD_PRODUTO " & vbNewLine &
            " FROM TB_PEDIDO_PRODUTO " & vbNewLine &
            " WHERE " & vbNewLine &
            " COD_PRODUTO = '" & Replace(sCodProd, "'", "''") & "' AND " & vbNewLine &
            " IDE_PEDIDO = '" & iIdePed & "' AND " & vbNewLine &
            " NRO_PEDIDO = '" & Replace(sNroPed, "'", "''") & "' AND " & vbNewLine &
            " COD_LOJA = '" & Replace(sCodLoja, "'", "''") & "' AND " & vbNewLine &
            " NRO_CFOP = '" & Replace(sNroCfop, "'", "''") & "'"

    End Function

    ''' <summary>
    ''' Lists the products of one order in one store, each with the quantity ordered and the stock's
    ''' pending quantity. Values are embedded directly, and the string values have their quotes
    ''' doubled.
    ''' </summary>
    Public Shared Function SelecionaProdPed(sNroPedido As String, sCodLoja As String, iIdePedido As Integer) As String

        Try

            ' The LEFT OUTER JOIN keeps order lines that have no TB_PRODUTO_ESTOQUE row; for those
            ' the stock column is null and ISNULL turns it into 0. The join matches on store as
            ' well as product, so a pending quantity is taken only from the same store's stock
            ' row. COD_LOJA in the WHERE clause is qualified with TB_PEDIDO_PRODUTO because both
            ' joined tables have that column. iIdePedido is an Integer, so it is written unquoted
            ' as digits: 7 gives IDE_PEDIDO = 7.
            SelecionaProdPed =
                " SELECT   " & vbNewLine &
                " TB_PEDIDO_PRODUTO.COD_PRODUTO, " & vbNewLine &
                " ISNULL(TB_PEDIDO_PRODUTO.QTA_PEDIDA,0) AS QTA_PEDIDA, " & vbNewLine &
                " ISNULL(TB_PRODUTO_ESTOQUE.QTA_PENDENTE,0) AS QTA_PENDENTE " & vbNewLine &
                " FROM TB_PEDIDO_PRODUTO " & vbNewLine &
                " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE ON " & vbNewLine &
                " TB_PRODUTO_ESTOQUE.COD_LOJA = TB_PEDIDO_PRODUTO.COD_LOJA And " & vbNewLine &
                " TB_PRODUTO_ESTOQUE.COD_PRODUTO = TB_PEDIDO_PRODUTO.COD_PRODUTO " & vbNewLine &
                " WHERE " & vbNewLine &
                " NRO_PEDIDO = '" & Replace(sNroPedido, "'", "''") & "' AND " & vbNewLine &
                " IDE_PEDIDO = " & iIdePedido & " AND " & vbNewLine &
                " TB_PEDIDO_PRODUTO.COD_LOJA = '" & Replace(sCodLoja, "'", "''") & "' " & vbNewLine

        Catch ex As Exception

            ' Callers receive an empty string on failure and must not execute it as a query.
            SelecionaProdPed = String.Empty

        End Try

    End Function

    Public Shared Function SelectAtributo1() As String

        Try

            SelectAtributo1 =
                " SELECT " & vbNewLine &
                " COD_ATRIBUTO_1, " & vbNewLine &
                " DSC_ATRIBUTO_1, " & vbNewLine &
                " DTA_ULT_ALTERACAO " & vbNewLine &
                " FROM TB_ATRIBUTO_1 " & vbNewLine &
                " WHERE " & vbNewLine &
                " COD_ATRIBUTO_1 = @CODATRIBUTO1 "
        Catch ex As Exception

            SelectAtributo1 = String.Empty

        End Try

    End Function

    Public Shared Function SelectAtributo2() As String

        Try

            SelectAtributo2 =
                " SELECT " & vbNewLine &
                " COD_ATRIBUTO_2, " & vbNewLine &
                " DSC_ATRIBUTO_2, " & vbNewLine &
                " DTA_ULT_ALTERACAO " & vbNewLine &
                " FROM TB_ATRIBUTO_2 " & vbNewLine &
                " WHERE " & vbNewLine &
                " COD_ATRIBUTO_2 = @CODATRIBUTO2 "
        Catch ex As Exception

            SelectAtributo2 = String.Empty

        End Try

    End Function

    Public Shared Function SelectApresentacao() As String

        Try

            SelectApresentacao =
                " SELECT " & vbNewLine &
                " COD_APRESENTACAO, " & vbNewLine &
                " DSC_APRESENTACAO, " & vbNewLine &
                " COD_GRUPO_PRODUTO, " & vbNewLine &
                " DTA_ULT_ALTERACAO " & vbNewLine &
                " FROM TB_APRESENTACAO " & vbNewLine &
                " WHERE " & vbNewLine &
                " COD_APRESENTACAO = @CODAPRESENTACAO "
        Catch ex As Exception

            SelectApresentacao = String.Empty

        End Try

    End Function

    Public Shared Function SelectAcomp()

        Try

            SelectAcomp =
                " SELECT " & vbNewLine &
                " COD_ACOMP_PRODUTO, " & vbNewLine &
                " DSC_ACOMP_PRODUTO, " & vbNewLine &
                " FLAG_ACOMP, " & vbNewLine &
                " COD_GRUPO_PRODUTO, " & vbNewLine &
                " DTA_ULT_ALTERACAO " & vbNewLine &
                " FROM TB_ACOMP_PRODUTO " & vbNewLine &
                " WHERE " & vbNewLine &
                " COD_ACOMP_PRODUTO = @CODACOMPPRODUTO "
        Catch ex As Exception

            SelectAcomp = String.Empty

        End Try

    End Function

    Public Shared Function SelectArquivoMagnetico() As String

        Try

            SelectArquivoMagnetico =
                " SELECT " & vbNewLine &
                " COD_ARQUIVO_MAGNETICO, " & vbNewLine &
                " DSC_ARQUIVO_MAGNETICO, " & vbNewLine &
                " STATUS_ARQUIVO_MAGNETICO, " & vbNewLine &
                " COD_LOJA " & vbNewLine &
                " FROM TB_ARQUIVO_MAGNETICO " & vbNewLine &
                " WHERE " & vbNewLine &
                " COD_ARQUIVO_MAGNETICO = @CODARQUIVOMAGNETICO "
        Catch ex As Exception

            SelectArquivoMagnetico = String.Empty

        End Try

    End Function

    Public Shared Function SelectBalanca() As String

        Try

            SelectBalanca =
                " SELECT " & vbNewLine &
                " COD_BALANCA, " & vbNewLine &
                " DSC_BALANCA, " & vbNewLine &
                " FLG_PADRAO, " & vbNewLine &
                " DSC_AUXILIAR, " & vbNewLine &
                " COD_LOJA, " & vbNewLine &
                " DTA_ULT_ALTERACAO " & vbNewLine &
                " FROM TB_BALANCA " & vbNewLine &
                " WHERE " & vbNewLine &
                " DSC_BALANCA=@DSCBALANCA"

        Catch ex As Exception

            SelectBalanca = String.Empty

        End Try

    End Function

    Public Shared Function SelectConsultaCheque() As String

        Try

            SelectConsultaCheque =
                " SELECT " & vbNewLine &
                " COD_CONSULTA_CHEQUE, " & vbNewLine &
                " DSC_CONSULTA_CHEQUE, " & vbNewLine &
                " STATUS_CONSULTA_CHEQUE, " & vbNewLine &
                " COD_LOJA, " & vbNewLine &
                " DTA_ULT_ALTERACAO " & vbNewLine &
                " FROM TB_CONSULTA_CHEQUE " & vbNewLine &
                " WHERE" & vbNewLine &
                " COD_CONSULTA_CHEQUE=@CODCONSULTACHEQUE AND " & vbNewLine &
                " COD_LOJA=@CODLOJA"

        Catch ex As Exception

            SelectConsultaCheque = String.Empty

        End Try

    End Function

    ''' <summary>
    ''' Searches active product details. When Auxiliares.Publicas.objAUX.TestNumero accepts the
    ''' first character of sDetalhe, the text is matched as a code; otherwise it is matched as a
    ''' description prefix.
    ''' </summary>
    Public Shared Function SelectDetalheProduto(sDetalhe As String) As String

        Try

            ' Unlike the other builders, these fragments have no leading space; the vbNewLine
            ' after each one keeps the column names apart.
            SelectDetalheProduto =
                " SELECT " & vbNewLine &
                "COD_DETALHE, " & vbNewLine &
                "DSC_DETALHE, " & vbNewLine &
                "STATUS_DETALHE, " & vbNewLine &
                "DSC_OBS1, " & vbNewLine &
                "DTA_ULT_ALTERACAO " & vbNewLine &
                " FROM TB_PRODUTO_DETALHE " & vbNewLine

            ' Only rows with STATUS_DETALHE 'A' are searched. The trailing AND is completed by
            ' whichever condition the If below appends, and each of those conditions begins with a
            ' space.
            SelectDetalheProduto = SelectDetalheProduto & " WHERE STATUS_DETALHE='A' AND"

            ' The first character is taken from the untrimmed argument, so " 12" passes the empty
            ' check but the character tested is the space. A Nothing argument makes Trim throw,
            ' and the Catch turns that into an empty string. An empty or all-blank argument skips
            ' the test and takes the Else branch.
            If Not sDetalhe.Trim = String.Empty AndAlso Auxiliares.Publicas.objAUX.TestNumero(sDetalhe.Substring(0, 1)) Then
                ' Exact match on the code, with quotes doubled: "12" gives COD_DETALHE = '12'.
                SelectDetalheProduto = SelectDetalheProduto & " COD_DETALHE = '" & Replace(sDetalhe, "'", "''") & "'"
            Else
                ' Prefix search: "ab" gives DSC_DETALHE LIKE 'ab%'. An empty argument gives LIKE
                ' '%', which matches every active detail whose description is not null.
                SelectDetalheProduto = SelectDetalheProduto & " DSC_DETALHE LIKE '" & Replace(sDetalhe, "'", "''") & "%'"
            End If

        Catch ex As Exception

            SelectDetalheProduto = String.Empty

        End Try

    End Function

    Public Shared Function SelecteCommerceConfig(ByVal sFiltro As String) As String

        Dim Str1 As New String(String.Empty)
        Dim Str2 As New String(String.Empty)

        Try

            Str1 = "select * from tb_ecommerce_config"

            ' Str2 collects the WHERE clause apart from the base SELECT, so the optional
            ' conditions can be appended before the two are joined.
            Str2 &= " where cod_loja = @codloja"

            ' A Nothing or empty filter skips both checks and leaves only the store condition.
            If Not String.IsNullOrEmpty(sFiltro) Then
                ' IndexOf finds the marker anywhere in the string, so "S;T;", "T;S;" and "XS;" all
                ' add the status condition, and the caller must then bind @statusecommerce.
                If sFiltro.IndexOf("S;") <> -1 Then
                    Str2 &= " and status_ecommerce = @statusecommerce"
                End If

                ' The "T;" marker adds the code condition, which needs @codecommerce. The
                ' conditions always appear with status first, whatever order the markers had in
                ' sFiltro.
                If sFiltro.IndexOf("T;") <> -1 Then
                    Str2 &= " and cod_ecommerce = @codecommerce"
                End If
            End If

            ' Trim removes Str2's leading space before one space is put back. For sFiltro "S;T;"
            ' the result is: select * from tb_ecommerce_config where cod_loja = @codloja and
            ' status_ecommerce = @statusecommerce and cod_ecommerce = @codecommerce order by
            ' dsc_ecommerce.
            Str1 &= " " & Str2.Trim & " order by dsc_ecommerce"

        Catch ex As Exception

        End Try

        ' Because the Catch is empty, a failure still returns Str1, which then holds whatever had
        ' been built before the exception.
        Return Str1

    End Function

    Public Shared Function SelectEndpr() As String

        Try

            SelectEndpr =
                " SELECT " & vbNewLine &
                " COD_ENDERECO_PRODUTO, " & vbNewLine &
                " DSC_ENDERECO_PRODUTO, " & vbNewLine &
                " DTA_ULT_ALTERACAO " & vbNewLine &
                " FROM TB_ENDERECO_PRODUTO " & vbNewLine &
                " WHERE " & vbNewLine &
                " COD_ENDERECO_PRODUTO = @CODENDERECOPRODUTO "
        Catch ex As Exception

            SelectEndpr = String.Empty

        End Try

    End Function

    Public Shared Function SelectGavetas() As String

        Try

            SelectGavetas =
                " SELECT " & vbNewLine &
                " COD_GAVETAS, " & vbNewLine &
                " DSC_GAVETAS, " & vbNewLine &
                " DTA_ULT_ALTERACAO " & vbNewLine &
                " FROM TB_GAVETAS " & vbNewLine &
                " WHERE" & vbNewLine &
                " COD_GAVETAS=@CODGAVETAS"

        Catch ex As Exception

            SelectGavetas = String.Empty

        End Try

    End Function

    Public Shared Function SelectGerenciadorNFe(ByVal sFiltro As String) As String

        Dim Str1 As New String(String.Empty)
        Dim Str2 As New String(String.Empty)

        Try

            Str1 = "select * from tb_nfe_cad"

            Str2 &= " where cod_loja = @codloja"

            ' With sFiltro "T;" alone, the result is: select * from tb_nfe_cad where cod_loja =
            ' @codloja and cod_nfe = @codnfe order by dsc_nfe.
            If Not String.IsNullOrEmpty(sFiltro) Then
                If sFiltro.IndexOf("S;") <> -1 Then
                    Str2 &= " and status_nfe = @statusnfe"
                End If

                If sFiltro.IndexOf("T;") <> -1 Then
                    Str2 &= " and cod_nfe = @codnfe"
                End If
            End If

            Str1 &= " " & Str2.Trim & " order by dsc_nfe"

        Catch ex As Exception

        End Try

        ' As in the e-commerce builder, an exception leaves Str1 with whatever text had been built
        ' before it.
        Return Str1

    End Function

    ''' <summary>
    ''' Filter-driven overload for tb_tef; the parameterless overload below returns one row with
    ''' named columns instead. Visual Basic picks between the two by whether a string argument is
    ''' passed.
    ''' </summary>
    Public Shared Function SelectGerenciadorTEF(ByVal sFiltro As String) As String

        Dim Str1 As New String(String.Empty)
        Dim Str2 As New String(String.Empty)

        Try

            Str1 = "select * from tb_tef"

            Str2 &= " where cod_loja = @codloja"

            ' With Nothing or an empty filter the text is: select * from tb_tef where cod_loja =
            ' @codloja order by dsc_tef, which lists every TEF row of the store.
            If Not String.IsNullOrEmpty(sFiltro) Then
                If sFiltro.IndexOf("S;") <> -1 Then
                    Str2 &= " and status_tef = @statustef"
                End If

                ' "T;" adds cod_tef = @codtef, so a caller passing "S;T;" must bind @codloja,
                ' @statustef and @codtef.
                If sFiltro.IndexOf("T;") <> -1 Then
                    Str2 &= " and cod_tef = @codtef"
                End If
            End If

            Str1 &= " " & Str2.Trim & " order by dsc_tef"

        Catch ex As Exception

        End Try

        Return Str1

    End Function

    Public Shared Function SelectGerenciadorTEF() As String

        Try

            SelectGerenciadorTEF =
                " SELECT " & vbNewLine &
                " COD_TEF, " & vbNewLine &
                " DSC_TEF, " & vbNewLine &
                " STATUS_TEF, " & vbNewLine &
                " DSC_DESCRICAO,  " & vbNewLine &
                " COD_LOJA,  " & vbNewLine &
                " DTA_ULT_ALTERACAO  " & vbNewLine &
                " FROM TB_TEF " & vbNewLine &
                " WHERE" & vbNewLine &
                " COD_TEF=@CODTEF AND" & vbNewLine &
                " COD_LOJA=@CODLOJA"

        Catch ex As Exception

            SelectGerenciadorTEF = String.Empty

        End Try

    End Function

    Public Shared Function SelectGrupoCliente() As String

        Try

            SelectGrupoCliente =
                " SELECT " & vbNewLine &
                " COD_GRUPO, " & vbNewLine &
                " DSC_GRUPO " & vbNewLine &
                " FROM TB_GRUPO " & vbNewLine &
                " WHERE" & vbNewLine &
                " COD_GRUPO=@CODGRUPO"
        Catch ex As Exception

            SelectGrupoCliente = String.Empty

        End Try

    End Function

    Public Shared Function SelectGrupoComissao() As String

        Try

            SelectGrupoComissao =
                " SELECT " & vbNewLine &
                " COD_GRUPO_COMISSAO, " & vbNewLine &
                " DSC_GRUPO_COMISSAO, " & vbNewLine &
                " DTA_ULT_ALTERACAO  " & vbNewLine &
                " FROM TB_GRUPO_COMISSAO " & vbNewLine &
                " WHERE" & vbNewLine &
                " COD_GRUPO_COMISSAO=@CODGRUPOCOMISSAO"
        Catch ex As Exception

            SelectGrupoComissao = String.Empty

        End Try

    End Function

    Public Shared Function SelectGrupoProduto() As String

        Try

            SelectGrupoProduto =
                " SELECT " & vbNewLine &
                " COD_GRUPO_PRODUTO, " & vbNewLine &
                " DSC_GRUPO_PRODUTO " & vbNewLine &
                " FROM TB_GRUPO_PRODUTO " & vbNewLine &
                " WHERE" & vbNewLine &
                " COD_GRUPO_PRODUTO=@CODGRUPOPRODUTO "

        Catch ex As Exception

            SelectGrupoProduto = String.Empty

        End Try

    End Function

    Public Shared Function SelectImpressorasCheque() As String

        Try

            SelectImpressorasCheque =
                " SELECT " & vbNewLine &
                " COD_IMPRESSORAS_CHEQUE, " & vbNewLine &
                " DSC_IMPRESSORAS_CHEQUE, " & vbNewLine &
                " DSC_COMPLEMENTO, " & vbNewLine &
                " DSC_AUXILIAR, " & vbNewLine &
                " COD_LOJA, " & vbNewLine &
                " DTA_ULT_ALTERACAO  " & vbNewLine &
                " FROM TB_IMPRESSORAS_CHEQUE " & vbNewLine &
                " WHERE" & vbNewLine &
                " COD_IMPRESSORAS_CHEQUE=@CODIMPRESSORASCHEQUE AND" & vbNewLine &
                " COD_LOJA=@CODLOJA"

        Catch ex As Exception

            SelectImpressorasCheque = String.Empty

        End Try

    End Function

    Public Shared Function SelectImpressorasFiscal() As String

        Try

            SelectImpressorasFiscal =
                " SELECT " & vbNewLine &
                " COD_IMPRESSORAS_FISCAL, " & vbNewLine &
                " DSC_IMPRESSORAS_FISCAL, " & vbNewLine &
                " DSC_COMPLEMENTO, " & vbNewLine &
                " DSC_AUXILIAR, " & vbNewLine &
                " COD_LOJA, " & vbNewLine &
                " DTA_ULT_ALTERACAO  " & vbNewLine &
                " FROM TB_IMPRESSORAS_FISCAL " & vbNewLine &
                " WHERE" & vbNewLine &
                " COD_IMPRESSORAS_FISCAL=@CODIMPRESSORASFISCAL AND" & vbNewLine &
                " COD_LOJA=@CODLOJA"

        Catch ex As Exception

            SelectImpressorasFiscal = String.Empty

        End Try

    End Function

    Public Shared Function SelectLinhaProduto() As String

        Try

            SelectLinhaProduto =
                " SELECT " & vbNewLine &
                " COD_LINHA_PRODUTO, " & vbNewLine &
                " DSC_LINHA_PRODUTO, " & vbNewLine &
                " PER_DESCONTO, " & vbNewLine &
                " FLAG_DESCONTO " & vbNewLine &
                " FROM TB_LINHA_PRODUTO " & vbNewLine &
                " WHERE " & vbNewLine &
                " COD_LINHA_PRODUTO =@CODLINHAPRODUTO"

        Catch ex As Exception

            SelectLinhaProduto = String.Empty

        End Try

    End Function

    Public Shared Function SelectMilhagemPremio() As String

        Try

            SelectMilhagemPremio =
                " SELECT " & vbNewLine &
                " COD_MILHAGEM_PREMIO, " & vbNewLine &
                " DSC_MILHAGEM_PREMIO, " & vbNewLine &
                " QTD_MILHAGEM_PREMIO, " & vbNewLine &
                " DTA_ULT_ALTERACAO  " & vbNewLine &
                " FROM TB_MILHAGEM_PREMIO " & vbNewLine &
                " WHERE" & vbNewLine &
                " COD_MILHAGEM_PREMIO=@CODMILHAGEMPREMIO"

        Catch ex As Exception

            SelectMilhagemPremio = String.Empty

        End Try

    End Function

    Public Shared Function SelectMotivoEstorno() As String

        Try

            SelectMotivoEstorno =
                " SELECT " & vbNewLine &
                " COD_MOTIVO_ESTORNO, " & vbNewLine &
                " DSC_MOTIVO_ESTORNO, " & vbNewLine &
                " DTA_ULT_ALTERACAO " & vbNewLine &
                " FROM TB_MOTIVO_ESTORNO " & vbNewLine &
                " WHERE " & vbNewLine &
                " COD_MOTIVO_ESTORNO = @CODMOTIVOESTORNO "

        Catch ex As Exception

            SelectMotivoEstorno = String.Empty

        End Try

    End Function

    Public Shared Function SelectMVA() As String

        Try

            SelectMVA =
                " SELECT " & vbNewLine &
                " COD_MVA, " & vbNewLine &
                " DSC_MVA, " & vbNewLine &
                " ISNULL(PER_ESTADUAL,0) AS PER_ESTADUAL, " & vbNewLine &
                " ISNULL(PER_INTER_ESTADUAL,0) AS PER_INTER_ESTADUAL, " & vbNewLine &
                " DTA_ULT_ALTERACAO, " & vbNewLine &
                " COD_LOJA " & vbNewLine &
                " FROM TB_MVA " & vbNewLine &
                " WHERE " & vbNewLine &
                " COD_MVA = @CODMVA "

        Catch ex As Exception

            SelectMVA = String.Empty

        End Try

    End Function

    Public Shared Function SelectOcorrenciaEstoque() As String

        Try

            SelectOcorrenciaEstoque =
                " SELECT " & vbNewLine &
                " COD_OCORRENCIA_ESTOQUE, " & vbNewLine &
                " DSC_OCORRENCIA_ESTOQUE, " & vbNewLine &
                " TIP_OCORRENCIA_ESTOQUE, " & vbNewLine &
                " FLAG_PSICO, " & vbNewLine &
                " FLAG_OPERACAO " & vbNewLine &
                " FROM TB_OCORRENCIA_ESTOQUE " & vbNewLine &
                " WHERE" & vbNewLine &
                " COD_OCORRENCIA_ESTOQUE=@CODOCORRENCIAESTOQUE AND" & vbNewLine &
                " TIP_OCORRENCIA_ESTOQUE=@TIPOCORRENCIAESTOQUE"

        Catch ex As Exception

            SelectOcorrenciaEstoque = String.Empty

        End Try

    End Function

    Public Shared Function SelectPlanoContas() As String

        Try

            SelectPlanoContas =
                " SELECT " & vbNewLine &
                " COD_PLANO_CONTAS, " & vbNewLine &
                " DSC_PLANO_CONTAS, " & vbNewLine &
                " DSC_COMPLEMENTO, " & vbNewLine &
                " DSC_AUXILIAR, " & vbNewLine &
                " DTA_ULT_ALTERACAO  " & vbNewLine &
                " FROM TB_PLANO_CONTAS " & vbNewLine &
                " WHERE" & vbNewLine &
                " COD_PLANO_CONTAS=@CODPLANOCONTAS"

        Catch ex As Exception

            SelectPlanoContas = String.Empty

        End Try

    End Function

    Public Shared Function SelectSetorClientes() As String

        Try

            SelectSetorClientes =
                " SELECT " & vbNewLine &
                " COD_SETOR, " & vbNewLine &
                " DSC_SETOR " & vbNewLine &
                " FROM TB_SETOR " & vbNewLine &
                " WHERE" & vbNewLine &
                " COD_SETOR=@CODSETOR"

        Catch ex As Exception

            SelectSetorClientes = String.Empty

        End Try

    End Function

    Public Shared Function SelectSituacaoTributaria() As String

        Try

            SelectSituacaoTributaria =
                " SELECT " & vbNewLine &
                " COD_SITUACAO, " & vbNewLine &
                " DSC_SITUACAO " & vbNewLine &
                " FROM TB_SITUACAO " & vbNewLine &
                " WHERE" & vbNewLine

        Catch ex As Exception

            SelectSituacaoTributaria = String.Empty

        End Try

    End Function

    Public Shared Function SelectTributos() As String

        Try

            SelectTributos =
                " SELECT " & vbNewLine &
                " COD_TRIBUTACAO, " & vbNewLine &
                " DSC_TRIBUTACAO " & vbNewLine &
                " FROM TB_TRIBUTACAO " & vbNewLine &
                " WHERE " & vbNewLine &
                " COD_TRIBUTACAO=@CODTRIBUTACAO "

        Catch ex As Exception

            SelectTributos = String.Empty

        End Try

    End Function

    Public Shared Function SelectTipoCliente() As String

        Try

            SelectTipoCliente =
                " SELECT " & vbNewLine &
                " COD_TIPO_CLIENTE, " & vbNewLine &
                " DSC_TIPO_CLIENTE " & vbNewLine &
                " FROM TB_TIPO_CLIENTE " & vbNewLine &
                " WHERE" & vbNewLine &
                " COD_TIPO_CLIENTE=@CODTIPOCLIENTE"

        Catch ex As Exception

            SelectTipoCliente = String.Empty

        End Try

    End Function

    Public Shared Function SelectTipoDocumento() As String

        Try

            SelectTipoDocumento =
                " SELECT " & vbNewLine &
                " COD_TIPO_DOCUMENTO, " & vbNewLine &
                " DSC_TIPO_DOCUMENTO " & vbNewLine &
                " FROM TB_TIPO_DOCUMENTO " & vbNewLine &
                " WHERE" & vbNewLine &
                " COD_TIPO_DOCUMENTO=@CODTIPODOCUMENTO"

        Catch ex As Exception

            SelectTipoDocumento = String.Empty

        End Try

    End Function

    Public Shared Function SelectTipoFornecedor() As String

        Try

            SelectTipoFornecedor =
                " SELECT " & vbNewLine &
                " COD_TIPO_FABRICANTE, " & vbNewLine &
                " DSC_TIPO_FABRICANTE " & vbNewLine &
                " FROM TB_TIPO_FABRICANTE " & vbNewLine &
                " WHERE" & vbNewLine &
                " COD_TIPO_FABRICANTE=@CODTIPOFABRICANTE"

        Catch ex As Exception

            SelectTipoFornecedor = String.Empty

        End Try

    End Function

    Public Shared Function SelectTipoLivro() As String

        Try

            SelectTipoLivro =
                " SELECT " & vbNewLine &
                " COD_TIPO_LIVRO, " & vbNewLine &
                " DSC_TIPO_LIVRO , " & vbNewLine &
                " DTA_ULT_ALTERACAO  " & vbNewLine &
                " FROM TB_TIPO_LIVRO " & vbNewLine &
                " WHERE" & vbNewLine &
                " COD_TIPO_LIVRO=@CODTIPOLIVRO"

        Catch ex As Exception

            SelectTipoLivro = String.Empty

        End Try

    End Function

    Public Shared Function SelectTipoReceituario() As String

        Try

            SelectTipoReceituario =
                " SELECT " & vbNewLine &
                " COD_RECEITUARIO, " & vbNewLine &
                " DSC_RECEITUARIO , " & vbNewLine &
                " DTA_ULT_ALTERACAO  " & vbNewLine &
                " FROM TB_RECEITUARIO " & vbNewLine &
                " WHERE" & vbNewLine &
                " COD_RECEITUARIO=@CODRECEITUARIO"

        Catch ex As Exception

            SelectTipoReceituario = String.Empty

        End Try

    End Function

    Public Shared Function SelectTipoOperacao() As String

        Try

            SelectTipoOperacao =
                " SELECT " & vbNewLine &
                " COD_TIPO_OPERACAO, " & vbNewLine &
                " DSC_TIPO_OPERACAO " & vbNewLine &
                " FROM TB_TIPO_OPERACAO " & vbNewLine &
                " WHERE" & vbNewLine &
                " COD_TIPO_OPERACAO=@CODTIPOOPERACAO"

        Catch ex As Exception

            SelectTipoOperacao = String.Empty

        End Try

    End Function

    Public Shared Function SelectViaAplicacao() As String

        Try

            SelectViaAplicacao =
                " SELECT " & vbNewLine &
                " COD_TB_VIA_APLICACAO, " & vbNewLine &
                " DSC_TB_VIA_APLICACAO, " & vbNewLine &
                " DTA_ULT_ALTERACAO  " & vbNewLine &
                " FROM TB_VIA_APLICACAO " & vbNewLine &
                " WHERE" & vbNewLine &
                " COD_TB_VIA_APLICACAO=@CODVIAAPLICACAO"

        Catch ex As Exception

            SelectViaAplicacao = String.Empty

        End Try

    End Function

    Public Shared Function SelectUncp() As String

        Try

            SelectUncp =
                " SELECT " & vbNewLine &
                " COD_GRUPO_PRODUTO, " & vbNewLine &
                " DSC_GRUPO_PRODUTO, " & vbNewLine &
                " DTA_ULT_ALTERACAO " & vbNewLine &
                " FROM TB_GRUPO_PRODUTO " & vbNewLine &
                " WHERE " & vbNewLine &
                " COD_GRUPO_PRODUTO = @CODGRUPOPRODUTO "
        Catch ex As Exception

            SelectUncp = String.Empty

        End Try

    End Function

    Public Shared Function SelectIcms() As String

        Try

            SelectIcms =
                " SELECT " & vbNewLine &
                " COD_INTER_ESTADUAL, " & vbNewLine &
                " DSC_INTER_ESTADUAL, " & vbNewLine &
                " PER_ALIQUOTA, " & vbNewLine &
                " FLAG_INTER_ESTADUAL, " & vbNewLine &
                " COD_LOJA, " & vbNewLine &
                " DTA_ULT_ALTERACAO " & vbNewLine &
                " FROM TB_INTER_ESTADUAL " & vbNewLine &
                " WHERE " & vbNewLine &
                " COD_INTER_ESTADUAL = @CODINTERESTADUAL AND " & vbNewLine &
                " FLAG_INTER_ESTADUAL = @FLAGINTERESTADUAL AND " & vbNewLine &
                " COD_LOJA = @CODLOJA "
        Catch ex As Exception

            SelectIcms = String.Empty

        End Try

    End Function

    Public Shared Function SelectIdprdsp() As String

        Try

            SelectIdprdsp =
                " SELECT " & vbNewLine &
                " COD_TIPO_PRODUTO, " & vbNewLine &
                " DSC_TIPO_PRODUTO, " & vbNewLine &
                " DTA_ULT_ALTERACAO " & vbNewLine &
                " FROM TB_TIPO_PRODUTO " & vbNewLine &
                " WHERE " & vbNewLine &
                " COD_TIPO_PRODUTO = @CODTIPOPRODUTO "
        Catch ex As Exception

            SelectIdprdsp = String.Empty

        End Try

    End Function

    Public Shared Function SelectSitTrib() As String

        Try

            SelectSitTrib =
                " SELECT " & vbNewLine &
                " DSC_SITUACAO " & vbNewLine &
                " FROM TB_SITUACAO " & vbNewLine &
                " WHERE " & vbNewLine &
                " COD_SITUACAO = @CODSITUACAO"
        Catch ex As Exception

            SelectSitTrib = String.Empty

        End Try

    End Function

End Class
