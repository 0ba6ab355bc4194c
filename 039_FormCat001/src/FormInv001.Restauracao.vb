' Restores an inventory count from a local backup file, fetches the inventory number, and fills
' the inventory form's product grid and edit fields. PegaBackup reads ';'-separated records from
' that file. Quantity records are applied to matching grid rows through QtdTextBox and
' AtualizaGrid. Lot records are merged into the _dsLote DataSet, which holds one table per
' product. PreencherGrid builds the grid rows and value totals from _dtInvPrd, and PreencheCampos
' copies one row into the text boxes and labels. Every method catches its own exceptions instead
' of passing them on; most show them in a message box, and several close the shared _oMsg progress
' window in Finally.
Imports Almevik.clsCONSTANTES.enumTabelaPreco
Imports Conexao
Imports Conexao.modGeneric
Imports Almevik.ProPublicas
Imports Auxiliares
Imports Auxiliares.clsAuxiliares.enumMensagem
Imports Auxiliares.Validacoes
Imports Auxiliares.Auxiliar
Imports Auxiliares.Mensagens
Imports Auxiliares.Publicas
Imports Auxiliares.Util
Imports Auxiliares.clsWin32
Imports Conexao.Util
Imports System.IO
Imports System.Text
Imports pSel001.Sel_Produto
Imports System.Threading

