' Looks up products by building SQL text, running it through GenericSql.GenericReadSql on the
' caller's GenericCommand, and either taking the single matching row or letting the user pick one
' in a FormbrowsePrd grid. Each query starts from a base SELECT that StringConexao.SelectSelecao
' supplies, or from a fallback join when it reports False, and then gets WHERE or AND clauses for
' the search text and status. When the first query finds nothing, the interactive search tries
' further queries by controlled-product code and by alternative code. Alongside sit a
' curve-banding helper, a routine that writes a communication record to a file, a proportional
' repositioner for form components, and a string-to-enum converter.
Imports Almevik.ProPublicas.Validacao
Imports System.IO
Imports Conexao
Imports Almevik.ConsultasDatas
Imports System.Text
Imports Auxiliares

Partial Public Class ProPublicas

#Region "Cadastro"


#End Region

#Region "Pesquisa"

    ''' <summary>
    ''' Returns True only when drPesquisa ends up set. bEsc reports whether the user left the browse
    ''' grid with escape. The search text decides the filter: empty text asks for confirmation and
    ''' then lists everything, bDetalhe filters by detail code, a leading digit searches by product
    ''' code, and anything else searches the description. If that finds nothing, numeric text is
    ''' retried by COD_MS and then by alternative code.
    ''' </summary>
    Public Shared Function PsqProduto(ByVal sPsqProd As String, ByVal sStatus As String,
                               ByVal bExclusivo As Boolean, ByVal oSelecao As PadraoSelecao,
                               ByRef drPesquisa As DataRow, ByVal oComando As GenericCommand,
                               ByVal sLoja As String, ByRef bEsc As Boolean, Optional bCaixa As Boolean = False,
                               Optional bEstoque As Boolean = True, Optional bDetalhe As Boolean = False,
                               Optional bEspecial As Boolean = False, Optional bPromo As Boolean = False,
                               Optional bTecnico As Boolean = False, Optional ByVal sUFDest As String = "",
                               Optional ByVal sTipBrowser As String = "P") As Boolean

        Dim sSql As String = New String(String.Empty)
        Dim sTitulos As String = New String(String.Empty)
        Dim sAviso As String = New String(String.Empty)

        Dim dtResult As DataTable
        Dim bNumeroFlag As Boolean = False
        Dim frmPRd As FormbrowsePrd
        Dim reader As Conexao.ADOSeven.GenericSql

        Dim bAchou As Boolean = False
        Try
            ' Set first so the early Exit Function, taken when the user declines the empty search,
            ' returns False.
            PsqProduto = False
            frmPRd = New FormbrowsePrd
            dtResult = New DataTable
            reader = New Conexao.ADOSeven.GenericSql

            ' The destination state comes from the company row when none is passed, and it is
            ' handed to every SelectSelecao call below.
            If sUFDest = String.Empty Then
                sUFDest = drEmpresa("UF").ToString
            End If

            ' Only the first character is tested, so "7abc" counts as a code search while "a123"
            ' goes to the description search.
            If sPsqProd.Trim <> String.Empty Then
                bNumeroFlag = objAUX.TestNumero(sPsqProd.Substring(0, 1))
            End If

            ' The browse header is a row of function-key hints; "P" and "P1" differ in whether F5
            ' appears, FLG_FISCAL "B" adds the F7 hint, and any other browser type shows only the
            ' product title.
            If sTipBrowser.ToUpper = "P" Then

                If drEmpresa("FLG_FISCAL").ToString = "B" Then
                    sTitulos = "Produto" & Space(21) &
                               "F5-Detalhe" & Space(21) &
                               "F6-Estoque Online" & Space(21) &
                               "F7-Pesquisa RalraRo"
                Else
                    sTitulos = "Produto" & Space(21) &
                               "F5-Detalhe" & Space(21) &
                               "F6-Estoque Online" & Space(21)

                End If

            ElseIf sTipBrowser.ToUpper = "P1" Then
                If drEmpresa("FLG_FISCAL").ToString = "B" Then
                    sTitulos = "Produto" & Space(21) &
                               "F6-Estoque Online" & Space(21) &
                               "F7-Pesquisa RalraRo"
                Else
                    sTitulos = "Produto" & Space(21) &
                               "F6-Estoque Online" & Space(21)

                End If
            Else
                sTitulos = "Produto" & Space(21)

            End If

            ' When SelectSelecao reports False, the fallback base query has no WHERE, so every
            ' filter below falls into its "where" branch.
            If StringConexao.SelectSelecao(sSql, oSelecao, sLoja, False, False, String.Empty, False, bPromo, sUFDest) = False Then

                sSql = " SELECT   " &
                  "TB_PRODUTO_BASICO.*,   " &
                  "TB_PRODUTO_ESTOQUE.*,   " &
                  "TB_CONTROLADO.* " &
                    "FROM TB_PRODUTO_BASICO " &
                    " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE ON  " &
                 "  TB_PRODUTO_BASICO.COD_PRODUTO=TB_PRODUTO_ESTOQUE.COD_PRODUTO " &
                 "LEFT OUTER JOIN TB_CONTROLADO ON " &
                 "  TB_CONTROLADO.COD_PRODUTO=TB_PRODUTO_BASICO.COD_PRODUTO"

            End If

            ' A blank search has no filter text, so the user must confirm first; declining leaves
            ' drPesquisa untouched and returns False.
            If Trim(sPsqProd) = String.Empty Then
                If MessageBox.Show("Sem Informações a Pesquisa Pode Demorar, Continua Mesmo Assim ?", "Atenção",
                                   MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) =
                                   DialogResult.Yes Then

                    ' Only "A" and "E" add a status filter; any other sStatus lists every status.
                    If sStatus = "A" Then
                        ' The test is case-sensitive and looks only for the uppercase keyword, and
                        ' a match at position 0 is not counted.
                        If sSql.IndexOf("WHERE") > 0 Then
                            sSql = sSql + " AND TB_PRODUTO_ESTOQUE.status_produto = 'A' "
                        Else
                            sSql = sSql + " where TB_PRODUTO_ESTOQUE.status_produto = 'A' "
                        End If
                    ElseIf sStatus = "E" Then
                        If sSql.IndexOf("WHERE") > 0 Then
                            sSql = sSql + " AND TB_PRODUTO_ESTOQUE.status_produto = 'E'"
                        Else
                            sSql = sSql + " where TB_PRODUTO_ESTOQUE.status_produto = 'E'"
                        End If
                    End If

                    sSql = sSql & " ORDER BY DSC_PRODUTO"

                Else
                    Exit Function
                End If
            Else

                ' Detail search always restricts to active stock, whatever sStatus holds, and
                ' sorts by sale value instead of description.
                If bDetalhe Then

                    If sSql.IndexOf("WHERE") > 0 Then
                        sSql = sSql & " AND TB_PRODUTO_RELACIONA.COD_DETALHE='" & Replace(sPsqProd, "'", "''") & "'"
                    Else
                        sSql = sSql & " WHERE TB_PRODUTO_RELACIONA.COD_DETALHE='" & Replace(sPsqProd, "'", "''") & "'"
                    End If
                    sSql = sSql & " AND TB_PRODUTO_ESTOQUE.STATUS_PRODUTO = 'A'" &
                                " ORDER BY VALOR_VENDA"
                Else

                    ' bExclusivo chooses an exact code match over a prefix match; for example
                    ' "123" becomes COD_PRODUTO like '123%'. Quotes are doubled so the literal
                    ' stays closed.
                    If bNumeroFlag Then

                        If sSql.IndexOf("WHERE") > 0 Then
                            If bExclusivo Then
                                sSql = sSql & " AND TB_PRODUTO_BASICO.COD_PRODUTO='" & Replace(sPsqProd, "'", "''") & "'"
                            Else
                                sSql = sSql & " AND TB_PRODUTO_BASICO.COD_PRODUTO like'" & Replace(sPsqProd, "'", "''") & "%'"
                            End If
                        Else
                            If bExclusivo Then
                                sSql = sSql & " WHERE TB_PRODUTO_BASICO.COD_PRODUTO='" & Replace(sPsqProd, "'", "''") & "'"
                            Else
                                sSql = sSql & " WHERE TB_PRODUTO_BASICO.COD_PRODUTO like'" & Replace(sPsqProd, "'", "''") & "%'"
                            End If

                        End If

                        ' AND is safe here because the code filter above has just made sure a
                        ' WHERE exists.
                        If sStatus = "A" Then
                            sSql = sSql & " AND TB_PRODUTO_ESTOQUE.STATUS_PRODUTO = 'A'"
                        ElseIf sStatus = "E" Then
                            sSql = sSql & " AND TB_PRODUTO_ESTOQUE.STATUS_PRODUTO = 'E'"
                        End If

                    Else

                        ' sPsqProd itself is rewritten, so the later IsNumeric test and the
                        ' browse's _sPesquisa see the wildcard form. With the extra "%" added
                        ' below, "CABO" ends as LIKE 'CABO%%', which matches the same as 'CABO%'.
                        If bEspecial Then
                            sPsqProd = "%" & sPsqProd & "%"
                        Else
                            sPsqProd = sPsqProd & "%"
                        End If

                        If sSql.IndexOf("WHERE") > 0 Then
                            sSql = sSql & "AND TB_PRODUTO_BASICO.DSC_PRODUTO LIKE '" & Replace(sPsqProd, "'", "''") & "%'"
                        Else
                            sSql = sSql & " WHERE TB_PRODUTO_BASICO.DSC_PRODUTO LIKE '" & Replace(sPsqProd, "'", "''") & "%'"
                        End If

                        If sStatus = "A" Then
                            sSql = sSql & " AND TB_PRODUTO_ESTOQUE.STATUS_PRODUTO = 'A'"
                        ElseIf sStatus = "E" Then
                            sSql = sSql & " AND TB_PRODUTO_ESTOQUE.STATUS_PRODUTO = 'E'"
                        End If

                    End If

                    sSql = sSql & " ORDER BY DSC_PRODUTO "

                End If

            End If

            dtResult = New DataTable
            oComando.CommandText = sSql
            ' The result goes into a new table, so rows from an earlier read never mix in.
            bAchou = reader.GenericReadSql(dtResult, oComando, "Produto")
            ' The COD_MS retry runs only for numeric text outside cashier mode. Description
            ' searches never reach it, because their text now ends in "%".
            If Not bAchou OrElse dtResult.Rows.Count < 1 Then

                If IsNumeric(sPsqProd) AndAlso Not bCaixa Then

                    ' An empty selection and an empty store are passed so the base query carries
                    ' no filters; WHERE is appended directly, limited to the given store, and no
                    ' status filter is applied.
                    Dim oSelecaoVazia As New PadraoSelecao

                    StringConexao.SelectSelecao(sSql, oSelecaoVazia, String.Empty, False, False, String.Empty, False, bPromo, sUFDest)
                    sSql = sSql &
                           "  WHERE " & vbCrLf &
                           "  TB_PRODUTO_ESTOQUE.COD_LOJA = '" & Replace(sLoja, "'", "''") & "' " &
                           " AND " & vbCrLf &
                           "  TB_CONTROLADO.COD_MS ='" & Replace(sPsqProd, "'", "''") & "'" & vbCrLf

                    dtResult = New DataTable
                    oComando.CommandText = sSql
                    bAchou = reader.GenericReadSql(dtResult, oComando, "Produto")

                End If
            End If
            ' A single row from a code search is taken without showing the grid. A single
            ' description match still goes through the browse so the user confirms it.
            If bAchou Then

                If dtResult.Rows.Count > 0 Then
                    If dtResult.Rows.Count = 1 AndAlso bNumeroFlag <> False Then
                        bEsc = False
                        drPesquisa = dtResult.Rows(0)
                    Else
                        frmPRd._sPesquisa = sPsqProd
                        ' The promo flag passed to the browse is True only when the selection has
                        ' a non-empty sCodPromo.
                        drPesquisa = frmPRd.BrowseTable(dtResult, sTitulos, sTipBrowser, oSelecao.bFiltraStatus, bDetalhe, False, bEstoque, Not bCaixa, oSelecao.sCodPromo IsNot Nothing AndAlso oSelecao.sCodPromo <> String.Empty, bTecnico)
                        bEsc = frmPRd._bEsc
                    End If

                End If
                ' When the read succeeded but returned no rows, this reflects whatever drPesquisa
                ' already held on entry.
                PsqProduto = (drPesquisa IsNot Nothing)
            ElseIf bNumeroFlag = True Then

                ' Alternative-code search runs only when the last read reported failure and the
                ' text began with a digit; its fallback joins the alternative-code table on both
                ' product and store.
                If Not StringConexao.SelectSelecao(sSql, oSelecao, sLoja, True, False, String.Empty, False, bPromo, sUFDest) Then
                    sSql = " SELECT  " & vbCrLf &
                           "TB_PRODUTO_BASICO.*, " & vbCrLf &
                           "TB_PRODUTO_ESTOQUE.* " & vbCrLf &
                           " FROM TB_PRODUTO_BASICO " & vbCrLf &
                           " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE ON " & vbCrLf &
                           "TB_PRODUTO_BASICO.COD_PRODUTO=TB_PRODUTO_ESTOQUE.COD_PRODUTO " & vbCrLf &
                            "LEFT OUTER JOIN TB_CODIGO_ALTERNATIVO ON " & vbCrLf &
                           "TB_PRODUTO_BASICO.COD_PRODUTO=TB_CODIGO_ALTERNATIVO.COD_PRODUTO AND TB_PRODUTO_ESTOQUE.COD_LOJA=TB_CODIGO_ALTERNATIVO.COD_LOJA"
                End If

                ' Unlike the earlier filters, an empty status here becomes "A", so this search
                ' always filters by status.
                If sStatus = String.Empty Then
                    sStatus = "A"
                End If

                If sSql.IndexOf("WHERE") > 0 Then
                    sSql = sSql &
                           " AND TB_CODIGO_ALTERNATIVO.COD_ALTERNATIVO='" & Replace(sPsqProd, "'", "''") & "' " & vbCrLf &
                           " AND TB_PRODUTO_ESTOQUE.STATUS_PRODUTO = '" & Replace(sStatus, "'", "''") & "' " & vbCrLf

                Else
                    sSql = sSql & " WHERE " & vbCrLf &
                           " TB_CODIGO_ALTERNATIVO.COD_ALTERNATIVO ='" & Replace(sPsqProd, "'", "''") & "' " & vbCrLf &
                           " AND TB_PRODUTO_ESTOQUE.STATUS_PRODUTO = '" & Replace(sStatus, "'", "''") & "' " & vbCrLf

                End If

                ' Only alternative codes whose COD_FABRICANTE is empty are matched.
                sSql = sSql & " AND TB_CODIGO_ALTERNATIVO.COD_FABRICANTE = '' " & vbCrLf
                dtResult = New DataTable
                oComando.CommandText = sSql
                bAchou = reader.GenericReadSql(dtResult, oComando, "Cliente")

                ' More than one row opens the browse; exactly one is taken directly with bEsc
                ' cleared.
                If bAchou Then
                    frmPRd._sPesquisa = sPsqProd
                    If dtResult.Rows.Count > 1 Then
                        drPesquisa = frmPRd.BrowseTable(dtResult, sTitulos, sTipBrowser, oSelecao.bFiltraStatus, bDetalhe, False, bEstoque, Not bCaixa, oSelecao.sCodPromo IsNot Nothing AndAlso oSelecao.sCodPromo <> String.Empty, False)
                    ElseIf dtResult.Rows.Count = 1 Then
                        bEsc = False
                        drPesquisa = dtResult.Rows(0)
                    End If
                    PsqProduto = (drPesquisa IsNot Nothing)
                End If

            End If

        Catch ex As Exception
            ' Only the message text is carried into the new exception, prefixed with the method
            ' name.
            Throw New Exception("PsqProduto" & vbCrLf & ex.Message)
        End Try
        Exit Function
    End Function

    ''' <summary>
    ''' Returns every active product for the selection and store, sorted by description, with no
    ''' user interaction. When the read fails without raising, the result is an empty table.
    ''' </summary>
    Public Shared Function PsqProduto(ByVal oSelecao As PadraoSelecao, ByRef oComando As GenericCommand, ByVal sLoja As String) As DataTable

        Dim sSql As String = New String(String.Empty)
        Dim reader As Conexao.ADOSeven.GenericSql
        Try

            PsqProduto = New DataTable

            reader = New Conexao.ADOSeven.GenericSql
            If Not StringConexao.SelectSelecao(sSql, oSelecao, sLoja) Then
                sSql = " SELECT " &
                       " TB_PRODUTO_BASICO.*, " &
                       " TB_PRODUTO_ESTOQUE.* " &
                       " FROM TB_PRODUTO_BASICO " &
                       " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE ON " &
                       " TB_PRODUTO_BASICO.COD_PRODUTO=TB_PRODUTO_ESTOQUE.COD_PRODUTO"

            End If
            ' Active status is always applied; the branch only decides between WHERE and AND, by
            ' the same case-sensitive uppercase check.
            If sSql.IndexOf("WHERE") > 0 Then
                sSql = sSql &
                       " AND TB_PRODUTO_ESTOQUE.status_produto = 'A' "
            Else
                sSql = sSql &
                       " where TB_PRODUTO_ESTOQUE.status_produto = 'A' "

            End If

            sSql = sSql & " ORDER BY DSC_PRODUTO"
            oComando.CommandText = sSql

            ' The read's Boolean result is ignored, so callers judge success by the row count.
            reader.GenericReadSql(PsqProduto, oComando, "Cliente")

        Catch ex As Exception
            Throw New Exception("PsqProduto - DATATABLE" & vbCrLf & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Finds one product through StringConexao.MovProduto with up to three queries, each looser
    ''' than the one before, while a "wait" alert is shown. Returns True when drProd is set; bEsc is
    ''' copied from the browse form.
    ''' </summary>
    Public Shared Function PsqProdutoMov(ByVal sProd As String, ByVal sCodFab As String, ByVal sStatus As String,
                                         ByVal oComando As GenericCommand,
                                         ByRef drProd As DataRow,
                                         ByVal sLoja As String,
                                         ByVal iDias As Integer, ByRef bEsc As Boolean,
                                         Optional ByVal bTecnica As Boolean = False,
                                         Optional ByVal sTipo As String = "P",
                                         Optional ByVal bValor As Boolean = False,
                                         Optional ByVal sCodDest As String = "") As Boolean

        Dim dtProd As New DataTable
        Dim bAchou As Boolean = False
        Dim reader As New Conexao.ADOSeven.GenericSql
        Dim shows As Auxiliares.FrmShowAlert = New Auxiliares.FrmShowAlert
        Dim browse As New FormbrowsePrd
        Try
            ' The command belongs to the caller, so leftover parameters are cleared before it is
            ' reused with plain SQL text.
            oComando.Parameters.Clear()
            ' Reset so the return value reflects only this call.
            drProd = Nothing
            shows = New Auxiliares.FrmShowAlert
            ' The explicit refreshes paint the alert before the blocking database reads start.
            shows.lblMSG.Text = "Aguarde..."
            shows.Show()
            shows.lblMSG.Refresh()
            shows.Refresh()

            oComando.CommandText = StringConexao.MovProduto(sLoja, sProd, False, sCodFab, String.Empty, sStatus, iDias, False, sCodDest)
            ' A hit needs both a successful read and at least one row.
            bAchou = reader.GenericReadSql(dtProd, oComando, "Produto") AndAlso dtProd.Rows.Count > 0

            ' The second attempt flips MovProduto's third argument and runs only when a
            ' manufacturer code was given.
            If Not bAchou AndAlso sCodFab <> String.Empty Then
                oComando.CommandText = StringConexao.MovProduto(sLoja, sProd, True, sCodFab, String.Empty, sStatus, iDias, False, sCodDest)
                bAchou = reader.GenericReadSql(dtProd, oComando, "Produto") AndAlso dtProd.Rows.Count > 0
            End If

            ' The last attempt drops the manufacturer code entirely.
            If Not bAchou Then
                oComando.CommandText = StringConexao.MovProduto(sLoja, sProd, True, String.Empty, String.Empty, sStatus, iDias, False, sCodDest)
                bAchou = reader.GenericReadSql(dtProd, oComando, "Produto") AndAlso dtProd.Rows.Count > 0
            End If

            If bAchou Then

                ' The alert is closed before the browse opens so it does not cover the grid;
                ' Finally closes it again on every path.
                Auxiliares.Auxiliar.FechaShow(shows)

                If dtProd.Rows.Count = 1 Then
                    drProd = dtProd.Rows(0)
                ElseIf dtProd.Rows.Count > 1 Then
                    ' Several matches open the grid titled "Produtos", passing through the browser
                    ' type, value flag and technical flag.
                    drProd = browse.BrowseTable(dtProd, "Produtos", sTipo, bValor, False, False, True, True, False, bTecnica)
                End If

            End If
            ' When no grid was shown, this is the browse form's initial _bEsc value.
            bEsc = browse._bEsc

            Return (drProd IsNot Nothing)

        Catch ex As Exception
            Throw New Exception("PsqProdutoMov" & vbCrLf & ex.Message)
        Finally
            Auxiliares.Auxiliar.FechaShow(shows)
        End Try
    End Function


