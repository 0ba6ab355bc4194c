' Builds SQL command text for the store's sync and stock routines and returns it as a string for
' the caller to run. Some builders put store codes, dates and lists straight into the text as
' quoted literals, escaped through SqlTexto and SqlListaTexto. The rest leave named parameters
' such as @CODLOJA and @DTAULTALTERACAO, which the caller must bind before executing. Estoque is
' the only builder that writes: it parses one pipe-delimited stock line and keeps the stored
' billing date in step with the company row before building an UPDATE. Most builders catch any
' exception and return String.Empty; Fcp and Imposto have no Try.
Imports Auxiliares.Publicas
Imports Almevik.ProPublicas

Partial Public Class CommandSql
    ''' <summary>
    ''' Doubles every single quote so the value can sit inside a '...' literal, e.g. O'Neil becomes
    ''' O''Neil; Nothing is treated as an empty string, giving ''.
    ''' </summary>
    Private Shared Function SqlTexto(sValor As String) As String
        Return If(sValor, String.Empty).Replace("'", "''")
    End Function

    ''' <summary>
    ''' Turns a comma-separated list into quoted literals for an IN clause. Example: "a, 'b''c',,d"
    ''' splits to "a", " 'b''c'", "d" because the empty entry is dropped, then becomes
    ''' 'a','b''c','d'. Nothing or an empty string gives an empty result.
    ''' </summary>
    Private Shared Function SqlListaTexto(sLista As String) As String
        Dim lValores As New System.Collections.Generic.List(Of String)
        For Each sItem As String In If(sLista, String.Empty).Split(New Char() {","c}, StringSplitOptions.RemoveEmptyEntries)
            Dim sValor As String = sItem.Trim()
            ' Items the caller already quoted are unwrapped and their doubled quotes undone, so
            ' SqlTexto doesn't double them a second time. The Length check keeps a lone ' from
            ' being stripped.
            If sValor.Length >= 2 AndAlso sValor.StartsWith("'") AndAlso sValor.EndsWith("'") Then
                sValor = sValor.Substring(1, sValor.Length - 2).Replace("''", "'")
            End If
            lValores.Add("'" & SqlTexto(sValor) & "'")
        Next
        Return String.Join(",", lValores)
    End Function

    Public Shared Function LinhaBloqueada(bData As Boolean) As String
        Try
            Dim nvCommand As String
            nvCommand = " SELECT  
    COD_CLIENTE, 
    COD_LINHA_PRODUTO, 
    COD_LOJA, 
    STS_LINHA_BLOQUEADA, 
    DTA_ULT_ALTERACAO, 
    COD_USUARIO_SISTEMA 
 FROM TB_LINHA_BLOQUEADA 
    WHERE COD_LOJA=@CODLOJA 
"
            If bData = True Then
                nvCommand += "    AND  DTA_ULT_ALTERACAO>=@DTAULTALTERACAO"
            End If
            ' ORDER BY is added after the optional date filter so it always stays the last clause.
            nvCommand += " ORDER BY COD_CLIENTE "
            Return nvCommand
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' One TB_DOWN row for the store, with the store code embedded as a literal, so there are no
    ''' parameters to bind. ISNULL gives FLG_NFE a default of 'N' and INF_VERSAO an empty string
    ''' when they are null.
    ''' </summary>
    Public Shared Function Down(sCodLoja As String) As String
        Try
            Dim nvCommand As String
            nvCommand = " SELECT 
 COD_LOJA, 
 DTA_EMPBAS, 
 DTA_TABADM, 
 DTA_TABABC, 
 DTA_TABCTBCO, 
 DTA_TABPARC, 
 DTA_TABDIV, 
 DTA_PRDBAS, 
 DTA_PRDEST, 
 DTA_ESTOQUE, 
 DTA_FORBAS, 
 DTA_PRDCOD, 
 DTA_PRDKIT, 
 DTA_PRDDET, 
 DTA_PRDREL, 
 DTA_PRDVENC, 
 DTA_PROMOCAO, 
 DTA_VENCOM, 
 DTA_DBUSER, 
 DTA_VENESTR, 
 DTA_PRDPSI, 
 DTA_CEP, 
 DTA_DBCLILH, 
 DTA_NOTAS, 
 DTA_REDUCAO, 
 DTA_CLIENTE, 
 DTA_CLIENTE, 
 DTA_CONFIGURACAO, 
 DTA_IMPOSTO, 
 DTA_FCP, 
 ISNULL(FLG_NFE,'N') AS FLG_NFE, 
 ISNULL(INF_VERSAO,'') AS INF_VERSAO 
 FROM TB_DOWN 
 WHERE  
 COD_LOJA = '" & SqlTexto(sCodLoja) & "' 