Partial Public Class FormInv001
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' With bInicio True, an existing backup is replayed into the grid and _dsLote and then
    ''' deleted. With False, the backup timer is stopped and any file is only deleted. The result is
    ''' True only when every step finishes and False on any exception. Row 0 is selected and
    ''' PreencheCampos runs even when no file exists, so the grid needs at least one row: Rows(0)
    ''' throws otherwise, and the method returns False.
    ''' </summary>
    Private Function PegaBackup(ByRef bInicio As Boolean) As Boolean
        Dim iQtdProd As Integer, sCodProduto As String = String.Empty,
            sQtd As String = String.Empty, sLote As String = String.Empty, sLine As String = String.Empty, sDSN As String = String.Empty
        Dim sbLine As StringBuilder = New StringBuilder
        Dim bExisteLote As Boolean, iNroPage As Integer, drTmpLote As DataTable = New DataTable, drLote As DataRow
        Dim sr As StreamReader = Nothing, sMsgRet As String = String.Empty

        Try
            ' The user name is part of the file name only when the SEL column is shown. For
            ' example, folder C:\x, inventory 55, user U1 and page 2 give C:\x\INV55U1.2; without
            ' SEL the name is C:\x\INV55.2.
            If ProdutoDataGridView.Rows(0).Cells(Colunas.SEL).Visible Then
                sDSN = CurDir() & "\" & "INV" & _sNroInv & Almevik.ProPublicas.sUser & "." & _iPage
            Else
                sDSN = CurDir() & "\" & "INV" & _sNroInv & "." & _iPage
            End If

            ' Stopping TimerBkp and aborting _thBackup comes before the File.Exists check and the
            ' delete in both branches.
            If Not bInicio Then
                Call PararTimer()
            End If

            If File.Exists(sDSN) Then
                If bInicio Then
                    ' Encoding.Default reads the file with the system's default code page rather
                    ' than UTF-8.
                    sr = New StreamReader(New FileStream(sDSN, FileMode.Open), System.Text.Encoding.Default)
                    FechaShowAndNull(_oMsg)
                    _oMsg = New FrmShowAlert
                    _oMsg.Show(Me)
                    _oMsg.lblMSG.Text = "Recuperando Inventário..."
                    _oMsg.Refresh()
                    _oMsg.lblMSG.Refresh()
                    ' Every line, blank ones included, is collected in sbLine so the whole file
                    ' text can go into the log after the loop.
                    While sr.EndOfStream = False
                        sLine = sr.ReadLine
                        sbLine.AppendLine(sLine)
                        If sLine.Trim <> String.Empty Then
                            ' A quantity record has the type 01 first, then the product code and
                            ' the counted quantity.
                            If Trim(objSTR.RetString(sLine, ";", 1)) = "01" Then
                                sCodProduto = Trim(objSTR.RetString(sLine, ";", 2))
                                sQtd = Trim(objSTR.RetString(sLine, ";", 3))
                                iQtdProd += 1

                                If iQtdProd > 0 Then
                                    ' The label changes only on every tenth product and shows the
                                    ' count plus one, so reading the tenth product displays "Lendo
                                    ' Produto 11 Backup".
                                    If iQtdProd Mod 10 = 0 Then
                                        _oMsg.lblMSG.Text = "Lendo Produto " & iQtdProd + 1 & " Backup"
                                        _oMsg.Refresh()
                                        _oMsg.lblMSG.Refresh()
                                    End If
                                End If

                                ' The search is linear and stops at the first row with an equal
                                ' code. A code with no matching grid row is skipped without any
                                ' message.
                                For Each drProd As DataGridViewRow In ProdutoDataGridView.Rows
                                    If sCodProduto = drProd.Cells(Colunas.COD_PRODUTO).Value Then
                                        ProdutoDataGridView.CurrentCell = ProdutoDataGridView.Rows(drProd.Index).Cells(Colunas.DSC_PRODUTO)
                                        ' The row is made current and the quantity placed in
                                        ' QtdTextBox before AtualizaGrid(True) runs, since that
                                        ' call takes no row or value as arguments.
                                        QtdTextBox.Text = objAUX.FormatDec(sQtd, iCasasQtd, True)
                                        If ProdutoDataGridView.Rows(drProd.Index).Cells(Colunas.SEL).Visible Then
                                            ProdutoDataGridView.Rows(drProd.Index).Cells(Colunas.SEL).Value = True
                                        End If
                                        AtualizaGrid(True)
                                        Exit For
                                    End If
                                Next
                            ElseIf Trim(objSTR.RetString(sLine, ";", 1)) = "02" Then
                                ' A lot record has the type 02, then the product code, lot,
                                ' quantity, expiry date and manufacturing date; both dates pass
                                ' through _oData.SToCT.
                                sCodProduto = Trim(objSTR.RetString(sLine, ";", 2))
                                sLote = Trim(objSTR.RetString(sLine, ";", 3))

                                ' A fresh one-row table named after the product code is built for
                                ' each lot record, so it can be added whole when the product has
                                ' no lot table yet.
                                drTmpLote = New DataTable
                                With drTmpLote.Columns
                                    .Add("QTD")
                                    .Add("VENCIMENTO")
                                    .Add("FABRICACAO")
                                    .Add("LOTE")
                                End With
                                drTmpLote.TableName = sCodProduto
                                drTmpLote.Rows.Add({Trim(objSTR.RetString(sLine, ";", 4)), _oData.SToCT(Trim(objSTR.RetString(sLine, ";", 5))), _oData.SToCT(Trim(objSTR.RetString(sLine, ";", 6))), sLote})

                                If _dsLote.Tables.Count > 0 Then
                                    iNroPage = -1
                                    bExisteLote = False
                                    ' The table is found by name, but only while scanning its
                                    ' rows, so iNroPage stays -1 for a matching table that has no
                                    ' rows.
                                    For iTb As Integer = 0 To _dsLote.Tables.Count - 1
                                        For iCont As Integer = 0 To _dsLote.Tables(iTb).Rows.Count - 1
                                            ' Dashes are removed only from the table name, so
                                            ' table 12-3 matches code 123 from the file.
                                            If sCodProduto = _dsLote.Tables(iTb).TableName.ToString.Replace("-", "") Then
                                                iNroPage = iTb
                                                ' When the lot already exists, quantity and dates
                                                ' are overwritten in place and the lot value is
                                                ' kept. A later record for the same lot therefore
                                                ' replaces an earlier one.
                                                If _dsLote.Tables(iTb).Rows(iCont).Item("LOTE") = sLote Then
                                                    bExisteLote = True
                                                    With _dsLote.Tables(iTb).Rows(iCont)
                                                        .Item("QTD") = drTmpLote.Rows(0).Item("QTD")
                                                        .Item("VENCIMENTO") = drTmpLote.Rows(0).Item("VENCIMENTO")
                                                        .Item("FABRICACAO") = drTmpLote.Rows(0).Item("FABRICACAO")
                                                    End With
                                                End If
                                            End If
                                        Next
                                    Next

                                    ' There are three outcomes: an existing lot was updated; a new
                                    ' lot row joins the product's table; or, with no table for the
                                    ' product, the temporary table itself is added.
                                    If Not bExisteLote Then
                                        If iNroPage >= 0 Then
                                            'Modifica table
                                            drLote = drTmpLote.Rows(0)
                                            _dsLote.Tables(iNroPage).Rows.Add({drLote.Item("QTD"), drLote.Item("VENCIMENTO"), drLote.Item("FABRICACAO"), drLote.Item("LOTE")})
                                            drLote = Nothing
                                        Else
                                            'Adiciona table
                                            _dsLote.Tables.Add(drTmpLote)
                                        End If
                                    End If
                                Else
                                    _dsLote.Tables.Add(drTmpLote)
                                End If
                            End If
                        End If
                    End While

                    ' The log entry uses the company's billing date and includes the full text of
                    ' the backup file after the file name.
                    Call Registra_Ocor("Restaurou Invetário " & CatalogoTextBox.Text & " Arquivo " & sDSN & vbCrLf & sbLine.ToString, _oData.DToS(drEmpresa("DTA_FATURAMENTO")), sCodLoja, "X", "", Almevik.ProPublicas.sUser, Nothing)
                    sMsgRet = "Restauração Concluida, "
                    ' The lot hint is added whenever _dsLote holds any table, including tables
                    ' that were there before this restore.
                    If _dsLote.Tables.Count > 0 Then
                        sLine = String.Empty
                        sMsgRet &= "Verifique Lotes Informados !"
                    Else
                        sMsgRet = sMsgRet & ""
                    End If
                    _oMsg.lblMSG.Text = "Recuperação Concluída !"
                    _oMsg.Refresh()
                    _oMsg.lblMSG.Refresh()
                    MessageBox.Show(sMsgRet, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    If _dsLote.Tables.Count > 0 Then VencCheckBox.Checked = True
                    ' The reader is closed before File.Delete, because the open FileStream would
                    ' keep the file locked and the delete would fail.
                    If Not sr Is Nothing Then sr.Close()
                End If
                ' The file is deleted in both modes once it exists, so a backup is replayed at
                ' most once. A failure while reading skips the delete and leaves the file for
                ' another attempt.
                File.Delete(sDSN)
            End If

            ' The first row is selected, using the final-quantity cell when that column is
            ' visible, so the edit fields show a defined row.
            If ProdutoDataGridView.Rows(0).Cells(Colunas.QTD_FINAL).Visible Then
                ProdutoDataGridView.CurrentCell = ProdutoDataGridView.Rows(0).Cells(Colunas.QTD_FINAL)
            Else
                ProdutoDataGridView.CurrentCell = ProdutoDataGridView.Rows(0).Cells(Colunas.DSC_PRODUTO)
            End If

            Call PreencheCampos()

            If _dsLote.Tables.Count > 0 Then VencCheckBox.Checked = True

            PegaBackup = True
        Catch ex As Exception
            PegaBackup = False
            ' Only a failed restore is reported: the calls that only delete the file run after
            ' IniciaTela has emptied the grid.
            If bInicio Then MessageBox.Show(Me, ex.Message, "Erro PegaBackup", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            If Not sr Is Nothing Then sr.Close()
            FechaShowAndNull(_oMsg)
        End Try
    End Function

    ''' <summary>
    ''' The result is an empty string both when the query does not return exactly one row and when
    ''' an exception occurs. Callers must treat empty as failure.
    ''' </summary>
    Private Function PegaNroInv() As String
        Dim dtTable As New DataTable
        Try
            PegaNroInv = String.Empty
            'Busca Numero Do Inventario
            _oCommando.CommandText = SQLCommandClass.NroInventario()
            With _oCommando.Parameters
                .Clear()
                .AddWithValue("@CODLOJA", _sCodLoja)
            End With
            ' More than one row counts as a failure, the same as no rows.
            If THGenericReadSql(dtTable, _oCommando, "Inventario", Nothing, True) AndAlso dtTable.Rows.Count = 1 Then
                PegaNroInv = dtTable.Rows(0).Item("NRO_INVENTARIO").ToString
            Else
                MessageBox.Show(Me, "Não foi Possível Gerar Número de Inventário !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            PegaNroInv = String.Empty
            MessageBox.Show(Me, ex.Message, "Erro PegaNroInv", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function

    ''' <summary>
    ''' Nothing happens unless TimerBkp is enabled. The timer is disabled before the thread is
    ''' aborted, and the thread is aborted only while it is still running.
    ''' </summary>
    Private Sub PararTimer()
        Try
            If TimerBkp.Enabled Then
                TimerBkp.Enabled = False
                If _thBackup.IsAlive() Then
                    _thBackup.Abort()
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro PararTimer", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' The trimmed text goes to the PsqProduto lookup with fixed option flags. The result is the
    ''' chosen product's COD_PRODUTO, or an empty string when nothing is selected or the lookup
    ''' throws.
    ''' </summary>
    Private Function PesquisaProduto(sProd As String) As String
        Dim drProduto As DataRow = Nothing, Padrao As PadraoSelecao = New PadraoSelecao
        Try
            PesquisaProduto = String.Empty
            PsqProduto(Trim(sProd), "A", True, Padrao, drProduto, _oCommando, sCodLoja, False, False, True, False, False, False, False, "", "P")
            If Not drProduto Is Nothing Then PesquisaProduto = drProduto.Item("COD_PRODUTO").ToString
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro PesquisaProduto", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            PesquisaProduto = String.Empty
        Finally
            FechaShowAndNull(_oMsg)
        End Try
    End Function

    ''' <summary>
    ''' drProd is cleared before the lookup, so on a False result it is always Nothing, never a row
    ''' left from an earlier call.
    ''' </summary>
    Private Function PesquisaProduto(sProd As String, ByRef drProd As DataRow) As Boolean
        Dim Padrao As PadraoSelecao = New PadraoSelecao
        Try
            PesquisaProduto = False
            drProd = Nothing
            PsqProduto(Trim(sProd), "A", True, Padrao, drProd, _oCommando, sCodLoja, False, False, True, False, False, False, False, "", "P")
            PesquisaProduto = Not (drProd Is Nothing)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro PesquisaProduto", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            PesquisaProduto = False
        Finally
            FechaShowAndNull(_oMsg)
        End Try
    End Function

    ''' <summary>
    ''' The selected grid row is copied into the edit fields. A cell whose Value is Nothing makes
    ''' ToString throw, which is caught and shown, leaving the fields partly filled.
    ''' </summary>
    Private Sub PreencheCampos()
        Try
            ' While _bSel is set, the stored _iSel index is used instead of the current row.
            If Not _bSel Then _iSel = ProdutoDataGridView.CurrentRow.Index

            With ProdutoDataGridView.Rows(_iSel)
                CodProdutoTextBox.Text = .Cells(Colunas.COD_PRODUTO).Value.ToString
                ProdutoLabel.Text = .Cells(Colunas.DSC_PRODUTO).Value.ToString
                Atributo1Label.Text = .Cells(Colunas.DSC_ATRIBUTO1).Value.ToString
                Atributo2Label.Text = .Cells(Colunas.DSC_ATRIBUTO2).Value.ToString
                EnderecoLabel.Text = .Cells(Colunas.DSC_ENDERECO).Value.ToString
                ' The formatted text is converted back to Decimal, so the label shows the
                ' Decimal's own ToString output rather than FormatDec's string.
                EstoqueLabel.Text = Convert.ToDecimal(objAUX.FormatDec(.Cells(Colunas.QTD_ESTOQUE_ATUAL).Value, iCasasQtd, True))
                QtdTextBox.Text = Convert.ToDecimal(objAUX.FormatDec(.Cells(Colunas.QTD_INFORMADA).Value, iCasasQtd, True))
                MinTextBox.Text = .Cells(Colunas.QTD_ESTOQUE_MINIMO).Value.ToString
                DemTextBox.Text = .Cells(Colunas.QTA_DEMANDA_INFORMADA).Value.ToString
            End With
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro PreencheCampos", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Rows are appended, and totals are read back by index, so the grid must be empty on entry for
    ''' row i to match _dtInvPrd row i. The last column value is Not bMultipla.
    ''' </summary>
    Private Sub PreencherGrid(bMultipla As Boolean)
        Dim dQtdInformada As Decimal, dQtdEstoqueAtu As Decimal, dCodigoProduto As Decimal, sEstoque As String

        Dim dTotPosQtd As Decimal, dTotNegQtd As Decimal, dTotZeraQtd As Decimal

        dTotPosQtd = Decimal.Zero : dTotNegQtd = Decimal.Zero
        sEstoque = String.Empty

        Try
            Call FechaShowAndNull(_oMsg)
            _oMsg = New FrmShowAlert
            _oMsg.Show(Me)

            _oMsg.lblMSG.Text = "Aguarde Preenchendo Produtos..."
            _oMsg.Refresh()
            _oMsg.lblMSG.Refresh()

            ' Message 11 is sent with 0 before the rows are added and with -1 in Finally before
            ' Refresh, so the second call runs even when filling fails.
            Call SendMessage(ProdutoDataGridView.Handle, 11, 0, 0)

            ' _bDiferenca selects which stock column is shown in the grid and subtracted from the
            ' counted quantity.
            If _bDiferenca Then
                sEstoque = "QTD_ESTOQUE"
            Else
                sEstoque = "QTA_ESTOQUE"
            End If

            For i As Integer = 0 To _dtInvPrd.Rows.Count - 1
                With _dtInvPrd.Rows(i)
                    dCodigoProduto = Decimal.Zero
                    ' Codes that parse as Integer are stored as numbers, so "00123" becomes 123.
                    ' Codes with letters or beyond the Integer range, such as "AB1", become zero.
                    If Integer.TryParse(.Item("COD_PRODUTO"), Nothing) Then
                        dCodigoProduto = Convert.ToInt64(.Item("COD_PRODUTO"))
                    Else
                        dCodigoProduto = Decimal.Zero
                    End If

                    _oMsg.lblMSG.Text = "Produto " & i + 1 & " de " & _dtInvPrd.Rows.Count
                    _oMsg.Refresh()
                    _oMsg.lblMSG.Refresh()

                    ' In difference mode, counted 12 with QTD_ESTOQUE 10 gives a difference of 2,
                    ' and with QTA_ESTOQUE 9 the resulting stock is 11. Otherwise both values are
                    ' zero.
                    If _bDiferenca Then
                        dQtdInformada = CDec(.Item("QTD_INFORMADO") - .Item(sEstoque))
                        dQtdEstoqueAtu = Convert.ToDecimal(.Item("QTA_ESTOQUE")) + dQtdInformada
                    Else
                        dQtdInformada = Decimal.Zero
                        dQtdEstoqueAtu = Decimal.Zero
                    End If

                    ' The values are given by position, so their order must match the grid's
                    ' column order that the Colunas indexes assume.
                    ProdutoDataGridView.Rows.Add(.Item("COD_PRODUTO").ToString,
                                                 .Item("DSC_PRODUTO").ToString,
                                                 .Item("DSC_FANTASIA").ToString,
                                                 .Item("DSC_ATRIBUTO_1").ToString,
                                                 .Item("DSC_ATRIBUTO_2").ToString,
                                                 .Item("DSC_ENDERECO_PRODUTO").ToString,
                                                 objAUX.FormatDec(.Item("QTD_INFORMADO").ToString, iCasasQtd, True),
                                                 objAUX.FormatDec(.Item(sEstoque).ToString, iCasasQtd, True),
                                                 .Item("STATUS_INVENTARIO_PRODUTO").ToString,
                                                 objAUX.FormatDec(dQtdInformada, iCasasQtd, True),
                                                 .Item("NRO_SEQ").ToString,
                                                 objAUX.FormatDec(.Item("QTA_ESTOQUE"), iCasasQtd, True),
                                                 .Item("QTA_ESTOQUE_MINIMO"),
                                                 .Item("QTA_DEMANDA_INFORMADA"),
                                                 .Item("VALOR_VENDA1"),
                                                 .Item("VALOR_COMPRA"),
                                                 .Item("VALOR_PMU"),
                                                 .Item("QTA_EMBALAGEM"),
                                                 .Item("DSC_CLASSIFICACAO").ToString,
                                                 .Item("COD_UNIDADE").ToString,
                                                 .Item("IDE_CFOP").ToString,
                                                 .Item("VLR_IPI"),
                                                 .Item("COD_TRIBUTACAO").ToString,
                                                 .Item("COD_SITUACAO").ToString,
                                                 .Item("PER_TRIBUTACAO"),
                                                 .Item("PER_SITUACAO"),
                                                 .Item("COD_MVA").ToString,
                                                 .Item("COD_ORIGEM").ToString,
                                                 .Item("COD_COFINS").ToString,
                                                 .Item("FLG_COFINS").ToString,
                                                 .Item("COD_PIS").ToString,
                                                 .Item("FLG_PIS").ToString,
                                                 .Item("FLAG_CONTROLE").ToString,
                                                 dCodigoProduto,
                                                 objAUX.FormatDec(dQtdEstoqueAtu, iCasasQtd, True),
                                                 Convert.ToDecimal(.Item("QTA_ESTOQUE")),
                                                 Not bMultipla)
                End With

                With ProdutoDataGridView.Rows(i)
                    ' Totals use VALOR_VENDA1, the unit price the grid holds in VALORVENDA. Only
                    ' positive values add, so shortages never reduce the difference total. For
                    ' example, stock 10 at 2.50 adds 25.00.
                    If Convert.ToDecimal(.Cells(Colunas.QTD_ESTOQUE_ANT).Value) > Decimal.Zero Then dTotPosQtd += Convert.ToDecimal(.Cells(Colunas.QTD_ESTOQUE_ANT).Value) * Convert.ToDecimal(_dtInvPrd.Rows(i)("VALOR_VENDA1"))
                    ' Only positive differences count. A difference of -3 adds nothing, while +3
                    ' at 2.00 adds 6.00 to the total shown in VlrDiferencaLabel.
                    If Convert.ToDecimal(.Cells(Colunas.QTD_DIFERENCA).Value) > Decimal.Zero Then dTotNegQtd += Convert.ToDecimal(.Cells(Colunas.QTD_DIFERENCA).Value) * Convert.ToDecimal(_dtInvPrd.Rows(i)("VALOR_VENDA1"))
                    ' Only positive quantities in the QTD_INFORMADA cell add to the total shown in
                    ' VlrInformadoLabel.
                    If Convert.ToDecimal(.Cells(Colunas.QTD_INFORMADA).Value) > Decimal.Zero Then dTotZeraQtd += Convert.ToDecimal(.Cells(Colunas.QTD_INFORMADA).Value) * Convert.ToDecimal(_dtInvPrd.Rows(i)("VALOR_VENDA1"))
                End With
            Next

            ''Alimenta Tabela de Comparação
            _dtBkp = New DataTable

            ' Totals use iCasasVlr decimals, not the quantity precision iCasasQtd. These labels
            ' are set only after the whole loop succeeds, so an exception leaves their previous
            ' values.
            VlrEstoqueLabel.Text = objAUX.FormatDec(dTotPosQtd, iCasasVlr, True)
            VlrInformadoLabel.Text = objAUX.FormatDec(dTotZeraQtd, iCasasVlr, True)
            VlrDiferencaLabel.Text = objAUX.FormatDec(dTotNegQtd, iCasasVlr, True)

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro PreencherGrid", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Call SendMessage(ProdutoDataGridView.Handle, 11, -1, 0)
            ProdutoDataGridView.Refresh()
            FechaShowAndNull(_oMsg)
        End Try
    End Sub

End Class
