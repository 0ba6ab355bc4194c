' Builds T-SQL text for product setup: guarded inserts into the stock and basic product tables, a
' product search, a lookup-or-insert for classifications, and two plain selects. The insert
' builders turn each string field into a SQL literal before splicing it in. Nothing or an empty
' string becomes the unquoted word NULL. Any other value is passed through DobraAspas and wrapped
' in single quotes. Decimal fields are written with a point as the separator. Nothing is executed
' here: every builder returns text, or an empty string when an exception is raised, so callers
' must check for that before running it.
Imports Auxiliares.Publicas

Partial Public Class StringConexao
    ''' <summary>
    ''' Returns an IF NOT EXISTS batch keyed on product and store, so running it twice inserts the
    ''' row only once. An existing row is left exactly as it is, never updated.
    ''' </summary>
    Public Shared Function InsertPrdEstoque(strEstoque As ClassEstrutura.TB_PRODUTO_ESTOQUE) As String
        Try
            ' From here on each field holds its SQL literal rather than the raw value. Example: A1
            ' becomes the quoted literal 'A1', while an empty code becomes NULL. The text is
            ' spliced into the batch as is, so nothing else should read these fields expecting the
            ' original data.
            If strEstoque.sCOD_PRODUTO Is Nothing OrElse strEstoque.sCOD_PRODUTO = String.Empty Then
                strEstoque.sCOD_PRODUTO = "NULL"
            Else
                strEstoque.sCOD_PRODUTO = "'" & DobraAspas(strEstoque.sCOD_PRODUTO) & "'"
            End If
            If strEstoque.sCOD_LOJA Is Nothing OrElse strEstoque.sCOD_LOJA = String.Empty Then
                strEstoque.sCOD_LOJA = "NULL"
            Else
                strEstoque.sCOD_LOJA = "'" & DobraAspas(strEstoque.sCOD_LOJA) & "'"
            End If
            If strEstoque.sCOD_LOTE Is Nothing OrElse strEstoque.sCOD_LOTE = String.Empty Then
                strEstoque.sCOD_LOTE = "NULL"
            Else
                strEstoque.sCOD_LOTE = "'" & DobraAspas(strEstoque.sCOD_LOTE) & "'"
            End If
            If strEstoque.sCOD_ENDERECO_PRODUTO Is Nothing OrElse strEstoque.sCOD_ENDERECO_PRODUTO = String.Empty Then
                strEstoque.sCOD_ENDERECO_PRODUTO = "NULL"
            Else
                strEstoque.sCOD_ENDERECO_PRODUTO = "'" & DobraAspas(strEstoque.sCOD_ENDERECO_PRODUTO) & "'"
            End If
            If strEstoque.sCURVA_ABCQ Is Nothing OrElse strEstoque.sCURVA_ABCQ = String.Empty Then
                strEstoque.sCURVA_ABCQ = "NULL"
            Else
                strEstoque.sCURVA_ABCQ = "'" & DobraAspas(strEstoque.sCURVA_ABCQ) & "'"
            End If
            If strEstoque.sCURVA_ABCV Is Nothing OrElse strEstoque.sCURVA_ABCV = String.Empty Then
                strEstoque.sCURVA_ABCV = "NULL"
            Else
                strEstoque.sCURVA_ABCV = "'" & DobraAspas(strEstoque.sCURVA_ABCV) & "'"
            End If
            If strEstoque.sCURVA_RANKQ Is Nothing OrElse strEstoque.sCURVA_RANKQ = String.Empty Then
                strEstoque.sCURVA_RANKQ = "NULL"
            Else
                strEstoque.sCURVA_RANKQ = "'" & DobraAspas(strEstoque.sCURVA_RANKQ) & "'"
            End If
            If strEstoque.sCURVA_RANKV Is Nothing OrElse strEstoque.sCURVA_RANKV = String.Empty Then
                strEstoque.sCURVA_RANKV = "NULL"
            Else
                strEstoque.sCURVA_RANKV = "'" & DobraAspas(strEstoque.sCURVA_RANKV) & "'"
            End If
            ' Date fields arrive as strings and are only quoted, not converted, so SQL Server
            ' parses whatever format the caller stored. A format the server cannot read makes the
            ' batch fail when it runs, not here.
            If strEstoque.sDTA_ALTERACAO_VALOR Is Nothing OrElse strEstoque.sDTA_ALTERACAO_VALOR = String.Empty Then
                strEstoque.sDTA_ALTERACAO_VALOR = "NULL"
            Else
                strEstoque.sDTA_ALTERACAO_VALOR = "'" & DobraAspas(strEstoque.sDTA_ALTERACAO_VALOR) & "'"
            End If
            If strEstoque.sDTA_ATUAL Is Nothing OrElse strEstoque.sDTA_ATUAL = String.Empty Then
                strEstoque.sDTA_ATUAL = "NULL"
            Else
                strEstoque.sDTA_ATUAL = "'" & DobraAspas(strEstoque.sDTA_ATUAL) & "'"
            End If
            If strEstoque.sDTA_COMPRA Is Nothing OrElse strEstoque.sDTA_COMPRA = String.Empty Then
                strEstoque.sDTA_COMPRA = "NULL"
            Else
                strEstoque.sDTA_COMPRA = "'" & DobraAspas(strEstoque.sDTA_COMPRA) & "'"
            End If
            If strEstoque.sDTA_ESTOQUE_ZERADO Is Nothing OrElse strEstoque.sDTA_ESTOQUE_ZERADO = String.Empty Then
                strEstoque.sDTA_ESTOQUE_ZERADO = "NULL"
            Else
                strEstoque.sDTA_ESTOQUE_ZERADO = "'" & DobraAspas(strEstoque.sDTA_ESTOQUE_ZERADO) & "'"
            End If
            If strEstoque.sDTA_ULTIMA_COMPRA Is Nothing OrElse strEstoque.sDTA_ULTIMA_COMPRA = String.Empty Then
                strEstoque.sDTA_ULTIMA_COMPRA = "NULL"
            Else
                strEstoque.sDTA_ULTIMA_COMPRA = "'" & DobraAspas(strEstoque.sDTA_ULTIMA_COMPRA) & "'"
            End If
            If strEstoque.sDTA_ULTIMA_ENTRADA Is Nothing OrElse strEstoque.sDTA_ULTIMA_ENTRADA = String.Empty Then
                strEstoque.sDTA_ULTIMA_ENTRADA = "NULL"
            Else
                strEstoque.sDTA_ULTIMA_ENTRADA = "'" & DobraAspas(strEstoque.sDTA_ULTIMA_ENTRADA) & "'"
            End If
            If strEstoque.sDTA_ULTIMA_VENDA Is Nothing OrElse strEstoque.sDTA_ULTIMA_VENDA = String.Empty Then
                strEstoque.sDTA_ULTIMA_VENDA = "NULL"
            Else
                strEstoque.sDTA_ULTIMA_VENDA = "'" & DobraAspas(strEstoque.sDTA_ULTIMA_VENDA) & "'"
            End If
            If strEstoque.sDTA_VALIDADE Is Nothing OrElse strEstoque.sDTA_VALIDADE = String.Empty Then
                strEstoque.sDTA_VALIDADE = "NULL"
            Else
                strEstoque.sDTA_VALIDADE = "'" & DobraAspas(strEstoque.sDTA_VALIDADE) & "'"
            End If
            If strEstoque.sFLAG_CONTROLE Is Nothing OrElse strEstoque.sFLAG_CONTROLE = String.Empty Then
                strEstoque.sFLAG_CONTROLE = "NULL"
            Else
                strEstoque.sFLAG_CONTROLE = "'" & DobraAspas(strEstoque.sFLAG_CONTROLE) & "'"
            End If
            If strEstoque.sFLAG_ENDERECO Is Nothing OrElse strEstoque.sFLAG_ENDERECO = String.Empty Then
                strEstoque.sFLAG_ENDERECO = "NULL"
            Else
                strEstoque.sFLAG_ENDERECO = "'" & DobraAspas(strEstoque.sFLAG_ENDERECO) & "'"
            End If
            If strEstoque.sFLAG_ETIQUETA Is Nothing OrElse strEstoque.sFLAG_ETIQUETA = String.Empty Then
                strEstoque.sFLAG_ETIQUETA = "NULL"
            Else
                strEstoque.sFLAG_ETIQUETA = "'" & DobraAspas(strEstoque.sFLAG_ETIQUETA) & "'"
            End If
            If strEstoque.sFLAG_MAXIMO Is Nothing OrElse strEstoque.sFLAG_MAXIMO = String.Empty Then
                strEstoque.sFLAG_MAXIMO = "NULL"
            Else
                strEstoque.sFLAG_MAXIMO = "'" & DobraAspas(strEstoque.sFLAG_MAXIMO) & "'"
            End If
            If strEstoque.sFLG_CONCILIACAO Is Nothing OrElse strEstoque.sFLG_CONCILIACAO = String.Empty Then
                strEstoque.sFLG_CONCILIACAO = "NULL"
            Else
                strEstoque.sFLG_CONCILIACAO = "'" & DobraAspas(strEstoque.sFLG_CONCILIACAO) & "'"
            End If
            If strEstoque.sFLG_MARGEM Is Nothing OrElse strEstoque.sFLG_MARGEM = String.Empty Then
                strEstoque.sFLG_MARGEM = "NULL"
            Else
                strEstoque.sFLG_MARGEM = "'" & DobraAspas(strEstoque.sFLG_MARGEM) & "'"
            End If
            If strEstoque.sSTATUS_PRODUTO Is Nothing OrElse strEstoque.sSTATUS_PRODUTO = String.Empty Then
                strEstoque.sSTATUS_PRODUTO = "NULL"
            Else
                strEstoque.sSTATUS_PRODUTO = "'" & DobraAspas(strEstoque.sSTATUS_PRODUTO) & "'"
            End If
            If strEstoque.sTRIBUTACAO Is Nothing OrElse strEstoque.sTRIBUTACAO = String.Empty Then
                strEstoque.sTRIBUTACAO = "NULL"
            Else
                strEstoque.sTRIBUTACAO = "'" & DobraAspas(strEstoque.sTRIBUTACAO) & "'"
            End If
            If strEstoque.sFLAG_KIT Is Nothing OrElse strEstoque.sFLAG_KIT = String.Empty Then
                strEstoque.sFLAG_KIT = "NULL"
            Else
                strEstoque.sFLAG_KIT = "'" & DobraAspas(strEstoque.sFLAG_KIT) & "'"
            End If

            ' The existence check uses the prepared literals. An empty product or store code
            ' yields COD_PRODUTO=NULL, which never matches in SQL, so the check passes and the
            ' insert is attempted. Decimal.ToString follows the current culture, hence the comma
            ' swap: 2,5 becomes 2.5. Columns pair with values by position, so any column added or
            ' moved must be matched at the same place below. DTA_ULT_ALTERACAO comes from the
            ' server clock.
            Return " IF NOT EXISTS (SELECT COD_PRODUTO FROM TB_PRODUTO_ESTOQUE
                 WHERE COD_PRODUTO=" & strEstoque.sCOD_PRODUTO & " AND COD_LOJA=" & strEstoque.sCOD_LOJA & ")
 BEGIN
 INSERT INTO TB_PRODUTO_ESTOQUE (
     COD_PRODUTO,
     COD_LOJA,
     DTA_COMPRA,
     DTA_ATUAL,
     DTA_VALIDADE,
     FLAG_MAXIMO,
     PORCENTO_DESCONTO,
     DESCONTO_MAXIMO,
     VALOR_PRECO_ANTERIOR,
     VALOR_VENDA,
     VALOR_DESCONTO_1,
     VALOR_COMPRA,
     COD_ENDERECO_PRODUTO,
     CURVA_ABCQ,
     CURVA_ABCV,
     CURVA_RANKQ,
     CURVA_RANKV,
     DTA_ESTOQUE_ZERADO,
     DTA_ULTIMA_COMPRA,
     DTA_ULTIMA_ENTRADA,
     DTA_ULTIMA_VENDA,
     TRIBUTACAO,
     FLAG_ENDERECO,
     QTA_DEMANDA_CALCULADA,
     QTA_DEMANDA_INFORMADA,
     QTA_EMPE,
     QTA_FALTA,
     QTA_ESTOQUE,
     QTA_ESTOQUE_MINIMO,
     QTA_PENDENTE,
     VALOR_PMU,
     COD_LOTE,
     FLAG_ETIQUETA,
     DTA_ALTERACAO_VALOR,
     QTA_EMBALAGEM,
     PER_MARGEM,
     PER_CONVERSOR,
     STATUS_PRODUTO,
     FLAG_CONTROLE,
     FLG_MARGEM,
     FLG_CONCILIACAO,
     FLAG_KIT, 
     DTA_ULT_ALTERACAO
  )VALUES(
   " & strEstoque.sCOD_PRODUTO & ",
   " & strEstoque.sCOD_LOJA & ",
   " & strEstoque.sDTA_COMPRA & ",
   " & strEstoque.sDTA_ATUAL & ",
   " & strEstoque.sDTA_VALIDADE & ",
   " & strEstoque.sFLAG_MAXIMO & ",
   " & strEstoque.dPORCENTO_DESCONTO.ToString.Replace(",", ".") & ",
   " & strEstoque.dDESCONTO_MAXIMO.ToString.Replace(",", ".") & ",
   " & strEstoque.dVALOR_PRECO_ANTERIOR.ToString.Replace(",", ".") & ",
   " & strEstoque.dVALOR_VENDA.ToString.Replace(",", ".") & ",
   " & strEstoque.dVALOR_DESCONTO_1.ToString.Replace(",", ".") & ",
   " & strEstoque.dVALOR_COMPRA.ToString.Replace(",", ".") & ",
   " & strEstoque.sCOD_ENDERECO_PRODUTO & ",
   " & strEstoque.sCURVA_ABCQ & ",
   " & strEstoque.sCURVA_ABCV & ",
   " & strEstoque.sCURVA_RANKQ & ",
   " & strEstoque.sCURVA_RANKV & ",
   " & strEstoque.sDTA_ESTOQUE_ZERADO & ",
   " & strEstoque.sDTA_ULTIMA_COMPRA & ",
   " & strEstoque.sDTA_ULTIMA_ENTRADA & ",
   " & strEstoque.sDTA_ULTIMA_VENDA & ",
   " & strEstoque.sTRIBUTACAO & ",
   " & strEstoque.sFLAG_ENDERECO & ",
   " & strEstoque.dQTA_DEMANDA_CALCULADA.ToString.Replace(",", ".") & ",
   " & strEstoque.dQTA_DEMANDA_INFORMADA.ToString.Replace(",", ".") & ",
   " & strEstoque.dQTA_EMPE.ToString.Replace(",", ".") & ",
   " & strEstoque.dQTA_FALTA.ToString.Replace(",", ".") & ",
   " & strEstoque.dQTA_ESTOQUE.ToString.Replace(",", ".") & ",
   " & strEstoque.dQTA_ESTOQUE_MINIMO.ToString.Replace(",", ".") & ",
   " & strEstoque.dQTA_PENDENTE.ToString.Replace(",", ".") & ",
   " & strEstoque.dVALOR_PMU.ToString.Replace(",", ".") & ",
   " & strEstoque.sCOD_LOTE & ",
   " & strEstoque.sFLAG_ETIQUETA & ",
   " & strEstoque.sDTA_ALTERACAO_VALOR & ",
   " & strEstoque.dQTA_EMBALAGEM.ToString.Replace(",", ".") & ",
   " & strEstoque.dPER_MARGEM.ToString.Replace(",", ".") & ",
   " & strEstoque.dPER_CONVERSOR.ToString.Replace(",", ".") & ",
   " & strEstoque.sSTATUS_PRODUTO & ",
   " & strEstoque.sFLAG_CONTROLE & ",
   " & strEstoque.sFLG_MARGEM & ",
   " & strEstoque.sFLG_CONCILIACAO & ",
   " & strEstoque.sFLAG_KIT & ",
     GETDATE())
  END
