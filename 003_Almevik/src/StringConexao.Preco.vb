' Builds SQL command text for the partial StringConexao class. It covers a filtered product and
' price listing for one store, a price update that keeps the previous sale price, an update and a
' query for which module and store a system user is logged into, and parameterized DELETE
' statements for many lookup tables. No method here opens a connection or runs a command; each
' returns a string for a caller to execute. Most methods catch any exception and return an empty
' string, so callers should treat an empty result as a failure to build the statement.
Imports Auxiliares.Publicas
Imports System.Data.SqlClient
Imports Conexao.CnxSQL
Imports Conexao.Tabelas
Partial Public Class StringConexao


    ''' <summary>
    ''' Builds the product price listing for store sCodLoja. It starts from a fixed SELECT with
    ''' joins, appends one condition for each non-empty field of strSel, adds a code or description
    ''' match from sCodProd, and ends with ORDER BY DSC_PRODUTO. Setting bAlternativo adds a join to
    ''' alternative codes, so a numeric sCodProd is then matched against
    ''' TB_CODIGO_ALTERNATIVO.COD_ALTERNATIVO instead of the product code.
    ''' </summary>
    Public Shared Function Produto_Preco(strSel As ProPublicas.PadraoSelecao, sCodLoja As String, sCodProd As String, Optional ByVal bAlternativo As Boolean = False) As String

        ' Both stock bounds start at zero and stay zero unless the matching strSel text is filled
        ' in, and a bound of zero or less adds no condition.
        Dim dEstoqueAte, dEstoqueDe As Decimal
        ' Any exception raised while building the text lands in the Catch and yields an empty
        ' string. An example is a stock bound that Convert.ToDecimal cannot parse.
        Try
            ' The store code is part of the stock join condition rather than the WHERE, so each
            ' product is joined only to its stock row for this store. ISNULL gives neutral
            ' defaults for missing stock values: 0 for quantities and prices, 1 for packaging,
            ' margin and conversion factors, and 'N' for the margin flag.
            Produto_Preco = " SELECT 
 TB_PRODUTO_BASICO.COD_PRODUTO, 
 TB_PRODUTO_BASICO.DSC_PRODUTO, 
 TB_PRODUTO_BASICO.DSC_TECNICO, 
 TB_PRODUTO_BASICO.DSC_OBSERVACAO, 
 TB_PRODUTO_BASICO.COD_UNIDADE, 
 ISNULL(TB_PRODUTO_BASICO.QTA_INFO,0) AS QTA_INFO, 
 ISNULL(TB_PRODUTO_ESTOQUE.QTA_ESTOQUE,0) AS QTA_ESTOQUE, 
 ISNULL(TB_PRODUTO_ESTOQUE.QTA_EMBALAGEM,1) AS QTA_EMBALAGEM, 
 ISNULL(TB_PRODUTO_ESTOQUE.VALOR_COMPRA,0) AS VALOR_COMPRA, 
 ISNULL(TB_PRODUTO_ESTOQUE.PER_MARGEM,1)AS PER_MARGEM, 
 ISNULL(TB_PRODUTO_ESTOQUE.VALOR_VENDA,0) AS VALOR_VENDA, 
 TB_PRODUTO_ESTOQUE.DTA_VALIDADE, 
 ISNULL(TB_PRODUTO_ESTOQUE.VALOR_PMU,0) AS VALOR_PMU, 
 ISNULL(TB_PRODUTO_ESTOQUE.PER_CONVERSOR,1) AS PER_CONVERSOR, 
 ISNULL(TB_PRODUTO_ESTOQUE.FLG_MARGEM,'N') AS FLG_MARGEM, 
 TB_FABRICANTE.DSC_FANTASIA, 
 TB_LINHA_PRODUTO.DSC_LINHA_PRODUTO, 
 TB_ATRIBUTO_1.DSC_ATRIBUTO_1, 
 TB_ATRIBUTO_2.DSC_ATRIBUTO_2, 
 TB_ENDERECO_PRODUTO.DSC_ENDERECO_PRODUTO, 
 TB_GRUPO_PRODUTO.DSC_GRUPO_PRODUTO, 
 TB_UNIDADE_MEDIDA.DSC_UNIDADE_MEDIDA, 
 ISNULL(TB_PRODUTO_RELACIONA.QTD_DURACAO,0) AS QTD_DURACAO 
 FROM TB_PRODUTO_BASICO 
 LEFT OUTER JOIN TB_PRODUTO_ESTOQUE ON 
 TB_PRODUTO_ESTOQUE.COD_PRODUTO = TB_PRODUTO_BASICO.COD_PRODUTO AND 
 TB_PRODUTO_ESTOQUE.COD_LOJA = '" & EscapaAspas(sCodLoja) & "' 
 LEFT OUTER JOIN TB_ATRIBUTO_1 ON 
 TB_ATRIBUTO_1.COD_ATRIBUTO_1 = TB_PRODUTO_BASICO.COD_ATRIBUTO_1 
 LEFT OUTER JOIN TB_ATRIBUTO_2 ON 
 TB_ATRIBUTO_2.COD_ATRIBUTO_2 = TB_PRODUTO_BASICO.COD_ATRIBUTO_2 
 LEFT OUTER JOIN TB_FABRICANTE ON 
 TB_FABRICANTE.COD_FABRICANTE = TB_PRODUTO_BASICO.COD_FABRICANTE 
 LEFT OUTER JOIN TB_LINHA_PRODUTO ON  
 TB_LINHA_PRODUTO.COD_LINHA_PRODUTO = TB_PRODUTO_BASICO.COD_LINHA_PRODUTO 
 LEFT OUTER JOIN TB_ENDERECO_PRODUTO ON 
 TB_ENDERECO_PRODUTO.COD_ENDERECO_PRODUTO = TB_PRODUTO_ESTOQUE.COD_ENDERECO_PRODUTO 
 LEFT OUTER JOIN TB_GRUPO_PRODUTO ON 
 TB_GRUPO_PRODUTO.COD_GRUPO_PRODUTO = TB_PRODUTO_BASICO.COD_GRUPO_PRODUTO 
 LEFT OUTER JOIN TB_UNIDADE_MEDIDA ON 
 TB_UNIDADE_MEDIDA.COD_UNIDADE_MEDIDA = TB_PRODUTO_BASICO.COD_UNIDADE_MEDIDA 
 LEFT OUTER JOIN TB_PRODUTO_RELACIONA ON 
 TB_PRODUTO_RELACIONA.COD_PRODUTO = TB_PRODUTO_BASICO.COD_PRODUTO 
"

            ' This join refers to TB_PRODUTO_ESTOQUE.COD_LOJA, so it has to stay after the stock
            ' join. It only matches alternative-code rows whose COD_FABRICANTE is an empty string.
            If bAlternativo Then

                Produto_Preco += " LEFT OUTER JOIN TB_CODIGO_ALTERNATIVO ON
 TB_PRODUTO_BASICO.COD_PRODUTO = TB_CODIGO_ALTERNATIVO.COD_PRODUTO AND 
 TB_PRODUTO_ESTOQUE.COD_LOJA = TB_CODIGO_ALTERNATIVO.COD_LOJA AND 
 TB_CODIGO_ALTERNATIVO.COD_FABRICANTE = '' " & vbCrLf

            End If



            ' Every filter below uses the same pattern. If the text built so far already contains
            ' "WHERE", the condition is joined with AND; otherwise it opens the WHERE clause. The
            ' base query and the alternative join contain no "WHERE", so the first filter that
            ' applies always opens the clause.
            If Not strSel.sAtributo1 = "" Then
                If Produto_Preco.IndexOf("WHERE") > 0 Then
                    Produto_Preco = Produto_Preco & " AND TB_PRODUTO_BASICO.COD_ATRIBUTO_1 = '" & EscapaAspas(strSel.sAtributo1) & "' "
                Else
                    Produto_Preco = Produto_Preco & " WHERE TB_PRODUTO_BASICO.COD_ATRIBUTO_1 = '" & EscapaAspas(strSel.sAtributo1) & "' "
                End If
            End If
            If Not strSel.sAtributo2 = "" Then
                If Produto_Preco.IndexOf("WHERE") > 0 Then
                    Produto_Preco = Produto_Preco & " AND TB_PRODUTO_BASICO.COD_ATRIBUTO_2 = '" & EscapaAspas(strSel.sAtributo2) & "' "
                Else
                    Produto_Preco = Produto_Preco & " WHERE TB_PRODUTO_BASICO.COD_ATRIBUTO_2 = '" & EscapaAspas(strSel.sAtributo2) & "' "
                End If
            End If
            If Not strSel.sClassificacao = "" Then
                If Produto_Preco.IndexOf("WHERE") > 0 Then
                    Produto_Preco = Produto_Preco & " AND TB_PRODUTO_BASICO.COD_CLASSIFICACAO = '" & EscapaAspas(strSel.sClassificacao) & "' "
                Else
                    Produto_Preco = Produto_Preco & " WHERE TB_PRODUTO_BASICO.COD_CLASSIFICACAO = '" & EscapaAspas(strSel.sClassificacao) & "' "
                End If
            End If
            ' The ABC curve filters compare the stock row's quantity curve (CURVA_ABCQ) and value
            ' curve (CURVA_ABCV) with the text given in the selection.
            If Not strSel.sCurvaqtd = "" Then
                If Produto_Preco.IndexOf("WHERE") > 0 Then
                    Produto_Preco = Produto_Preco & " AND TB_PRODUTO_ESTOQUE.CURVA_ABCQ = '" & EscapaAspas(strSel.sCurvaqtd) & "' "
                Else
                    Produto_Preco = Produto_Preco & " WHERE TB_PRODUTO_ESTOQUE.CURVA_ABCQ = '" & EscapaAspas(strSel.sCurvaqtd) & "' "
                End If
            End If
            If Not strSel.sCurvavalor = "" Then
                ' A value curve of exactly "0,00" is treated the same as an empty value and adds
                ' no condition.
                If Not strSel.sCurvavalor = "0,00" Then
                    If Produto_Preco.IndexOf("WHERE") > 0 Then
                        Produto_Preco = Produto_Preco & " AND TB_PRODUTO_ESTOQUE.CURVA_ABCV = '" & EscapaAspas(strSel.sCurvavalor) & "' "
                    Else
                        Produto_Preco = Produto_Preco & " WHERE TB_PRODUTO_ESTOQUE.CURVA_ABCV = '" & EscapaAspas(strSel.sCurvavalor) & "' "
                    End If
                End If
            End If
            ' A time of day is appended to the date text to make the range cover whole days. A
            ' start date D becomes 'D 00:00:00', and an end date D becomes 'D 23:59:59', which
            ' includes changes made up to the last second of that day.
            If Not strSel.sDataprecode = "" Then
                If Produto_Preco.IndexOf("WHERE") > 0 Then
                    Produto_Preco = Produto_Preco & " AND TB_PRODUTO_ESTOQUE.DTA_ALTERACAO_VALOR >= '" & EscapaAspas(strSel.sDataprecode) & " 00:00:00' "
                Else
                    Produto_Preco = Produto_Preco & " WHERE TB_PRODUTO_ESTOQUE.DTA_ALTERACAO_VALOR >= '" & EscapaAspas(strSel.sDataprecode) & " 00:00:00' "
                End If
            End If
            If Not strSel.sDataprecoate = "" Then
                If Produto_Preco.IndexOf("WHERE") > 0 Then
                    Produto_Preco = Produto_Preco & " AND TB_PRODUTO_ESTOQUE.DTA_ALTERACAO_VALOR <= '" & EscapaAspas(strSel.sDataprecoate) & " 23:59:59' "
                Else
                    Produto_Preco = Produto_Preco & " WHERE TB_PRODUTO_ESTOQUE.DTA_ALTERACAO_VALOR <= '" & EscapaAspas(strSel.sDataprecoate) & " 23:59:59' "
                End If
            End If
            ' The description bounds are plain string comparisons on DSC_PRODUTO, using the
            ' column's collation order in the database.
            If Not strSel.sDescricaode = "" Then
                If Produto_Preco.IndexOf("WHERE") > 0 Then
                    Produto_Preco = Produto_Preco & " AND TB_PRODUTO_BASICO.DSC_PRODUTO >= '" & EscapaAspas(strSel.sDescricaode) & "' "
                Else
                    Produto_Preco = Produto_Preco & " WHERE TB_PRODUTO_BASICO.DSC_PRODUTO >= '" & EscapaAspas(strSel.sDescricaode) & "' "
                End If
            End If
            If Not strSel.sDescricaoate = "" Then
                If Produto_Preco.IndexOf("WHERE") > 0 Then
                    Produto_Preco = Produto_Preco & " AND TB_PRODUTO_BASICO.DSC_PRODUTO <= '" & EscapaAspas(strSel.sDescricaoate) & "' "
                Else
                    Produto_Preco = Produto_Preco & " WHERE TB_PRODUTO_BASICO.DSC_PRODUTO <= '" & EscapaAspas(strSel.sDescricaoate) & "' "
                End If
            End If
            If Not strSel.sEndereco = "" Then
                If Produto_Preco.IndexOf("WHERE") > 0 Then
                    Produto_Preco = Produto_Preco & " AND TB_PRODUTO_ESTOQUE.COD_ENDERECO_PRODUTO = '" & EscapaAspas(strSel.sEndereco) & "' "
                Else
                    Produto_Preco = Produto_Preco & " WHERE TB_PRODUTO_ESTOQUE.COD_ENDERECO_PRODUTO = '" & EscapaAspas(strSel.sEndereco) & "' "
                End If
            End If
            ' The stock bounds arrive as text and are converted with Convert.ToDecimal, which uses
            ' the current culture. Text that is not a number throws, and the method then returns
            ' an empty string.
            If Not strSel.sEstDe = String.Empty Then
                dEstoqueDe = Convert.ToDecimal(strSel.sEstDe)
            End If
            If Not strSel.sEstAte = String.Empty Then
                dEstoqueAte = Convert.ToDecimal(strSel.sEstAte)
            End If
            ' The decimal's comma is replaced with a dot so the database reads it as a number. For
            ' example, 12,5 becomes '12.5'. The value is written inside quotes.
            If dEstoqueAte > 0 Then
                If Produto_Preco.IndexOf("WHERE") > 0 Then
                    Produto_Preco = Produto_Preco & " AND TB_PRODUTO_ESTOQUE.QTA_ESTOQUE <= '" & dEstoqueAte.ToString.Replace(",", ".") & "' "
                Else
                    Produto_Preco = Produto_Preco & " WHERE TB_PRODUTO_ESTOQUE.QTA_ESTOQUE <= '" & dEstoqueAte.ToString.Replace(",", ".") & "' "
                End If
            End If
            ' The lower stock bound is applied after the upper one; the order only changes the
            ' order of conditions in the text, not the result.
            If dEstoqueDe > 0 Then
                If Produto_Preco.IndexOf("WHERE") > 0 Then
                    Produto_Preco = Produto_Preco & " AND TB_PRODUTO_ESTOQUE.QTA_ESTOQUE >= '" & dEstoqueDe.ToString.Replace(",", ".") & "' "
                Else
                    Produto_Preco = Produto_Preco & " WHERE TB_PRODUTO_ESTOQUE.QTA_ESTOQUE >= '" & dEstoqueDe.ToString.Replace(",", ".") & "' "
                End If
            End If
            If Not strSel.sGrupo = "" Then
                If Produto_Preco.IndexOf("WHERE") > 0 Then
                    Produto_Preco = Produto_Preco & " AND TB_PRODUTO_BASICO.COD_GRUPO_PRODUTO = '" & EscapaAspas(strSel.sGrupo) & "' "
                Else
                    Produto_Preco = Produto_Preco & " WHERE TB_PRODUTO_BASICO.COD_GRUPO_PRODUTO = '" & EscapaAspas(strSel.sGrupo) & "' "
                End If
            End If
            If Not strSel.sKit = "" Then
                If Produto_Preco.IndexOf("WHERE") > 0 Then
                    Produto_Preco = Produto_Preco & " AND TB_PRODUTO_ESTOQUE.FLAG_KIT = '" & EscapaAspas(strSel.sKit) & "' "
                Else
                    Produto_Preco = Produto_Preco & " WHERE TB_PRODUTO_ESTOQUE.FLAG_KIT = '" & EscapaAspas(strSel.sKit) & "' "
                End If
            End If
            If Not strSel.sLinha = "" Then
                If Produto_Preco.IndexOf("WHERE") > 0 Then
                    Produto_Preco = Produto_Preco & " AND TB_PRODUTO_BASICO.COD_LINHA_PRODUTO = '" & EscapaAspas(strSel.sLinha) & "' "
                Else
                    Produto_Preco = Produto_Preco & " WHERE TB_PRODUTO_BASICO.COD_LINHA_PRODUTO = '" & EscapaAspas(strSel.sLinha) & "' "
                End If
            End If
            If Not strSel.sTipo = "" Then
                If Produto_Preco.IndexOf("WHERE") > 0 Then
                    Produto_Preco = Produto_Preco & " AND TB_PRODUTO_BASICO.COD_TIPO_PRODUTO = '" & EscapaAspas(strSel.sTipo) & "' "
                Else
                    Produto_Preco = Produto_Preco & " WHERE TB_PRODUTO_BASICO.COD_TIPO_PRODUTO = '" & EscapaAspas(strSel.sTipo) & "' "
                End If
            End If
            If Not strSel.sFabricante = "" Then
                If Produto_Preco.IndexOf("WHERE") > 0 Then
                    Produto_Preco = Produto_Preco & " AND TB_PRODUTO_BASICO.COD_FABRICANTE = '" & EscapaAspas(strSel.sFabricante) & "' "
                Else
                    Produto_Preco = Produto_Preco & " WHERE TB_PRODUTO_BASICO.COD_FABRICANTE = '" & EscapaAspas(strSel.sFabricante) & "' "
                End If
            End If
            ' Price bounds are already decimals in strSel. Only positive values add a condition,
            ' so a bound of 0 means no limit on that side.
            If strSel.dPrecode > 0 Then
                If Produto_Preco.IndexOf("WHERE") > 0 Then
                    ' Unlike the stock bounds, the sale price is written without quotes after its
                    ' comma is turned into a dot. For example, 19,90 becomes 19.90.
                    Produto_Preco = Produto_Preco & " AND TB_PRODUTO_ESTOQUE.VALOR_VENDA >= " & strSel.dPrecode.ToString.Replace(",", ".").Replace(",", ".") & " "
                Else
                    Produto_Preco = Produto_Preco & " WHERE TB_PRODUTO_ESTOQUE.VALOR_VENDA >= " & strSel.dPrecode.ToString.Replace(",", ".").Replace(",", ".") & " "
                End If
            End If
            If strSel.dPrecoate > 0 Then
                If Produto_Preco.IndexOf("WHERE") > 0 Then
                    Produto_Preco = Produto_Preco & " AND TB_PRODUTO_ESTOQUE.VALOR_VENDA <= " & strSel.dPrecoate.ToString.Replace(",", ".").Replace(",", ".") & " "
                Else
                    Produto_Preco = Produto_Preco & " WHERE TB_PRODUTO_ESTOQUE.VALOR_VENDA <= " & strSel.dPrecoate.ToString.Replace(",", ".").Replace(",", ".") & " "
                End If
            End If
            ' DSC_DETALHE is written without a table prefix, so it must resolve to a single column
            ' among the joined tables.
            If Not strSel.sSubstancia = "" Then
                If Produto_Preco.IndexOf("WHERE") > 0 Then
                    Produto_Preco = Produto_Preco & " AND DSC_DETALHE = '" & EscapaAspas(strSel.sSubstancia) & "' "
                Else
                    Produto_Preco = Produto_Preco & " WHERE DSC_DETALHE = '" & EscapaAspas(strSel.sSubstancia) & "' "
                End If
            End If
            ' The status is trimmed before escaping, so " A " filters the same way as "A".
            If Not strSel.sStatus = "" Then
                If Produto_Preco.IndexOf("WHERE") > 0 Then
                    Produto_Preco = Produto_Preco & " AND TB_PRODUTO_ESTOQUE.STATUS_PRODUTO = '" & EscapaAspas(Trim(strSel.sStatus)) & "' "
                Else
                    Produto_Preco = Produto_Preco & " WHERE TB_PRODUTO_ESTOQUE.STATUS_PRODUTO = '" & EscapaAspas(Trim(strSel.sStatus)) & "' "
                End If
            Else
                ' With no status given, only rows with status 'A' are listed. Because a status
                ' condition on TB_PRODUTO_ESTOQUE is always added, products with no stock row for
                ' this store have a null status and drop out of the result. This also means a
                ' WHERE always exists by the time the product code step below runs.
                If Produto_Preco.IndexOf("WHERE") > 0 Then
                    Produto_Preco = Produto_Preco & " AND TB_PRODUTO_ESTOQUE.STATUS_PRODUTO = 'A' "
                Else
                    Produto_Preco = Produto_Preco & " WHERE TB_PRODUTO_ESTOQUE.STATUS_PRODUTO = 'A' "
                End If
            End If
            ' The connector is written before deciding which column to match. Because of the
            ' status step above, this always takes the AND branch.
            If Not sCodProd = String.Empty Then
                If Produto_Preco.IndexOf("WHERE") > 0 Then
                    Produto_Preco = Produto_Preco & " AND "
                Else
                    Produto_Preco = Produto_Preco & " WHERE "
                End If
                ' AndAlso makes sure Substring(0, 1) only runs on a value that is not blank. A
                ' value made only of spaces falls to the description LIKE branch instead.
                If Not sCodProd.Trim() = String.Empty AndAlso objAUX.TestNumero(sCodProd.Substring(0, 1)) Then
                    If bAlternativo Then

                        ' When the first character passes objAUX.TestNumero, sCodProd is taken as
                        ' an exact code. With bAlternativo set, it is matched against the
                        ' alternative code table joined above.
                        Produto_Preco = Produto_Preco & " TB_CODIGO_ALTERNATIVO.COD_ALTERNATIVO = '" & EscapaAspas(sCodProd) & "' "
                    Else
                        Produto_Preco = Produto_Preco & " TB_PRODUTO_BASICO.COD_PRODUTO = '" & EscapaAspas(sCodProd) & "' "
                    End If
                Else
                    ' Otherwise sCodProd is a description prefix. For example, "CAF" becomes LIKE
                    ' 'CAF%' and matches any description starting with those letters.
                    Produto_Preco = Produto_Preco & " TB_PRODUTO_BASICO.DSC_PRODUTO LIKE '" & EscapaAspas(sCodProd) & "%' "
                End If
            End If
            ' ORDER BY must come last, after every condition, so nothing is appended after this
            ' step.
            Produto_Preco += " ORDER BY DSC_PRODUTO "


        Catch ex As Exception
            ' An empty string here tells the caller the query could not be built.
            Produto_Preco = String.Empty
        End Try

    End Function

    ''' <summary>
    ''' Builds an UPDATE that writes purchase price, sale price, margin, conversion factor and
    ''' packaging quantity for one product in one store, and stamps DTA_ULT_ALTERACAO with the
    ''' server time.
    ''' </summary>
    Public Shared Function Update_Preco(ByVal sCodProd As String, ByVal sCodLoja As String, dCompra As Decimal, dVenda As Decimal, dMargem As Decimal, dEmbalagem As Decimal, dConversor As Decimal) As String

        Try
            ' In SQL Server, every expression in a SET list sees the row's values from before the
            ' update, so the CASE tests compare the new price with the old VALOR_VENDA. If the
            ' stored price is 10.00 and dVenda is 12,50, VALOR_VENDA_ANTERIOR becomes 10.00 and
            ' DTA_ALTERACAO_VENDA becomes now. If dVenda equals the stored 10.00, both columns
            ' keep their values. Each decimal has its comma turned into a dot before it goes into
            ' the text.
            Update_Preco = " UPDATE TB_PRODUTO_ESTOQUE SET 
 VALOR_VENDA_ANTERIOR = CASE WHEN VALOR_VENDA <> " & dVenda.ToString.Replace(",", ".") & " THEN VALOR_VENDA ELSE VALOR_VENDA_ANTERIOR END, 
 DTA_ALTERACAO_VENDA = CASE WHEN VALOR_VENDA <> " & dVenda.ToString.Replace(",", ".") & " THEN GETDATE() ELSE DTA_ALTERACAO_VENDA END, 
 VALOR_VENDA = " & dVenda.ToString.Replace(",", ".") & ", 
 VALOR_COMPRA = " & dCompra.ToString.Replace(",", ".") & ",
 PER_MARGEM = " & dMargem.ToString.Replace(",", ".") & ", 
 PER_CONVERSOR = " & dConversor.ToString.Replace(",", ".") & ",
 QTA_EMBALAGEM = " & dEmbalagem.ToString.Replace(",", ".") & ", 
 DTA_ULT_ALTERACAO = GETDATE() 
 WHERE 
 COD_PRODUTO = '" & EscapaAspas(sCodProd) & "' AND 
 COD_LOJA = '" & EscapaAspas(sCodLoja) & "' "
        Catch ex As Exception
            Update_Preco = String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Builds an UPDATE that records which module and store the user sUsuario is currently logged
    ''' into.
    ''' </summary>
    Public Shared Function AtualizaUso(ByVal sUsuario As String, ByVal sIdModulo As String, ByVal sLoja As String)

        ' An empty module or store becomes the unquoted SQL literal NULL, which clears that
        ' column. Any other value is escaped and put in quotes.
        If sIdModulo = String.Empty Then
            sIdModulo = "NULL"
        Else
            sIdModulo = "'" & EscapaAspas(sIdModulo) & "'"
        End If
        If sLoja = String.Empty Then
            sLoja = "NULL"
        Else
            sLoja = "'" & EscapaAspas(sLoja) & "'"
        End If

        ' The user code is always quoted and escaped. The module and store are placed in the text
        ' as already prepared above, so they must not be quoted again.
        AtualizaUso = " UPDATE TB_USUARIO_SISTEMA SET  ID_MODULO_LOGADO = " & sIdModulo & ", 
 COD_LOJA_LOGADO = " & sLoja & "
 WHERE 
 COD_USUARIO_SISTEMA = '" & EscapaAspas(sUsuario) & "'
