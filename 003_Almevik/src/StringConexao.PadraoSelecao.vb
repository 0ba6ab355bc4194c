' Builds, as plain strings, the SQL text run elsewhere for selection patterns (TB_PADRAO_SELECAO
' headers and their TB_LINHA_PADRAO lines), product updates, alternative codes, classification
' codes and product existence checks. Every function is Shared and keeps no state: it only
' assembles text and never opens a connection, so the caller must bind each @-named parameter a
' statement uses and then execute it. Most values travel as parameters, but a few functions embed
' caller values as quoted literals with single quotes doubled. Each function catches any exception
' raised while building and returns String.Empty, so an empty result means no text was produced.
Imports System.Text
Imports Auxiliares.DataBase

Partial Public Class StringConexao

    Public Shared Function StringInsertPadraoLin() As String
        Try
            StringInsertPadraoLin = " INSERT INTO TB_LINHA_PADRAO( " & vbNewLine & _
                                    " COD_SELECAO, " & vbNewLine & _
                                    " COD_LINHA_PRODUTO, " & vbNewLine & _
                                    " NRO_DIAS, " & vbNewLine & _
                                    " CURVA_ABCQ, " & vbNewLine & _
                                    " QTA_ESTOQUE_DE, " & vbNewLine & _
                                    " QTA_ESTOQUE_ATE, " & vbNewLine & _
                                    " COD_LOJA, " & vbNewLine & _
                                    " COD_FABRICANTE)" & vbNewLine & _
                                    " VALUES ( " & vbNewLine & _
                                    " @CODSELECAO, " & vbNewLine & _
                                    " @CODLINHAPRODUTO, " & vbNewLine & _
                                    " @NRODIAS, " & vbNewLine & _
                                    " @CURVAABCQ, " & vbNewLine & _
                                    " @QTAESTOQUEDE, " & vbNewLine & _
                                    " @QTAESTOQUEATE, " & vbNewLine & _
                                    " @CODLOJA, " & vbNewLine & _
                                    " @CODFABRICANTE)" & vbNewLine
        Catch ex As Exception
            ' On any exception the caller gets an empty string instead of an exception, so it must
            ' check for empty before running the command.
            StringInsertPadraoLin = String.Empty
        End Try
    End Function
    Public Shared Function StringInsertPadraoSel() As String
        Try
            StringInsertPadraoSel = " INSERT INTO TB_PADRAO_SELECAO( " & vbNewLine & _
                                    " COD_SELECAO, " & vbNewLine & _
                                    " DSC_SELECAO, " & vbNewLine & _
                                    " FLAG_STATUS, " & vbNewLine & _
                                    " COD_LOJA )" & vbNewLine & _
                                    " VALUES ( " & vbNewLine & _
                                    " @CODSELECAO, " & vbNewLine & _
                                    " @DSCSELECAO, " & vbNewLine & _
                                    " @FLAGSTATUS, " & vbNewLine & _
                                    " @CODLOJA )"
        Catch ex As Exception
            StringInsertPadraoSel = String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Returns the lines of one selection in one store, with the product line description and the
    ''' manufacturer's code and fantasy name. Both joins are LEFT OUTER, so a line whose product
    ''' line or manufacturer has no matching row still appears, with NULL in those columns. Such
    ''' rows sort first, since SQL Server places NULLs before other values in an ascending ORDER BY.
    ''' </summary>
    Public Shared Function StringPadraoLin() As String
        Try
            ' NOLOCK on TB_FABRICANTE reads the manufacturer without taking shared locks, so its
            ' name may come from uncommitted data.
            StringPadraoLin = " SELECT " & vbNewLine & _
                              " TB_LINHA_PADRAO.COD_LINHA_PRODUTO, " & vbNewLine & _
                              " TB_LINHA_PADRAO.NRO_DIAS, " & vbNewLine & _
                              " TB_LINHA_PADRAO.CURVA_ABCQ, " & vbNewLine & _
                              " TB_LINHA_PADRAO.QTA_ESTOQUE_DE, " & vbNewLine & _
                              " TB_LINHA_PADRAO.QTA_ESTOQUE_ATE, " & vbNewLine & _
                              " TB_LINHA_PRODUTO.DSC_LINHA_PRODUTO, " & vbNewLine & _
                              " F.COD_FABRICANTE, " & vbNewLine & _
                              " F.DSC_FANTASIA " & vbNewLine & _
                              " FROM TB_LINHA_PADRAO " & vbNewLine & _
                              " LEFT OUTER JOIN TB_LINHA_PRODUTO ON " & vbNewLine & _
                              " TB_LINHA_PRODUTO.COD_LINHA_PRODUTO = TB_LINHA_PADRAO.COD_LINHA_PRODUTO " & vbNewLine & _
                              " LEFT OUTER JOIN TB_FABRICANTE (NOLOCK) F ON " & vbNewLine & _
                              " F.COD_FABRICANTE = TB_LINHA_PADRAO.COD_FABRICANTE " & vbNewLine & _
                              " WHERE " & vbNewLine & _
                              " TB_LINHA_PADRAO.COD_SELECAO = @CODSELECAO And " & vbNewLine & _
                              " TB_LINHA_PADRAO.COD_LOJA = @CODLOJA " & vbNewLine & _
                              " ORDER BY TB_LINHA_PRODUTO.DSC_LINHA_PRODUTO"
        Catch ex As Exception
            StringPadraoLin = String.Empty
        End Try
    End Function
    Public Shared Function StringPadraoSel(ByVal bCodTipo As Boolean) As String
        Try
            StringPadraoSel = " SELECT " & vbNewLine & _
                              " TB_PADRAO_SELECAO.COD_SELECAO, " & vbNewLine & _
                              " TB_PADRAO_SELECAO.DSC_SELECAO, " & vbNewLine & _
                              " TB_PADRAO_SELECAO.FLAG_STATUS, " & vbNewLine & _
                              " TB_PADRAO_SELECAO.COD_LOJA " & vbNewLine & _
                              " FROM TB_PADRAO_SELECAO " & vbNewLine & _
                              " WHERE " & vbNewLine & _
                              " TB_PADRAO_SELECAO.COD_LOJA = @CODLOJA "

            ' The optional filter is appended before the ORDER BY, which has to stay the last
            ' clause of the statement.
            If bCodTipo Then
                StringPadraoSel += " And TB_PADRAO_SELECAO.COD_SELECAO = @CODSELECAO "
            End If

            StringPadraoSel += " ORDER BY TB_PADRAO_SELECAO.DSC_SELECAO"
        Catch ex As Exception
            StringPadraoSel = String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Returns a selection header together with all its lines in one result set: one row per line,
    ''' or a single row with NULL line columns when the selection has no lines, because every join
    ''' is LEFT OUTER. ISNULL turns a missing day count and stock range into 0 and a missing fantasy
    ''' name into an empty string, so readers of those columns need no NULL check. Lines are matched
    ''' on both selection code and store, so lines filed under another store never join in.
    ''' </summary>
    Public Shared Function StringPadraoSelecao() As String
        Try
            StringPadraoSelecao = " SELECT " & vbNewLine & _
                                  " TB_PADRAO_SELECAO.COD_SELECAO, " & vbNewLine & _
                                  " TB_PADRAO_SELECAO.DSC_SELECAO, " & vbNewLine & _
                                  " TB_PADRAO_SELECAO.FLAG_STATUS, " & vbNewLine & _
                                  " TB_PADRAO_SELECAO.COD_LOJA, " & vbNewLine & _
                                  " TB_LINHA_PADRAO.COD_LINHA_PRODUTO, " & vbNewLine & _
                                  " ISNULL(TB_LINHA_PADRAO.NRO_DIAS,0) AS NRO_DIAS, " & vbNewLine & _
                                  " TB_LINHA_PADRAO.CURVA_ABCQ, " & vbNewLine & _
                                  " ISNULL(TB_LINHA_PADRAO.QTA_ESTOQUE_DE,0) AS QTA_ESTOQUE_DE, " & vbNewLine & _
                                  " ISNULL(TB_LINHA_PADRAO.QTA_ESTOQUE_ATE,0) AS QTA_ESTOQUE_ATE, " & vbNewLine & _
                                  " TB_LINHA_PRODUTO.DSC_LINHA_PRODUTO, " & vbNewLine & _
                                  " ISNULL(F.DSC_FANTASIA,'') AS DSC_FANTASIA " & vbNewLine & _
                                  " FROM TB_PADRAO_SELECAO " & vbNewLine & _
                                  " LEFT OUTER JOIN TB_LINHA_PADRAO ON " & vbNewLine & _
                                  " TB_LINHA_PADRAO.COD_SELECAO = TB_PADRAO_SELECAO.COD_SELECAO AND " & vbNewLine & _
                                  " TB_LINHA_PADRAO.COD_LOJA = TB_PADRAO_SELECAO.COD_LOJA " & vbNewLine & _
                                  " LEFT OUTER JOIN TB_LINHA_PRODUTO ON " & vbNewLine & _
                                  " TB_LINHA_PRODUTO.COD_LINHA_PRODUTO = TB_LINHA_PADRAO.COD_LINHA_PRODUTO " & vbNewLine & _
                                  " LEFT OUTER JOIN TB_FABRICANTE (NOLOCK) F ON " & vbNewLine & _
                                  " F.COD_FABRICANTE = TB_LINHA_PADRAO.COD_FABRICANTE " & vbNewLine & _
                                  " WHERE " & vbNewLine & _
                                  " TB_PADRAO_SELECAO.COD_LOJA = @CODLOJA AND " & vbNewLine & _
                                  " TB_PADRAO_SELECAO.COD_SELECAO = @CODSELECAO "
        Catch ex As Exception
            StringPadraoSelecao = String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Returns the UPDATE that changes only FLAG_STATUS of one selection, identified by store and
    ''' selection code together, leaving its lines untouched.
    ''' </summary>
    Public Shared Function StringStatusSelecao() As String
        Try
            StringStatusSelecao = " UPDATE TB_PADRAO_SELECAO SET " & vbNewLine & _
                                  " FLAG_STATUS = @FLAGSTATUS " & vbNewLine & _
                                  " WHERE " & vbNewLine & _
                                  " COD_LOJA = @CODLOJA AND " & vbNewLine & _
                                  " COD_SELECAO = @CODSELECAO "
        Catch ex As Exception
            StringStatusSelecao = String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Builds an UPDATE for a product, chosen by cTipo without regard to case: "B" targets
    ''' TB_PRODUTO_BASICO, "E" targets TB_PRODUTO_ESTOQUE, and any other value leaves strDML empty,
    ''' so the caller receives String.Empty. For "E", arrLojas picks the store filter and
    ''' strAlterado picks which columns are written.
    ''' </summary>
    Public Shared Function AtualizaProduto(ByVal cTipo As Char, Optional ByVal arrLojas As ArrayList = Nothing, Optional ByVal strAlterado As Dados_Alterado = Nothing) As String
        Dim strDML As String = New String(String.Empty)
        ' Becomes True when strAlterado marks at least one stock column; it switches the "E"
        ' statement from the fixed column list to a SET list built column by column.
        Dim bAtualizaGeral As Boolean = False

        Try
            Select Case cTipo.ToString.ToUpper()
                Case "B"

                    ' The column names differ from their parameters (COD_UNIDADE takes
                    ' @DSCUNIDADE, DSC_PRODUTO takes @NOMEPRODUTO), so binding goes by the names
                    ' in this text. DTA_ULT_ALTERACAO is set by the server's GETDATE() and needs
                    ' no parameter.
                    strDML = " UPDATE TB_PRODUTO_BASICO SET " & vbNewLine & _
                             " COD_LINHA_PRODUTO = @CODLINHA, " & vbNewLine & _
                             " COD_ATRIBUTO_1 = @CODATRIBUTO1, " & vbNewLine & _
                             " COD_ATRIBUTO_2 = @CODATRIBUTO2, " & vbNewLine & _
                             " COD_FABRICANTE = @CODFABRICANTE, " & vbNewLine & _
                             " COD_UNIDADE = @DSCUNIDADE, " & vbNewLine & _
                             " DSC_PRODUTO = @NOMEPRODUTO, " & vbNewLine & _
                             " DSC_TECNICO = @NOMETECNICO, " & vbNewLine & _
                             " COD_GRUPO_PRODUTO = @CODGRUPO, " & vbNewLine & _
                             " COD_TIPO_PRODUTO = @CODTIPO, " & vbNewLine & _
                             " QTA_INFO = @QTAINFO, " & vbNewLine & _
                             " NRO_ALTURA = @NROALTURA, " & vbNewLine & _
                             " NRO_LARGURA = @NROLARGURA, " & vbNewLine & _
                             " NRO_COMPRIMENTO = @NROCOMPRIMENTO, " & vbNewLine & _
                             " DTA_ULT_ALTERACAO = GETDATE(), " & vbNewLine & _
                             " COD_CLASSIFICACAO = @CODCLASSIFICACAO, " & vbNewLine & _
                             " FLAG_ARREDONDAMENTO = @FLAGARRED, " & vbNewLine & _
                             " FLAG_PROPRIO= @FLAGPROPRIO, " & vbNewLine & _
                             " COD_UNIDADE_MEDIDA = @CODMED, " & vbNewLine & _
                             " COD_ALTURA = @CODALTURA, " & vbNewLine & _
                             " COD_LARGURA = @CODLARGURA, " & vbNewLine & _
                             " COD_COMPRIMENTO = @CODCOMPRIMENTO, " & vbNewLine & _
                             " FLG_REDUCAO = @FLGREDUCAO, " & vbNewLine & _
                             " DSC_OBSERVACAO = @DSCOBSERVACAO, " & vbNewLine & _
                             " DSC_CEST = @DSCCEST, " & vbNewLine & _
                             " COD_TUSS = @CODTUSS, " & vbNewLine & _
                             " COD_LOJA_REMOTA = @CODLOJAREMOTA " & vbNewLine & _
                             " WHERE " & vbNewLine & _
                             " COD_PRODUTO = @CODPROD " & vbNewLine

                Case "E"

                    ' A non-empty store list leads to the per-store statement below; Nothing or an
                    ' empty list falls through to the single-store statement that also rewrites
                    ' COD_LOJA.
                    If arrLojas IsNot Nothing AndAlso arrLojas.Count > 0 Then

                        ' Only whether each flag is set matters here, not its value, so a flag
                        ' holding anything other than "S" still turns on the selective path yet
                        ' adds no column. sFLAG_KIT is not among these checks, so a set kit flag
                        ' on its own does not turn the selective path on.
                        If strAlterado.sCOD_ENDERECO_PRODUTO IsNot Nothing OrElse strAlterado.sCOD_LOTE IsNot Nothing OrElse _
                           strAlterado.sDESCONTO_MAXIMO IsNot Nothing OrElse strAlterado.sDTA_ALTERACAO_VALOR IsNot Nothing OrElse _
                           strAlterado.sDTA_ESTOQUE_ZERADO IsNot Nothing OrElse strAlterado.sDTA_VALIDADE IsNot Nothing OrElse _
                           strAlterado.sFLAG_CONTROLE IsNot Nothing OrElse strAlterado.sFLAG_ENDERECO IsNot Nothing OrElse _
                           strAlterado.sFLAG_ETIQUETA IsNot Nothing OrElse strAlterado.sFLAG_MAXIMO IsNot Nothing OrElse _
                           strAlterado.sFLG_MARGEM IsNot Nothing OrElse strAlterado.sPER_CONVERSOR IsNot Nothing OrElse _
                           strAlterado.sPER_MARGEM IsNot Nothing OrElse strAlterado.sPORCENTO_DESCONTO IsNot Nothing OrElse _
                           strAlterado.sQTA_DEMANDA_INFORMADA IsNot Nothing OrElse strAlterado.sQTA_EMBALAGEM IsNot Nothing OrElse _
                           strAlterado.sQTA_ESTOQUE IsNot Nothing OrElse strAlterado.sQTA_ESTOQUE_MINIMO IsNot Nothing OrElse _
                           strAlterado.sVALOR_COMPRA IsNot Nothing OrElse strAlterado.sVALOR_DESCONTO_1 IsNot Nothing OrElse _
                           strAlterado.sVALOR_PRECO_ANTERIOR IsNot Nothing OrElse strAlterado.sVALOR_VENDA IsNot Nothing OrElse _
                           strAlterado.sDTA_ALTERACAO_VENDA IsNot Nothing Then

                            bAtualizaGeral = True

                        End If


                        ' Every column clause added after this point ends with a comma, and
                        ' DTA_ULT_ALTERACAO is always appended last without one, which is what
                        ' keeps the SET list well formed however many columns are chosen. If no
                        ' flag equals "S", the statement updates only DTA_ULT_ALTERACAO.
                        strDML = " UPDATE TB_PRODUTO_ESTOQUE SET " & vbNewLine

                        If bAtualizaGeral Then

                            ' Each block below adds its column only when its flag is exactly "S";
                            ' the Nothing test comes first so a missing flag is skipped before the
                            ' comparison.
                            If strAlterado.sDTA_VALIDADE IsNot Nothing AndAlso strAlterado.sDTA_VALIDADE = "S" Then
                                strDML += " DTA_VALIDADE = @DTAVALIDADE, " & vbNewLine
                            End If

                            If strAlterado.sFLAG_MAXIMO IsNot Nothing AndAlso strAlterado.sFLAG_MAXIMO = "S" Then
                                strDML += " FLAG_MAXIMO = @FLAGMAXIMO, " & vbNewLine
                            End If

                            If strAlterado.sPORCENTO_DESCONTO IsNot Nothing AndAlso strAlterado.sPORCENTO_DESCONTO = "S" Then
                                strDML += " PORCENTO_DESCONTO = @PORCENTODESCONTO , " & vbNewLine
                            End If

                            If strAlterado.sDESCONTO_MAXIMO IsNot Nothing AndAlso strAlterado.sDESCONTO_MAXIMO = "S" Then
                                strDML += " DESCONTO_MAXIMO = @DESCONTOMAXIMO, " & vbNewLine
                            End If

                            If strAlterado.sVALOR_PRECO_ANTERIOR IsNot Nothing AndAlso strAlterado.sVALOR_PRECO_ANTERIOR = "S" Then
                                strDML += " VALOR_PRECO_ANTERIOR = @VALORPRCAN, " & vbNewLine
                            End If

                            ' Setting the sale price also records DTA_ALTERACAO_VALOR from
                            ' @DTAVLRVENDA, so the two always change together on this path.
                            If strAlterado.sVALOR_VENDA IsNot Nothing AndAlso strAlterado.sVALOR_VENDA = "S" Then
                                strDML += " VALOR_VENDA = @VALORVENDA, " & vbNewLine & _
                                          " DTA_ALTERACAO_VALOR = @DTAVLRVENDA , " & vbNewLine
                            End If

                            If strAlterado.sVALOR_DESCONTO_1 IsNot Nothing AndAlso strAlterado.sVALOR_DESCONTO_1 = "S" Then
                                strDML += " VALOR_DESCONTO_1 = @VALORDESCONTO_1, " & vbNewLine
                            End If

                            If strAlterado.sVALOR_COMPRA IsNot Nothing AndAlso strAlterado.sVALOR_COMPRA = "S" Then
                                strDML += " VALOR_COMPRA = @VALORCOMPRA, " & vbNewLine
                            End If

                            If strAlterado.sCOD_ENDERECO_PRODUTO IsNot Nothing AndAlso strAlterado.sCOD_ENDERECO_PRODUTO = "S" Then
                                strDML += " COD_ENDERECO_PRODUTO = @CODENDERECO, " & vbNewLine
                            End If

                            If strAlterado.sDTA_ESTOQUE_ZERADO IsNot Nothing AndAlso strAlterado.sDTA_ESTOQUE_ZERADO = "S" Then
                                strDML += " DTA_ESTOQUE_ZERADO = @DTAESTZR, " & vbNewLine
                            End If

                            If strAlterado.sFLAG_ENDERECO IsNot Nothing AndAlso strAlterado.sFLAG_ENDERECO = "S" Then
                                strDML += " FLAG_ENDERECO = @FLAGENDERECO, " & vbNewLine
                            End If

                            If strAlterado.sQTA_DEMANDA_INFORMADA IsNot Nothing AndAlso strAlterado.sQTA_DEMANDA_INFORMADA = "S" Then
                                strDML += " QTA_DEMANDA_INFORMADA = @QTADEMANDAINFORMADA, " & vbNewLine
                            End If

                            If strAlterado.sQTA_ESTOQUE_MINIMO IsNot Nothing AndAlso strAlterado.sQTA_ESTOQUE_MINIMO = "S" Then
                                strDML += " QTA_ESTOQUE_MINIMO = @QTAESTOQUEMINIMO, " & vbNewLine
                            End If

                            If strAlterado.sCOD_LOTE IsNot Nothing AndAlso strAlterado.sCOD_LOTE = "S" Then
                                strDML += " COD_LOTE = @CODLOTE, " & vbNewLine
                            End If

                            If strAlterado.sFLAG_ETIQUETA IsNot Nothing AndAlso strAlterado.sFLAG_ETIQUETA = "S" Then
                                strDML += " FLAG_ETIQUETA = @IMPRIME, " & vbNewLine
                            End If

                            If strAlterado.sFLAG_CONTROLE IsNot Nothing AndAlso strAlterado.sFLAG_CONTROLE = "S" Then
                                strDML += " FLAG_CONTROLE = @FLAGCONTROLE, " & vbNewLine
                            End If

                            If strAlterado.sFLG_MARGEM IsNot Nothing AndAlso strAlterado.sFLG_MARGEM = "S" Then
                                strDML += " FLG_MARGEM = @FLGMARGEM, " & vbNewLine
                            End If

                            ' The date flag alone adds DTA_ALTERACAO_VALOR only when the sale
                            ' price block has not already added it. SQL Server rejects an UPDATE
                            ' that assigns the same column twice, so with both flags at "S" the
                            ' column appears once.
                            If strAlterado.sDTA_ALTERACAO_VALOR IsNot Nothing AndAlso strAlterado.sDTA_ALTERACAO_VALOR = "S" AndAlso _
                               (strAlterado.sVALOR_VENDA Is Nothing OrElse strAlterado.sVALOR_VENDA <> "S") Then
                                strDML += " DTA_ALTERACAO_VALOR = @DTAVLRVENDA , " & vbNewLine
                            End If

                            If strAlterado.sQTA_EMBALAGEM IsNot Nothing AndAlso strAlterado.sQTA_EMBALAGEM = "S" Then
                                strDML += " QTA_EMBALAGEM = @EMBALAGEM, " & vbNewLine
                            End If

                            If strAlterado.sPER_CONVERSOR IsNot Nothing AndAlso strAlterado.sPER_CONVERSOR = "S" Then
                                strDML += " PER_CONVERSOR = @CONVERSOR, " & vbNewLine
                            End If

                            If strAlterado.sPER_MARGEM IsNot Nothing AndAlso strAlterado.sPER_MARGEM = "S" Then
                                strDML += " PER_MARGEM = @MARGEM, " & vbNewLine
                            End If

                            If strAlterado.sFLAG_KIT IsNot Nothing AndAlso strAlterado.sFLAG_KIT = "S" Then
                                strDML += " FLAG_KIT = @FLAGKIT, " & vbNewLine
                            End If

                            If strAlterado.sDTA_ALTERACAO_VENDA IsNot Nothing AndAlso strAlterado.sDTA_ALTERACAO_VENDA = "S" Then
                                strDML += " DTA_ALTERACAO_VENDA = @DTAALTERACAOVENDA , " & vbNewLine
                            End If
                        Else
                            ' With no flag set, a fixed set of columns is written. It includes
                            ' VALOR_VENDA_ANTERIOR and FLAG_FIDELIDADE, which the selective path
                            ' never touches, and leaves out fields such as VALOR_PRECO_ANTERIOR,
                            ' COD_LOTE and PER_CONVERSOR, so those keep their stored values.
                            strDML += " DTA_VALIDADE = @DTAVALIDADE, " & vbNewLine & _
                                      " FLAG_MAXIMO = @FLAGMAXIMO, " & vbNewLine & _
                                      " PORCENTO_DESCONTO = @PORCENTODESCONTO , " & vbNewLine & _
                                      " DESCONTO_MAXIMO = @DESCONTOMAXIMO, " & vbNewLine & _
                                      " VALOR_VENDA = @VALORVENDA, " & vbNewLine & _
                                      " VALOR_DESCONTO_1 = @VALORDESCONTO_1, " & vbNewLine & _
                                      " VALOR_COMPRA = @VALORCOMPRA, " & vbNewLine & _
                                      " FLAG_ETIQUETA = @IMPRIME, " & vbNewLine & _
                                      " FLAG_KIT = @FLAGKIT, " & vbNewLine & _
                                      " FLAG_CONTROLE = @FLAGCONTROLE, " & vbNewLine & _
                                      " FLG_MARGEM = @FLGMARGEM, " & vbNewLine & _
                                      " QTA_EMBALAGEM = @EMBALAGEM, " & vbNewLine & _
                                      " DTA_ALTERACAO_VALOR = @DTAVLRVENDA , " & vbNewLine & _
                                      " DTA_ALTERACAO_VENDA = @DTAALTERACAOVENDA, " & vbNewLine & _
                                      " VALOR_VENDA_ANTERIOR = @VALORVENDAANTERIOR, " & vbNewLine & _
                                      " PER_MARGEM = @MARGEM, " & vbNewLine & _
                                      " FLAG_FIDELIDADE = @FLAGFIDELIDADE, " & vbNewLine
                        End If

                        ' Closes the SET list and starts the WHERE clause; the store filter is
                        ' appended after it, on the same product.
                        strDML += " DTA_ULT_ALTERACAO = GETDATE() " & vbNewLine & _
                                  " WHERE " & vbNewLine & _
                                  " COD_PRODUTO = @CODPROD"

                        ' A single store is passed as the @CODLOJA parameter; several stores are
                        ' written as literals because a plain parameter holds only one value.
                        If arrLojas.Count = 1 Then
                            strDML += " AND " & vbNewLine & _
                                      " COD_LOJA = @CODLOJA "
                        Else
                            ' Builds an OR group inside parentheses so it binds only to the store
                            ' test and not to COD_PRODUTO. With arrLojas holding "01" and " 02 "
                            ' the text becomes AND ( COD_LOJA = '01' OR COD_LOJA = '02' ).
                            strDML += " AND ( "
                            For i As Integer = 0 To arrLojas.Count - 1
                                ' Each store code is converted with ToString, trimmed, and has its
                                ' single quotes doubled so it stays inside its literal.
                                strDML += " COD_LOJA = '" & Replace(Trim(arrLojas.Item(i).ToString), "'", "''") & "' "
                                ' OR goes between items only, so none follows the last store.
                                If i < arrLojas.Count - 1 Then
                                    strDML += " OR "
                                End If
                            Next
                            strDML += " ) "
                        End If
                    Else
                        ' Without a store list the statement targets one product in one store and
                        ' also assigns COD_LOJA from the same @CODLOJA used in the WHERE clause.
                        ' It writes every stock column the selective path can write except
                        ' FLAG_MAXIMO? No: all of them, plus VALOR_VENDA_ANTERIOR and
                        ' FLAG_FIDELIDADE, so the caller must bind all of those parameters.
                        strDML = " UPDATE TB_PRODUTO_ESTOQUE SET " & vbNewLine & _
                                 " COD_LOJA = @CODLOJA, " & vbNewLine & _
                                 " DTA_VALIDADE = @DTAVALIDADE, " & vbNewLine & _
                                 " FLAG_MAXIMO = @FLAGMAXIMO, " & vbNewLine & _
                                 " PORCENTO_DESCONTO = @PORCENTODESCONTO , " & vbNewLine & _
                                 " DESCONTO_MAXIMO = @DESCONTOMAXIMO, " & vbNewLine & _
                                 " VALOR_PRECO_ANTERIOR = @VALORPRCAN, " & vbNewLine & _
                                 " VALOR_VENDA = @VALORVENDA, " & vbNewLine & _
                                 " VALOR_DESCONTO_1 = @VALORDESCONTO_1, " & vbNewLine & _
                                 " VALOR_COMPRA = @VALORCOMPRA, " & vbNewLine & _
                                 " COD_ENDERECO_PRODUTO = @CODENDERECO, " & vbNewLine & _
                                 " DTA_ESTOQUE_ZERADO = @DTAESTZR, " & vbNewLine & _
                                 " FLAG_ENDERECO = @FLAGENDERECO, " & vbNewLine & _
                                 " QTA_DEMANDA_INFORMADA = @QTADEMANDAINFORMADA, " & vbNewLine

                        ' This second part carries on the SET list from the previous line, which
                        ' ends with a comma; FLAG_FIDELIDADE is the last column and so has none.
                        strDML += " QTA_ESTOQUE_MINIMO = @QTAESTOQUEMINIMO, " & vbNewLine & _
                                  " COD_LOTE = @CODLOTE, " & vbNewLine & _
                                  " FLAG_ETIQUETA = @IMPRIME, " & vbNewLine & _
                                  " FLAG_CONTROLE = @FLAGCONTROLE, " & vbNewLine & _
                                  " FLG_MARGEM = @FLGMARGEM, " & vbNewLine & _
                                  " FLAG_KIT = @FLAGKIT, " & vbNewLine & _
                                  " DTA_ALTERACAO_VALOR = @DTAVLRVENDA , " & vbNewLine & _
                                  " DTA_ULT_ALTERACAO = GETDATE(), " & vbNewLine & _
                                  " QTA_EMBALAGEM = @EMBALAGEM, " & vbNewLine & _
                                  " PER_CONVERSOR = @CONVERSOR, " & vbNewLine & _
                                  " DTA_ALTERACAO_VENDA = @DTAALTERACAOVENDA, " & vbNewLine & _
                                  " VALOR_VENDA_ANTERIOR = @VALORVENDAANTERIOR, " & vbNewLine & _
                                  " PER_MARGEM = @MARGEM, " & vbNewLine & _
                                  " FLAG_FIDELIDADE = @FLAGFIDELIDADE " & vbNewLine & _
                                  " WHERE " & vbNewLine & _
                                  " COD_PRODUTO = @CODPROD AND " & vbNewLine & _
                                  " COD_LOJA = @CODLOJA"
                    End If
            End Select

            ' Reached for every cTipo, including unknown ones, in which case strDML is still the
            ' empty string it started as.
            Return strDML
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Returns the alternative codes of one product in one store with each manufacturer's fantasy
    ''' name, sorted by that name and then product code. Both values are written into the text as
    ''' literals with single quotes doubled, so no parameters need binding. The LEFT OUTER JOIN
    ''' keeps codes whose manufacturer has no row, with a NULL name.
    ''' </summary>
    Public Shared Function CodigoAlternativo(ByVal sCodigo As String, ByVal sCodLoja As String) As String
        Try
            CodigoAlternativo = "SELECT " & vbNewLine & _
                                " TB_CODIGO_ALTERNATIVO.COD_PRODUTO, " & vbNewLine & _
                                " TB_CODIGO_ALTERNATIVO.COD_ALTERNATIVO, " & vbNewLine & _
                                " TB_CODIGO_ALTERNATIVO.DSC_ALTERNATIVO, " & vbNewLine & _
                                " TB_CODIGO_ALTERNATIVO.COD_FABRICANTE, " & vbNewLine & _
                                " TB_CODIGO_ALTERNATIVO.COD_LOJA, " & vbNewLine & _
                                " TB_CODIGO_ALTERNATIVO.STATUS_ALTERNATIVO, " & vbNewLine & _
                                " TB_CODIGO_ALTERNATIVO.DTA_ULT_ALTERACAO, " & vbNewLine & _
                                " TB_FABRICANTE.DSC_FANTASIA " & vbNewLine & _
                                " FROM TB_CODIGO_ALTERNATIVO " & vbNewLine & _
                                " LEFT OUTER JOIN TB_FABRICANTE ON " & vbNewLine & _
                                " TB_FABRICANTE.COD_FABRICANTE = TB_CODIGO_ALTERNATIVO.COD_FABRICANTE " & vbNewLine & _
                                " WHERE " & vbNewLine & _
                                " COD_PRODUTO = '" & Replace(sCodigo, "'", "''") & "' AND " & vbNewLine & _
                                " COD_LOJA = '" & Replace(sCodLoja, "'", "''") & "' " & vbNewLine & _
                                " ORDER BY  TB_FABRICANTE.DSC_FANTASIA, TB_CODIGO_ALTERNATIVO.COD_PRODUTO "
        Catch ex As Exception
            CodigoAlternativo = String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Returns a T-SQL batch that finds the first two-character classification code not yet present
    ''' in TB_CLASSIFICACAO, starting at '00'. The second character runs 0 to 9 and then A to Z;
    ''' after Z the first character advances the same way and the second resets to 0. The result is
    ''' one row with column CODIGO, or no result set at all when the whole range is taken.
    ''' </summary>
    Public Shared Function CodClassfis() As String
        Try
            ' The loop stops when the subquery finds no row for @CODAUX, since assigning a scalar
            ' subquery that returns no row gives NULL. Stepping past '9' adds 8 to ASCII 57, which
            ' gives 65, 'A'. Traces: if '00' to '09' exist the next try is '0A'; '0Z' moves to
            ' '10'; '9Z' moves to 'A0'. After 'ZZ' the code becomes the single character '0'.
            ' Whether or not '0' then exists, @CODAUX ends as '0', and the final IF returns
            ' nothing.
            CodClassfis = " DECLARE @AUX VARCHAR(2) , @CODAUX VARCHAR(2)" & vbNewLine & _
                          " " & vbNewLine & _
                          " SELECT @CODAUX = '00', @AUX = 'X'" & vbNewLine & _
                          " " & vbNewLine & _
                          " WHILE @AUX IS NOT NULL" & vbNewLine & _
                          " BEGIN" & vbTab & vbNewLine & _
                          " " & vbNewLine & _
                          " " & vbTab & "SELECT @AUX = (SELECT COD_CLASSIFICACAO FROM TB_CLASSIFICACAO WHERE COD_CLASSIFICACAO = @CODAUX)" & vbNewLine & _
                          " " & vbTab & vbNewLine & _
                          " " & vbTab & "IF @AUX IS NULL OR @AUX = '0'" & vbNewLine & _
                          " " & vbTab & "BEGIN" & vbNewLine & _
                          "       IF @AUX = '0' BEGIN SELECT @CODAUX = @AUX END " & vbNewLine & _
                          " " & vbTab & vbTab & "BREAK" & vbNewLine & _
                          " " & vbTab & "END " & vbNewLine & _
                          " " & vbTab & "ELSE" & vbNewLine & _
                          " " & vbTab & "BEGIN" & vbNewLine & _
                          " " & vbTab & vbTab & "IF (ASCII(SUBSTRING(@CODAUX,2,1))) >= 65 AND (ASCII(SUBSTRING(@CODAUX,2,1))) <= 90 " & vbNewLine & _
                          " " & vbTab & vbTab & "BEGIN " & vbNewLine & _
                          " " & vbTab & vbTab & vbTab & "IF (ASCII(SUBSTRING(@CODAUX,2,1))) = 90 " & vbNewLine & _
                          " " & vbTab & vbTab & vbTab & "BEGIN " & vbNewLine & _
                          " " & vbTab & vbTab & vbTab & vbTab & "IF (ASCII(SUBSTRING(@CODAUX,1,1))) >= 65 AND (ASCII(SUBSTRING(@CODAUX,1,1))) < 90 " & vbNewLine & _
                          " " & vbTab & vbTab & vbTab & vbTab & "BEGIN " & vbNewLine & _
                          " " & vbTab & vbTab & vbTab & vbTab & vbTab & "SELECT @CODAUX = CHAR(ASCII(SUBSTRING(@CODAUX,1,1)) + 1) + CHAR(48)" & vbNewLine & _
                          " " & vbTab & vbTab & vbTab & vbTab & "END " & vbNewLine & _
                          " " & vbTab & vbTab & vbTab & vbTab & "ELSE IF (ASCII(SUBSTRING(@CODAUX,1,1))) >= 48 AND (ASCII(SUBSTRING(@CODAUX,1,1))) <= 57 " & vbNewLine & _
                          " " & vbTab & vbTab & vbTab & vbTab & "BEGIN " & vbNewLine & _
                          " " & vbTab & vbTab & vbTab & vbTab & vbTab & "IF (ASCII(SUBSTRING(@CODAUX,1,1))) = 57 " & vbNewLine & _
                          " " & vbTab & vbTab & vbTab & vbTab & vbTab & "BEGIN " & vbNewLine & _
                          " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "SELECT @CODAUX = CHAR(ASCII(SUBSTRING(@CODAUX,1,1)) + 8) + CHAR(48)" & vbNewLine & _
                          " " & vbTab & vbTab & vbTab & vbTab & vbTab & "END " & vbNewLine & _
                          " " & vbTab & vbTab & vbTab & vbTab & vbTab & "ELSE " & vbNewLine & _
                          " " & vbTab & vbTab & vbTab & vbTab & vbTab & "BEGIN " & vbNewLine & _
                          " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "SELECT @CODAUX = CHAR(ASCII(SUBSTRING(@CODAUX,1,1)) + 1) + CHAR(48)" & vbNewLine & _
                          " " & vbTab & vbTab & vbTab & vbTab & vbTab & "END " & vbNewLine & _
                          " " & vbTab & vbTab & vbTab & vbTab & "END " & vbNewLine & _
                          " " & vbTab & vbTab & vbTab & vbTab & "ELSE " & vbNewLine & _
                          " " & vbTab & vbTab & vbTab & vbTab & "BEGIN " & vbNewLine & _
                          " " & vbTab & vbTab & vbTab & vbTab & vbTab & "SELECT @CODAUX = CHAR(48) " & vbNewLine & _
                          " " & vbTab & vbTab & vbTab & vbTab & "END " & vbNewLine & _
                          " " & vbTab & vbTab & vbTab & "END " & vbNewLine & _
                          " " & vbTab & vbTab & vbTab & "ELSE " & vbNewLine & _
                          " " & vbTab & vbTab & vbTab & "BEGIN " & vbNewLine & _
                          " " & vbTab & vbTab & vbTab & vbTab & "SELECT @CODAUX = SUBSTRING(@CODAUX,1,1) + CHAR(ASCII(SUBSTRING(@CODAUX,2,1)) + 1)" & vbNewLine & _
                          " " & vbTab & vbTab & vbTab & "END " & vbNewLine & _
                          " " & vbTab & vbTab & "END" & vbNewLine & _
                          " " & vbTab & vbTab & "ELSE IF (ASCII(SUBSTRING(@CODAUX,2,1))) >= 48 AND (ASCII(SUBSTRING(@CODAUX,2,1))) <= 57 " & vbNewLine & _
                          " " & vbTab & vbTab & "BEGIN" & vbNewLine & _
                          " " & vbTab & vbTab & vbTab & "IF (ASCII(SUBSTRING(@CODAUX,2,1))) = 57 " & vbNewLine & _
                          " " & vbTab & vbTab & vbTab & "BEGIN " & vbNewLine & _
                          " " & vbTab & vbTab & vbTab & vbTab & "SELECT @CODAUX = SUBSTRING(@CODAUX,1,1) + CHAR(ASCII(SUBSTRING(@CODAUX,2,1)) + 8)" & vbNewLine & _
                          " " & vbTab & vbTab & vbTab & "END " & vbNewLine & _
                          " " & vbTab & vbTab & vbTab & "ELSE " & vbNewLine & _
                          " " & vbTab & vbTab & vbTab & "BEGIN " & vbNewLine & _
                          " " & vbTab & vbTab & vbTab & vbTab & "SELECT @CODAUX = SUBSTRING(@CODAUX,1,1) + CHAR(ASCII(SUBSTRING(@CODAUX,2,1)) + 1)" & vbNewLine & _
                          " " & vbTab & vbTab & vbTab & "END " & vbNewLine & _
                          " " & vbTab & vbTab & "END " & vbNewLine & _
                          " " & vbTab & "END" & vbNewLine & _
                          " END" & vbNewLine & _
                          " " & vbNewLine & _
                          "IF @CODAUX IS NOT NULL AND @CODAUX <> '0'  " & vbNewLine & _
                          "BEGIN  " & vbNewLine & _
                          vbTab & " SELECT @CODAUX AS CODIGO " & vbNewLine & _
                          "END " & vbNewLine
        Catch ex As Exception
            CodClassfis = String.Empty
        End Try
    End Function
    Public Shared Function Produto_Basico() As String
        Try
            Produto_Basico = " SELECT " & vbNewLine & _
                             " COD_PRODUTO " & vbNewLine & _
                             " FROM TB_PRODUTO_BASICO " & vbNewLine & _
                             " WHERE " & vbNewLine & _
                             " COD_PRODUTO = @CODPRODUTO"
        Catch ex As Exception
            Produto_Basico = String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Same existence check as the parameterless overload, but the product code is written into the
    ''' text as a literal with single quotes doubled, so nothing needs binding.
    ''' </summary>
    Public Shared Function Produto_Basico(ByVal sCodProd As String) As String
        Try
            Produto_Basico = " SELECT " & vbNewLine & _
                             " COD_PRODUTO " & vbNewLine & _
                             " FROM TB_PRODUTO_BASICO " & vbNewLine & _
                             " WHERE " & vbNewLine & _
                             " COD_PRODUTO = '" & Replace(sCodProd, "'", "''") & "'"
        Catch ex As Exception
            Produto_Basico = String.Empty
        End Try
    End Function
End Class