"
        Catch ex As Exception
            ' An empty string signals failure, and running it would do nothing useful, so callers
            ' must test for it.
            Return String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Same pattern as InsertPrdEstoque for the basic product table, but the existence check keys
    ''' on COD_PRODUTO alone. A product already present keeps its old values.
    ''' </summary>
    Public Shared Function InsertPrdBasico(strBasico As ClassEstrutura.TB_PRODUTO_BASICO) As String
        Try
            If strBasico.sCOD_PRODUTO Is Nothing OrElse strBasico.sCOD_PRODUTO = String.Empty Then
                strBasico.sCOD_PRODUTO = "NULL"
            Else
                strBasico.sCOD_PRODUTO = "'" & DobraAspas(strBasico.sCOD_PRODUTO) & "'"
            End If
            If strBasico.sDSC_PRODUTO Is Nothing OrElse strBasico.sDSC_PRODUTO = String.Empty Then
                strBasico.sDSC_PRODUTO = "NULL"
            Else
                ' Trim runs after PadR, so any spaces at either end are removed before quoting.
                ' The widths differ between the two descriptions: 30 here and 50 for the technical
                ' text.
                strBasico.sDSC_PRODUTO = "'" & DobraAspas(objSTR.PadR(strBasico.sDSC_PRODUTO, 30, " "c).Trim()) & "'"
            End If
            If strBasico.sDSC_TECNICO Is Nothing OrElse strBasico.sDSC_TECNICO = String.Empty Then
                strBasico.sDSC_TECNICO = "NULL"
            Else
                strBasico.sDSC_TECNICO = "'" & DobraAspas(objSTR.PadR(strBasico.sDSC_TECNICO, 50, " "c).Trim()) & "'"
            End If
            If strBasico.sCOD_ATRIBUTO_1 Is Nothing OrElse strBasico.sCOD_ATRIBUTO_1 = String.Empty Then
                strBasico.sCOD_ATRIBUTO_1 = "NULL"
            Else
                strBasico.sCOD_ATRIBUTO_1 = "'" & DobraAspas(strBasico.sCOD_ATRIBUTO_1) & "'"
            End If
            If strBasico.sCOD_ATRIBUTO_2 Is Nothing OrElse strBasico.sCOD_ATRIBUTO_2 = String.Empty Then
                strBasico.sCOD_ATRIBUTO_2 = "NULL"
            Else
                strBasico.sCOD_ATRIBUTO_2 = "'" & DobraAspas(strBasico.sCOD_ATRIBUTO_2) & "'"
            End If
            If strBasico.sCOD_CLASSIFICACAO Is Nothing OrElse strBasico.sCOD_CLASSIFICACAO = String.Empty Then
                strBasico.sCOD_CLASSIFICACAO = "NULL"
            Else
                strBasico.sCOD_CLASSIFICACAO = "'" & DobraAspas(strBasico.sCOD_CLASSIFICACAO) & "'"
            End If
            If strBasico.sCOD_FABRICANTE Is Nothing OrElse strBasico.sCOD_FABRICANTE = String.Empty Then
                strBasico.sCOD_FABRICANTE = "NULL"
            Else
                strBasico.sCOD_FABRICANTE = "'" & DobraAspas(strBasico.sCOD_FABRICANTE) & "'"
            End If
            If strBasico.sCOD_GRUPO_PRODUTO Is Nothing OrElse strBasico.sCOD_GRUPO_PRODUTO = String.Empty Then
                strBasico.sCOD_GRUPO_PRODUTO = "NULL"
            Else
                strBasico.sCOD_GRUPO_PRODUTO = "'" & DobraAspas(strBasico.sCOD_GRUPO_PRODUTO) & "'"
            End If
            If strBasico.sCOD_LINHA_PRODUTO Is Nothing OrElse strBasico.sCOD_LINHA_PRODUTO = String.Empty Then
                strBasico.sCOD_LINHA_PRODUTO = "NULL"
            Else
                strBasico.sCOD_LINHA_PRODUTO = "'" & DobraAspas(strBasico.sCOD_LINHA_PRODUTO) & "'"
            End If
            If strBasico.sCOD_TIPO_PRODUTO Is Nothing OrElse strBasico.sCOD_TIPO_PRODUTO = String.Empty Then
                strBasico.sCOD_TIPO_PRODUTO = "NULL"
            Else
                strBasico.sCOD_TIPO_PRODUTO = "'" & DobraAspas(strBasico.sCOD_TIPO_PRODUTO) & "'"
            End If
            If strBasico.sCOD_UNIDADE Is Nothing OrElse strBasico.sCOD_UNIDADE = String.Empty Then
                strBasico.sCOD_UNIDADE = "NULL"
            Else
                strBasico.sCOD_UNIDADE = "'" & DobraAspas(strBasico.sCOD_UNIDADE) & "'"
            End If
            If strBasico.sCOD_UNIDADE_MEDIDA Is Nothing OrElse strBasico.sCOD_UNIDADE_MEDIDA = String.Empty Then
                strBasico.sCOD_UNIDADE_MEDIDA = "NULL"
            Else
                strBasico.sCOD_UNIDADE_MEDIDA = "'" & DobraAspas(strBasico.sCOD_UNIDADE_MEDIDA) & "'"
            End If
            If strBasico.sFLAG_ARREDONDAMENTO Is Nothing OrElse strBasico.sFLAG_ARREDONDAMENTO = String.Empty Then
                strBasico.sFLAG_ARREDONDAMENTO = "NULL"
            Else
                strBasico.sFLAG_ARREDONDAMENTO = "'" & DobraAspas(strBasico.sFLAG_ARREDONDAMENTO) & "'"
            End If
            If strBasico.sFLAG_PROPRIO Is Nothing OrElse strBasico.sFLAG_PROPRIO = String.Empty Then
                strBasico.sFLAG_PROPRIO = "NULL"
            Else
                strBasico.sFLAG_PROPRIO = "'" & DobraAspas(strBasico.sFLAG_PROPRIO) & "'"
            End If
            If strBasico.sFLG_REDUCAO Is Nothing OrElse strBasico.sFLG_REDUCAO = String.Empty Then
                strBasico.sFLG_REDUCAO = "NULL"
            Else
                strBasico.sFLG_REDUCAO = "'" & DobraAspas(strBasico.sFLG_REDUCAO) & "'"
            End If

            ' QTA_INFO is the only numeric field, written with a point just as in the stock
            ' insert. The other values are the literals prepared above, with NULL for empty ones.
            Return " IF NOT EXISTS (SELECT COD_PRODUTO FROM TB_PRODUTO_BASICO
                    WHERE COD_PRODUTO=" & strBasico.sCOD_PRODUTO & ")
  BEGIN
  INSERT INTO TB_PRODUTO_BASICO (
     COD_PRODUTO,
     COD_LINHA_PRODUTO,
     COD_ATRIBUTO_1,
     COD_ATRIBUTO_2,
     COD_FABRICANTE,
     COD_UNIDADE,
     DSC_PRODUTO,
     DSC_TECNICO,
     COD_GRUPO_PRODUTO,
     COD_TIPO_PRODUTO,
     QTA_INFO,
     COD_CLASSIFICACAO,
     FLAG_ARREDONDAMENTO,
     FLAG_PROPRIO,
     COD_UNIDADE_MEDIDA,
     FLG_REDUCAO,
     DTA_ULT_ALTERACAO
  )VALUES(
     " & strBasico.sCOD_PRODUTO & ",
     " & strBasico.sCOD_LINHA_PRODUTO & ",
     " & strBasico.sCOD_ATRIBUTO_1 & ",
     " & strBasico.sCOD_ATRIBUTO_2 & ",
     " & strBasico.sCOD_FABRICANTE & ",
     " & strBasico.sCOD_UNIDADE & ",
     " & strBasico.sDSC_PRODUTO & ",
     " & strBasico.sDSC_TECNICO & ",
     " & strBasico.sCOD_GRUPO_PRODUTO & ",
     " & strBasico.sCOD_TIPO_PRODUTO & ",
     " & strBasico.dQTA_INFO.ToString.Replace(",", ".") & ",
     " & strBasico.sCOD_CLASSIFICACAO & ",
     " & strBasico.sFLAG_ARREDONDAMENTO & ",
     " & strBasico.sFLAG_PROPRIO & ",
     " & strBasico.sCOD_UNIDADE_MEDIDA & ",
     " & strBasico.sFLG_REDUCAO & ",
     GETDATE())
