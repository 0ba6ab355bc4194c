' Looks up the products listed in a DataTable and the components of any kit among them, using
' dBase-style tables opened through ADOSeven.DBF, and recalculates an item's discounts.
' PesqProduto opens the product table and a stock table, picked by the sale date, then copies each
' matched product's fields into the result table. It then makes a second pass over PRDKIT for the
' products flagged as kits and fills the caller's kit table. CalculateDiscount reads its
' percentages and flags from a strValores passed by reference and writes every computed amount
' back into it. Both methods read the shared drEmpresa row, so it must be loaded before either is
' called.
Imports Auxiliares.Publicas
Imports Almevik
Imports Conexao
Imports Conexao.ADOSeven

Partial Public Class ClassCaixa

#Region "Pesquisar"
    ''' <summary>
    ''' Returns one row per distinct product found in both the product table and the stock table,
    ''' and adds to dtKit one row per component of each found kit. sdtVenda chooses which stock file
    ''' is read, and sMsgDebug is rebuilt as a text trace of the file decisions. A code that matches
    ''' nothing, or that has no stock row, is left out without any error.
    ''' </summary>
    Public Shared Function PesqProduto(dtProd As DataTable, ByRef dtKit As DataTable, sdtVenda As String, ByRef sMsgDebug As String) As DataTable
        Dim _dtRET As DataTable
        Dim sCdRef, _obs1, _sPrdest As String
        ' A handle of -1 means the file was not opened. The Finally block relies on this so that
        ' it closes only the handles that were actually set.
        Dim iArqPrd, iArqPrd2 As Integer, iArqPrdK As Integer = -1
        Dim objData As New Auxiliares.Data
        Dim iLict As Integer
        Dim _cFind, bOk, bOk2, bAbriuPrd, bAbriuEst As Boolean
        Dim _codigo As String
        Dim tmpProdFalt As New DataTable

        Try
            _dtRET = New DataTable

            bOk = False
            bOk2 = True
            iArqPrd = -1

            ' Rows.Add further down fills columns by position, so the columns prepared here must
            ' stay in the same order as those 28 values. dtKit's columns must likewise match its
            ' 30 values.
            Construcaofuncao(_dtRET)

            ConstrucaofuncaoKit(dtKit)

            ' Gathers the trimmed codes of found products whose id_kit is "S". This list drives
            ' the PRDKIT pass after the main loop.
            tmpProdFalt.Columns.Add("cd_prd")

            sMsgDebug = String.Empty

            ' A debug.ini in the current directory can set the class field _sPath from key Path of
            ' section Geral. If that leaves _sPath empty, the current directory is used instead.
            If IO.File.Exists(CurDir() & "\" & "debug.ini") = True Then
                objINI.VarInis("Geral", "Path", _sPath, CurDir() & "\debug.ini", "R")
            End If
            If _sPath = String.Empty Then
                _sPath = CurDir()
            End If

            sMsgDebug = sMsgDebug & "Caminho: " & CurDir() & vbNewLine
            sMsgDebug = sMsgDebug & "Verifica Path: " & _sPath & vbNewLine

            ADOSeven.DBF.Iniciar(_sPath)

            ' An alias "PR1" that is already in use is reused, and PRDBAS.dbf is opened only when
            ' no such alias exists.
            bAbriuPrd = DBF.Used("PR1", iArqPrd)

            If bAbriuPrd = False Then
                bAbriuPrd = ADOSeven.DBF.SvAbreArq(iArqPrd, "PR1", sPathDBF & "PRDBAS.dbf", sPathDBF, False, False, False)
            End If

            ' A sale on the company's billing date reads the live PRDEST file. Any other date
            ' tries "PRDESTD." plus the converted date in sPathDBFE and falls back to PRDEST when
            ' that file is absent. bOk2 is True for the normal open and False for the dated file.
            If _oData.DToS(drEmpresa("DTA_FATURAMENTO")) = sdtVenda Then
                _sPrdest = "PRDEST"
                bOk2 = True
            Else
                _sPrdest = "PRDESTD." & objData.ConvData(sdtVenda, "T"c)
                If IO.File.Exists(sPathDBFE & _sPrdest) = False Then
                    _sPrdest = "PRDEST"
                    bOk2 = True
                Else
                    bOk2 = False
                End If
                sMsgDebug = sMsgDebug & "Arquivo: " & _sPrdest & vbNewLine
            End If

            If bOk2 = True Then
                iArqPrd2 = -1
                bAbriuEst = ADOSeven.DBF.Used("PR2", iArqPrd2)
                sMsgDebug = sMsgDebug & "Verifica Uso: " & bAbriuEst & vbNewLine
                If bAbriuEst = False Then
                    bAbriuEst = ADOSeven.DBF.SvAbreArq(iArqPrd2, "PR2", sPathDBFE & _sPrdest, sPathDBF, False, False, False)
                End If
            Else
                ' For the dated file, any open PR2 is closed first and PRDESTD.CDX is removed.
                ' Only then is AbreTMP asked to open the file with cd_prd as key, so the open does
                ' not start with an existing PRDESTD.CDX.
                bAbriuEst = ADOSeven.DBF.Used("PR2", iArqPrd2)
                sMsgDebug = sMsgDebug & "Verifica Uso: " & bAbriuEst & vbNewLine
                If bAbriuEst = True Then
                    ADOSeven.DBF.CloseDBF(iArqPrd2)
                End If
                sMsgDebug = sMsgDebug & "Fechou Prdestd" & vbNewLine

                If IO.File.Exists(sPathDBFE & "PRDESTD.CDX") = True Then
                    sMsgDebug = sMsgDebug & "Deletando cdx" & vbNewLine
                End If
                If IO.File.Exists(sPathDBFE & "PRDESTD.CDX") = True Then
                    IO.File.Delete(sPathDBFE & "PRDESTD.CDX")
                End If
                sMsgDebug = sMsgDebug & "Abrindo Prdestd" & vbNewLine
                bAbriuEst = ADOSeven.DBF.AbreTMP(iArqPrd2, "PR2", sPathDBFE & _sPrdest, sPathDBF, "cd_prd", "PR2", "", False, True, True, False)

                sMsgDebug = sMsgDebug & "Abriu Prdestd: " & sPathDBFE & _sPrdest & "-" & bAbriuEst & " id: " & iArqPrd2 & vbNewLine

            End If

            ' Both handles must be valid before any search. Otherwise the Else branch throws a
            ' message naming the file that failed to open.
            If iArqPrd >= 0 AndAlso iArqPrd2 >= 0 Then
                ADOSeven.DBF.Index(iArqPrd, "pr11")
                ADOSeven.DBF.Index(iArqPrd2, "pr21")

                For i As Integer = 0 To dtProd.Rows.Count - 1
                    ADOSeven.DBF.RFirst(iArqPrd)
                    ADOSeven.DBF.RFirst(iArqPrd)

                    bOk = False
                    ' An empty or blank code leaves bOk False, so no row is produced for that
                    ' input.
                    sCdRef = dtProd.Rows(i).Item("cd_prd").ToString.Trim
                    If sCdRef <> String.Empty Then
                        'verifica se o produto já foi adicionado
                        iLict = DBF.LengthCampo(iArqPrd, "cd_prd")
                        ' The code is padded with spaces to the width of the cd_prd field so that
                        ' the search key has the same fixed width as the stored values.
                        sCdRef = objSTR.PadL(sCdRef.Trim, iLict, " "c)

                        If _dtRET.Rows.Count > 0 Then
                            ' _dtRET holds trimmed codes, so an input that repeats a code already
                            ' returned is skipped and produces only one row.
                            If _dtRET.Select("cd_prd = '" & sCdRef.Trim & "'").Length > 0 Then
                                Continue For
                            End If
                        End If

                        ADOSeven.DBF.Index(iArqPrd, "pr11")
                        'procura com "A" na frente
                        _cFind = ADOSeven.DBF.Find(iArqPrd, "A" & sCdRef, True, False)
                        If _cFind = True Then
                            bOk = True
                        Else
                            'procura com "E" na frente
                            _cFind = ADOSeven.DBF.Find(iArqPrd, "E" & sCdRef, True, False)
                            If _cFind = True Then
                                bOk = True
                            Else
                                'procura sem nada na frente
                                _cFind = ADOSeven.DBF.Find(iArqPrd, " " & sCdRef, True, False)
                                If _cFind = True Then
                                    bOk = True
                                Else
                                    'procura com "?" na frente
                                    _cFind = ADOSeven.DBF.Find(iArqPrd, "?" & sCdRef, True, False)
                                    If _cFind = True Then
                                        bOk = True
                                    End If
                                End If
                            End If
                        End If


                        ' When no prefixed code matched, the input is tried on index pr13 as "A"
                        ' plus the value padded to the width of cd_eanpr.
                        If bOk = False Then
                            iLict = 0
                            iLict = DBF.LengthCampo(iArqPrd, "cd_eanpr")
                            ADOSeven.DBF.Index(iArqPrd, "pr13")
                            _cFind = ADOSeven.DBF.Find(iArqPrd, "A" & objSTR.PadL(sCdRef.Trim, iLict, " "c), True, False)
                            If _cFind = True Then
                                bOk = True
                            End If
                        End If
                    End If

                    ' The stock row is located with the untrimmed cd_prd read from PR1, so the
                    ' key width matches PR2. A product with no stock row is left out.
                    If bOk = True AndAlso sCdRef <> String.Empty AndAlso ADOSeven.DBF.Find(iArqPrd2, DBF.FieldAsString(iArqPrd, "cd_prd"), False, False) Then
                        ' cd_orig is copied only when FieldCampo reports it for the stock table;
                        ' otherwise the column gets "0".
                        _obs1 = "0"
                        If DBF.FieldCampo(iArqPrd2, "cd_orig") = True Then
                            _obs1 = DBF.FieldAsString(iArqPrd2, "cd_orig")
                        End If

                        ' Product fields come from PR1, while location, stock, fiscal and ranking
                        ' fields come from PR2. qt_est, qt_pend and PC_MARK go through
                        ' Decimal.Parse, so a blank or non-numeric value raises an exception that
                        ' the outer Catch rewraps.
                        _dtRET.Rows.Add(DBF.FieldAsString(iArqPrd, "cd_prd").Trim, _
                                         DBF.FieldAsString(iArqPrd, "cd_eanpr").Trim, _
                                         DBF.FieldAsString(iArqPrd, "ds_prd").Trim, _
                                         DBF.FieldAsString(iArqPrd, "st_reg").Trim, _
                                         DBF.FieldAsString(iArqPrd, "vl_cpa"), _
                                         DBF.FieldAsString(iArqPrd, "cd_unva"), _
                                         DBF.FieldAsString(iArqPrd, "vl_prcat"), _
                                         DBF.FieldAsString(iArqPrd2, "cd_endpr").Trim, _
                                         DBF.FieldAsString(iArqPrd, "cd_sittrib").Trim, _
                                         DBF.FieldAsString(iArqPrd, "cd_clasfis").Trim, _
                                         DBF.FieldAsString(iArqPrd2, "gr_fis"), _
                                         Decimal.Parse(DBF.FieldAsString(iArqPrd2, "qt_est")), _
                                         Decimal.Parse(DBF.FieldAsString(iArqPrd2, "qt_pend")), _
                                         DBF.FieldAsString(iArqPrd2, "vl_ipi"), _
                                         DBF.FieldAsString(iArqPrd2, "cd_secao").Trim, _
                                         _obs1, _
                                         DBF.FieldAsGet(iArqPrd2, "vl_pmu"), _
                                         DBF.FieldAsString(iArqPrd, "pc_cnvcp"), _
                                         DBF.FieldAsString(iArqPrd, "id_kit").Trim, _
                                         DBF.FieldAsString(iArqPrd, "cd_mva").Trim, _
                                         DBF.FieldAsGet(iArqPrd2, "qt_demc"), _
                                         DBF.FieldAsGet(iArqPrd2, "qt_demf"), _
                                         DBF.FieldAsGet(iArqPrd2, "cl_abcq"), _
                                         DBF.FieldAsGet(iArqPrd2, "cl_abcv"), _
                                         DBF.FieldAsGet(iArqPrd2, "cl_rankq"), _
                                         DBF.FieldAsGet(iArqPrd2, "cl_rankv"), _
                                         Decimal.Parse(DBF.FieldAsString(iArqPrd, "PC_MARK")), _
                                         DBF.FieldAsGet(iArqPrd, "cd_linpr").Trim)
                        ' id_kit is compared untrimmed here, while the copy stored in the row is
                        ' trimmed.
                        If DBF.FieldAsString(iArqPrd, "id_kit") = "S" Then
                            tmpProdFalt.Rows.Add(DBF.FieldAsString(iArqPrd, "cd_prd").Trim)
                        End If
                    End If
                Next


                ' The PRDKIT pass runs only when at least one found product had id_kit "S".
                If tmpProdFalt.Rows.Count > 0 Then
                    iArqPrdK = -1
                    ' Failing to open PRDKIT.DBF aborts the whole search. The Finally block still
                    ' closes PR1 and PR2.
                    If ADOSeven.DBF.SvAbreArq(iArqPrdK, "Prk", sPathDBFE & "PRDKIT.DBF", sPathDBF, False, False, False) = False Then
                        Throw New Exception("Não Foi Possível Abrir o PrdKit")
                    End If
                    ADOSeven.DBF.Index(iArqPrdK, "prk1")

                    ' For each kit, Find moves to the first PRDKIT row whose cd_prd equals the
                    ' padded kit code. The loop then reads following rows until cd_prd changes, so
                    ' all component rows of one kit must sit together under index prk1.
                    For i As Integer = 0 To tmpProdFalt.Rows.Count - 1
                        ADOSeven.DBF.RFirst(iArqPrdK)
                        bOk = False
                        'Tamanho da chave de pesquisa
                        iLict = DBF.LengthCampo(iArqPrdK, "cd_prd")

                        sCdRef = tmpProdFalt.Rows(i).Item("cd_prd").ToString.Trim
                        sCdRef = objSTR.PadL(sCdRef, iLict, " "c)
                        bOk = ADOSeven.DBF.Find(iArqPrdK, sCdRef, True, False)
                        If bOk = True Then
                            ADOSeven.DBF.RFirst(iArqPrd)
                            Do While ADOSeven.DBF.EOF(iArqPrdK) = False
                                If tmpProdFalt.Rows(i).Item("cd_prd").ToString.Trim <> DBF.FieldAsString(iArqPrdK, "cd_prd").Trim Then
                                    Exit Do
                                End If

                                ' cd_kit holds the component's code. An empty value skips the
                                ' lookup, and the _codigo test before the add then keeps that row
                                ' out of dtKit.
                                _codigo = DBF.FieldAsString(iArqPrdK, "cd_kit")
                                If _codigo <> String.Empty Then
                                    iLict = DBF.LengthCampo(iArqPrd, "cd_prd")
                                    ' The code is padded to the width of cd_prd in PR1 and checked
                                    ' against dtKit together with the kit code. A pair already
                                    ' present ends the loop for this whole kit, not just for this
                                    ' component.
                                    _codigo = objSTR.PadR(_codigo.Trim, iLict, " "c)

                                    'Verificar se o Kit ja foi enviado!
                                    If dtKit.Rows.Count > 0 Then
                                        If dtKit.Select("cd_prd = '" & _codigo & "' and cd_kit ='" & tmpProdFalt.Rows(i).Item("cd_prd").ToString.Trim & "'").Length > 0 Then
                                            Exit Do
                                        End If
                                    End If


                                    ' The code is padded again, this time with PadL, to build the
                                    ' search key for pr11.
                                    _codigo = objSTR.PadL(_codigo.Trim, iLict, " "c)

                                    bOk = False
                                    ADOSeven.DBF.Index(iArqPrd, "pr11")
                                    ' Components are tried with the prefixes "A", "E" and a space
                                    ' only. Then, as in the main loop, they fall back to the pr13
                                    ' search.
                                    _cFind = ADOSeven.DBF.Find(iArqPrd, "A" & _codigo, True, False)
                                    If _cFind = True Then
                                        bOk = True
                                    Else
                                        'procura com "E" na frente
                                        _cFind = ADOSeven.DBF.Find(iArqPrd, "E" & _codigo, True, False)
                                        If _cFind = True Then
                                            bOk = True
                                        Else
                                            'procura sem nada na frente
                                            _cFind = ADOSeven.DBF.Find(iArqPrd, " " & _codigo, True, False)
                                            If _cFind = True Then
                                                bOk = True
                                            End If
                                        End If
                                    End If

                                    If bOk = False Then
                                        iLict = 0
                                        iLict = DBF.LengthCampo(iArqPrd, "cd_eanpr")
                                        ADOSeven.DBF.Index(iArqPrd, "pr13")
                                        _cFind = ADOSeven.DBF.Find(iArqPrd, "A" & objSTR.PadL(_codigo.Trim, iLict, " "c), True, False)
                                        If _cFind = True Then
                                            bOk = True
                                        End If
                                    End If
                                End If
                                ' As in the first pass, a component is added only if it also has a
                                ' row in the stock table.
                                If bOk = True AndAlso _codigo <> String.Empty AndAlso ADOSeven.DBF.Find(iArqPrd2, DBF.FieldAsString(iArqPrd, "cd_prd"), False, False) Then

                                    _obs1 = "0"
                                    If DBF.FieldCampo(iArqPrd2, "cd_orig") = True Then
                                        _obs1 = DBF.FieldAsString(iArqPrd2, "cd_orig")
                                    End If

                                    ' A kit row carries the same 28 product values as the result
                                    ' table, followed by the kit's own code and qt_ped from
                                    ' PRDKIT.
                                    dtKit.Rows.Add(DBF.FieldAsString(iArqPrd, "cd_prd").Trim, _
                                                    DBF.FieldAsString(iArqPrd, "cd_eanpr").Trim, _
                                                                          DBF.FieldAsString(iArqPrd, "ds_prd").Trim, _
                                                                          DBF.FieldAsString(iArqPrd, "st_reg").Trim, _
                                                                          DBF.FieldAsString(iArqPrd, "vl_cpa"), _
                                                                          DBF.FieldAsString(iArqPrd, "cd_unva"), _
                                                                          DBF.FieldAsString(iArqPrd, "vl_prcat"), _
                                                                          DBF.FieldAsString(iArqPrd2, "cd_endpr").Trim, _
                                                                          DBF.FieldAsString(iArqPrd, "cd_sittrib").Trim, _
                                                                          DBF.FieldAsString(iArqPrd, "cd_clasfis").Trim, _
                                                                          DBF.FieldAsString(iArqPrd2, "gr_fis"), _
                                                                          Decimal.Parse(DBF.FieldAsString(iArqPrd2, "qt_est")), _
                                                                          Decimal.Parse(DBF.FieldAsString(iArqPrd2, "qt_pend")), _
                                                                          DBF.FieldAsString(iArqPrd2, "vl_ipi"), _
                                                                          DBF.FieldAsString(iArqPrd2, "cd_secao").Trim, _
                                                                          _obs1, DBF.FieldAsGet(iArqPrd2, "vl_pmu"), _
                                                                          DBF.FieldAsString(iArqPrd, "pc_cnvcp"), _
                                                                          DBF.FieldAsString(iArqPrd, "id_kit").Trim, _
                                                                          DBF.FieldAsString(iArqPrd, "cd_mva").Trim, _
                                                                          DBF.FieldAsGet(iArqPrd2, "qt_demc"), _
                                                                          DBF.FieldAsGet(iArqPrd2, "qt_demf"), _
                                                                          DBF.FieldAsGet(iArqPrd2, "cl_abcq"), _
                                                                          DBF.FieldAsGet(iArqPrd2, "cl_abcv"), _
                                                                          DBF.FieldAsGet(iArqPrd2, "cl_rankq"), _
                                                                          DBF.FieldAsGet(iArqPrd2, "cl_rankv"), _
                                                                          Decimal.Parse(DBF.FieldAsString(iArqPrd, "PC_MARK")), _
                                                                          DBF.FieldAsGet(iArqPrd, "cd_linpr").Trim, _
                                                                          tmpProdFalt.Rows(i).Item("cd_prd").ToString.Trim, _
                                                                          DBF.FieldAsString(iArqPrdK, "qt_ped")
                                                                          )
                                End If
                                ' The loop advances through PRDKIT until end of file or until
                                ' cd_prd no longer matches.
                                ADOSeven.DBF.RNext(iArqPrdK)
                            Loop
                        End If
                    Next
                End If
            Else

                If bAbriuPrd = False Then
                    Throw New Exception("Erro PesqProduto " & vbNewLine & "Não Foi Possível Abrir o arquivo " & sPathDBF & "PRDBAS.dbf")
                End If
                If bAbriuEst = False Then
                    Throw New Exception("Erro PesqProduto " & vbNewLine & "Não Foi Possível Abrir o arquivo " & sPathDBFE & _sPrdest)
                End If
            End If
        Catch oThEx As System.Threading.ThreadAbortException
            ' A thread abort is rethrown unchanged, so it is not turned into an ordinary
            ' exception.
            Throw oThEx
        Catch ex As Exception
            ' Every other error gets the "Erro PesqProduto" prefix. The exceptions thrown in the
            ' Else branch above therefore carry the prefix twice.
            Throw New Exception("Erro PesqProduto " & vbNewLine & ex.Message)
        Finally
            ' Every handle of 0 or more is closed here. This includes a PR1 or PR2 alias that Used
            ' found already open before this method ran.
            If iArqPrd >= 0 Then
                DBF.CloseDBF(iArqPrd)
            End If
            If iArqPrd2 >= 0 Then
                DBF.CloseDBF(iArqPrd2)
            End If
            If iArqPrdK >= 0 Then
                DBF.CloseDBF(iArqPrdK)
            End If
        End Try

        ' With no matches, the caller gets an empty result table; after an exception, nothing is
        ' returned.
        Return _dtRET
    End Function

    'Recalcular descontos
    Private Shared Sub CalculateDiscount(_dsc1 As Decimal, _dsc2 As Decimal, _dsc3 As Decimal,
                                   _preco As Decimal, _qtven As Decimal, _dsct As Decimal,
                                   ByRef strDesconto As strValores)
        ' Recomputes the discount amounts for a line of price times quantity and stores them in
        ' strDesconto. When FLG_SOBRE_DESCONTO is "N", each percentage applies to the gross value.
        ' Otherwise the percentages cascade on the running net value valliqu. The id_acucli value
        ' decides how the first discount and the table discount vDescTv are chosen.
        Try
            ' strDesconto is passed by reference, so the results of a previous call are zeroed
            ' before any new value is computed.
            strDesconto.desctot = 0
            strDesconto.valdesc = 0
            strDesconto.valliqu = 0
            strDesconto.desc_u = 0
            strDesconto.valo_u = 0

            Dim ddsct As Decimal
            ' When Discount3Amount is set, the table percentage moves to ddsct and _dsc1 and _dsct
            ' are zeroed. These are ByVal locals, so the caller's values do not change.
            If strDesconto.Discount3Amount <> 0 Then
                ddsct = _dsct
                _dsc1 = 0
                _dsct = 0
            End If

            ' Price and gross value are truncated to iCasasVlr places. Example: price 2.5 and
            ' quantity 4 give _valor_tt 10.
            _preco = objAUX.Trunca(_preco, ProPublicas.iCasasVlr)
            Dim _valor_tt As Decimal = objAUX.Trunca(_preco * _qtven, ProPublicas.iCasasVlr)
            Dim total As Decimal

            If drEmpresa("FLG_SOBRE_DESCONTO").ToString = "N" Then
                ' With "N", every percentage uses the gross value. Example: gross 100 with _dsc2
                ' 10 and _dsc3 5 gives vDesc2 10 and vDesc3 5.
                strDesconto.vDesc2 = _valor_tt * (_dsc2 / 100)

                strDesconto.vDesc3 = _valor_tt * (_dsc3 / 100)

                strDesconto.vDesc1 = 0
                strDesconto.vDescTv = 0

                ' id_acucli "1" counts either the third discount or the first one as desc_u, and
                ' always adds a table discount on the gross value.
                If strDesconto.id_acucli = "1" Then
                    If strDesconto.Discount3Amount <> 0 Then
                        strDesconto.desc_u = strDesconto.vDesc3
                        strDesconto.vDescTv = _valor_tt * (ddsct / 100)
                    Else
                        strDesconto.vDesc1 = _valor_tt * (strDesconto.Discount1Amount / 100)
                        strDesconto.desc_u = strDesconto.vDesc1
                        strDesconto.vDescTv = _valor_tt * (_dsct / 100)
                    End If
                ElseIf strDesconto.id_acucli.Trim = "2" Or ((strDesconto.id_acucli = "3") And (strDesconto.Discount1Amount = 0)) Then
                    'Item 2 de acordo com a  protecao do item 
                    If (strDesconto.id_acucli.Trim = "2") Then


                        ' maior entre  a - desc 3 de acordo com o cadastro
                        ' menor entre  b - % desconto tabela acucli 
                        If _dsc3 <> 0 Then
                            'a
                            strDesconto.vDesc3 = 0
                            'b
                            'Se o desconto está dentro do percentual a porcentagem deve ser recalcula dentro do range de 0 a max
                            strDesconto.vDescTv = _valor_tt * (IIf(ddsct > _dsc3, ddsct, _dsc3) / 100)

                        Else
                            ' maior entre          a  - % desconto tabela do produto 
                            ' menor entre          b  - % desconto tabela acucli 

                            'Se o desconto está dentro do percentual a porcentagem deve ser recalcula dentro do range de 0 a max
                            strDesconto.vDescTv = _valor_tt * (IIf(_dsct > _dsc1, _dsct, _dsc1) / 100)
                        End If

                    Else
                        strDesconto.vDescTv = _valor_tt * (_dsct / 100)
                    End If
                Else
                    ' Any other id_acucli, including "3" with a nonzero Discount1Amount, applies
                    ' only the first discount and leaves vDescTv at 0.
                    strDesconto.vDesc1 = _valor_tt * (strDesconto.Discount1Amount / 100)
                    strDesconto.desc_u = strDesconto.vDesc1
                End If
            Else
                ' The cascade starts here. Example: gross 100 with _dsc2 10 gives vDesc2 10 and
                ' net 90, then _dsc3 5 gives vDesc3 4.5 and net 85.5.
                strDesconto.valliqu = _valor_tt
                strDesconto.vDesc2 = strDesconto.valliqu * (_dsc2 / 100)
                strDesconto.valliqu = strDesconto.valliqu - strDesconto.vDesc2
                strDesconto.vDesc3 = strDesconto.valliqu * (_dsc3 / 100)
                strDesconto.valliqu = strDesconto.valliqu - strDesconto.vDesc3

                strDesconto.vDesc1 = 0
                strDesconto.vDescTv = 0

                If strDesconto.id_acucli.Trim = "1" Then
                    If _dsc3 <> 0 Then
                        strDesconto.desc_u = strDesconto.vDesc3
                        strDesconto.vDescTv = strDesconto.valliqu * (ddsct / 100)
                        strDesconto.valliqu = strDesconto.valliqu - strDesconto.vDescTv
                    Else

                        strDesconto.vDesc1 = strDesconto.valliqu * (_dsc1 / 100)
                        strDesconto.valliqu = strDesconto.valliqu - strDesconto.vDesc1
                        strDesconto.desc_u = strDesconto.vDesc1
                        strDesconto.vDescTv = strDesconto.valliqu * (_dsct / 100)
                        strDesconto.valliqu = strDesconto.valliqu - strDesconto.vDescTv
                    End If
                ElseIf strDesconto.id_acucli.Trim = "2" Or ((strDesconto.id_acucli.Trim = "3") And (strDesconto.Discount1Amount = 0)) Then
                    'Item 2 de acordo com a  protecao do item 
                    If (strDesconto.id_acucli.Trim = "2") Then


                        ' maior entre  a - desc 3 de acordo com o cadastro
                        ' menor entre  b - % desconto tabela acucli 
                        If _dsc3 <> 0 Then
                            'a
                            strDesconto.valliqu = strDesconto.valliqu + strDesconto.vDesc3
                            ' The third discount is handed back to the net value and zeroed, so
                            ' that percentage is counted only through the larger-of choice in
                            ' vDescTv. Example: net 85.5 becomes 90, and ddsct 8 against _dsc3 5
                            ' gives vDescTv 8 on gross 100, leaving 82.
                            strDesconto.vDesc3 = 0
                            'b
                            'Se o desconto está dentro do percentual a porcentagem deve ser recalcula dentro do range de 0 a max
                            strDesconto.vDescTv = _valor_tt * (IIf(ddsct > _dsc3, ddsct, _dsc3) / 100)
                            ' Unlike the other cascade steps, this vDescTv is taken on the gross
                            ' _valor_tt and not on the running net.
                            strDesconto.valliqu = strDesconto.valliqu - strDesconto.vDescTv

                        Else
                            ' maior entre          a  - % desconto tabela do produto 
                            ' menor entre          b  - % desconto tabela acucli 

                            'Se o desconto está dentro do percentual a porcentagem deve ser recalcula dentro do range de 0 a max
                            strDesconto.vDescTv = _valor_tt * (IIf(_dsct > _dsc1, _dsct, _dsc1) / 100)
                            ' The larger of _dsct and _dsc1 is also applied to the gross value,
                            ' and the result is then taken off the net.
                            strDesconto.valliqu = strDesconto.valliqu - strDesconto.vDescTv
                        End If
                    Else
                        ' id_acucli "3" with no first discount takes only the table percentage
                        ' from the current net.
                        strDesconto.vDescTv = strDesconto.valliqu * (_dsct / 100)
                        strDesconto.valliqu = strDesconto.valliqu - strDesconto.vDescTv
                    End If
                Else
                    ' The fallback branch cascades only the first discount, and desc_u records
                    ' that amount.
                    strDesconto.vDesc1 = strDesconto.valliqu * (_dsc1 / 100)
                    strDesconto.valliqu = strDesconto.valliqu - strDesconto.vDesc1
                    strDesconto.desc_u = strDesconto.vDesc1
                End If
            End If

            ' vDesc1, vDesc2 and vDesc3 are summed before rounding, and the table discount is
            ' rounded on its own.
            total = strDesconto.vDesc1 + strDesconto.vDesc2 + strDesconto.vDesc3

            ' 0.004 is added before Arred with 2 places. A zero is first mapped to -0.004 so that
            ' the sum comes back to exactly 0. Example: 12.3451 is passed as 12.3491, while 0
            ' stays 0.
            total = objAUX.Arred(IIf(total = 0, -0.004, total) + 0.004, 2)
            strDesconto.vDescTv = objAUX.Arred(IIf(strDesconto.vDescTv = 0, -0.004, strDesconto.vDescTv) + 0.004, 2)

            strDesconto.valdesc = total + strDesconto.vDescTv
            ' desctot is the share of the gross value given as discount, as a fraction and not a
            ' percentage. Example: 15 on 100 gives 0.15. A zero gross value yields 0 and avoids
            ' dividing by zero.
            strDesconto.desctot = If(_valor_tt = 0, _valor_tt, strDesconto.valdesc / _valor_tt)

            ' valo_u uses vDesc2 and vDesc3 before the rounding done at the end, after vDesc3 may
            ' have been zeroed in the id_acucli "2" branch.
            strDesconto.valo_u = _valor_tt - (strDesconto.vDesc2 + strDesconto.vDesc3)

            If drEmpresa("FLG_SOBRE_DESCONTO").ToString = "N" Then
                ' In "N" mode the net value is derived only here, as gross minus the rounded total
                ' discount. The cascade branch keeps its own running net.
                strDesconto.valliqu = _valor_tt - strDesconto.valdesc
            End If

            ' Each stored percentage amount is rounded last with the same 0.004 rule, after
            ' valdesc and valo_u have already been computed from the unrounded values.
            strDesconto.vDesc1 = objAUX.Arred(IIf(strDesconto.vDesc1 = 0, -0.004, strDesconto.vDesc1) + 0.004, 2)
            strDesconto.vDesc2 = objAUX.Arred(IIf(strDesconto.vDesc2 = 0, -0.004, strDesconto.vDesc2) + 0.004, 2)
            strDesconto.vDesc3 = objAUX.Arred(IIf(strDesconto.vDesc3 = 0, -0.004, strDesconto.vDesc3) + 0.004, 2)

        Catch ex As Exception
            ' Any error is rethrown with the prefix "Erro RtDsc001" and the original message.
            Throw New Exception("Erro RtDsc001" & vbNewLine & ex.Message)
        End Try
    End Sub
#End Region


End Class