"
            Return nvCommand

        Catch ex As Exception
            Return String.Empty
        End Try

    End Function
    Public Shared Function eCommerceConfig(sData As String, sLoja As String) As String
        Try
            Dim nvCommand As String = " SELECT   COD_ECOMMERCE,   DSC_ECOMMERCE,   STATUS_ECOMMERCE,   COD_LOJA,   DTA_ULT_ALTERACAO 
 FROM 
TB_ECOMMERCE_CONFIG 
 WHERE 
 COD_LOJA = '" & SqlTexto(sLoja) & "'
"
            ' VB compares Nothing as equal to String.Empty, so both skip the date filter;
            ' otherwise the change date is embedded as a >= literal.
            If sData <> String.Empty Then
                nvCommand += " AND DTA_ULT_ALTERACAO >= '" & SqlTexto(sData) & "' "
            End If

            Return nvCommand

        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Full company row for one store, with null counts and percentages turned into 0 by ISNULL and
    ''' PWD_EMAIL converted to VARCHAR.
    ''' </summary>
    Public Shared Function Empresa(sCodLoja As String, sDtAlteracao As String) As String
        Try

            Dim nvCommand As String
            nvCommand = " SELECT  COD_LOJA, DSC_LOJA,
 FLAG_EMPRESA,
 COD_GRUPO,
 ISNULL(QTD_PARCELAS,0) AS QTD_PARCELAS,
 DSC_RAZAO_SOCIAL,
 NRO_CNPJ,
 NRO_IMOVEL,
 DSC_BAIRRO,
 DSC_ENDERECO,
 NRO_CEP,
 DSC_MUNICIPIO,
 NRO_DDD,
 NRO_TELEFONE,
 UF,
 DSC_INSCRICAO_ESTADUAL,
 DSC_EMAIL,
 DSC_FANTASIA,
 DSC_COMPLEMENTO,
 COD_RAMO,
 COD_VERSAO,
 COD_USUARIO,
 DTA_FATURAMENTO,
 DTA_FATURAMENTO_ANTERIOR,
 FLG_KIT,
 FLG_ORCAMENTO,
 FLG_TROCO,
 FLG_CODIGO_CLIENTE,
 FLG_CODIGO_DEPENDENTE,
 FLG_COMPRA_CLIENTE,
 FLG_SOMA_QUANTIDADE,
 COD_DESCONTO_VENDEDOR,
 FLG_CONFIRMA_ORCAMENTO,
 FLG_SOBRE_DESCONTO,
 FLG_CODIGO_PRODUTO,
 FLG_CODIGO_FORNECEDOR,
 FLG_CODIGO_ORCAMENTO,
 FLG_CADASTRO_PRODUTO,
 ISNULL(IDE_CASAS_QUANTIDADE,0) AS IDE_CASAS_QUANTIDADE,
 ISNULL(IDE_CASAS_VALOR,0) AS IDE_CASAS_VALOR,
 FLG_MARGEM_FIXO,
 FLG_SEM_ESTOQUE,
 FLG_ARREDONDAMENTO,
 FLG_ACRESCIMO,
 FLG_TIPO_ACRESCIMO,
 ISNULL(PER_ACRESCIMO,0) AS PER_ACRESCIMO,
 ISNULL(NRO_DIAS_BACKUP,0) AS NRO_DIAS_BACKUP,
 ISNULL(NRO_DIAS_ORCAMENTO,0) AS NRO_DIAS_ORCAMENTO,
 ISNULL(PER_MAXIMO_PRECO,0) AS PER_MAXIMO_PRECO,
 COD_TABELA_PADRAO,
 FLG_COMISSAO,
 SMTP_EMAIL,
 CONVERT(VARCHAR, PWD_EMAIL) AS PWD_EMAIL,
 NRO_PORTA,
 DSC_PRAZO,
 DSC_AVISTA,
 FLG_QUANTIDADE,
 FLG_ESTOQUE,
 FLG_RECEPCAO,
 NRO_INICIAL,
 ISNULL(MTS_LOJA,0) AS MTS_LOJA,
 ISNULL(QTD_FUNCIONARIOS,0) AS QTD_FUNCIONARIOS,
 FLG_ATUALIZA_LOJAS,
 FLG_PRECO,
 NRO_IP,
 DSC_BANCO,
 DSC_USUARIO,
 PWD_BANCO, " &
 " FLG_FISCAL,
 DTA_SENHA," &
 " COD_REGIME,
 ISNULL(QTD_USUARIOS,0) AS QTD_USUARIOS, 
 ISNULL(QTD_DIAS,0) AS QTD_DIAS, 
 DTA_ULT_ALTERACAO " &
 " FROM TB_EMPRESAS " &
 " WHERE  COD_LOJA = '" & SqlTexto(sCodLoja) & "' "
            ' This filter uses a strict >, unlike the >= used elsewhere, so a row changed exactly
            ' at sDtAlteracao is not returned.
            If sDtAlteracao <> String.Empty Then
                nvCommand += " AND TB_EMPRESAS.DTA_ULT_ALTERACAO > '" & SqlTexto(sDtAlteracao) & "' "
            End If
            Return nvCommand

        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    Public Shared Function Enderecos(sDtOnline As String) As String
        Try
            Dim nvCommand As String
            ' There is no store filter, so an empty sDtOnline returns every address. The trailing
            ' space lets WHERE join directly.
            nvCommand = " SELECT  COD_CLIENTE, COD_LOJA, COD_TIPO_ENDERECO, NRO_CEP, NOME_LOGRADOURO, NRO_IMOVEL, COMPL_LOGR, BAIRRO, MUNICIPIO, NRO_FONE  FROM TB_ENDERECOS "
            If sDtOnline <> String.Empty Then
                nvCommand += "WHERE DTA_ULT_ALTERACAO>='" & SqlTexto(sDtOnline) & "'"
            End If
            Return nvCommand
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function
    Public Shared Function Endereco_Produto() As String
        Try

            Dim nvCommand As String
            nvCommand = " SELECT  COD_ENDERECO_PRODUTO, " &
                        " DSC_ENDERECO_PRODUTO " &
                        " FROM TB_ENDERECO_PRODUTO " &
                        " WHERE  DTA_ULT_ALTERACAO >= @DTAULTALTERACAO "
            Return nvCommand

        Catch ex As Exception
            Return String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Turns one pipe-delimited stock line into an UPDATE of TB_PRODUTO_ESTOQUE for the store in
    ''' sCodLoja. It returns String.Empty when the line carries no usable movement or when anything
    ''' fails.
    ''' </summary>
    Public Shared Function Estoque(sLinha As String, bInsertDia As Boolean, ocomand As Conexao.GenericCommand) As String
        Dim nvCommand As String
        Dim sCodProduto As String
        Dim dqtde As Decimal
        Dim sTipo As String
        Dim sDtaFaturamento As String
        Dim bUpdateData As Boolean = False
        Dim _objData As New Auxiliares.Data
        Try

            ' Fields 1 to 3 of the line, split on "|", hold the product code, the quantity and the
            ' movement type.
            sCodProduto = Trim(objSTR.RetString(sLinha, "|", 1))
            ' The quantity arrives in thousandths with dot grouping. For example, "1.500" becomes
            ' "1500", Val gives 1500, and dividing by 1000 gives 1.5. A blank or non-numeric field
            ' makes Val return 0.
            dqtde = Val(objSTR.RetString(sLinha, "|", 2).ToString.Replace(".", "")) / 1000
            sTipo = objSTR.RetString(sLinha, "|", 3)
            sDtaFaturamento = String.Empty
            ' The stored "Data Atual"/"Faturamento" setting is requested with mode "RW" into
            ' sDtaFaturamento, which is then checked against the company's billing date.
            Almevik.ProPublicas.Configuracao(Nothing, "Data Atual", "Faturamento", sDtaFaturamento, ConfiguracaoEnum.Data, String.Empty, sCodLoja, Auxiliares.Auxiliar.TipoConexao.Cliente, "RW")

            ' When the company row's DTA_FATURAMENTO differs from the stored date, the new date is
            ' written back with "W". bUpdateData is then set, which makes this movement restart
            ' QTA_EMPE instead of adding to it.
            If _objData.DToST(drEmpresa.Item("DTA_FATURAMENTO"), False) <> sDtaFaturamento Then
                sDtaFaturamento = _objData.DToST(drEmpresa.Item("DTA_FATURAMENTO"), False)
                Almevik.ProPublicas.Configuracao(Nothing, "Data Atual", "Faturamento", sDtaFaturamento, ConfiguracaoEnum.Data, String.Empty, sCodLoja, Auxiliares.Auxiliar.TipoConexao.Cliente, "W")
                bUpdateData = True
            End If

            ' Zero or negative quantities, an empty product code or an empty type produce no
            ' command; callers get String.Empty and should skip it.
            If dqtde > 0 AndAlso
               sCodProduto <> String.Empty AndAlso
                sTipo <> String.Empty Then

                nvCommand = " UPDATE TB_PRODUTO_ESTOQUE SET "

                ' A "V" (any case) movement negates the quantity so stock goes down, and it also
                ' stamps DTA_ULTIMA_VENDA with the billing date. For example, 1.5 with V adds
                ' (-1.5).
                If sTipo.ToUpper = "V" Then
                    dqtde = dqtde * -1
                    nvCommand &= " DTA_ULTIMA_VENDA = '" & _objData.DToST(drEmpresa.Item("DTA_FATURAMENTO"), False) & "', "
                End If
                ' ToString follows the current culture, so a comma decimal such as "-1,5" is
                ' turned into "-1.5" for SQL. The parentheses keep the sign together after the +.
                nvCommand &= " QTA_ESTOQUE = ISNULL(QTA_ESTOQUE,0) + (" & dqtde.ToString.Replace(",", ".") & "), "

                ' After a billing-date change QTA_EMPE is set to this movement's quantity;
                ' otherwise the quantity is added to the existing value, with null counted as 0.
                If bUpdateData Then
                    nvCommand &= " QTA_EMPE = " & dqtde.ToString.Replace(",", ".") & " "
                Else
                    nvCommand &= " QTA_EMPE = ISNULL(QTA_EMPE,0) + (" & dqtde.ToString.Replace(",", ".") & ") "
                End If
                nvCommand &= " WHERE "
                nvCommand &= " COD_LOJA = '" & SqlTexto(sCodLoja) & "' AND "
                ' The trailing vbNewLine lets callers concatenate several of these commands into
                ' one batch.
                nvCommand &= " COD_PRODUTO =  '" & SqlTexto(Trim(sCodProduto)) & "' " & vbNewLine
            Else
                nvCommand = String.Empty
            End If
            Return nvCommand

        Catch ex As Exception
            Dim sDtOri As String = String.Empty
            Estoque = String.Empty
            ' If the billing date had already been written before the failure, sDtOri is written
            ' back under the same setting with mode "W".
            If bUpdateData = True Then
                Almevik.ProPublicas.Configuracao(Nothing, "Data Atual", "Faturamento", sDtOri, ConfiguracaoEnum.Data, String.Empty, sCodLoja, Auxiliares.Auxiliar.TipoConexao.Cliente, "W")
            End If
        End Try
    End Function

    ''' <summary>
    ''' FCP percentages by UF, with null percentages shown as 0. An empty sDtaUlt returns every row;
    ''' otherwise a WHERE with the date literal is added before the ORDER BY, which is always
    ''' appended last.
    ''' </summary>
    Public Shared Function Fcp(sDtaUlt As String) As String
        Dim sCommand As String = " SELECT 
 COD_PRODUTO, 
 UF, 
 ISNULL(PER_FCP,0) AS PER_FCP 
 FROM TB_FCP_UF 
