' Finalizes an inventory count and supports the form's other inventory steps. FinalizaInventario
' walks the product grid, works out the difference between the counted quantity and the previous
' stock, and builds SQL text that deletes, rewrites or trims lot records and updates stock. It
' runs that text in batches through the shared _oCommando. The other methods handle form setup,
' generating a recount inventory for divergent products, starting the backup thread, resetting the
' screen and the per-product structure _strDados, and reading inventory products. _dsLote is
' snapshotted at the start of finalization and restored in Finally, because the loop removes
' tables from it as lots are consumed.
Imports System.Data.SqlClient
Imports Conexao
Imports Conexao.GenericCommand
Imports Auxiliares.Auxiliar
Imports Auxiliares.Publicas
Imports Almevik.ProPublicas
Imports System.Threading


Partial Public Class FormInv002
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Accumulates SQL for every eligible grid row in strSql and sends it each nNumLinhas rows,
    ''' then sends the remainder after the loop. _bGravouItens ends True only when every batch has
    ''' executed. A SqlException other than 1205 and a ThreadAbortException are not rethrown, so
    ''' callers must check _bGravouItens rather than rely on an exception.
    ''' </summary>
    Private Sub FinalizaInventario()
        Dim dvlrestoque As Decimal = 0
        Dim dSobraLote As Decimal = 0
        Dim dSobraQtdLote As Decimal = 0
        Dim strLote As strLote = New strLote
        Dim bRegNovoLote As Boolean = False
        Dim bExluiLote As Boolean = False
        Dim sCampo As String = New String(String.Empty)
        Dim sConfig As String = New String(String.Empty)
        Dim oComm As New GenericCommand
        Dim _dtConsulta As New DataTable
        Dim ds As New DataSet
        Dim strSql As New Text.StringBuilder

        Try
            ' sConfig is seeded with "50" before VarIni for INVENTARIO/ENVIO in online.ini. If the
            ' resulting text is not an integer, the batch size falls back to 50.
            sConfig = "50"
            objINI.VarIni("INVENTARIO", "ENVIO", sConfig, String.Concat(CurDir, "\online.ini"), "RW")
            Dim nNumLinhas As Integer
            If objAUX.TestNumeroInt(sConfig) Then
                nNumLinhas = CType(sConfig, Integer)
            Else
                nNumLinhas = 50
            End If

            ' Snapshot of the lot tables. The loop below removes each matched table from _dsLote,
            ' and Finally copies this snapshot back so a failed or repeated run still sees every
            ' lot.
            ds = _dsLote.Copy


            FechaShowAndNull(_oMsg)
            ' Reset first so a failure anywhere below leaves the flag False.
            _bGravouItens = False
            oComm.Connection = GenericConnection
            MsgLabel.Visible = True
            Mensagem("Iniciando Atualização de Produtos...")

            _oCommando.CommandText = String.Empty
            With _oCommando.Parameters
                .Clear()
                .AddWithValue("@NROINVENTARIO", CatalogoTextBox.Text.Trim)
                .AddWithValue("@NROMOVIMENTACAO", CatalogoTextBox.Text.Trim)
                .AddWithValue("@CODLOJA", _sCodLoja)
                .AddWithValue("@CODUSUARIO", sUser)
                .AddWithValue("@DTAMOVIMENTACAO", _sDataMov)
            End With
            ' oComm is used only for the lot reads below and gets the same parameter set as the
            ' batched command.
            oComm.Parameters = _oCommando.Parameters
            ' _bDiferenca chooses which grid column is treated as the counted quantity for the
            ' difference, the lot checks and the stock update.
            If _bDiferenca Then
                sCampo = "QTD_FINAL"
            Else
                sCampo = "QTD_INFORMADA"
            End If

            IniciaProd()

            _oCommando.CommandText = String.Empty

            Mensagem("Verificando Produtos !")

            ' bRegNovoLote, bExluiLote, dvlrestoque and dSobraLote are per-row state and are reset
            ' at the top of each pass.
            For intCont As Integer = 0 To ProdutoDataGridView.Rows.Count - 1
                bRegNovoLote = False
                bExluiLote = False
                dvlrestoque = 0
                dSobraLote = 0

                ' Progress is refreshed every fifth row. Indexes 0, 5 and 10 show "1 de N", "6 de
                ' N" and "11 de N".
                If intCont Mod 5 = 0 Then
                    Mensagem(String.Concat("Verificando Produtos ", intCont + 1, " de ", ProdutoDataGridView.Rows.Count))
                End If


                ' When column 36 is visible it acts as a selection checkbox and only checked rows
                ' are processed. When it is hidden, every row is processed.
                If (ProdutoDataGridView.Rows(intCont).Cells(36).Visible AndAlso (CBool(ProdutoDataGridView.Rows(intCont).Cells(36).Value))) OrElse (Not ProdutoDataGridView.Rows(intCont).Cells(36).Visible) Then
                    With _strDados
                        .sCodProd = ProdutoDataGridView.Rows(intCont).Cells(0).Value.trim
                        ' The difference is the counted column minus column 35, the previous
                        ' stock. Counted 8 against 10 gives -2, which becomes exit "S" with
                        ' quantity 2. Counted 12 gives entry "E" with 2.
                        dvlrestoque = Convert.ToDecimal(ProdutoDataGridView.Rows(intCont).Cells(sCampo).Value) - Convert.ToDecimal(ProdutoDataGridView.Rows(intCont).Cells(35).Value)

                        If dvlrestoque < 0 Then
                            .sFlgOpe = "S"
                            dvlrestoque = dvlrestoque * -1
                        Else
                            .sFlgOpe = "E"
                        End If

                        ' Existing lots are deleted when the quantity changed or the counted value
                        ' is zero or below. bExluiLote stops the lot-table match below from adding
                        ' the same delete twice.
                        If dvlrestoque <> 0 OrElse ProdutoDataGridView.Rows(intCont).Cells(sCampo).Value <= 0 Then
                            strSql.AppendLine(SQLCommandClass.ExcluiLote(.sCodProd, _sCodLoja))
                            bExluiLote = True
                        End If

                        If _dsLote.Tables.Count > 0 Then

                            ' Lot tables are named after the product code, with dashes stripped
                            ' before comparison. A match rewrites every lot row of that table with
                            ' status "A".
                            For intx As Integer = 0 To _dsLote.Tables.Count - 1
                                If .sCodProd = _dsLote.Tables(intx).TableName.ToString.Replace("-", "") Then
                                    bRegNovoLote = True
                                    If Not bExluiLote Then
                                        strSql.AppendLine(SQLCommandClass.ExcluiLote(.sCodProd, _sCodLoja))

                                    End If
                                    For icont As Integer = 0 To _dsLote.Tables(intx).Rows.Count - 1
                                        ' Every field IniciaLote clears is then assigned from the
                                        ' current lot row.
                                        IniciaLote(strLote)

                                        strLote.sCodProd = _strDados.sCodProd
                                        strLote.sDtaFab = _oData.CToS(_dsLote.Tables(intx).Rows(icont).Item("FABRICACAO").ToString)
                                        strLote.sDtaVen = _oData.CToS(_dsLote.Tables(intx).Rows(icont).Item("VENCIMENTO").ToString)
                                        strLote.dQtaLote = CType(_dsLote.Tables(intx).Rows(icont).Item("QTD"), Decimal)
                                        strLote.sNroLote = _dsLote.Tables(intx).Rows(icont).Item("LOTE").ToString

                                        strSql.AppendLine(SQLCommandClass.AtualizaLote(strLote.sCodProd, strLote.sDtaFab, strLote.sDtaVen, strLote.dQtaLote, strLote.sNroLote, "A"))
                                    Next
                                    ' The consumed table is removed so no later row can match it.
                                    ' Exit For is required because the loop bound was fixed before
                                    ' RemoveAt shifted the indexes.
                                    _dsLote.Tables.RemoveAt(intx)

                                    Exit For
                                End If

                            Next

                        End If
                        ' The grid column positions are not in field order (unit is 19, the Cfs
                        ' fields are 28 and 29). Any change to the grid layout must be mirrored
                        ' here.
                        With ProdutoDataGridView.Rows(intCont)
                            _strDados.sDscProd = CType(.Cells(1).Value.ToString.Trim(), String)
                            _strDados.iIdeSeq = CType(.Cells(10).Value, Integer)
                            _strDados.dDemInf = CType(.Cells(13).Value, Decimal)
                            _strDados.dEstMin = CType(.Cells(12).Value, Decimal)
                            _strDados.dEsqInf = CType(.Cells.Item(sCampo).Value, Decimal)
                            _strDados.dEstAnt = CType(.Cells(35).Value, Decimal)
                            _strDados.dEstInv = CType(.Cells(7).Value, Decimal)
                            _strDados.dVlrItem = CType(.Cells(14).Value, Decimal)
                            _strDados.dVlrPmu = CType(.Cells(16).Value, Decimal)
                            _strDados.dVlrCmp = CType(.Cells(15).Value, Decimal)
                            _strDados.dQtdEmb = CType(.Cells(17).Value, Decimal)
                            _strDados.sClafis = .Cells(18).Value.ToString.Trim
                            _strDados.sNroCfop = .Cells(20).Value.ToString.Trim
                            _strDados.dVlrIpi = CType(.Cells(21).Value, Decimal)
                            _strDados.sCodTri = .Cells(22).Value.ToString.Trim
                            _strDados.sCodUni = .Cells(19).Value.ToString.Trim
                            _strDados.sCodSit = .Cells(23).Value.ToString.Trim
                            _strDados.dPertri = CType(.Cells(24).Value, Decimal)
                            _strDados.dPerSit = CType(.Cells(25).Value, Decimal)
                            _strDados.sCodMva = .Cells(26).Value.ToString.Trim
                            _strDados.sCodOrigem = .Cells(27).Value.ToString.Trim
                            _strDados.sCodPis = .Cells(30).Value.ToString.Trim
                            _strDados.sCodCfs = .Cells(28).Value.ToString.Trim
                            _strDados.sFlgPis = .Cells(31).Value.ToString.Trim
                            _strDados.sFlgCfs = .Cells(29).Value.ToString.Trim
                            _strDados.sFlgCtrl = .Cells(32).Value.ToString.Trim
                            ' Net value is the unit value times the absolute difference. For
                            ' example, 3.50 × 2 gives 7.00.
                            _strDados.dVlrLiq = _strDados.dVlrItem * dvlrestoque
                        End With


                        ' Lot reconciliation happens only when the first row of _dtInvPrd has
                        ' FLG_FECHAMENTO_PRODUTO "N". Lots just rewritten from _dsLote, or a
                        ' counted value of zero, lead to DeleteLotePrd instead of trimming.
                        If _dtInvPrd.Rows(0).Item("FLG_FECHAMENTO_PRODUTO").ToString.Trim = "N" Then
                            If bRegNovoLote OrElse _strDados.dEsqInf = 0 Then
                                strSql.AppendLine(SQLCommandClass.DeleteLotePrd(.sCodProd))
                            Else
                                _dtConsulta = New DataTable

                                ' Reads the product's current lots together with their total in
                                ' SOMA to compare against the counted quantity.
                                oComm.CommandText = SQLCommandClass.SelectLotePrd(.sCodProd, True)
                                If THGenericReadSql(_dtConsulta, oComm, "TB_LOTE", Nothing, True) Then

                                    ' If the lot total equals the count, or falls short of it
                                    ' (negative surplus), UpdateLotePrd is used. Otherwise the
                                    ' surplus is taken from the lots in the order returned.
                                    If _dtConsulta.Rows(0).Item("SOMA") = _strDados.dEsqInf Then
                                        strSql.AppendLine(SQLCommandClass.UpdateLotePrd(.sCodProd))
                                    Else
                                        dSobraLote = _dtConsulta.Rows(0).Item("SOMA") - _strDados.dEsqInf
                                        If dSobraLote < 0 Then
                                            strSql.AppendLine(SQLCommandClass.UpdateLotePrd(.sCodProd))
                                        Else
                                            ' Worked case: SOMA 30, counted 22, surplus 8, with
                                            ' lots of 5, 10 and 15. Lot 1 (5 is not above 8) goes
                                            ' to 0 and the surplus becomes 3. Lot 2 (10 is above
                                            ' 3) is set to 7 and the surplus becomes 0. The loop
                                            ' then exits, leaving 0 + 7 + 15 = 22.
                                            For intLote As Integer = 0 To _dtConsulta.Rows.Count - 1
                                                If _dtConsulta.Rows(intLote).Item("QTD") > dSobraLote Then
                                                    dSobraQtdLote = _dtConsulta.Rows(intLote).Item("QTD") - dSobraLote
                                                    strSql.AppendLine(SQLCommandClass.UpdateLoteQtdPrd(.sCodProd, dSobraQtdLote, _dtConsulta.Rows(intLote).Item("LOTE").ToString.Trim))
                                                    dSobraLote = 0
                                                Else
                                                    dSobraLote = dSobraLote - _dtConsulta.Rows(intLote).Item("QTD")
                                                    strSql.AppendLine(SQLCommandClass.UpdateLoteQtdPrd(.sCodProd, 0D, _dtConsulta.Rows(intLote).Item("LOTE").ToString.Trim))
                                                End If
                                                If dSobraLote = 0 Then Exit For
                                            Next
                                        End If

                                    End If
                                End If
                            End If
                        End If


                        ' The stock update receives the absolute difference with its E/S flag, the
                        ' current page _iPage and the fields copied from the grid.
                        strSql.AppendLine(SQLCommandClass.UpDateEstoque(.sCodProd, .sDscProd, .dDemInf, .dEstMin, .iIdeSeq, .dEsqInf, .dEstAnt, .dVlrItem, .dVlrPmu, .dVlrCmp, .dQtdEmb, .sClafis, .sNroCfop, .dVlrIpi, .sCodTri, .sCodUni, .sCodSit, .dPertri, .dPerSit, .sCodMva, dvlrestoque, .sCodOrigem, .sCodPis, .sCodCfs, .sFlgPis, .sFlgCfs, .sFlgOpe, _iPage, .sFlgCtrl, .dEstInv, .dVlrLiq))

                    End With
                    ' Clears _strDados so values from this product cannot leak into the next
                    ' processed row.
                    IniciaProd()
                End If

                ' The flush is triggered at indexes that are multiples of the batch size, skipping
                ' index 0. With 50, the first batch covers rows 0–50 (51 rows) and the next covers
                ' rows 51–100. An empty builder, which happens when rows were unchecked, is not
                ' sent.
                If intCont > 0 AndAlso intCont Mod nNumLinhas = 0 AndAlso strSql.ToString <> String.Empty Then

                    _oCommando.CommandText = strSql.ToString

                    ' The parameter list is rebuilt before each send, with the same values set at
                    ' the start of the method.
                    With _oCommando.Parameters
                        .Clear()
                        .AddWithValue("@NROINVENTARIO", CatalogoTextBox.Text.Trim)
                        .AddWithValue("@NROMOVIMENTACAO", CatalogoTextBox.Text.Trim)
                        .AddWithValue("@CODLOJA", _sCodLoja)
                        .AddWithValue("@CODUSUARIO", sUser)
                        .AddWithValue("@DTAMOVIMENTACAO", _sDataMov)
                    End With

                    Mensagem(String.Concat("Gravando Produtos ", intCont + 1, " de ", ProdutoDataGridView.Rows.Count))

                    ' Each batch is sent on its own call. A failure throws here after earlier
                    ' batches have already been executed.
                    If Not THGenericExecSqlNonQuery(_oCommando, True, False, False) Then
                        Throw New Exception("FinalizaInventario - Ocorreu Um Erro ao Atualizar Produtos")
                    End If

                    strSql.Clear()
                    _oCommando.CommandText = String.Empty

                End If
            Next

            ' Sends whatever accumulated after the last periodic flush, including the whole run
            ' when there are fewer rows than the batch size.
            If strSql.ToString <> String.Empty Then
                _oCommando.CommandText = strSql.ToString

                With _oCommando.Parameters
                    .Clear()
                    .AddWithValue("@NROINVENTARIO", CatalogoTextBox.Text.Trim)
                    .AddWithValue("@NROMOVIMENTACAO", CatalogoTextBox.Text.Trim)
                    .AddWithValue("@CODLOJA", _sCodLoja)
                    .AddWithValue("@CODUSUARIO", sUser)
                    .AddWithValue("@DTAMOVIMENTACAO", _sDataMov)
                End With

                Mensagem(String.Concat("Gravando Produtos ", ProdutoDataGridView.Rows.Count, " de ", ProdutoDataGridView.Rows.Count))

                If Not THGenericExecSqlNonQuery(_oCommando, True, False, False) Then
                    Throw New Exception("FinalizaInventario - Ocorreu Um Erro ao Atualizar Produtos")
                End If

                strSql.Clear()
                _oCommando.CommandText = String.Empty

            End If

            ' Reached only after every batch succeeded.
            _bGravouItens = True

            Return

        Catch ex As SqlException
            ' SQL Server error 1205 (deadlock victim) is reported as another inventory update
            ' being in progress, asking the user to retry.
            If ex.Number = 1205 Then
                Throw New Exception("FinalizaInventario - Processo de Atualização Do Inventário em Andamento !" & vbNewLine & "Aguarde Finalização e Tente Novamente !")
            Else
                ' Other SQL errors are only displayed. The method then returns normally with
                ' _bGravouItens still False.
                MessageBox.Show(ex.Message)
            End If
        Catch ex As Threading.ThreadAbortException

        Catch ex As Exception
            ' Wraps any other failure, including the batch-failure exceptions thrown above, with
            ' the method name prefixed.
            Throw New Exception(String.Concat("FinalizaInventario " & vbNewLine, ex.Message))
        Finally
            FechaShowAndNull(_oMsg)
            MsgLabel.Visible = False
            ' Restores the lot tables removed during the loop, whether the run succeeded or not.
            _dsLote = ds.Copy
        End Try
    End Sub
    ''' <summary>
    ''' DoubleBuffered is not public on DataGridView, so it is set through reflection to reduce
    ''' flicker on the product grid. The default leaves _bDiferenca False, so finalization uses
    ''' QTD_INFORMADA until something changes it.
    ''' </summary>
    Private Sub FormInv001_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            _oCommando.Connection = GenericConnection
            ProdutoDataGridView.GetType().GetProperty("DoubleBuffered", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).SetValue(ProdutoDataGridView, True, Nothing)
            PreencheCombo()
            AtivaCampos(_bFechaInv)
            _sOrder = "A"
            _bDiferenca = False
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormInv001_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Puts the cursor in the catalog field once the form is visible.
    ''' </summary>
    Private Sub FormInv001_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Try
            CatalogoTextBox.Select()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "FormInv001_Shown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Creates a new inventory containing only the products whose informed quantity differs from
    ''' stock, for recounting. It returns True only when the generated SQL executes. An empty number
    ''' from PegaNroInv, no divergent rows, or an error all give False.
    ''' </summary>
    Private Function GeraNovoInventario(dtReg As DataTable) As Boolean
        Dim bRet As Boolean
        Dim dvalortotrotal As Decimal = 0
        Dim dvalorinformado As Decimal = 0
        Dim cData As String
        Dim strSql As New Text.StringBuilder
        Dim qtd As Decimal
        Dim pmu As Decimal

        Try
            _sImprimir = String.Empty
            bRet = False
            _oMsg = New Auxiliares.FrmShowAlert
            _oMsg.lblMSG.Text = "Aguarde... "
            _oMsg.Show(Me)
            _oMsg.Refresh()
            _oMsg.lblMSG.Refresh()
            _sNroInv = PegaNroInv()

            If _sNroInv <> String.Empty Then

                ' The header update is always first. Each divergent product appends one insert
                ' after it.
                strSql.AppendLine(SQLCommandClass.UpdateCabInventario)

                dvalorinformado = 0

                For intCont As Integer = 0 To dtReg.Rows.Count - 1
                    With dtReg.Rows(intCont)
                        ' Rows whose informed and stock quantities match are skipped. Sequence
                        ' numbers follow the source row position, so divergent rows 0 and 2 get
                        ' sequence 1 and 3.
                        If (.Item("QTD_INFORMADO") - .Item("QTD_ESTOQUE")) <> 0 Then
                            _strDado.sCodProd = .Item("COD_PRODUTO").ToString
                            _strDado.sDscProd = .Item("DSC_PRODUTO").ToString
                            _strDado.iNroSeq = intCont + 1
                            _strDado.dQtdEstMin = CDec(.Item("QTA_ESTOQUE_MINIMO"))
                            _strDado.dQtdEst = Convert.ToDecimal(.Item("QTA_ESTOQUE"))
                            _strDado.iPage = 1
                            qtd = CType(.Item("QTA_ESTOQUE"), Decimal)
                            pmu = CType(.Item("VALOR_COMPRA"), Decimal)
                            ' The total stock value sums stock quantity × purchase price over
                            ' divergent rows only. dvalorinformado stays 0 and is sent as such.
                            dvalortotrotal = dvalortotrotal + (qtd * pmu)

                            With _strDado
                                strSql.AppendLine(SQLCommandClass.InsertProdInventario(.sCodProd, .sDscProd, .dQtdEst, .iNroSeq, .dQtdEstMin, .iPage))
                            End With
                        End If
                    End With
                Next

                ' When nothing was appended, the trimmed text equals the header statement alone.
                ' The user is told to generate a new catalog and bRet stays False.
                If strSql.ToString.Trim = SQLCommandClass.UpdateCabInventario Then
                    MessageBox.Show(Me, "Não há Produtos com Divergência para Redigitação !" & vbNewLine & "Por Favor Gere um Novo Catálogo", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)

                Else

                    _oCommando.CommandText = strSql.ToString.Trim
                    cData = _oData.DToST(Util.PegaData, False)
                    ' The inventory type and the entry type are taken from the first row of dtReg.
                    ' _sImprimir keeps the type after this method returns.
                    _sImprimir = dtReg.Rows(0).Item("TIP_INVENTARIO").ToString.Trim

                    With _oCommando.Parameters
                        .Clear()
                        .AddWithValue("@NROINVENTARIO", _sNroInv)
                        .AddWithValue("@STATUSINVENTARIO", "A")
                        .AddWithValue("@STATUSINVENTARIOPRODUTO", "A")
                        .AddWithValue("@TIPINVENTARIO", _sImprimir)
                        .AddWithValue("@DTAMOVIMENTACAO", cData)
                        .AddWithValue("@CODUSUARIO", sUser)
                        .AddWithValue("@VLRESTOQUE", dvalortotrotal)
                        .AddWithValue("@VLRINFORMADO", dvalorinformado)
                        .AddWithValue("@CODLOJA", _sCodLoja)
                        .AddWithValue("@CODTIPODIGITACAO", dtReg.Rows(0).Item("COD_TIPO_DIGITACAO"))
                        .AddWithValue("@QTDINFORMADO", 0)
                    End With
                    bRet = THGenericExecSqlNonQuery(_oCommando, True, False, False)

                    If Not bRet Then
                        MessageBox.Show(Me, "Não foi Possível Gerar Inventário !" & vbNewLine & "Por Favor Entre em Contato com seu Suporte", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                End If

            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro GeraNovoInventario", MessageBoxButtons.OK, MessageBoxIcon.Error)
            bRet = False
        Finally
            ' The alert shown at the start is closed on every path, including errors.
            FechaShowAndNull(_oMsg)
        End Try

        Return bRet
    End Function
    ''' <summary>
    ''' Runs only while TimerBkp is disabled. A new Thread is created when the previous one has
    ''' ended, since a finished .NET thread cannot be restarted. IsBackground keeps it from holding
    ''' the process open. _thBackup must already hold a Thread for the IsAlive check to run.
    ''' </summary>
    Private Sub IniciarTimer()

        Try
            If Not TimerBkp.Enabled Then
                If Not _thBackup.IsAlive Then
                    _thBackup = New Thread(AddressOf Backup)
                    _thBackup.IsBackground = True
                    _thBackup.Start()
                End If

                TimerBkp.Enabled = True
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro IniciarTimer", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Returns the form to catalog entry: buttons off, fields cleared, product and page entry
    ''' disabled, and focus in the catalog box.
    ''' </summary>
    Private Sub IniciaTela()
        Try
            Me.StatusBotoes(False)
            LimpaTela()
            CodProdutoTextBox.Enabled = False
            AtalhoLabel.ForeColor = Color.Black
            F9Button.Enabled = True
            PaginaComboBox.Enabled = False
            PaginaComboBox.Text = String.Empty
            CatalogoTextBox.Enabled = True
            CatalogoTextBox.Select()
            ExcluirButton.Visible = False
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro IniciaTela", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Clears the date, quantity and number fields of the lot passed in. sCodProd is left as is and
    ''' assigned by the caller.
    ''' </summary>
    Private Sub IniciaLote(strLote As strLote)

        Try
            strLote.sDtaFab = String.Empty
            strLote.sDtaVen = String.Empty
            strLote.dQtaLote = 0
            strLote.sNroLote = String.Empty
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro IniciaLote", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Zeroes the numeric fields and empties the string fields of _strDados between products.
    ''' sCodProd, sFlgCtrl, dEstInv and dVlrLiq are not touched here and are reassigned for each
    ''' processed row.
    ''' </summary>
    Private Sub IniciaProd()
        Try
            With _strDados
                .dEstMin = 0
                .iIdeSeq = 0
                .dEsqInf = 0
                .dEstAnt = 0
                .dVlrItem = 0
                .dVlrPmu = 0
                .dVlrCmp = 0
                .dQtdEmb = 0
                .dVlrIpi = 0
                .dPertri = 0
                .dPerSit = 0
                .dDemInf = 0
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
        End Try
    End Sub
    ''' <summary>
    ''' Reads the products of inventory _sNroInv, page _iPage and store _sCodLoja, filtered by the
    ''' status passed in. The result is an empty DataTable, never Nothing, when the read fails or
    ''' raises an error.
    ''' </summary>
    Private Function InventarioProduto(sStatus As String) As DataTable
        Dim dtAux As New DataTable
        Dim dtTemp As New DataTable

        Try
            FechaShowAndNull(_oMsg)
            IniciaShow(_oMsg, "Verificando Produtos...", Me, 0, True)

            _oCommando.CommandText = SQLCommandClass.InventarioPrd(sStatus)
            With _oCommando.Parameters
                .Clear()
                .AddWithValue("@CODLOJA", _sCodLoja)
                .AddWithValue("@NROINVENTARIO", _sNroInv)
                .AddWithValue("@NROPAGINA", _iPage)
            End With

            ' dtAux is replaced only when the read reports success. Otherwise the initial empty
            ' table is returned.
            If THGenericReadSql(dtTemp, _oCommando, "INV", Nothing, True) Then
                dtAux = dtTemp
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Inventario", MessageBoxButtons.OK, MessageBoxIcon.Error)
            dtAux = New DataTable
        Finally
            FechaShowAndNull(_oMsg)
        End Try
        Return dtAux
    End Function
End Class