"

    End Function
    ''' <summary>
    ''' Builds a query returning, for one user, the logged module (0 when null), the logged store
    ''' (empty when null) and a CAIXA_LOGADO column.
    ''' </summary>
    Public Shared Function VerificaUso(ByVal sUsuario As String) As String

        ' The subquery fills CAIXA_LOGADO with the user's own code when TB_DADOS_CAIXA has a row
        ' for that user with STS_CAIXA = 'U'. With no such row, it returns an empty string. A
        ' non-empty value therefore marks a cash register linked to the user.
        VerificaUso = " SELECT 
 ISNULL(ID_MODULO_LOGADO,0) AS ID_MODULO_LOGADO, 
 ISNULL(COD_LOJA_LOGADO,'') AS COD_LOJA_LOGADO, 
 ISNULL((SELECT COD_USUARIO_SISTEMA FROM TB_DADOS_CAIXA 
 WHERE 
 COD_USUARIO_SISTEMA = TB_USUARIO_SISTEMA.COD_USUARIO_SISTEMA AND 
 STS_CAIXA = 'U'),'') AS CAIXA_LOGADO 
 FROM TB_USUARIO_SISTEMA 
 WHERE 
 COD_USUARIO_SISTEMA = '" & EscapaAspas(sUsuario) & "'