END
"
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function
    ''' <summary>
    ''' The result is built by assigning to the function name, so the text accumulated so far is
    ''' what returns. Example: "123" gives an exact match WHERE COD_PRODUTO='123'. "cafe" gives a
    ''' prefix match, DSC_PRODUTO LIKE 'cafe%'.
    ''' </summary>
    Public Shared Function PesquisaPrdSeven(sProduto As String, sExcluiPrd As String) As String
        Try
            PesquisaPrdSeven = " SELECT" & vbTab & "
     COD_PRODUTO,
     DSC_PRODUTO 
  FROM TB_PRODUTOS 
"
            ' Any string that IsNumeric accepts takes the exact-code branch, including forms like
            ' "1.5" or " 12 ", and those will rarely match a stored code.
            If IsNumeric(sProduto) Then
                PesquisaPrdSeven &= "  WHERE COD_PRODUTO='" & DobraAspas(sProduto) & "'"
            Else
                PesquisaPrdSeven &= "  WHERE DSC_PRODUTO LIKE '" & DobraAspas(sProduto) & "%' "
            End If
            ' sExcluiPrd goes into NOT IN unquoted and unchanged, so the caller must pass a ready
            ' list of SQL literals, such as '10','11'. VB's string comparison treats Nothing as
            ' equal to String.Empty, so both skip the clause.
            If sExcluiPrd <> String.Empty Then
                PesquisaPrdSeven &= "    AND COD_PRODUTO NOT IN(" & sExcluiPrd & ")
"
            End If
            ' Appended last so ORDER BY follows the optional AND. Moving it earlier would produce
            ' invalid SQL whenever exclusions are present.
            PesquisaPrdSeven &= " ORDER BY DSC_PRODUTO"
        Catch ex As Exception
            ' On failure the empty string replaces any partial text, so a half-built query is
            ' never returned.
            Return String.Empty
        End Try
    End Function
    Public Shared Function SelectCodClassificacao(sCodClass As String, sDscClass As String) As String
        Try
            ' Both values are quoted once here and then reused in three places in the batch, so
            ' each use sees the same prepared text.
            sCodClass = DobraAspas(sCodClass)
            sDscClass = DobraAspas(sDscClass)
            SelectCodClassificacao = " DECLARE @CODCLASSIFICACAO VARCHAR (2)
     SELECT @CODCLASSIFICACAO=('" & sCodClass & "')
  IF NOT EXISTS (SELECT COD_CLASSIFICACAO FROM TB_CLASSIFICACAO WHERE DSC_CLASSIFICACAO='" & sDscClass & "')
  BEGIN
     INSERT INTO TB_CLASSIFICACAO (
        COD_CLASSIFICACAO, 
        DSC_CLASSIFICACAO, 
        DTA_ULT_ALTERACAO
     )VALUES(
        @CODCLASSIFICACAO, 
        '" & sDscClass & "', 
        GETDATE())
  END
  ELSE
  BEGIN
     SELECT @CODCLASSIFICACAO=(SELECT TOP 1 COD_CLASSIFICACAO FROM TB_CLASSIFICACAO WHERE DSC_CLASSIFICACAO='" & sDscClass & "')
  END 
  SELECT @CODCLASSIFICACAO AS CODIGO"
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Returns every store code with no filter, so callers get all rows of TB_EMPRESAS.
    ''' </summary>
    Public Shared Function SelectLojas() As String
        Try
            Return "SELECT COD_LOJA FROM TB_EMPRESAS"
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Reads from TB_PRODUTO_BASICO, unlike PesquisaPrdSeven, which searches TB_PRODUTOS. The two
    ''' can therefore disagree about whether a product exists.
    ''' </summary>
    Public Shared Function SelectProduto(sCodProd As String) As String
        Try
            Return " SELECT COD_PRODUTO, DSC_PRODUTO FROM TB_PRODUTO_BASICO 
 WHERE COD_PRODUTO='" & DobraAspas(sCodProd) & "' "
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function
End Class