"
        If sDtaUlt <> String.Empty Then
            sCommand &= " WHERE 
 DTA_ULT_ALTERACAO >= '" & SqlTexto(sDtaUlt) & "' 
"
        End If
        sCommand &= " ORDER BY UF 
"
        Return sCommand
    End Function
    Public Shared Function ForcaPsico() As String
        Try
            Dim nvCommand As String

            nvCommand = " SELECT  
 TB_PRODUTO_BASICO.DSC_PRODUTO,  
 TB_PRODUTO_BASICO.COD_PRODUTO, 
 TB_ITENS_MOVIMENTACAO.FLG_MOVIMENTACAO, 
 TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO, 
 TB_ITENS_MOVIMENTACAO.NRO_MOVIMENTACAO, 
 TB_ITENS_MOVIMENTACAO.FLG_OPERACAO, 
 TB_ITENS_MOVIMENTACAO.NRO_LOTE AS NRO_LOTE_SAI, 
 ISNULL(TB_ITENS_MOVIMENTACAO.QTD_PEDIDO,0) AS QTD_PEDIDO, 
 ISNULL(TB_ITENS_MOVIMENTACAO.QTD_ESTOQUE,0) AS QTD_ESTOQUE, 
 ISNULL(TB_ITENS_MOVIMENTACAO.QTD_ESTOQUE_ANTERIOR,0) AS QTD_ESTOQUE_ANTERIOR, 
 ISNULL(TB_ITENS_MOVIMENTACAO.VLR_ITEM,0) AS VLR_COMPRA, 
 ISNULL(TB_ITENS_MOVIMENTACAO.VLR_PMU,0) AS VLR_PMU, 
 TB_NOTA.COD_RELACIONA, 
 TB_FABRICANTE.DSC_FANTASIA, 
 TB_LOTE.NRO_LOTE,  
 (L.NRO_LOTE) AS LOTE_MOV, 
 TB_PEDIDO.NRO_PEDIDO, 
 TB_NOTA.NRO_NOTA, 
 TB_NOTA.DTA_HRA_NOTA, 
 ISNULL(TB_LOTE.QTA_ENTRADA,0) AS QTA_ENTRADA,
 (TB_MOVIMENTACAO.NRO_MOVIMENTACAO) AS NRO_MOV, 
 (TB_MOVIMENTACAO.DTA_MOVIMENTACAO) AS DTA_MOV, 
 TB_MOVIMENTACAO.COD_OCORRENCIA_ESTOQUE 
 FROM TB_PRODUTO_BASICO  
 LEFT OUTER JOIN TB_PRODUTO_ESTOQUE ON 
 TB_PRODUTO_ESTOQUE.COD_PRODUTO = TB_PRODUTO_BASICO.COD_PRODUTO 
 LEFT OUTER JOIN TB_ITENS_MOVIMENTACAO ON 
 TB_ITENS_MOVIMENTACAO.COD_PRODUTO = TB_PRODUTO_ESTOQUE.COD_PRODUTO AND  
 TB_ITENS_MOVIMENTACAO.COD_LOJA = TB_PRODUTO_ESTOQUE.COD_LOJA 
 LEFT OUTER JOIN TB_NOTA ON 
 TB_NOTA.NRO_NOTA = TB_ITENS_MOVIMENTACAO.NRO_MOVIMENTACAO AND  
 TB_NOTA.COD_LOJA = TB_ITENS_MOVIMENTACAO.COD_LOJA AND  
 TB_NOTA.DTA_HRA_NOTA = TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO 
 LEFT OUTER JOIN TB_FABRICANTE ON 
 TB_FABRICANTE.COD_FABRICANTE = TB_NOTA.COD_RELACIONA 
 LEFT OUTER JOIN TB_LOTE ON 
 TB_LOTE.NRO_MOVIMENTACAO = TB_NOTA.NRO_NOTA AND  
 TB_LOTE.COD_LOJA = TB_NOTA.COD_LOJA AND  
 TB_LOTE.COD_PRODUTO= TB_ITENS_MOVIMENTACAO.COD_PRODUTO 
 LEFT OUTER JOIN TB_PEDIDO ON 
 TB_PEDIDO.IDE_PEDIDO = TB_NOTA.IDE_PEDIDO 
 LEFT OUTER JOIN TB_MOVIMENTACAO ON 
 TB_MOVIMENTACAO.NRO_MOVIMENTACAO = TB_ITENS_MOVIMENTACAO.NRO_MOVIMENTACAO AND  
 TB_MOVIMENTACAO.COD_LOJA = TB_ITENS_MOVIMENTACAO.COD_LOJA AND  
 TB_MOVIMENTACAO.DTA_MOVIMENTACAO = TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO 
 LEFT OUTER JOIN TB_LOTE L ON 
 L.NRO_MOVIMENTACAO = TB_MOVIMENTACAO.NRO_MOVIMENTACAO AND  
 L.COD_LOJA = TB_MOVIMENTACAO.COD_LOJA AND  
 L.COD_PRODUTO= TB_ITENS_MOVIMENTACAO.COD_PRODUTO 
 WHERE  
 TB_PRODUTO_ESTOQUE.FLAG_CONTROLE = @FLAGCONTROLE AND 
 TB_PRODUTO_ESTOQUE.COD_LOJA = @CODLOJA AND 
 TB_ITENS_MOVIMENTACAO.FLG_MOVIMENTACAO IN (@MOV1,@MOV2) AND 
 TB_ITENS_MOVIMENTACAO.DTA_ULT_ALTERACAO >= @DTAINICIO  AND 
 TB_ITENS_MOVIMENTACAO.DTA_ULT_ALTERACAO <= @DTAFINAL  
 ORDER BY TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO 