"

    End Function
    Public Shared Function AcompanhamentoDelete() As String
        Try
            ' An acompanhamento entry is matched on its code, its flag and its product group
            ' together.
            AcompanhamentoDelete = "DELETE  TB_ACOMP_PRODUTO 
WHERE 
COD_ACOMP_PRODUTO=@CODACOMPPRODUTO AND 
FLAG_ACOMP=@FLAGACOMP AND 
COD_GRUPO_PRODUTO=@CODGRUPOPRODUTO "
        Catch ex As Exception
            AcompanhamentoDelete = String.Empty
        End Try
    End Function
    Public Shared Function ApresentaProdutoDelete() As String
        Try
            ' The same presentation code can appear under different product groups, so both keys
            ' are required.
            ApresentaProdutoDelete = "DELETE  TB_APRESENTACAO 
 WHERE 
 COD_APRESENTACAO=@CODAPRESENTACAO AND 
 COD_GRUPO_PRODUTO=@CODGRUPOPRODUTO"
        Catch ex As Exception
            ApresentaProdutoDelete = String.Empty
        End Try
    End Function
    Public Shared Function ArquivoMagneticoDelete() As String
        Try
            ArquivoMagneticoDelete = "DELETE TB_ARQUIVO_MAGNETICO 
WHERE 
COD_ARQUIVO_MAGNETICO=@CODARQUIVOMAGNETICO AND 
COD_LOJA=@CODLOJA"

        Catch ex As Exception
            ArquivoMagneticoDelete = String.Empty
        End Try
    End Function
    Public Shared Function Atributo1Delete() As String
        Try
            ' Atributo1Delete and Atributo2Delete each delete by a single code, with no store or
            ' group key.
            Atributo1Delete = "DELETE  TB_ATRIBUTO_1 
