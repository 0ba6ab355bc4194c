' Finishes a stock inventory held in the product grid of FormInv001, and also holds the form's
' setup, reset and new-inventory routines. FinalizaInventario walks the grid and turns each
' selected row into SQL text that drops lots, rewrites lots and updates stock. It sends that text
' in batches through _oAdo. GeraNovoInventario builds a single batch that opens a new inventory
' from a table of products. Both share _oCommando, whose connection the Load handler sets, and
' FinalizaInventario reuses the working record _strDados, which IniciaProd clears between
' products. The lot tables in _dsLote are used up during finalization and restored from a copy
' afterwards, and _bGravouItens tells whether every batch was written.
Imports System.Data.SqlClient
Imports System.IO
Imports System.Threading
Imports System.Text
Imports Conexao.ADOSeven
Imports Conexao
Imports Conexao.Util
Imports Almevik.ProPublicas
Imports Auxiliares
Imports Auxiliares.Auxiliar
Imports Auxiliares.Publicas

Partial Public Class FormInv001
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Builds and runs the stock update for every grid row that counts as selected. For each row it
    ''' works out the signed difference between the counted quantity and the system stock, queues
    ''' SQL that clears and rewrites lots and updates stock, and flushes the queued text at each
    ''' batch boundary and once more at the end. _bGravouItens ends True only if every batch ran;
    ''' SQL errors other than deadlocks are shown and swallowed, which leaves it False.
    ''' </summary>
    Private Sub FinalizaInventario()
        Dim oCmdSelect As New GenericCommand
        Dim dsTmp As New DataSet
        Dim dtTmp As New DataTable
        Dim strLote As strLote
        ' Collects the SQL statements of the current batch; the text still holds @-named
        ' placeholders, which are replaced by quoted literals just before execution.
        Dim sbApoio As New StringBuilder()
        Dim dEstAtu As Decimal
        Dim dEstNovo As Decimal
        Dim dResto As Decimal
        Dim bTemLote As Boolean

        ' Records that the lot delete for the current product is already queued, so a matching lot
        ' table below does not queue it a second time.
        Dim bApagaLote As Boolean
        Dim sFlgCtrlProduto As String
        Dim sNumProdUpdate As String
        Dim iNumService As Integer

        Try

            ' Any open alert is closed first, because progress is shown on MsgLabel while the loop
            ' runs.
            FechaShowAndNull(Me._oMsg)
            MsgLabel.Visible = True
            Mensagem("Iniciando Atualização de Produtos...")

            ' Optional trace: only when a c:\dsv folder exists, a start time is written to
            ' inventario.txt, replacing the previous run; the row count and the end time are
            ' appended later.
            If Directory.Exists("c:\dsv") Then
                File.WriteAllText("c:\dsv\inventario.txt", "[INICIO]: " & Date.Now.ToString("dd/MM/yyyy HH:mm:ss") & vbCrLf)
            End If

            ' Batch size: starts as 50 and is passed to VarIni for the ENVIO key of the INVENTARIO
            ' section of online.ini in the current directory; any text that does not parse as an
            ' integer falls back to 50.
            sNumProdUpdate = "50"
            objINI.VarIni("INVENTARIO", "ENVIO", sNumProdUpdate, CurDir() & "\online.ini", "RW")

            If Not Integer.TryParse(sNumProdUpdate, iNumService) Then
                iNumService = 50
            End If


            IniciaProd()
            ' The loop removes the lot tables it uses from _dsLote, so a copy is kept here and put
            ' back in Finally, leaving _dsLote whole after every run, failed or not.
            dsTmp = _dsLote.Copy()
            _bGravouItens = False


            ' Chooses the quantity column used both for the difference and for the informed stock:
            ' QTD_FINAL when _bDiferenca is set, otherwise QTD_INFORMADA; the name is then used
            ' directly as a cell key.
            If _bDiferenca Then
                sFlgCtrlProduto = "QTD_FINAL"
            Else
                sFlgCtrlProduto = "QTD_INFORMADA"
            End If

            _oCommando.CommandText = String.Empty
            _oCommando.Parameters.Clear()

            oCmdSelect.Connection = GenericCommand.GenericConnection
            oCmdSelect.CommandText = String.Empty
            oCmdSelect.Parameters.Clear()

            ' These parameters serve only the lot lookup run through oCmdSelect; the batched
            ' update text gets the same values spliced in as literals instead.
            oCmdSelect.Parameters.AddWithValue("@NROINVENTARIO", CatalogoTextBox.Text.Trim())
            oCmdSelect.Parameters.AddWithValue("@NROMOVIMENTACAO", CatalogoTextBox.Text.Trim())
            oCmdSelect.Parameters.AddWithValue("@CODLOJA", _sCodLoja)
            oCmdSelect.Parameters.AddWithValue("@CODUSUARIO", Almevik.ProPublicas.sUser)
            oCmdSelect.Parameters.AddWithValue("@DTAMOVIMENTACAO", _sDataMov)
            Mensagem("Verificando Produtos !")
            If Directory.Exists("c:\dsv") Then
                File.AppendAllText("c:\dsv\inventario.txt", vbTab & ": " & ProdutoDataGridView.Rows.Count.ToString() & vbCrLf)
            End If
            For iX1 As Integer = 0 To ProdutoDataGridView.Rows.Count - 1

                bTemLote = False
                bApagaLote = False
                dEstAtu = 0D : dEstNovo = 0D
                Mensagem("Verificando Produtos " & (iX1 + 1) & " de " & ProdutoDataGridView.Rows.Count)

                ' A row is processed when its SEL checkbox is visible and ticked, or when the
                ' checkbox is hidden, in which case the row is always taken.
                If (ProdutoDataGridView.Rows(iX1).Cells(Colunas.SEL).Visible AndAlso CBool(ProdutoDataGridView.Rows(iX1).Cells(Colunas.SEL).Value)) OrElse ProdutoDataGridView.Rows(iX1).Cells(Colunas.SEL).Visible = False Then
                    With _strDados
                        .sCodProd = ProdutoDataGridView.Rows(iX1).Cells(Colunas.COD_PRODUTO).Value.trim()
                        ' Difference = counted quantity minus system stock. Counted 7 against
                        ' stock 10 gives -3, so the flag becomes S and dEstAtu becomes 3; counted
                        ' 12 against 10 gives E with 2; a zero difference also gets E.
                        dEstAtu = Convert.ToDecimal(ProdutoDataGridView.Rows(iX1).Cells(sFlgCtrlProduto).Value) - Convert.ToDecimal(ProdutoDataGridView.Rows(iX1).Cells(Colunas.QTD_ESTOQUE).Value)

                        If dEstAtu < 0 Then
                            .sFlgOpe = "S"
                            dEstAtu = dEstAtu * (-1)
                        Else
                            .sFlgOpe = "E"
                        End If

                        ' The product's existing lots are dropped when the stock changes or when
                        ' the counted value is zero or negative.
                        If dEstAtu <> 0D OrElse ProdutoDataGridView.Rows(iX1).Cells(sFlgCtrlProduto).Value <= 0 Then
                            sbApoio.AppendLine(SQLCommandClass.ExcluiLote(.sCodProd, _sCodLoja))
                            bApagaLote = True
                        End If

                        ' Looks for a lot table whose name, with hyphens removed, equals the
                        ' product code; its rows are the lots to write back for this product.
                        If _dsLote.Tables.Count > 0 Then
                            For iX2 As Integer = 0 To _dsLote.Tables.Count - 1
                                If .sCodProd = _dsLote.Tables(iX2).TableName.ToString.Replace("-", "") Then
                                    bTemLote = True

                                    If Not bApagaLote Then
                                        sbApoio.AppendLine(SQLCommandClass.ExcluiLote(.sCodProd, _sCodLoja))
                                    End If

                                    ' Each lot row becomes one AtualizaLote statement with mode A;
                                    ' the manufacture and expiry dates pass through _oData.CToS
                                    ' first, and QTD must convert to Decimal.
                                    For iX3 As Integer = 0 To _dsLote.Tables(iX2).Rows.Count - 1
                                        IniciaLote(strLote)
                                        strLote.sCodProd = _strDados.sCodProd
                                        strLote.sDtaFab = _oData.CToS(_dsLote.Tables(iX2).Rows(iX3)("FABRICACAO").ToString())
                                        strLote.sDtaVen = _oData.CToS(_dsLote.Tables(iX2).Rows(iX3)("VENCIMENTO").ToString())
                                        strLote.dQtaLote = Convert.ToDecimal(_dsLote.Tables(iX2).Rows(iX3)("QTD"))
                                        strLote.sNroLote = _dsLote.Tables(iX2).Rows(iX3)("LOTE").ToString()

                                        sbApoio.AppendLine(SQLCommandClass.AtualizaLote(strLote.sCodProd, strLote.sDtaFab, strLote.sDtaVen, strLote.dQtaLote, strLote.sNroLote, "A"))
                                    Next

                                    ' The matched table is removed so it cannot match again, and
                                    ' the loop exits at once, so the indexes that shift after
                                    ' RemoveAt are never read.
                                    _dsLote.Tables.RemoveAt(iX2)

                                    Exit For
                                End If
                            Next
                        End If


                        ' Copies the row into _strDados; numeric cells must convert with CDec or
                        ' CInt and string cells must not be null, or the exception ends the whole
                        ' run.
                        With ProdutoDataGridView.Rows(iX1)

                            _strDados.sDscProd = .Cells(Colunas.DSC_PRODUTO).Value.ToString().Trim()
                            _strDados.iIdeSeq = CInt(.Cells(Colunas.NRO_SEQ).Value)
                            _strDados.dDemInf = CDec(.Cells(Colunas.QTA_DEMANDA_INFORMADA).Value)
                            _strDados.dEstMin = CDec(.Cells(Colunas.QTD_ESTOQUE_MINIMO).Value)
                            _strDados.dEsqInf = CDec(.Cells(sFlgCtrlProduto).Value)
                            _strDados.dEstAnt = CDec(.Cells(Colunas.QTD_ESTOQUE).Value)
                            _strDados.dEstInv = CDec(.Cells(Colunas.QTD_ESTOQUE_ANT).Value)
                            _strDados.dVlrItem = CDec(.Cells(Colunas.VLR_VENDA).Value)
                            ' The unit price is clamped to plus or minus 99999999.9999 before it
                            ' is used.
                            If _strDados.dVlrItem > 99999999.9999# Then
                                _strDados.dVlrItem = 99999999.9999D
                            ElseIf _strDados.dVlrItem < -99999999.9999# Then
                                _strDados.dVlrItem = -99999999.9999D
                            End If
                            _strDados.dVlrPmu = CDec(.Cells(Colunas.VLR_PMU).Value)
                            _strDados.dVlrCmp = CDec(.Cells(Colunas.VLR_COMPRA).Value)
                            _strDados.dQtdEmb = CDec(.Cells(Colunas.QTD_EMBALAGEM).Value)
                            _strDados.sClafis = .Cells(Colunas.DSC_CLASSIFICACAO).Value.ToString.Trim
                            _strDados.sNroCfop = .Cells(Colunas.IDE_CFOP).Value.ToString.Trim
                            _strDados.dVlrIpi = CDec(.Cells(Colunas.VLR_IPI).Value)
                            _strDados.sCodTri = .Cells(Colunas.COD_TRIBUTACAO).Value.ToString().Trim()
                            _strDados.sCodUni = .Cells(Colunas.COD_UNIDADE).Value.ToString.Trim()
                            _strDados.sCodSit = .Cells(Colunas.COD_SITUACAO).Value.ToString().Trim()
                            _strDados.dPertri = CDec(.Cells(Colunas.PER_TRIBUTACAO).Value)
                            _strDados.dPerSit = CDec(.Cells(Colunas.PER_SITUACAO).Value)
                            _strDados.sCodMva = .Cells(Colunas.COD_MVA).Value.ToString().Trim()
                            _strDados.sCodOrigem = .Cells(Colunas.COD_ORIGEM).Value.ToString().Trim()
                            _strDados.sCodPis = .Cells(Colunas.COD_PIS).Value.ToString().Trim()
                            _strDados.sCodCfs = .Cells(Colunas.COD_COFINS).Value.ToString().Trim()
                            _strDados.sFlgPis = .Cells(Colunas.FLG_PIS).Value.ToString().Trim()
                            _strDados.sFlgCfs = .Cells(Colunas.FLG_COFINS).Value.ToString().Trim()
                            _strDados.sFlgCtrl = .Cells(Colunas.FLG_CONTROLE).Value.ToString().Trim()
                            ' Line value = unit price times the absolute difference, clamped to
                            ' the same range; a price of 2.50 with a difference of 4 gives 10.00.
                            _strDados.dVlrLiq = _strDados.dVlrItem * dEstAtu
                            If _strDados.dVlrLiq > 99999999.9999# Then
                                _strDados.dVlrLiq = 99999999.9999D
                            ElseIf _strDados.dVlrLiq < -99999999.9999# Then
                                _strDados.dVlrLiq = -99999999.9999D
                            End If
                        End With


                        ' Lots are reconciled only when the first row of _dtInvPrd has
                        ' FLG_FECHAMENTO_PRODUTO = N, so _dtInvPrd must hold at least one row.
                        If _dtInvPrd.Rows(0)("FLG_FECHAMENTO_PRODUTO").ToString.Trim = "N" Then
                            ' When lots were just rewritten from _dsLote, or the counted stock is
                            ' zero, DeleteLotePrd is queued and the stored lots are not
                            ' reconciled.
                            If bTemLote OrElse _strDados.dEsqInf = 0 Then
                                sbApoio.AppendLine(SQLCommandClass.DeleteLotePrd(.sCodProd))
                            Else
                                dtTmp = New DataTable
                                oCmdSelect.CommandText = SQLCommandClass.SelectLotePrd(.sCodProd, True)
                                ' Otherwise the product's stored lots are read and SOMA in the
                                ' first row is compared with the counted stock; when the read
                                ' returns False, no lot statement is queued.
                                If THGenericReadSql(dtTmp, oCmdSelect, "TB_LOTE", Nothing, True) Then
                                    If dtTmp.Rows(0)("SOMA") = _strDados.dEsqInf Then
                                        sbApoio.AppendLine(SQLCommandClass.UpdateLotePrd(.sCodProd))
                                    Else
                                        ' The surplus is taken out of the lots one by one, in the
                                        ' order returned. Example: SOMA 30 and counted 18 leave 12
                                        ' to remove; lots of 5, 10 and 15 give 5 set to 0 (7
                                        ' left), then 10 - 7 = 3, and the loop stops with the
                                        ' third lot untouched.
                                        dEstNovo = dtTmp.Rows(0)("SOMA") - _strDados.dEsqInf
                                        ' A negative surplus, where the lots hold less than was
                                        ' counted, is handled like an exact match, through
                                        ' UpdateLotePrd.
                                        If dEstNovo < 0 Then
                                            sbApoio.AppendLine(SQLCommandClass.UpdateLotePrd(.sCodProd))
                                        Else
                                            For i4 = 0 To dtTmp.Rows.Count - 1
                                                If dtTmp.Rows(i4)("QTD") > dEstNovo Then
                                                    dResto = dtTmp.Rows(i4)("QTD") - dEstNovo
                                                    sbApoio.AppendLine(SQLCommandClass.UpdateLoteQtdPrd(.sCodProd, dResto, dtTmp.Rows(i4)("LOTE").ToString().Trim()))
                                                    dEstNovo = 0D
                                                Else
                                                    dEstNovo = dEstNovo - dtTmp.Rows(i4)("QTD")
                                                    sbApoio.AppendLine(SQLCommandClass.UpdateLoteQtdPrd(.sCodProd, 0D, dtTmp.Rows(i4)("LOTE").ToString().Trim()))
                                                End If

                                                If dEstNovo = 0D Then Exit For
                                            Next
                                        End If
                                    End If
                                End If
                            End If
                        End If

                        ' Every processed row ends with one stock update that carries the absolute
                        ' difference, the S or E flag and the current _iPage.
                        sbApoio.AppendLine(
                            SQLCommandClass.UpDateEstoque(
                                .sCodProd, .sDscProd, .dDemInf, .dEstMin, CStr(.iIdeSeq), .dEsqInf, .dEstAnt, .dVlrItem, .dVlrPmu,
                                .dVlrCmp, .dQtdEmb, .sClafis, .sNroCfop, .dVlrIpi, .sCodTri, .sCodUni, .sCodSit, .dPertri, .dPerSit,
                                .sCodMva, dEstAtu, .sCodOrigem, .sCodPis, .sCodCfs, .sFlgPis, .sFlgCfs, .sFlgOpe, _iPage,
                                .sFlgCtrl, .dEstInv, .dVlrLiq)
                            )

                        ' Clears _strDados for the next product; sCodProd, sFlgCtrl, dEstInv and
                        ' dVlrLiq are not cleared here but are overwritten for each processed row.
                        IniciaProd()
                    End With
                End If

                ' Flush point, checked for every row whether selected or not. With a size of 50,
                ' rows 0 to 50 go in the first batch and rows 51 to 100 in the next.
                If iX1 > 0 AndAlso iX1 Mod iNumService = 0 Then
                    If sbApoio.ToString() <> String.Empty Then
                        Mensagem("Gravando Produtos " & (iX1 + 1) & " de " & ProdutoDataGridView.Rows.Count)
                        ' Placeholders are swapped for literals with single quotes doubled, so the
                        ' batch runs as plain text and _oCommando carries no parameters.
                        _oCommando.CommandText =
                            sbApoio.ToString().Replace("@CODLOJA", "'" & Replace(_sCodLoja, "'", "''") & "'").Replace("@NROINVENTARIO", "'" & Replace(CatalogoTextBox.Text.Trim(), "'", "''") & "'").
                                    Replace("@NROMOVIMENTACAO", "'" & Replace(CatalogoTextBox.Text.Trim(), "'", "''") & "'").Replace("@CODUSUARIO", "'" & Replace(Almevik.ProPublicas.sUser, "'", "''") & "'").
                                    Replace("@DTAMOVIMENTACAO", "'" & Replace(_sDataMov, "'", "''") & "'")

                        ' A False result ends the run through the general Catch, which wraps the
                        ' message again.
                        If Not _oAdo.THGenericExecSqlNonQuery(_oCommando, False, False, False, False) Then
                            Throw New Exception(
                                "FinalizaInventario" & Space(1) & "-" & Space(1) & "Ocorreu Um Erro ao Atualizar Produtos")
                        End If

                        ' Cleared only after a successful execution, so a failed batch's text
                        ' stays in sbApoio until the method exits.
                        sbApoio.Clear()
                        _oCommando.CommandText = String.Empty
                    End If
                End If
            Next
            ' Sends whatever was queued after the last flush point.
            If sbApoio.ToString() <> String.Empty Then
                Mensagem("Gravando Produtos " & ProdutoDataGridView.Rows.Count & " de " & ProdutoDataGridView.Rows.Count)
                    _oCommando.CommandText =
                    sbApoio.ToString().Replace("@CODLOJA", "'" & Replace(_sCodLoja, "'", "''") & "'").Replace("@NROINVENTARIO", "'" & Replace(CatalogoTextBox.Text.Trim(), "'", "''") & "'").
                                    Replace("@NROMOVIMENTACAO", "'" & Replace(CatalogoTextBox.Text.Trim(), "'", "''") & "'").Replace("@CODUSUARIO", "'" & Replace(Almevik.ProPublicas.sUser, "'", "''") & "'").
                                    Replace("@DTAMOVIMENTACAO", "'" & Replace(_sDataMov, "'", "''") & "'")

                    If Not _oAdo.THGenericExecSqlNonQuery(_oCommando, False, False, False, False) Then
                        Throw New Exception(
                            "FinalizaInventario" & Space(1) & "-" & Space(1) & "Ocorreu Um Erro ao Atualizar Produtos")
                    End If

                    sbApoio.Clear()
                    _oCommando.CommandText = String.Empty
            End If

            ' Reached only when every batch succeeded.
            _bGravouItens = True

        Catch ex As SqlException
            ' SQL Server error 1205 marks this session as a deadlock victim and is reported as
            ' another finalization in progress; other SQL errors are shown here, and the method
            ' returns normally.
            If ex.Number = 1205 Then
                Throw New Exception(
                    "FinalizaInventario" & _
                    Space(1) & "-" & Space(1) & _
                    "Processo de Atualização Do Inventário em Andamento !" & vbCrLf & _
                    "Aguarde Finalização e Tente Novamente !"
                )
            End If
            MessageBox.Show(ex.Message)
            Exit Sub
        Catch ex As ThreadAbortException
            Exit Sub
        Catch ex As Exception
            ' Any other error, including a failed batch, is rethrown with the method name
            ' prefixed.
            Throw New Exception("FinalizaInventario " & vbCrLf & ex.Message)
        Finally
            FechaShowAndNull(_oMsg)
            MsgLabel.Visible = False
            ' Restores the lot tables removed during the loop from the copy taken at the start.
            _dsLote = dsTmp.Copy()
            If Directory.Exists("c:\dsv") Then
                File.AppendAllText("c:\dsv\inventario.txt", "[FIM]   : " & Date.Now.ToString("dd/MM/yyyy HH:mm:ss") & vbCrLf & vbCrLf)
            End If
        End Try
    End Sub


    ''' <summary>
    ''' Prepares the form once: sets the shared command's connection, saves the manual flag, enables
    ''' double buffering on the grid, fills the combo boxes and sets the defaults.
    ''' </summary>
    Private Sub FormInv001_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' GeraNovoInventario and FinalizaInventario both run their SQL on _oCommando, so its
            ' connection must be set here first.
            _oCommando.Connection = GenericCommand.GenericConnection
            ' Keeps the starting value of _bManual so IniciaTela can restore it.
            _bBkpManual = _bManual
            ' DoubleBuffered is not public on Control, so it is set through reflection to cut grid
            ' repaint flicker.
            ProdutoDataGridView.GetType().
                GetProperty("DoubleBuffered", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).
                SetValue(ProdutoDataGridView, True, Nothing)

            PreencheCombo()
            AtivaCampos(_bFechaInv)

            ' Defaults: order A, and _bDiferenca False, so finalization reads QTD_INFORMADA until
            ' the flag is changed.
            _sOrder = "A"
            _bDiferenca = False

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormInv001_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' Puts the cursor in the catalog box once the form is visible.
    ''' </summary>
    Private Sub FormInv001_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Try
            CatalogoTextBox.Select()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "FormInv001_Shown", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try
    End Sub


    ''' <summary>
    ''' Creates a new inventory from dtReg. It takes a number from PegaNroInv, queues a header
    ''' update followed by one product insert per row (sequence X+1, page 1), and runs it all as one
    ''' command. The result is True only when that execution succeeds; an empty number, an empty
    ''' table or any error gives False.
    ''' </summary>
    Private Function GeraNovoInventario(dtReg As DataTable) As Boolean
        Dim sbSql As New StringBuilder
        Dim dQtdTot As Decimal
        Dim dVlrTot As Decimal
        ' Holds the total stock value sent as @VLRESTOQUE.
        Dim sVlrTot As Decimal
        Dim sDtaImp As String


        Try
            ' Cleared at the start so _sImprimir is set only when the insert is attempted.
            _sImprimir = String.Empty
            GeraNovoInventario = False

            _oMsg = New FrmShowAlert
            _oMsg.lblMSG.Text = "Aguarde... "
            _oMsg.Show(Me)
            _oMsg.Refresh()
            _oMsg.lblMSG.Refresh()

            ' An empty number returns False without a message; the alert is still closed in
            ' Finally.
            _sNroInv = PegaNroInv()
            If _sNroInv = String.Empty Then Exit Function
            sbSql.AppendLine(SQLCommandClass.UpdateCabInventario())

            sVlrTot = 0.0
            For X = 0 To dtReg.Rows.Count - 1
                With dtReg.Rows(X)
                    _strDado.sCodProd = .Item("COD_PRODUTO").ToString()
                    _strDado.sDscProd = .Item("DSC_PRODUTO").ToString()
                    _strDado.iNroSeq = X + 1
                    _strDado.dQtdEstMin = Convert.ToDecimal(.Item("QTA_ESTOQUE_MINIMO"))
                    _strDado.dQtdEst = Convert.ToDecimal(.Item("QTA_ESTOQUE"))
                    _strDado.iPage = 1
                End With

                dQtdTot = CDec(dtReg.Rows(X).Item("QTA_ESTOQUE"))
                dVlrTot = CDec(dtReg.Rows(X).Item("VALOR_COMPRA"))
                ' Running total of stock times purchase price; 3 units at 4.00 plus 2 units at
                ' 1.50 gives 15.00.
                sVlrTot = sVlrTot + (dQtdTot * dVlrTot)

                With _strDado
                    sbSql.AppendLine(SQLCommandClass.InsertProdInventario(.sCodProd, .sDscProd, .dQtdEst, .iNroSeq, .dQtdEstMin, .iPage))
                End With

            Next

            ' With no inserts appended, the text equals the header statement alone. This check
            ' also returns before dtReg.Rows(0) is read below, which would fail on an empty table.
            If sbSql.ToString().Trim() = SQLCommandClass.UpdateCabInventario Then
                MessageBox.Show(
                    Me,
                    "Não há Produtos com Divergência para Redigitação !" & vbCrLf &
                    "Por Favor Gere um Novo Catálogo",
                    "Atenção",
                    MessageBoxButtons.OK,
                    MessageBoxIcon.Information
                )
                Exit Function
            End If

            _oCommando.CommandText = sbSql.ToString().Trim
            sDtaImp = _oData.DToST(PegaData(), False)
            ' The inventory type and the typing code are taken from the first row only and applied
            ' to the whole inventory.
            _sImprimir = dtReg.Rows(0)("TIP_INVENTARIO").ToString().Trim()
            ' Here the placeholders are real parameters, cleared first so none are left over from
            ' an earlier use of the shared command.
            With _oCommando.Parameters
                .Clear()
                .AddWithValue("@NROINVENTARIO", _sNroInv)
                .AddWithValue("@STATUSINVENTARIO", "A")
                .AddWithValue("@STATUSINVENTARIOPRODUTO", "A")
                .AddWithValue("@TIPINVENTARIO", _sImprimir)
                .AddWithValue("@DTAMOVIMENTACAO", sDtaImp)
                .AddWithValue("@CODUSUARIO", Almevik.ProPublicas.sUser)
                .AddWithValue("@VLRESTOQUE", sVlrTot)
                .AddWithValue("@VLRINFORMADO", 0D)
                .AddWithValue("@CODLOJA", _sCodLoja)
                .AddWithValue("@CODTIPODIGITACAO", dtReg.Rows(0)("COD_TIPO_DIGITACAO"))
                .AddWithValue("@QTDINFORMADO", 0)
                ' The execution result becomes the return value and drives the failure message
                ' below.
                GeraNovoInventario = THGenericExecSqlNonQuery(_oCommando, True, False, False)
            End With

            If Not GeraNovoInventario Then
                MessageBox.Show(
                   Me,
                   "Não foi Possível Gerar Inventário !" & vbCrLf &
                   "Por Favor Entre em Contato com seu Suporte",
                   "Atenção",
                   MessageBoxButtons.OK,
                   MessageBoxIcon.Information
               )
                Exit Function
            End If


        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro GeraNovoInventario", MessageBoxButtons.OK, MessageBoxIcon.Error)
            GeraNovoInventario = False
        Finally
            FechaShowAndNull(_oMsg)
        End Try

    End Function

    ''' <summary>
    ''' Does nothing while TimerBkp is enabled. Otherwise it starts Backup on a new background
    ''' thread when the previous thread is no longer alive, then enables the timer; a background
    ''' thread does not keep the process running at exit.
    ''' </summary>
    Private Sub IniciarTimer()
        Try
            If TimerBkp.Enabled Then Exit Sub

            ' A finished thread cannot be restarted, so a new one is created; _thBackup must
            ' already refer to a Thread for IsAlive to be read.
            If Not _thBackup.IsAlive() Then
                _thBackup = New Thread(AddressOf Backup)
                _thBackup.IsBackground = True
                _thBackup.Start()
            End If

            TimerBkp.Enabled = True
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro IniciarTimer", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Returns the form to its waiting state: buttons off, fields cleared, only the catalog box and
    ''' F9 enabled, and _bManual restored to the value saved at load.
    ''' </summary>
    Private Sub IniciaTela()
        Try
            StatusBotoes(False)
            LimpaTela()

            CodProdutoTextBox.Enabled = False
            AtalhoLabel.ForeColor = Color.Black
            F9Button.Enabled = True

            PaginaComboBox.Enabled = False
            PaginaComboBox.Text = String.Empty

            CatalogoTextBox.Enabled = True
            CatalogoTextBox.Select()
            ExcluirButton.Visible = False

            _bManual = _bBkpManual

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro IniciaTela", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Sets empty dates, a zero quantity and an empty lot number on the strLote passed in; sCodProd
    ''' is left as is, and the caller assigns it right after.
    ''' </summary>
    Private Sub IniciaLote(strLote As strLote)
        Try
            With strLote
                .sDtaFab = String.Empty
                .sDtaVen = String.Empty
                .dQtaLote = 0D
                .sNroLote = String.Empty
            End With
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro IniciaLote", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try
    End Sub

    ''' <summary>
    ''' Zeros the numeric fields of _strDados and empties its text fields before and between
    ''' products, so values from one grid row do not reach the next.
    ''' </summary>
    Private Sub IniciaProd()
        Try
            With _strDados
                .dEstMin = 0D
                .iIdeSeq = 0
                .dEsqInf = 0D
                .dEstAnt = 0D
                .dVlrItem = 0D
                .dVlrPmu = 0D
                .dVlrCmp = 0D
                .dQtdEmb = 0D
                .dVlrIpi = 0D
                .dPertri = 0D
                .dPerSit = 0D
                .dDemInf = 0D

                .sDscProd = String.Empty
                .sCodMva = String.Empty
                .sClafis = String.Empty
                .sNroCfop = String.Empty
                .sCodTri = String.Empty
                .sCodUni = String.Empty
                .sCodSit = String.Empty
                .sCodPis = String.Empty
                .sCodCfs = String.Empty
                .sFlgPis = String.Empty
                .sFlgCfs = String.Empty
                .sFlgOpe = String.Empty
                .sCodOrigem = String.Empty
            End With
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro IniciaProd", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try
    End Sub

End Class