"
            Return nvCommand

        Catch ex As Exception
            Return String.Empty
        End Try
    End Function
    Public Shared Function Gavetas() As String
        Try
            Dim nvCommand As String

            nvCommand = " SELECT  COD_GAVETAS, " &
                        " DSC_GAVETAS, " &
                        " DTA_ULT_ALTERACAO " &
                        " FROM TB_GAVETAS " &
                        " WHERE DTA_ULT_ALTERACAO >= @DTAULTALTERACAO "
            Return nvCommand

        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    Public Shared Function GerenciadorNFe() As String
        Try
            Dim nvCommand As String
            nvCommand = "SELECT  COD_NFE,  DSC_NFE,  STATUS_NFE,  DSC_DESCRICAO,  " &
                        " DTA_ULT_ALTERACAO  " &
                        " FROM TB_NFE_CAD " &
                        " WHERE DTA_ULT_ALTERACAO >= @DTAULTALTERACAO "
            Return nvCommand
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    Public Shared Function GerenciadorTEF(sDtUltimo As String) As String
        Try
            Dim nvCommand As String

            nvCommand = "SELECT " &
                        " COD_LOJA, " &
                        " COD_TEF, " &
                        " DSC_TEF, " &
                        " STATUS_TEF, " &
                        " DSC_DESCRICAO,  " &
                        " DTA_ULT_ALTERACAO  " &
                        " FROM TB_TEF " &
                        " WHERE COD_LOJA = @CODLOJA "
            If sDtUltimo <> String.Empty Then
                nvCommand += " AND DTA_ULT_ALTERACAO >= @DTAULTALTERACAO "
            End If
            Return nvCommand
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    Public Shared Function Grupo_Cliente() As String
        Try
            Dim nvCommand As String

            nvCommand = " SELECT  COD_GRUPO, " &
                        " DSC_GRUPO " &
                        " FROM TB_GRUPO " &
                        " WHERE  DTA_ULT_ALTERACAO >= @DTAULTALTERACAO "

            Return nvCommand

        Catch ex As Exception
            Return String.Empty
        End Try
    End Function
    Public Shared Function Grupo_Comissao() As String
        Try
            Dim nvCommand As String

            nvCommand = "SELECT COD_GRUPO_COMISSAO, " &
                        "   DSC_GRUPO_COMISSAO, " &
                        "   DTA_ULT_ALTERACAO " &
                        "FROM TB_GRUPO_COMISSAO " &
                        " WHERE  DTA_ULT_ALTERACAO >= @DTAULTALTERACAO "

            Return nvCommand

        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    Public Shared Function Grupo_Comissao_Linha() As String
        Try
            Dim nvCommand As String

            nvCommand = " SELECT COD_GRUPO_COMISSAO, " &
                        "   COD_LINHA_PRODUTO, " &
                        "   ISNULL(VL_PERC_COMISSAO,0) AS VL_PERC_COMISSAO, " &
                        "   ISNULL(PER_LIMITADOR,0) AS PER_LIMITADOR, " &
                        "   COD_LOJA " &
                        "   FROM TB_GRUPO_COMISSAO_LINHA  " &
                        " WHERE " &
                        "   DTA_ULT_ALTERACAO >= @DTAULTALTERACAO " & vbNewLine &
                        "   AND COD_LOJA=@CODLOJA"
            Return nvCommand

        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    Public Shared Function Grupo_Produto() As String
        Try
            Dim nvCommand As String
            nvCommand = " SELECT  COD_GRUPO_PRODUTO, " &
                        " DSC_GRUPO_PRODUTO " &
                        " FROM TB_GRUPO_PRODUTO " &
                        " WHERE  DTA_ULT_ALTERACAO >= @DTAULTALTERACAO "
            Return nvCommand
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function
    Public Shared Function IcmsRelacionado() As String
        Try

            Dim nvCommand As String
            nvCommand = "  SELECT 
     COD_LOJA, UF, PER_ORIGEM, PER_DESTINO, DTA_ULT_ALTERACAO
  FROM TB_ICMS_RELACIONADO
  WHERE COD_LOJA=@CODLOJA
        AND DTA_ULT_ALTERACAO >= @DTAULTALTERACAO