WHERE 
COD_ATRIBUTO_1=@CODATRIBUTO1"
        Catch ex As Exception
            Atributo1Delete = String.Empty
        End Try
    End Function
    Public Shared Function Atributo2Delete() As String
        Try

            Atributo2Delete = "DELETE  TB_ATRIBUTO_2 
WHERE 
COD_ATRIBUTO_2=@CODATRIBUTO2"
        Catch ex As Exception
            Atributo2Delete = String.Empty
        End Try
    End Function
    Public Shared Function BalancaDelete() As String
        Try

            BalancaDelete = "DELETE  TB_BALANCA 
WHERE 
COD_BALANCA=@CODBALANCA AND 
COD_LOJA=@CODLOJA"
        Catch ex As Exception
            BalancaDelete = String.Empty
        End Try
    End Function
    ''' <summary>
    ''' A CFOP row is identified by both IDE_CFOP and COD_CFOP.
    ''' </summary>
    Public Shared Function CFOPDelete() As String
        Try
            CFOPDelete = "DELETE  TB_CFOP 
WHERE 
IDE_CFOP=@IDECFOP AND 
COD_CFOP=@CODCFOP"
        Catch ex As Exception
            CFOPDelete = String.Empty
        End Try
    End Function
    Public Shared Function ClassificacaoFiscalDelete() As String
        Try
            ClassificacaoFiscalDelete = "DELETE  TB_CLASSIFICACAO 
WHERE 
COD_CLASSIFICACAO=@CODCLASSIFICACAO"
        Catch ex As Exception
            ClassificacaoFiscalDelete = String.Empty
        End Try
    End Function
    Public Shared Function ConsultaChequeDelete() As String
        Try
            ConsultaChequeDelete = "DELETE  TB_CONSULTA_CHEQUE 
WHERE 
COD_CONSULTA_CHEQUE=@CODCONSULTACHEQUE AND  
COD_LOJA=@CODLOJA "
        Catch ex As Exception
            ConsultaChequeDelete = String.Empty
        End Try
    End Function
    Public Shared Function DetalheProdutoDelete() As String
        Try
            DetalheProdutoDelete = "DELETE  TB_PRODUTO_DETALHE 
 WHERE 
 COD_PRODUTO_DETALHE=@CODPRODUTODETALHE "
        Catch ex As Exception
            DetalheProdutoDelete = String.Empty
        End Try
    End Function
    Public Shared Function EndProdutoDelete() As String
        Try
            EndProdutoDelete = "DELETE  TB_ENDERECO_PRODUTO 
WHERE 
COD_ENDERECO_PRODUTO=@CODENDERECOPRODUTO "
        Catch ex As Exception
            EndProdutoDelete = String.Empty
        End Try
    End Function
    Public Shared Function GavetasDelete() As String
        Try
            GavetasDelete = "DELETE  TB_GAVETAS 
WHERE 
COD_GAVETAS=@CODGAVETAS "
        Catch ex As Exception
            GavetasDelete = String.Empty
        End Try
    End Function
    Public Shared Function GerenciadorTEFDelete() As String
        Try
            GerenciadorTEFDelete = "DELETE  TB_TEF 
WHERE 
COD_TEF=@CODTEF AND 
COD_LOJA=@CODLOJA"
        Catch ex As Exception
            GerenciadorTEFDelete = String.Empty
        End Try
    End Function
    Public Shared Function GrupoClienteDelete() As String
        Try
            GrupoClienteDelete = "DELETE  TB_GRUPO 
WHERE 
COD_GRUPO=@CODGRUPO"
        Catch ex As Exception
            GrupoClienteDelete = String.Empty
        End Try
    End Function
    Public Shared Function GrupoComissaoDelete() As String
        Try
            GrupoComissaoDelete = "DELETE  TB_GRUPO_COMISSAO 
WHERE 
COD_GRUPO_COMISSAO=@CODGRUPOCOMISSAO"
        Catch ex As Exception
            GrupoComissaoDelete = String.Empty
        End Try
    End Function
    Public Shared Function GrupoProdutoDelete() As String
        Try
            GrupoProdutoDelete = "DELETE  TB_GRUPO_PRODUTO 
WHERE 
COD_GRUPO_PRODUTO=@CODGRUPOPRODUTO"
        Catch ex As Exception
            GrupoProdutoDelete = String.Empty
        End Try
    End Function
    ''' <summary>
    ''' The interstate ICMS row is matched on store plus its own identifier.
    ''' </summary>
    Public Shared Function ICMSInterestadualDelete() As String
        Try
            ICMSInterestadualDelete = "DELETE  TB_INTER_ESTADUAL 
 WHERE 
 COD_LOJA=@CODLOJA AND 
 IDE_INTER_ESTADUAL=@IDEINTERESTADUAL"
        Catch ex As Exception
            ICMSInterestadualDelete = String.Empty
        End Try
    End Function
    Public Shared Function ImpressorasChequeDelete() As String
        Try
            ImpressorasChequeDelete = "DELETE  TB_IMPRESSORAS_CHEQUE 