#End Region

    ''' <summary>
    ''' Assigns band flags to products by their share of dTotal in QTD_VENDIDO. drQtd supplies the
    ''' bands (PER_ABC threshold, FLG_ABC flag), rows go to dtResult through AdicionaProd, and
    ''' update lines go to sbLinha; the store code is sCodLoja from class state, not a parameter.
    ''' The sum restarts at each band change, so PER_ABC is compared with the share gathered since
    ''' that band began. Example: total 100, bands A 80 and B 15, quantities 50, 35, 10, 5. The 50
    ''' gives 50%, so A; the 35 gives 85%, clamped to 80, so A; the 10 exceeds 80 and moves to B at
    ''' 10%; the 5 gives 15%, so B.
    ''' </summary>
    Private Shared Sub Quantidade(ByRef dtResult As DataTable, ByRef sbLinha As StringBuilder, ByVal drProd As DataRow(),
                                  ByVal drQtd As DataRow(), ByVal dTotal As Decimal, ByVal sQtd As String,
                                  ByVal sVlr As String, ByVal sCodLinha As String)

        Dim dSoma, dPerFaixa, dPerAtual, dQtdAnterior, dPerAnterior As Decimal
        Dim iFaixa As Integer
        Dim sFlag As String = New String(String.Empty)
        Try
            dSoma = 0
            iFaixa = 0
            dQtdAnterior = 0
            dPerAnterior = 0
            dPerAtual = 0

            For i As Integer = 0 To drProd.Length - 1

                ' A product with nothing sold ends the walk and writes the closing update with
                ' "999999".
                If drProd(i)("QTD_VENDIDO") = 0 Then
                    sbLinha.AppendLine(StringConexao.UpdateCurvaLinha(sQtd, "999999", sVlr, "999999", sCodLinha, sCodLoja))
                    Exit For
                End If

                dPerFaixa = CDec(drQtd(iFaixa)("PER_ABC"))
                sFlag = CStr(drQtd(iFaixa)("FLG_ABC"))
                dSoma = dSoma + drProd(i)("QTD_VENDIDO")
                dPerAnterior = dPerAtual
                ' A zero dTotal with a non-zero quantity raises a division error, which comes back
                ' wrapped as "Quantidade".
                dPerAtual = (100 * dSoma) / dTotal

                ' The first product to cross the threshold is clamped to it, so it stays in the
                ' current band.
                If dPerAtual > dPerFaixa AndAlso dPerAnterior < dPerFaixa Then
                    dPerAtual = dPerFaixa
                End If

                ' Reaching exactly 100% adds the product with its flag in both slots, writes the
                ' closing update, and stops.
                If dPerAtual = 100 Then
                    AdicionaProd(dtResult, CStr(drProd(i)("COD_PRODUTO")), sCodLoja, sFlag, CStr(i + 1), sFlag, CStr(i + 1), sCodLinha)
                    sbLinha.AppendLine(StringConexao.UpdateCurvaLinha(sQtd, "999999", sVlr, "999999", sCodLinha, sCodLoja))
                    Exit For
                End If

                ' A product whose quantity equals the previous one stays in the current band even
                ' past the threshold, so tied products share a flag.
                If dPerAtual <= dPerFaixa OrElse dQtdAnterior = drProd(i)("QTD_VENDIDO") Then
                    dQtdAnterior = CDec(drProd(i)("QTD_VENDIDO"))
                    AdicionaProd(dtResult, CStr(drProd(i)("COD_PRODUTO")), sCodLoja, sFlag, CStr(i + 1), String.Empty, String.Empty, sCodLinha)
                Else
                    ' Past the last band the index stops moving, so every remaining product gets
                    ' the last band's flag.
                    If iFaixa < drQtd.Length - 1 Then
                        iFaixa += 1
                    End If

                    dSoma = 0
                    dPerFaixa = CDec(drQtd(iFaixa)("PER_ABC"))
                    sFlag = CStr(drQtd(iFaixa)("FLG_ABC"))
                    dSoma = dSoma + drProd(i)("QTD_VENDIDO")
                    dPerAtual = (100 * dSoma) / dTotal
                    dQtdAnterior = CDec(drProd(i)("QTD_VENDIDO"))
                    AdicionaProd(dtResult, CStr(drProd(i)("COD_PRODUTO")), sCodLoja, sFlag, CStr(i + 1), String.Empty, String.Empty, sCodLinha)
                End If

            Next

        Catch ex As Exception
            Throw New Exception("Quantidade" & vbCrLf & ex.Message)
        End Try
    End Sub

    'RETORNO DE TRANSAÇOES

#Region "Retorno de Transacoes"

    ''' <summary>
    ''' Creates sFile through oFile.CriarArquivo and builds one text block. Each Comunicacao field
    ''' is added with its ProdutoEnum tag, in the fixed order shown and ending with tp099_999. Any
    ''' text in sTextADD is appended, then the whole block is written at the end of the stream.
    ''' Returns True only after the write; any exception is swallowed and the result stays False.
    ''' </summary>
    Public Function RetornaTransacao(ByVal sFile As String, ByVal sFileLog As String, ByVal sTextADD As String,
                                     ByRef strComunic As Comunicacao, Optional ByVal bOnline As Boolean = True) As Boolean

        Dim fsSend As System.IO.FileStream = Nothing
        Dim sText As String = String.Empty
        Const _LINES As Integer = 10000
        RetornaTransacao = False
        Try

            If oFile.CriarArquivo(sFile, fsSend, _LINES) Then
                AddInTxt(sText, ProdutoEnum.tp000_000, strComunic.tp000_000)
                AddInTxt(sText, ProdutoEnum.tp000_001, strComunic.tp000_001)
                AddInTxt(sText, ProdutoEnum.tp000_002, strComunic.tp000_002)
                AddInTxt(sText, ProdutoEnum.tp001_000, strComunic.tp001_000)
                AddInTxt(sText, ProdutoEnum.tp002_000, strComunic.tp002_000)
                AddInTxt(sText, ProdutoEnum.tp002_001, strComunic.tp002_001)
                AddInTxt(sText, ProdutoEnum.tp004_000, strComunic.tp004_000)
                AddInTxt(sText, ProdutoEnum.tp004_001, strComunic.tp004_001)
                AddInTxt(sText, ProdutoEnum.tp004_002, strComunic.tp004_002)
                AddInTxt(sText, ProdutoEnum.tp004_003, strComunic.tp004_003)
                AddInTxt(sText, ProdutoEnum.tp004_004, strComunic.tp004_004)
                AddInTxt(sText, ProdutoEnum.tp004_005, strComunic.tp004_005)
                AddInTxt(sText, ProdutoEnum.tp004_006, strComunic.tp004_006)
                AddInTxt(sText, ProdutoEnum.tp004_007, strComunic.tp004_007)
                AddInTxt(sText, ProdutoEnum.tp009_000, strComunic.tp009_000)
                AddInTxt(sText, ProdutoEnum.tp030_000, strComunic.tp030_000)
                AddInTxt(sText, ProdutoEnum.tp031_000, strComunic.tp031_000)
                AddInTxt(sText, ProdutoEnum.tp033_000, strComunic.tp033_000)
                AddInTxt(sText, ProdutoEnum.tp099_999, strComunic.tp099_999)

                ' A Nothing or empty extra text adds nothing.
                If sTextADD IsNot Nothing AndAlso sTextADD <> String.Empty Then
                    sText &= sTextADD
                End If

                ' Seeking to the end puts the block after whatever the stream already holds.
                fsSend.Seek(0, SeekOrigin.End)
                oFile.AddText(fsSend, sText)
                fsSend.Close()
                fsSend.Dispose()

                RetornaTransacao = True

            End If

        Catch ex As Exception
        End Try

    End Function

#End Region

#Region "RESIZE FORMS"

    ''' <summary>
    ''' Moves a late-bound component, which needs Location and Width, in proportion to how much the
    ''' form differs from the reference size pTelaPadrao. Width is scaled only when iTamPadrao is
    ''' positive. Example: reference 1000x800 and form 1250x1000 give +25% on both axes, so (100,
    ''' 40) becomes (125, 50) and width 200 becomes 250; a form 800 wide gives -20%, so X 100
    ''' becomes 80.
    ''' </summary>
    Public Shared Sub Resize(ByVal pTelaPadrao As System.Drawing.Point, ByVal pCompPadrao As System.Drawing.Point, ByVal iTamPadrao As Integer, ByVal wTela As Form, ByRef oComponente As Object)
        Try
            Dim IPerCentagemX, iPercentagemY, iPosX, iPosY, iTam As Decimal

            ' A zero-width form is skipped and the component keeps its place.
            If wTela.Width > 0 Then

                IPerCentagemX = ((wTela.Width * 100) / pTelaPadrao.X) - 100
                iPercentagemY = ((wTela.Height * 100) / pTelaPadrao.Y) - 100

                ' Both branches use the same formula, so a negative percentage shrinks position
                ' and width and a positive one enlarges them.
                If IPerCentagemX < 0 Then
                    ' vai alterar a resolução para uma maior
                    iPosX = pCompPadrao.X + ((pCompPadrao.X * IPerCentagemX) / 100)
                    If iTamPadrao > 0 Then
                        iTam = iTamPadrao + ((iTamPadrao * IPerCentagemX) / 100)
                    End If
                Else
                    ' vai alterar a resolução para menor tem que diminuir o campo 
                    iPosX = pCompPadrao.X + ((pCompPadrao.X * IPerCentagemX) / 100)
                    If iTamPadrao > 0 Then
                        iTam = iTamPadrao + ((iTamPadrao * IPerCentagemX) / 100)
                    End If
                End If

                If iPercentagemY < 0 Then
                    iPosY = pCompPadrao.Y + ((pCompPadrao.Y * iPercentagemY) / 100)
                Else
                    iPosY = pCompPadrao.Y + ((pCompPadrao.Y * iPercentagemY) / 100)
                End If

                ' CInt rounds the scaled values to the nearest integer, with halves going to the
                ' even value.
                oComponente.Location = New System.Drawing.Point(CInt(iPosX), CInt(iPosY))
                If iTamPadrao > 0 Then
                    oComponente.Width = CInt(iTam)
                End If

            End If

        Catch ex As Exception
            Throw New Exception("Erro Resize" & vbCrLf & ex.Message)
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Turns text such as "004-001" into tp004_001 by adding "tp" and replacing dashes with
    ''' underscores. Enum.Parse is case-sensitive here, and any input that fails, Nothing included,
    ''' yields tp099_999.
    ''' </summary>
    Public Function StrToEnumPro(ByVal campoString As String) As ProdutoEnum
        Try
            campoString = "tp" & campoString.Replace("-", "_")
            StrToEnumPro = CInt([Enum].Parse(GetType(ProdutoEnum), campoString))
        Catch ex As Exception
            StrToEnumPro = ProdutoEnum.tp099_999
        End Try
    End Function

End Class
