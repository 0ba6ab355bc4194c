' Resolves a scanned or typed product code to a product row, splits an invoice item across its
' lots, and checks product entries for duplicate product and CFOP pairs. It also makes sure a
' fiscal classification exists for an NCM, and opens a second SQL Server connection for fiscal
' data. All of these work on form state shared with the rest of the class: the _strProd list of
' Produtos entries, the current product row _drProduto, the note header _strNota, the lot table
' _oVenc.dtLote, and the command and data objects _oComando and _oAdo. PreencheGridLote reads
' _drProduto when it builds new entries, so a product must be selected before lots are
' distributed.
Imports System.Windows.Forms
Imports Auxiliares
Imports Almevik.StringConexao
Imports Conexao.ADOSeven
Imports CColetor
Imports Conexao
Imports ClassNota
Imports XmlDown
Imports Almevik
Imports System.Data.SqlClient
Partial Public Class FormInv006
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs a fixed chain of ProPublicas.VerificaProduto lookups and stops at the first hit. Each
    ''' lookup is tried with status "A" first and then "E". A hit with "E" is moved into drInativo
    ''' and drProd is left Nothing, so callers tell an inactive product from a missing one by
    ''' checking drInativo. Only some "E" hits also fill sCodProd.
    ''' </summary>
    Private Sub PesquisaProduto(sEan As String, sDscProd As String, ByRef drProd As DataRow, ByRef sCodProd As String, ByRef drInativo As DataRow,
                                bAlternativo As Boolean)
        ' sAuxEan keeps the code exactly as received, so later steps can start again from it after
        ' sEan has been replaced by its numeric form.
        Dim sAuxEan As String = String.Empty
        Try
            'Precisei incluir o seguinte teste , pois a tabela alternativo quando faz a 
            'inclusao e passado um 0 , com o passar do tempo o sistema contara o -
            'Cima do mesmo jeito e assim nao e possivel mais identificar.

            sAuxEan = sEan
            ' In normal mode the order is: the code as given, then the code without leading zeros,
            ' then both again with the fourth argument True, then with " " as the third argument,
            ' and finally the last 13 characters of a 14-character code. In alternate mode only
            ' one pass is made.
            If Not bAlternativo Then
                drProd = ProPublicas.VerificaProduto(sEan, sDscProd, String.Empty, False, "A", ProPublicas.sCodLoja, False)
                If drProd Is Nothing Then
                    drProd = ProPublicas.VerificaProduto(sEan, sDscProd, String.Empty, False, "E", ProPublicas.sCodLoja, False)
                    If drProd IsNot Nothing Then
                        drInativo = drProd
                        drProd = Nothing
                        Exit Sub
                    End If
                End If

                ' A code with leading zeros is retried in numeric form, provided it parses as
                ' Int64. For example, "000789" becomes the Int64 789, which is stored back into
                ' the string sEan as "789".
                If sEan.Length > 1 Then
                    If sEan.Substring(0, 1) = "0" Then
                        If objAUX.TestNumeroInt64(sEan) Then
                            If drProd Is Nothing Then
                                sEan = Convert.ToInt64(sEan)
                                drProd = ProPublicas.VerificaProduto(sEan, sDscProd, String.Empty, False, "A", ProPublicas.sCodLoja, False)
                            End If
                            If drProd Is Nothing Then
                                ' sEan already holds the stripped form here, so converting it
                                ' again gives the same text.
                                sEan = Convert.ToInt64(sEan)
                                drProd = ProPublicas.VerificaProduto(sEan, sDscProd, String.Empty, False, "E", ProPublicas.sCodLoja, False)
                                If drProd IsNot Nothing Then
                                    drInativo = drProd
                                    drProd = Nothing
                                    Exit Sub
                                End If
                            End If
                        End If
                    End If
                End If

                ' Restores the original text, because the leading-zero branch may have left sEan
                ' in its numeric form.
                If drProd Is Nothing Then
                    sEan = sAuxEan
                    drProd = ProPublicas.VerificaProduto(sEan, sDscProd, String.Empty, True, "A", ProPublicas.sCodLoja, False)
                End If
                If drProd Is Nothing Then
                    drProd = ProPublicas.VerificaProduto(sEan, sDscProd, String.Empty, True, "E", ProPublicas.sCodLoja, False)
                    If drProd IsNot Nothing Then
                        drInativo = drProd
                        sCodProd = drProd.Item("COD_PRODUTO")
                        drProd = Nothing
                        Exit Sub
                    End If
                End If
                ' Repeats the numeric retry with the fourth argument True. If the code is not
                ' numeric, sEan keeps the original text and the "E" lookup below uses that text.
                If drProd Is Nothing Then
                    If objAUX.TestNumeroInt64(sEan) Then
                        sEan = sAuxEan
                        sEan = Convert.ToInt64(sEan)
                        drProd = ProPublicas.VerificaProduto(sEan, sDscProd, String.Empty, True, "A", ProPublicas.sCodLoja, False)
                    End If
                End If
                If drProd Is Nothing Then
                    drProd = ProPublicas.VerificaProduto(sEan, sDscProd, String.Empty, True, "E", ProPublicas.sCodLoja, False)
                    If drProd IsNot Nothing Then
                        drInativo = drProd
                        sCodProd = drProd.Item("COD_PRODUTO")
                        drProd = Nothing
                        Exit Sub
                    End If
                End If
                ' Same pair of lookups as above, but with " " passed as the third argument instead
                ' of an empty string.
                If drProd Is Nothing Then
                    sEan = sAuxEan
                    drProd = ProPublicas.VerificaProduto(sEan, sDscProd, " ", True, "A", ProPublicas.sCodLoja, False)
                End If
                If drProd Is Nothing Then
                    drProd = ProPublicas.VerificaProduto(sEan, sDscProd, " ", True, "E", ProPublicas.sCodLoja, False)
                    If drProd IsNot Nothing Then
                        drInativo = drProd
                        sCodProd = drProd.Item("COD_PRODUTO")
                        drProd = Nothing
                        Exit Sub
                    End If
                End If

                ' A 14-character code is retried without its first character. For example,
                ' "17891234567890" becomes "7891234567890". An "E" hit on this path sets drInativo
                ' only.
                If drProd Is Nothing Then
                    If sAuxEan.Length = 14 Then
                        sEan = sAuxEan
                        sEan = sEan.Substring(1, 13)
                        drProd = ProPublicas.VerificaProduto(sEan, sDscProd, String.Empty, True, "A", ProPublicas.sCodLoja, False)
                        If drProd Is Nothing Then
                            drProd = ProPublicas.VerificaProduto(sEan, sDscProd, String.Empty, False, "E", ProPublicas.sCodLoja, False)
                            If drProd IsNot Nothing Then
                                drInativo = drProd
                                drProd = Nothing
                            End If
                        End If
                    End If
                End If
            Else
                ' Relies on the caller passing drProd as Nothing. Because the row is ByRef, a row
                ' passed in would skip the lookup and be returned unchanged.
                If drProd Is Nothing Then
                    sEan = sAuxEan
                    drProd = ProPublicas.VerificaProduto(sEan, sDscProd, String.Empty, True, "A", ProPublicas.sCodLoja, False)
                End If
                If drProd Is Nothing Then
                    drProd = ProPublicas.VerificaProduto(sEan, sDscProd, String.Empty, True, "E", ProPublicas.sCodLoja, False)
                    If drProd IsNot Nothing Then
                        drInativo = drProd
                        sCodProd = drProd.Item("COD_PRODUTO")
                        drProd = Nothing
                    End If
                End If
            End If
        Catch ex As Exception
            ' Any failure is rethrown with the method name in front of the original message, so
            ' the caller's handler shows where it came from.
            Throw New Exception("Erro PesquisaProduto" & vbCrLf & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Spreads the item at iPosicao over the lots in dtLote, one lot row per pass. The first lot
    ''' takes over the item itself if the item has no lot yet. A lot already held by an entry with
    ''' the same product (found by VerificaProdLote) updates that entry. Any other lot becomes a new
    ''' Produtos entry appended to _strProd. Each lot is also registered through AdicionarLote.
    ''' </summary>
    Private Sub PreencheGridLote(dtLote As DataTable, iPosicao As Integer, drProduto As DataRow)
        Dim iAux, iAux2, iAux3, iPosLote As Integer
        Dim dNovo As DataTable
        Dim dVlrBase, dVlrUnitarioPr As Decimal
        Dim sDscAlternativo As String
        Dim oPr As Produtos
        Try
            dVlrBase = 0 : dVlrUnitarioPr = 0 : sDscAlternativo = New String(String.Empty) : oPr = New Produtos
            dNovo = New DataTable

            If dtLote.Rows.Count > 0 Then
                ' iAux2 keeps the original item position, because iPosicao is moved to each
                ' appended entry.
                iAux2 = iPosicao
                For iAux = 0 To dtLote.Rows.Count - 1
                    ' A new table with the same columns is built for every lot, so AdicionarLote
                    ' always receives a single row under a table named after the product code.
                    dNovo = New DataTable
                    For iaux3 = 0 To dtLote.Columns.Count - 1
                        dNovo.Columns.Add(dtLote.Columns(iaux3).ColumnName, dtLote.Columns(iaux3).DataType)
                    Next
                    ' True only for the first pass on an item with no lot yet. After that pass
                    ' sLote is set, so every later lot goes to the Else branch.
                    If (_strProd(iAux2).sLote Is Nothing OrElse _strProd(iAux2).sLote = String.Empty) Then
                        iPosLote = iAux2
                        dNovo.TableName = _strProd(iPosLote).sCodProd
                        dNovo.ImportRow(dtLote.Rows(0))
                        AdicionarLote(dNovo, False, _strProd(iPosLote).sCodProd, False, False, _strProd(iPosLote).sIdeSeqFis, "")
                        oPr = _strProd(iPosLote)

                        ' Scales the substitution value to the lot quantity. For example,
                        ' dVlrSubst 10 with dQtaPed 5 gives 2 per unit, and a lot of 3 then gets
                        ' 6. A dQtaPed of zero makes the Decimal division throw, and the error is
                        ' rethrown at the end of the method.
                        dVlrUnitarioPr = _strProd(iPosLote).dVlrSubst / _strProd(iPosLote).dQtaPed
                        oPr.dVlrSubst = objAUX.FormatDec(dVlrUnitarioPr * dtLote.Rows(iAux).Item("QTD"), iCasasVlr, True)
                        ' The quantity and lot code are read from _oVenc.dtLote at the same row
                        ' index as dtLote.
                        oPr.dQtaPed = objAUX.FormatDec(_oVenc.dtLote.Rows(iAux).Item("QTD"), iCasasQtd, True)
                        oPr.sLote = _oVenc.dtLote.Rows(iAux).Item("LOTE").ToString()
                        _strProd(iPosLote) = oPr
                    Else
                        If VerificaProdLote(_strProd(iPosicao).sCodProd, _oVenc.dtLote.Rows(iAux).Item("LOTE").ToString(), iPosLote) Then
                            dNovo.TableName = _strProd(iPosLote).sCodProd
                            dNovo.ImportRow(dtLote.Rows(iAux))
                            AdicionarLote(dNovo, False, _strProd(iPosLote).sCodProd, False, False, _strProd(iPosLote).sIdeSeqFis, "")
                            oPr = _strProd(iPosLote)
                            oPr.sLote = _oVenc.dtLote.Rows(iAux).Item("LOTE").ToString()
                            dVlrUnitarioPr = oPr.dVlrSubst / oPr.dQtaPed

                            ' On the item's own entry the lot's value and quantity replace the
                            ' substitution value and the ordered quantity. On a different entry
                            ' that already holds this lot, they are added to them.
                            If iPosLote = iPosicao Then
                                oPr.dVlrSubst = objAUX.FormatDec(dVlrUnitarioPr * dtLote.Rows(iAux).Item("QTD"), iCasasVlr, True)
                                oPr.dQtaPed = _oVenc.dtLote.Rows(iAux).Item("QTD")
                            Else
                                oPr.dVlrSubst += CDec(objAUX.FormatDec(dVlrUnitarioPr * dtLote.Rows(iAux).Item("QTD"), iCasasVlr, True))
                                oPr.dQtaPed += _oVenc.dtLote.Rows(iAux).Item("QTD")
                            End If
                            _strProd(iPosLote) = oPr
                        Else
                            ' Neither the original entry nor any other entry holds this lot, so a
                            ' new entry is appended. iAux3 is the old count plus one, which is the
                            ' new entry's one-based position. For example, with 3 entries the new
                            ' one sits at index 3 and gets sIdeSeqFis "4".
                            iPosicao = _strProd.Count
                            iAux3 = iPosicao + 1
                            ' Base is lot quantity times the item's unit value, less dVlrDesc
                            ' taken as a percentage. For example, 2 × 15 = 30, and a 10 discount
                            ' leaves 27.
                            dVlrBase = CDec(objAUX.FormatDec(dtLote.Rows(iAux).Item("QTD"), iCasasQtd, True)) * _strProd(iAux2).dVlrItem
                            If _strProd(iAux2).dVlrDesc > 0 Then
                                dVlrBase = dVlrBase - ((dVlrBase * _strProd(iAux2).dVlrDesc) / 100)
                            End If

                            ' _bTecnica decides whether the new entry shows the technical
                            ' description or the normal product description.
                            If _bTecnica Then
                                sDscAlternativo = _drProduto("DSC_TECNICO").ToString.Trim
                            Else
                                sDscAlternativo = _drProduto("DSC_PRODUTO").ToString.Trim
                            End If

                            oPr = New Produtos
                            oPr.sNroCnpj = _strNota.sNroCnpj
                            oPr.sNroMod = _strNota.sNroMod
                            oPr.sNroSerie = _strNota.sNroSerie
                            oPr.sNroNota = _strNota.sNroNota
                            oPr.sNroCFOP = _strProd(iAux2).sNroCFOP
                            oPr.sCodProd = _drProduto.Item("cod_produto")
                            oPr.sDscProd = sDscAlternativo
                            oPr.dQtaPed = objAUX.FormatDec(dtLote.Rows(iAux).Item("QTD"), iCasasQtd, True)
                            oPr.dVlrItem = _strProd(iAux2).dVlrItem
                            oPr.dVlrDesc = _strProd(iAux2).dVlrDesc
                            oPr.sCodTrib = _strProd(iAux2).sCodTrib

                            ' A tax code of "F", or no tax code, puts the base into dVlrBaseST.
                            ' Any other code puts it into dVlrBase.
                            If oPr.sCodTrib IsNot Nothing AndAlso oPr.sCodTrib <> "F" Then
                                oPr.dVlrBase = objAUX.FormatDec(dVlrBase, iCasasVlr, True)
                                oPr.dVlrBaseST = 0
                            Else
                                oPr.dVlrBase = 0
                                oPr.dVlrBaseST = objAUX.FormatDec(dVlrBase, iCasasVlr, True)
                            End If

                            oPr.dVlrBaseRet = 0

                            oPr.dPerFcp = _strProd(iAux2).dPerFcp
                            ' FCP is base times dPerFcp / 100. For example, 27 at 2 gives 0.54.
                            oPr.dVlrFCP = objAUX.FormatDec((dVlrBase * _strProd(iAux2).dPerFcp) / 100, iCasasVlr, True)

                            ' dVlrBase is filled whenever it is still zero. For "F" entries this
                            ' means dVlrBase and dVlrBaseST end up holding the same value.
                            If oPr.dVlrBase = 0 Then
                                oPr.dVlrBase = objAUX.FormatDec(dVlrBase, iCasasVlr, True)
                            End If

                            ' dVlrUnitarioPr may still hold a value from an earlier lot. It is
                            ' taken from the original entry only while it is zero and that entry's
                            ' quantity is nonzero.
                            If dVlrUnitarioPr = 0 AndAlso _strProd(iAux2).dQtaPed <> 0 Then
                                dVlrUnitarioPr = _strProd(iAux2).dVlrSubst / _strProd(iAux2).dQtaPed
                            End If
                            oPr.dVlrSubst = objAUX.FormatDec(dVlrUnitarioPr * dtLote.Rows(iAux).Item("QTD"), iCasasVlr, True)

                            oPr.dVLrIPI = objAUX.FormatDec(_drProduto.Item("VALOR_IPI"), iCasasVlr, True)
                            oPr.dTributa = objAUX.FormatDec(_drProduto.Item("TRIBUTACAO"), 2, True)
                            oPr.sCodUni = _drProduto.Item("COD_UNIDADE").ToString
                            oPr.sCodSit = objSTR.PadL(_drProduto.Item("COD_SITUACAO").ToString, 3, "0"c)
                            oPr.dVlrLiquido = objAUX.FormatDec(dVlrBase, iCasasVlr, True)
                            ' ICMS is base times the product's TRIBUTACAO percentage / 100.
                            oPr.dVlrICMS = objAUX.FormatDec(((dVlrBase * _drProduto.Item("TRIBUTACAO")) / 100), iCasasVlr, True)
                            oPr.sCodLoja = ProPublicas.sCodLoja
                            oPr.sDtNota = _strNota.sDtNota
                            oPr.sFlgMov = "N"
                            oPr.sIdeSeqFis = CStr(iAux3)
                            oPr.dQtaEst = objAUX.FormatDec(_drProduto.Item("QTA_ESTOQUE"), iCasasQtd, True)
                            oPr.dQtaEmb = objAUX.FormatDec(_drProduto.Item("QTA_EMBALAGEM").ToString, iCasasQtd, True)
                            oPr.dQtaEstAnt = objAUX.FormatDec(_drProduto.Item("QTA_ESTOQUE"), iCasasQtd, True)
                            oPr.sFlgOpe = "E"
                            oPr.dVlrPMU = _drProduto.Item("VALOR_PMU")
                            oPr.sFlgPrim = "N"
                            oPr.sFlgControl = _drProduto.Item("FLAG_CONTROLE").ToString
                            oPr.sDscClasfis = _strProd(iAux2).sDscClasfis
                            oPr.sLote = dtLote.Rows(iAux).Item("LOTE").ToString
                            oPr.dVlrOutros = _strProd(iAux2).dVlrOutros
                            oPr.dVlrFrete = _strProd(iAux2).dVlrFrete
                            oPr.dVlrMVA = _strProd(iAux2).dVlrMVA
                            oPr.dPerReducao = _strProd(iAux2).dPerReducao
                            oPr.sFlgKit = _drProduto.Item("FLG_KIT").ToString
                            oPr.dVlrCpa = objAUX.FormatDec(_drProduto.Item("VALOR_COMPRA"), iCasasVlr, True)
                            oPr.sFlgMargem = _drProduto.Item("FLG_MARGEM").ToString
                            oPr.dPerMargem = _drProduto.Item("PER_MARGEM")

                            ' After the append, iPosicao points at the new entry. Later lots
                            ' therefore look up the product through it, and the replace-or-add
                            ' test compares against it. CalculaOutros runs once for each appended
                            ' entry.
                            _strProd.Add(oPr)
                            iPosicao = _strProd.Count - 1
                            dNovo.TableName = _strProd(iPosicao).sCodProd
                            dNovo.ImportRow(dtLote.Rows(iAux))
                            AdicionarLote(dNovo, False, _strProd(iPosicao).sCodProd, False, False, _strProd(iPosicao).sIdeSeqFis, "")
                            CalculaOutros()
                        End If
                    End If
                Next
            End If
        Catch ex As Exception
            ' Errors are rethrown with the method name in front of the message.
            Throw New Exception("PreencheGridLote -" & vbCrLf & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True when any entry has the same trimmed product code and CFOP. When iRow is zero or
    ''' more, the entry at that index is skipped, so an entry being edited does not match itself.
    ''' For example, if only entry 2 matches and iRow is 2, the result is False.
    ''' </summary>
    Private Function VerificaCfopB(sCodProd As String, sCfop As String, Optional iRow As Integer = -1) As Boolean
        Dim bRet As Boolean
        Dim bRow As Boolean = iRow >= 0

        Try
            bRet = False
            For iAux = 0 To _strProd.Count - 1
                If bRow Then
                    If Trim(sCodProd) = Trim(_strProd(iAux).sCodProd) AndAlso Trim(sCfop) = Trim(_strProd(iAux).sNroCFOP) AndAlso Not iRow = iAux Then
                        bRet = True
                        Exit For
                    End If
                Else
                    If Trim(sCodProd) = Trim(_strProd(iAux).sCodProd) AndAlso Trim(sCfop) = Trim(_strProd(iAux).sNroCFOP) Then
                        bRet = True
                        Exit For
                    End If
                End If

            Next
        Catch ex As Exception
            ' Errors are shown in a message box instead of being thrown, and the current bRet is
            ' returned, which is False unless a match was already found.
            MessageBox.Show(Me, ex.Message, "Erro VerificaCfop", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        Return bRet
    End Function

    ''' <summary>
    ''' The function has no declared return type, so it returns Object. It returns True once a
    ''' classification is set or reported, and False when a needed read or insert does not succeed.
    ''' A product row whose COD_CLASSIFICACAO is empty or "ZZ" gets the classification linked to
    ''' sNcm. With no product row, the code is returned through sCodClasFis. bTeste marks the case
    ''' where no classification exists yet for the NCM, and a new one is then created.
    ''' </summary>
    Private Function VerificaClassificacao(ByRef drProd As DataRow, sNcm As String, ByRef sCodClasFis As String)
        Dim dt As DataTable
        Dim bTeste As Boolean
        dt = New DataTable
        Try
            VerificaClassificacao = False : sCodClasFis = String.Empty

            If drProd IsNot Nothing Then
                ' A product that already has a classification, or a call with an empty sNcm,
                ' leaves bTeste False and ends at Return True without any query.
                If drProd.Item("COD_CLASSIFICACAO").ToString = String.Empty OrElse drProd.Item("COD_CLASSIFICACAO").ToString = "ZZ" Then
                    If sNcm <> String.Empty Then
                        dt = New DataTable
                        _oComando.CommandText = CommandMovimentacao.Classificacao(sNcm)
                        If _oAdo.GenericReadSql(dt, _oComando, "CLASSIFICACAO", Nothing, True) Then 'VERIFICA SE NA TABELA EXISTE A CLASSIFICAO COM O INCIDENCIAS DO NCM
                            If dt.Rows.Count > 0 Then 'CASO EXISTA
                                ' The database row is updated first, and the in-memory DataRow is
                                ' changed only after that update succeeds.
                                _oComando.CommandText = CommandMovimentacao.UpdateClassificacao(dt.Rows(0).Item("COD_CLASSIFICACAO").ToString, drProd.Item("COD_PRODUTO").ToString) 'ATUALIZE O CODIGO DA CLASSIFICACAO COM O EXISTA
                                If _oAdo.GenericExecSqlNonQuery(_oComando, True, False, True, True) Then
                                    drProd.Item("COD_CLASSIFICACAO") = dt.Rows(0).Item("COD_CLASSIFICACAO").ToString
                                    Return True
                                End If
                            Else
                                bTeste = True 'NÃO HA NA TABELA UMA CLASSIFICAO COM AS INCIDENCIA DO NCM
                            End If
                        End If
                    End If
                End If
            End If

            If drProd Is Nothing Then 'CASO NÃO TERHGA ITENS CARREGADOS
                If sNcm <> String.Empty Then 'E TAMBEM O USUARIO ESTA SELECIONANDO UM PRODUTO
                    _oComando.CommandText = CommandMovimentacao.Classificacao(sNcm)
                    If _oAdo.GenericReadSql(dt, _oComando, "CLASSIFICACAO", Nothing, True) Then
                        If dt.Rows.Count > 0 Then 'CASO EXISTA
                            sCodClasFis = dt.Rows(0).Item("COD_CLASSIFICACAO").ToString
                            bTeste = False
                        Else
                            bTeste = True 'NÃO HA NA TABELA UMA CLASSIFICAO COM AS INCIDENCIA DO NCM
                        End If
                    End If
                End If
            End If

            If bTeste Then
                ' CodClassfis builds the query that supplies the next classification code, read
                ' from column CODIGO. That code is then inserted together with sNcm.
                _oComando.CommandText = CodClassfis() 'CASO A CLASSIFICAO NÃO EXISTA CRIO UMA NOV0
                ' A fresh table keeps the rows of the NCM lookup out of this read.
                dt = New DataTable
                If _oAdo.GenericReadSql(dt, _oComando, "CLASSIFICACAO", Nothing, True) Then 'LEIO A CLASSSIFICACAO NOVA CRIADA
                    If dt.Rows.Count > 0 Then 'CASO EXISTA
                        _oComando.CommandText = CommandMovimentacao.InsertClassificacao(dt.Rows(0).Item("CODIGO").ToString, sNcm) 'INSIRO UMA NOVA COM AS INCIDENCIA DO NCM
                        If _oAdo.GenericExecSqlNonQuery(_oComando, True, False, True, True) Then
                            ' The update here targets the form's _drProduto rather than the drProd
                            ' argument. Without a current product the new code is handed back
                            ' through sCodClasFis instead.
                            Select Case _drProduto IsNot Nothing
                                Case True
                                    _oComando.CommandText = CommandMovimentacao.UpdateClassificacao(dt.Rows(0).Item("CODIGO").ToString, _drProduto.Item("COD_PRODUTO").ToString)
                                    If _oAdo.GenericExecSqlNonQuery(_oComando, True, False, True, True) Then
                                        _drProduto.Item("COD_CLASSIFICACAO") = dt.Rows(0).Item("CODIGO").ToString
                                    End If
                                Case False
                                    sCodClasFis = dt.Rows(0).Item("CODIGO").ToString
                            End Select
                            Return True
                        End If
                    End If
                End If
            Else
                Return True
            End If
        Catch ex As Exception
            Throw New Exception("Erro VerificaClassificacao" & vbCrLf & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Returns True only when the company's FLG_FISCAL is "B" and the IP, database, user and
    ''' password columns are all non-empty. It opens a SQL Server connection from the IP and
    ''' database columns and attaches that connection to _oComandoFiscal for later fiscal commands.
    ''' </summary>
    Private Function VerificaFiscal() As Boolean
        Dim conFiscal As New SqlConnection
        Dim sBanco, sPassword As String
        Try
            VerificaFiscal = False
            If drEmpresa IsNot Nothing Then  'TRATAMENTO ABT NAS FITIAS
                ' The user and password columns are only required to be non-empty. The connection
                ' itself is built with the fixed values assigned just below.
                If drEmpresa.Item("FLG_FISCAL").ToString = "B" AndAlso drEmpresa.Item("NRO_IP").ToString.Trim <> String.Empty AndAlso drEmpresa.Item("DSC_BANCO").ToString.Trim <> String.Empty AndAlso drEmpresa.Item("DSC_USUARIO").ToString.Trim <> String.Empty AndAlso drEmpresa.Item("PWD_BANCO").ToString.Trim <> String.Empty Then
                    sBanco = "FISCAL_DB_USER"
                    sPassword = "FISCAL_DB_PASSWORD"

                    conFiscal.ConnectionString = "Data Source=" & drEmpresa.Item("NRO_IP").ToString.Trim &
                                                  ";Initial Catalog=" & drEmpresa.Item("DSC_BANCO").ToString.Trim &
                                                  ";User Id=" & sBanco &
                                                  ";Password=" & sPassword & ";"

                    ' Open throws if the server cannot be reached, and the error is rethrown with
                    ' the method name in front. The state check then decides whether the
                    ' connection is attached.
                    conFiscal.Open()
                    If conFiscal.State <> ConnectionState.Closed Then
                        _oComandoFiscal.Connection = conFiscal
                        VerificaFiscal = True
                    End If
                End If
            End If
        Catch ex As Exception
            Throw New Exception("Erro VerificaFiscal" & vbCrLf & ex.Message)
        End Try
    End Function

End Class