WHERE 
COD_LOJA=@CODLOJA AND 
COD_IMPRESSORAS_CHEQUE=@CODIMPRESSORASCHEQUE"
        Catch ex As Exception
            ImpressorasChequeDelete = String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Returns a batch of two statements. The first deletes the fiscal printer for the store. The
    ''' second records the deletion in TB_DELETADO with flag 'I', sequence 1 and the server date.
    ''' </summary>
    Public Shared Function ImpressorasFiscalDelete() As String
        Try
            ImpressorasFiscalDelete = " DELETE 
 TB_IMPRESSORAS_FISCAL 
 WHERE 
 COD_LOJA=@CODLOJA AND 
 COD_IMPRESSORAS_FISCAL=@CODIMPRESSORASFISCAL 
"
            ' The insert reuses @CODIMPRESSORASFISCAL and @CODLOJA, so one set of parameters
            ' serves both statements. The two statements are not wrapped in a transaction here, so
            ' the caller decides whether they succeed or fail together.
            ImpressorasFiscalDelete += " INSERT INTO TB_DELETADO ( 
          COD_DELETADO, 
          FLG_DELETADO, 
          IDE_SEQFIS, 
          COD_LOJA, 
          DTA_DELETADO)
          VALUES( 
          @CODIMPRESSORASFISCAL, 
          'I', 
          1, 
          @CODLOJA, 
          GETDATE()) 
"
        Catch ex As Exception
            ' An empty string tells the caller the batch could not be built.
            ImpressorasFiscalDelete = String.Empty
        End Try
    End Function


End Class
