' Builds and saves a note being entered on this form, working on the shared header _strNota and
' the item list _strProd. CalculaOutros spreads the header's other-charges and freight values over
' the items in proportion to each item's liquid value. Encontrou looks for the current product row
' _drProduto among the items and either merges a new quantity into the matching line or zeroes it,
' recomputing its taxes. InsertNota and InsertProdNota pass the header and then each item to
' CommandMovimentacao and append the returned text to the caller's sAux. CalculaOutros must run
' before InsertProdNota, because it writes the per-item dVlrOutros and dVlrFrete that
' InsertProdNota sends.
Imports Conexao.ADOSeven
Imports Conexao.ClassConexao
Imports System.Windows.Forms
Imports Conexao.Util
Imports System.Data.SqlClient
Imports Auxiliares
Imports Conexao
Imports ClassLib
Imports Almevik


Partial Public Class FormInv006
    Inherits System.Windows.Forms.Form

#Region "Variaveis formMovimento"

#End Region

#Region "Sub Form Movimento"

    ''' <summary>
    ''' Spreads the header totals by weight: each item gets its liquid value as a percentage of the
    ''' sum of all liquid values, rounded to 2 places, and receives that percentage of the total.
    ''' Rounding leftovers go to the last item. Example: other-charges 10.00 over three items of 100
    ''' each gives 33.33% and 3.33 each, summing to 9.99, so the last item becomes 3.34.
    ''' </summary>
    Private Sub CalculaOutros()

        Dim dDescontoOutros As Decimal
        Dim dAux As Decimal
        Dim dPerAux As Decimal
        Dim dFrete As Decimal
        Dim dFreteAux As Decimal
        Dim strProd As Produtos
        Dim dVlrMerc As Decimal

        Try

            ' Zero or negative header values leave the local totals at zero, so every item's share
            ' is set to zero below.
            If _strNota.dVlrOutros > 0 Then
                dDescontoOutros = Me._strNota.dVlrOutros
            End If
            If _strNota.dVlrFrete > 0 Then
                dFrete = Me._strNota.dVlrFrete
            End If

            ' The sum of the items' liquid values is the divisor for every percentage. If it is
            ' zero while a charge is positive, the decimal division throws, and the catch rewraps
            ' the error.
            For iCont As Integer = 0 To Me._strProd.Count - 1
                strProd = Me._strProd(iCont)
                dVlrMerc += strProd.dVlrLiquido
                strProd = Nothing
            Next

            For i As Integer = 0 To Me._strProd.Count - 1

                strProd = Me._strProd(i)

                If dDescontoOutros > 0 Then
                    dPerAux = CDec(objAUX.FormatDec((strProd.dVlrLiquido * 100 / dVlrMerc), 2, True))
                    strProd.dVlrOutros = Convert.ToDecimal(objAUX.FormatDec(((dDescontoOutros * dPerAux) / 100), ProPublicas.iCasasVlr, True))
                    ' Running totals of the shares already handed out let the last item absorb the
                    ' rounding difference.
                    dAux += strProd.dVlrOutros
                Else
                    strProd.dVlrOutros = Convert.ToDecimal("0,00")
                End If

                If dFrete > 0 Then
                    dPerAux = CDec(objAUX.FormatDec((strProd.dVlrLiquido * 100 / dVlrMerc), 2, True))
                    strProd.dVlrFrete = Convert.ToDecimal(objAUX.FormatDec(((dFrete * dPerAux) / 100), ProPublicas.iCasasVlr, True))
                    dFreteAux += strProd.dVlrFrete
                Else
                    strProd.dVlrFrete = Convert.ToDecimal("0,00")
                End If

                If strProd.dVlrMVA = 0 Then
                    strProd.dVlrMVA = Convert.ToDecimal("0,00")
                End If

                ' The adjustment runs after the last item's own share has been added, so the item
                ' totals always end exactly equal to the header values.
                If i = Me._strProd.Count - 1 Then
                    If dDescontoOutros <> dAux Then strProd.dVlrOutros += (dDescontoOutros - dAux)
                    If dFrete <> dFreteAux Then strProd.dVlrFrete += (dFrete - dFreteAux)
                End If
                ' The item is written back to its slot so that the new shares are kept in the
                ' list.
                Me._strProd(i) = strProd

            Next

        Catch ex As Exception
            ' The original message is kept after a prefix, and the error goes up to the caller.
            Throw New Exception("Erro CalculaOutros" & vbCrLf & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Searches _strProd for lines with the code of _drProduto and sets iPosicao to the matched
    ''' index, or -1 when nothing matches. With bXml it only picks a line. Otherwise it merges dqtd
    ''' into the line (dqtd &gt; 0) or clears the line (dqtd = 0), recomputes its values and stores
    ''' it back. dqtd returns the formatted quantity.
    ''' </summary>
    Private Function Encontrou(ByRef dqtd As Decimal, ByRef iPosicao As Integer, ByVal bXml As Boolean, ByVal sCfop As String, ByVal bIgual As Boolean, Optional ByRef sLote As String = "") As Boolean


        Dim sDscLote As String = String.Empty
        Dim dNewQtd As Decimal = 0
        Dim dBase As Decimal = 0
        Dim dNewICMS As Decimal = 0
        Dim txItens As New TextBox
        Dim dtProd As New DataTable
        Dim drProd As DataRow = Nothing
        Dim MudarStrClasse As New Produtos

        Try

            iPosicao = -1
            ' _bCfop is set to True only when the user asks for a new record with a different CFOP
            ' that VerificaCfopB rejects. In that case the search stops with False.
            _bCfop = False

            Encontrou = False

            If Me._strProd.Count > 0 Then

                For i As Integer = 0 To Me._strProd.Count - 1
                    'DEIXAR ASSIM 
                    If Trim(Me._drProduto("cod_produto")) = Trim(Me._strProd(i).sCodProd) Then
                        iPosicao = i
                        If bXml Then
                            ' In the XML path a line with quantity is accepted only if its CFOP
                            ' matches and, when a lot is given, its lot matches too. A line with
                            ' zero quantity is always accepted. A code match that passes neither
                            ' test lets the loop go on to later lines with the same code.
                            If Me._strProd(i).dQtaPed > 0 AndAlso sCfop = Me._strProd(i).sNroCFOP Then
                                If sLote <> String.Empty Then
                                    If sLote = Me._strProd(i).sLote Then
                                        Encontrou = True
                                    End If
                                Else
                                    Encontrou = True
                                End If
                                Exit For
                            ElseIf Me._strProd(i).dQtaPed = 0 Then
                                Encontrou = True
                                Exit For
                            End If

                        Else

                            ' The prompt appears only when a positive quantity would be added to a
                            ' line that already has quantity and bIgual is False.
                            If dqtd > 0 _
                                AndAlso Me._strProd(i).dQtaPed > 0 _
                                AndAlso Not bIgual Then
                                If MessageBox.Show(Space(15) & "Produto já Cadastrado." & vbCrLf & "Adicionar Outro Registro Com CFOP Diferente ?", "Atenção", MessageBoxButtons.YesNo,
                                               MessageBoxIcon.Information, MessageBoxDefaultButton.Button1) = DialogResult.Yes Then
                                    Me._frmCfop = New FormCfop001
                                    Me._frmCfop.ShowDialog(Me)
                                    If Trim(Me._frmCfop.CfopTextBox.Text) <> String.Empty Then
                                        _bCfop = Not VerificaCfopB(Trim(Me._drProduto("cod_produto")), Trim(Me._frmCfop.CfopTextBox.Text), -1)
                                    End If
                                End If
                            End If

                            If _bCfop Then
                                Exit For
                            End If

                            ' The columns are created once. In practice the table is filled a
                            ' single time, because the loop always exits at the first code match
                            ' that reaches this path.
                            If dtProd.Columns.Count = 0 Then

                                With dtProd.Columns
                                    .Add("DSC_PRODUTO")
                                    .Add("CFOP")
                                    .Add("CODIGO")
                                    .Add("LOTE")
                                    .Add("POSICAO")
                                End With

                            End If

                            dtProd.Rows.Add(Me._strProd(i).sDscProd, Me._strProd(i).sNroCFOP, Me._strProd(i).sCodProd, Me._strProd(i).sLote, i)

                            ' Lines after the match that share its code (with other CFOPs or lots)
                            ' are gathered so that the user can choose which one to change.
                            For u As Integer = i + 1 To Me._strProd.Count - 1
                                If Trim(Me._drProduto("cod_produto")) = Trim(Me._strProd(u).sCodProd) Then
                                    dtProd.Rows.Add(Me._strProd(u).sDscProd, Me._strProd(u).sNroCFOP, Me._strProd(u).sCodProd, Me._strProd(u).sLote, u)
                                End If
                            Next

                            MudarStrClasse = Me._strProd(i)

                            If dqtd > 0 Then

                                If dtProd.Rows.Count > 1 Then
                                    Me._oBrowser = New Almevik.FormbrowsePrd
                                    drProd = Me._oBrowser.BrowseTable(dtProd, "Produto", "X1", False, False, False, True, True, False, False)
                                    If Not drProd Is Nothing Then
                                        For xx As Integer = 0 To Me._strProd.Count - 1
                                            If Trim(drProd("CODIGO")) = Trim(Me._strProd(xx).sCodProd) AndAlso _
                                                Trim(drProd("CFOP")) = Trim(Me._strProd(xx).sNroCFOP) AndAlso _
                                                Trim(drProd("LOTE")) = Trim(Me._strProd(xx).sLote) Then
                                                ' The chosen row must match code, CFOP and lot. Its
                                                ' POSICAO column then redirects the update to that
                                                ' line.
                                                i = CInt(drProd("POSICAO"))
                                                Exit For
                                            End If
                                        Next
                                    End If

                                End If

                                iPosicao = i
                                MudarStrClasse = Me._strProd(i)
                                ' Example: an existing line with 5 units plus dqtd 3 becomes 8.
                                ' The total goes through Valor with iCasasQtd decimals and is
                                ' copied back into dqtd.
                                dNewQtd = dqtd + Me._strProd(i).dQtaPed
                                txItens.Text = CStr(dNewQtd)
                                Valor(Nothing, txItens, True, ProPublicas.iCasasQtd)
                                dqtd = Convert.ToDecimal(txItens.Text)

                                MudarStrClasse.dQtaPed = Convert.ToDecimal(txItens.Text)
                                ' The base used for the tax figures below is the line's liquid
                                ' value as it stood before this change.
                                dBase = Me._strProd(i).dVlrLiquido
                            ElseIf dqtd = 0 Then

                                If dtProd.Rows.Count > 1 Then
                                    Me._oBrowser = New Almevik.FormbrowsePrd
                                    drProd = Me._oBrowser.BrowseTable(dtProd, "Produto", "X", False, False, False, True, True, False, False)
                                    If Not drProd Is Nothing Then
                                        For r As Integer = 0 To Me._strProd.Count - 1
                                            ' When clearing a line, the choice is matched by code
                                            ' and CFOP only; the lot is not compared.
                                            If Trim(drProd("CODIGO")) = Trim(Me._strProd(r).sCodProd) AndAlso _
                                                Trim(drProd("CFOP")) = Trim(Me._strProd(r).sNroCFOP) Then
                                                i = r
                                                Exit For
                                            End If
                                        Next
                                    End If
                                End If

                                MudarStrClasse = Me._strProd(i)
                                dNewICMS = Me._strProd(i).dVlrLiquido
                                dBase = 0.0
                                dqtd = 0.0

                                ' The chosen line's quantity and all value fields are reset to
                                ' zero and saved right away.
                                MudarStrClasse.dQtaPed = Convert.ToDecimal(objAUX.FormatDec("0,000", ProPublicas.iCasasQtd, True))
                                MudarStrClasse.dVlrBase = Convert.ToDecimal(objAUX.FormatDec("0,000", ProPublicas.iCasasVlr, True))
                                MudarStrClasse.dVlrBaseST = Convert.ToDecimal(objAUX.FormatDec("0,000", ProPublicas.iCasasVlr, True))
                                MudarStrClasse.dVlrICMS = Convert.ToDecimal(objAUX.FormatDec("0,000", ProPublicas.iCasasVlr, True))
                                MudarStrClasse.dVLrIPI = Convert.ToDecimal(objAUX.FormatDec("0,000", ProPublicas.iCasasVlr, True))
                                MudarStrClasse.dVlrLiquido = Convert.ToDecimal(objAUX.FormatDec("0,000", ProPublicas.iCasasVlr, True))
                                MudarStrClasse.dVlrSubst = Convert.ToDecimal(objAUX.FormatDec("0,000", ProPublicas.iCasasVlr, True))

                                Me._strProd(i) = MudarStrClasse

                                ' Any lot table in _dsLote named after the product code is dropped
                                ' together with the cleared quantity.
                                If _dsLote.Tables.Count > 0 Then
                                    If _dsLote.Tables.IndexOf(Me._strProd(i).sCodProd) >= 0 Then
                                        _dsLote.Tables.RemoveAt(_dsLote.Tables.IndexOf(Me._strProd(i).sCodProd))
                                    End If

                                End If

                            End If

                            ' Taxes are recomputed only for a positive base, so a cleared line
                            ' keeps the zeros set above.
                            If dBase > 0 Then

                                If Me._strProd(i).sCodTrib = "T" Then

                                    ' Example: a base of 200.00 with dTributa 18 gives ICMS
                                    ' 36.000. IPI uses the line's dVLrPIPI rate in the same way,
                                    ' and both are formatted to 3 decimals.
                                    dNewICMS = (dBase * Me._strProd(i).dTributa) / 100
                                    MudarStrClasse.dVlrICMS = Convert.ToDecimal(objAUX.FormatDec(dNewICMS, 3, True))

                                    'Ok Deixar Assim
                                    dNewICMS = (dBase * MudarStrClasse.dVLrPIPI) / 100
                                    MudarStrClasse.dVLrIPI = Convert.ToDecimal(objAUX.FormatDec(dNewICMS, 3, True))

                                ElseIf MudarStrClasse.sCodTrib = "F" AndAlso _strNota.dPerSubs > 0 AndAlso MudarStrClasse.dQtaPed > 0 Then

                                    ' For "F" lines, substitution uses the note's dPerSubs rate,
                                    ' and only when the line still has quantity.
                                    dNewICMS = (dBase * _strNota.dPerSubs) / 100
                                    MudarStrClasse.dVlrSubst = Convert.ToDecimal(objAUX.FormatDec(dNewICMS, 3, True))

                                End If

                                MudarStrClasse.dVlrBase = Convert.ToDecimal(objAUX.FormatDec(dBase, ProPublicas.iCasasVlr, True))

                            End If

                            ' The liquid value is set to the base, which is zero on the clearing
                            ' path.
                            MudarStrClasse.dVlrLiquido = Convert.ToDecimal(objAUX.FormatDec(dBase, ProPublicas.iCasasVlr, True))

                            If MudarStrClasse.dQtaPend > 0 Then
                                ' Example: 10 pending and 8 ordered leaves 6 missing. The result
                                ' is formatted to iCasasQtd decimals.
                                MudarStrClasse.dQtaFalta = MudarStrClasse.dQtaPend - MudarStrClasse.dQtaPed
                                MudarStrClasse.dQtaFalta = Convert.ToDecimal(objAUX.FormatDec(MudarStrClasse.dQtaFalta, ProPublicas.iCasasQtd, True))
                            End If

                            ' Stock, cost, price, package and alternative code are refreshed from
                            ' the current product row on every merge.
                            MudarStrClasse.dQtaEst = Me._drProduto("QTA_ESTOQUE")
                            MudarStrClasse.dVlrPMU = Me._drProduto("VALOR_PMU")
                            MudarStrClasse.dVlrVenda = Me._drProduto("VALOR_VENDA")
                            MudarStrClasse.dQtaEmb = Me._drProduto("QTA_EMBALAGEM")
                            MudarStrClasse.sCodAlt = Me._drProduto("COD_ALTERNATIVO").ToString
                            Encontrou = True
                            Me._strProd(i) = MudarStrClasse

                            Exit For

                        End If
                    End If
                Next

            End If

        Catch ex As Exception
            ' Errors are shown here and not rethrown, so the caller receives whatever result had
            ' been set before the failure.
            MessageBox.Show(Me, ex.Message, "Erro Encontrou", _
            MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try

    End Function

    ''' <summary>
    ''' Passes every header field of _strNota to CommandMovimentacao.InserirNota while a progress
    ''' popup is shown. An empty result returns False. Otherwise the result is appended to sAux and
    ''' the function returns True.
    ''' </summary>
    Private Function InsertNota(ByRef sAux As String) As Boolean

        Dim sNroNotaVerProd As String = New String("")
        Dim sNroNota As String = New String("")
        Dim dgRecebNf As New DataGridView

        Try

            ' Any popup still open is closed before a new one is shown, and the Finally block
            ' closes this one again.
            Auxiliar.FechaShow(Me._oMsg)
            Me._oMsg = New FrmShowAlert
            Me._oMsg.lblMSG.Text = "Gravando Arquivo de Nota"
            Me._oMsg.lblMSG.Refresh()
            Me._oMsg.Show(Me)
            Me._oMsg.Refresh()

            InsertNota = True
            sNroNota = String.Empty

            With Me._strNota
                sNroNota = CommandMovimentacao.InserirNota(.sCodLoja, .sCodRel, .sCodFrete, .sDscAdic, .sDscEndTrans, .sDscFantTrans, _
                .sDscInscTrans, .sDscMarcaTrans, .sDscMunicTrans, .sDtaEmissao, .sDtNota, .sDtaVenc, .sFlgSit, .sIdePed, .sKeyEletron, _
                .sKeyValid, .sNroCFOP, .sNroCnpj, .sNroCnpjTrans, .sNroMod, .sNroNota, .sNroSerie, .sNroTrans, .sPlcVeiculo, .dQtaProd, .dQtaItens, _
                .dQtaParcel, .dQtaTrans, .dQtaPesoLiq, .dQtaPesoBruto, .sUfNota, .sUfTrans, .sUfEnd, .dVlrBase, .dVlrBaseR, .dVlrBruto, .dVlrDesc, _
                .dVlrFrete, .dVlrFreteTrans, .dVlrLiq, .dVlrICMS, .dVlrNota, .dVlrOutros, .dVlrParc, .dVlrRepasse, .dVlrSubstcao, .dVlrSubst, .dVlrIsento, _
                .sflgRel, .sCodUser, .dVlrIpi, .dVlrDescTotal, .dVlrFcp)
            End With

            If String.Equals(sNroNota, String.Empty) Then
                InsertNota = False
                Exit Function
            End If

            sAux &= sNroNota

        Catch ERPSql As SqlException
            ' Error 2627 is SQL Server's unique-key violation and is reported as a duplicate note
            ' number. Every SQL error is shown and then rethrown.
            If ERPSql.Number = 2627 Then
                MessageBox.Show(Me, "Numero de Nota já Existente", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Else
                MessageBox.Show(ERPSql.Message, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
            Throw ERPSql
        Catch ex As Exception
            Throw ex
        Finally
            Auxiliar.FechaShow(Me._oMsg)
        End Try

    End Function

    ''' <summary>
    ''' For each item with quantity, appends the text from CommandMovimentacao.InsertNotaProduto
    ''' (plus any kit parts) to a pending buffer. The buffer is moved into sAux at each line whose
    ''' code and lot have not appeared earlier, and the rest is moved at the end. Example: lines
    ''' A/L1, A/L1, B/L2 move the first line's text alone, then the second and third lines' text
    ''' together.
    ''' </summary>
    Private Function InsertProdNota(ByRef sAux As String) As Boolean

        Dim sIniDta As String = New String("")
        Dim sFinDta As String = New String("")
        Dim sNroNota As String = New String("")
        Dim sProduto As String = New String("")
        Dim sCodAlternativo As String = String.Empty
        Dim dtVerifProd As New DataTable
        Dim dtVerProd As New DataTable
        Dim drVerifProd() As DataRow
        Dim bPrim As Boolean = False

        Try

            Call Auxiliar.FechaShow(Me._oMsg)
            Me._oMsg = New FrmShowAlert
            Me._oMsg.lblMSG.Text = "Gravando Produto na Nota..."
            Me._oMsg.lblMSG.Refresh()
            Me._oMsg.Show(Me)
            Me._oMsg.Refresh()

            ' Records the product codes already handled in this run, so later lines with the same
            ' code can be recognised.
            dtVerifProd.Columns.Add("COD_PRODUTO")

            For i As Integer = 0 To Me._strProd.Count - 1

                ' Lines with zero quantity are only logged as an occurrence dated with the
                ' company's billing date. They are never sent and never recorded in dtVerifProd.
                If Me._strProd(i).dQtaPed = 0 Then

                    Registra_Ocor("Produto " & Trim(Me._strProd(i).sCodProd) & " Com Quantidade Zerada!", _
                    Me._oData.DToST(CDate(Publicas.drEmpresa("DTA_FATURAMENTO")), False), ProPublicas.sCodLoja, "G", Me._strNota.sNroNota, ProPublicas.sUser, Nothing)
                    Continue For

                End If

                ' The first 8 characters of sDtNota form the day, which is widened to a whole-day
                ' range for the VerificaPrimeiro query. A shorter date makes Substring throw.
                sIniDta = Me._strNota.sDtNota.Substring(0, 8) & " 00:00:00"
                sFinDta = Me._strNota.sDtNota.Substring(0, 8) & " 23:59:59"

                Me._oComando.CommandText = StringConexao.VerificaPrimeiro(ProPublicas.sCodLoja, Trim(Me._strProd(i).sCodProd), sIniDta, sFinDta)

                dtVerProd = New DataTable
                drVerifProd = dtVerifProd.Select("COD_PRODUTO ='" & Trim(Me._strProd(i).sCodProd) & "'")

                If _oAdo.GenericReadSql(dtVerProd, Me._oComando, "Produto", Nothing, True) AndAlso dtVerProd.Rows.Count > 0 AndAlso dtVerProd.Rows(0)("COD_PRODUTO") Is DBNull.Value Then
                    bPrim = drVerifProd.Length = 0
                End If

                ' bPrim ends up True exactly when this code has not been handled earlier in this
                ' run.
                bPrim = drVerifProd.Length = 0

                Me._oMsg.lblMSG.Refresh()
                Me._oMsg.Refresh()

                sProduto &= CommandMovimentacao.InsertNotaProduto(Me._strProd(i).sNroCnpj, Me._strProd(i).sNroNota, _
                                                          Me._strProd(i).sNroCFOP, Me._strProd(i).sCodProd, Me._strProd(i).dQtaPed, _
                             Me._strProd(i).dVlrItem, Me._strProd(i).dVlrDesc, Me._strProd(i).dVlrBase, _
                             Me._strProd(i).dVlrSubst, Me._strProd(i).dVLrIPI, Me._strProd(i).dTributa, Me._strProd(i).sCodTrib, _
                             Me._strProd(i).sDscProd, Me._strProd(i).sCodUni, Me._strProd(i).sCodSit, Me._strProd(i).dVlrLiquido, _
                             Me._strProd(i).dVlrICMS, Me._strProd(i).dVlrMVA, Me._strProd(i).sCodLoja, Me._strProd(i).sDtNota, _
                             Me._strProd(i).sFlgMov, Me._strProd(i).sIdeSeqFis, Me._strProd(i).dQtaEst, Me._strProd(i).dQtaEstAnt, Me._strProd(i).sFlgOpe, _
                             Me._strProd(i).dVlrPMU, Me._strProd(i).dQtaEmb, Me._strProd(i).sFlgPrim, Me._strProd(i).sFlgControl, _
                             Me._strProd(i).sDscClasfis, Me._strProd(i).sLote, Me._strProd(i).dVlrOutros, Me._strProd(i).dVlrFrete, Me._strProd(i).dVlrBaseRet, Me._strProd(i).dVlrBaseST, Me._strProd(i).dPerFcp, Me._strProd(i).dVlrFCP, Me._strProd(i).dPerReducao)

                ' Lines flagged "S" as kits also pass their code, sequence and quantity to
                ' AdicionarKit, together with the pending buffer.
                If String.Equals(Me._strProd(i).sFlgKit.ToString.ToUpper, "S") Then
                    AdicionarKit(Me._strProd(i).sCodProd, CInt(Me._strProd(i).sIdeSeqFis), Me._strProd(i).dQtaPed, sProduto)
                End If

                ' An empty buffer at this point makes the whole call return False, leaving earlier
                ' text already in sAux.
                If String.Equals(sProduto, String.Empty) = True Then

                    InsertProdNota = False
                    Exit Function

                End If

                Dim bPrimLote As Boolean = False

                ' Earlier lines are compared by exact code and lot, including lines that were
                ' skipped for zero quantity.
                For j As Integer = 0 To i - 1
                    If String.Equals(Me._strProd(j).sCodProd, Me._strProd(i).sCodProd) AndAlso String.Equals(Me._strProd(j).sLote, Me._strProd(i).sLote) Then
                        bPrimLote = True
                        Exit For
                    End If
                Next

                If Not bPrimLote Then
                    sAux &= sProduto
                    sProduto = String.Empty

                    ' The lot is registered through AdicionarLote only for the first line of each
                    ' code-and-lot pair. A failure there ends the call with False.
                    If Not AdicionarLote(New DataTable, True, Trim(Me._strProd(i).sCodProd), False, False, CInt(Trim(Me._strProd(i).sIdeSeqFis)), Trim(Me._strProd(i).sLote)) Then
                        Return False
                    End If

                End If

                dtVerifProd.Rows.Add(New Object() {Me._strProd(i).sCodProd})

            Next

            ' Text still held for repeated code-and-lot lines is moved into sAux here.
            sAux &= sProduto
            Return True

        Catch ex2 As SqlException
            ' SQL errors are rewrapped with their number, line, class and inner message. The popup
            ' is still closed in Finally.
            Throw New Exception("Erro Insert Prod Nota(sql)" & vbCrLf & "Mensagem: " & ex2.Message & vbCrLf _
                                & "Código De Erro: " & CStr(ex2.ErrorCode) & vbCrLf _
                                & "Erro: " & ex2.Errors.ToString & vbCrLf _
                                & "Linha: " & CStr(ex2.LineNumber) & vbCrLf _
                                & "Exceção: " & If(ex2.InnerException Is Nothing, String.Empty, ex2.InnerException.Message) & vbCrLf _
                                & "Class: " & ex2.Class & vbCrLf)
        Catch ex As Exception
            Throw New Exception("Erro Insert Prod Nota" & vbCrLf & ex.Message)
        Finally
            Call Auxiliar.FechaShow(Me._oMsg)
        End Try

    End Function

#End Region

End Class