"
            Return nvCommand
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function
    ''' <summary>
    ''' TOP 1 returns at most one row even if a CFOP code appears more than once; the code is
    ''' embedded as an escaped literal.
    ''' </summary>
    Public Shared Function ideCfop(sCodCfop As String) As String
        Try
            Dim nvCommand As String

            nvCommand = " SELECT TOP 1 " &
                        " IDE_CFOP," &
                        " COD_CFOP, " &
                        " DSC_CFOP, " &
                        " TIP_CFOP, " &
                        " FLAG_CFOP " &
                        " FROM TB_CFOP " &
                        " WHERE COD_CFOP ='" & SqlTexto(sCodCfop) & "'"
            Return nvCommand

        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    Public Shared Function Info_Estoque() As String
        Try

            Dim nvCommand As String

            nvCommand = " SELECT  TB_INFO_ESTOQUE.COD_PRODUTO, 
 TB_INFO_ESTOQUE.COD_LOJA, 
 TB_INFO_ESTOQUE.FLG_INFO_ESTOQUE, 
 TB_INFO_ESTOQUE.FLG_MOVIMENTACAO, 
 TB_INFO_ESTOQUE.DTA_INFO_ESTOQUE, 
 TB_INFO_ESTOQUE.QTA_INFO_ESTOQUE, 
 TB_INFO_ESTOQUE.FLG_STATUS, 
 TB_INFO_ESTOQUE.COD_USUARIO, 
 TB_INFO_ESTOQUE.DTA_DOWN, 
 TB_PRODUTO_BASICO.DSC_PRODUTO, 
 TB_PRODUTO_BASICO.COD_LINHA_PRODUTO, 
 ISNULL(TB_PRODUTO_ESTOQUE.VALOR_VENDA,0) AS VALOR_VENDA, 
 ISNULL(TB_PRODUTO_ESTOQUE.QTA_ESTOQUE,0) AS QTA_ESTOQUE 
 FROM TB_INFO_ESTOQUE 
 LEFT OUTER JOIN TB_PRODUTO_BASICO ON 
 TB_PRODUTO_BASICO.COD_PRODUTO = TB_INFO_ESTOQUE.COD_PRODUTO 
 LEFT OUTER JOIN TB_PRODUTO_ESTOQUE ON 
 TB_PRODUTO_ESTOQUE.COD_PRODUTO = TB_INFO_ESTOQUE.COD_PRODUTO AND 
 TB_PRODUTO_ESTOQUE.COD_LOJA = TB_INFO_ESTOQUE.COD_LOJA 
 WHERE 
 TB_INFO_ESTOQUE.COD_LOJA = @CODLOJA AND 
 TB_INFO_ESTOQUE.FLG_STATUS = @FLGSTATUS 
"
            ' The ORDER BY follows the newline that ends the WHERE block, so the clauses stay
            ' separated.
            nvCommand &= "ORDER BY DTA_INFO_ESTOQUE "

            Return nvCommand
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function
    Public Shared Function Inter_Estadual() As String
        Try

            Dim nvCommand As String
            nvCommand = " SELECT  " &
                        " IDE_INTER_ESTADUAL,  " &
                        " COD_INTER_ESTADUAL,  " &
                        " DSC_INTER_ESTADUAL,  " &
                        " ISNULL(PER_ALIQUOTA,0) AS PER_ALIQUOTA, "
            nvCommand += "  FLAG_INTER_ESTADUAL,  " &
                        " COD_LOJA " & vbNewLine &
                        "  FROM TB_INTER_ESTADUAL  " &
                        " WHERE  " &
                        " COD_LOJA = @CODLOJA  " &
                        " AND DTA_ULT_ALTERACAO >= @DTAULTALTERACAO " & vbNewLine &
                        "  ORDER BY IDE_INTER_ESTADUAL"
            Return nvCommand
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Tax rates for one UF and a list of classifications, read with the NOLOCK hint. For example,
    ''' sDscClas "1234,5678" becomes IN ('1234','5678'). The date filter is appended only when
    ''' sDtAlt is non-empty, and nothing is caught here, so exceptions reach the caller.
    ''' </summary>
    Public Shared Function Imposto(sDtAlt As String, sDscClas As String, sUf As String) As String
        Dim nvCommand As String =
" SELECT  
 IDE_EXCECAO, 
 IDE_TABELA, 
 ISNULL(PER_NACIONAL,0) AS PER_NACIONAL, 
 ISNULL(PER_IMPORTADO,0) AS PER_IMPORTADO, 
 ISNULL(PER_ESTADUAL,0) AS PER_ESTADUAL, 
 ISNULL(PER_MUNICIPAL,0) AS PER_MUNICIPAL, 
 DTA_INICIO, 
 DTA_FINAL, 
 IDE_VERSAO, 
 DSC_FONTE, 
 DSC_IMPOSTO, 
 UF, 
 DTA_ULT_ALTERACAO, 
 DSC_CHAVE, 
 DSC_CLASSIFICACAO 
 FROM TB_IMPOSTO (NOLOCK) 
 WHERE 
 UF = '" & SqlTexto(sUf) & "' 
 AND DSC_CLASSIFICACAO IN (" & SqlListaTexto(sDscClas) & ") 
"
        If sDtAlt <> String.Empty Then
            nvCommand &= " AND DTA_ULT_ALTERACAO >= '" & SqlTexto(sDtAlt) & "' 
"
        End If
        Return nvCommand
    End Function

    Public Shared Function ImpressorasCheque() As String
        Try
            Dim nvCommand As String
            nvCommand = " SELECT  COD_IMPRESSORAS_CHEQUE, " &
                        " DSC_IMPRESSORAS_CHEQUE, " &
                        " DSC_COMPLEMENTO, " &
                        " DSC_AUXILIAR, " &
                        " COD_LOJA, " &
                        " DTA_ULT_ALTERACAO  " &
                        " FROM TB_IMPRESSORAS_CHEQUE " &
                        " WHERE COD_LOJA=@CODLOJA " &
                        " AND DTA_ULT_ALTERACAO >= @DTAULTALTERACAO "
            Return nvCommand

        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

End Class
