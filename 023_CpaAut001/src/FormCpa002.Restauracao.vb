' Restores an open purchase order from a semicolon-delimited backup file, looks up the product
' typed by the user, manages exit cleanup, installment entry and a supplier discount check.
' Preenche_Restore reads the restore file line by line, queries each product and passes it to
' Preencher_Loja or Preencher_Multiloja through the shared _drProduto, then loads purchase history
' for all restored products into _dsHisCpa. Produto reuses that cache and only queries the
' database for product/store pairs it lacks. Every query goes through the shared _oComando, so
' CommandText and parameters must be set again before each read. Sair deletes the restore file, so
' a later Preenche_Restore finds nothing to restore.
Imports Conexao.ADOSeven.GenericSql
Imports Auxiliares.Auxiliar
Imports Auxiliares.Publicas
Imports Almevik.ProPublicas
Imports Almevik.StringConexao
Imports Conexao
Imports System.IO
Imports System.Threading
Imports System.Text

Partial Public Class FormCpa002
    Inherits System.Windows.Forms.Form

    ' Cria variaveis

    Private Sub Preenche_Restore()

        ' Opened over the restore file only when it exists; the Finally block closes it on every
        ' path.
        Dim oSR As StreamReader = Nothing
        Dim sReg As New String(String.Empty)
        Dim sComando As New String(String.Empty)
        Dim sCodProduto As New String(String.Empty)
        Dim dtProdutoReposicao As New DataTable
        Dim dtProduto As New DataTable
        ' Passed to Preencher_Loja for every single-store record, so whatever that method appends
        ' builds up across the whole file.
        Dim sbUpdateLoja As New StringBuilder

        Try
            ' With no restore file nothing is read, and the Finally block still leaves BackupTimer
            ' enabled.
            If File.Exists(_sRestore) Then

                ' Disabled so the timer's handler cannot fire while the restore file is being
                ' read.
                BackupTimer.Enabled = False
                oSR = New StreamReader(New FileStream(_sRestore, FileMode.Open))
                Do While oSR.EndOfStream = False

                    sReg = String.Empty
                    sReg = oSR.ReadLine()
                    ' Rebuilt on every line because the multi-store branch below overwrites
                    ' _oComando.CommandText with the store description query.
                    _oComando.CommandText = CommandAutomatico.CompraAutomatica(True, 1, False)
                    Dim oParms As GenericParameter = _oComando.Parameters
                    oParms.Clear()
                    ' A record whose first field is "M" carries its store in field 3: the first
                    ' "-"-separated piece, upper-cased, with "UNITARIO" removed, e.g.
                    ' "UNITARIO05-..." gives "05".
                    If objSTR.RetString(sReg, ";", 1) = "M" Then
                        oParms.AddWithValue("@CODLOJA", objSTR.RetString(objSTR.RetString(sReg, ";", 3), "-", 1).ToUpper.Replace("UNITARIO", ""))
                    Else
                        oParms.AddWithValue("@CODLOJA", sCodLoja)
                    End If
                    oParms.AddWithValue("@CODPRODUTO", objSTR.RetString(sReg, ";", 2))

                    ' Builds a comma-separated list of quoted codes with single quotes doubled for
                    ' SQL, e.g. A1 and O'B become 'A1','O''B', for the single history query after
                    ' the loop.
                    If sCodProduto <> String.Empty Then sCodProduto &= ","
                    sCodProduto &= "'" & objSTR.RetString(sReg, ";", 2).Replace("'", "''") & "'"
                    oParms = Nothing

                    dtProdutoReposicao = New DataTable
                    If _oAdo.GenericReadSql(dtProdutoReposicao, _oComando, "Prod", Nothing, True) Then

                        ' Only an exact single match is filled; zero or several rows skip the
                        ' record, though its code is already in sCodProduto.
                        If dtProdutoReposicao.Rows.Count = 1 Then

                            _drProduto = dtProdutoReposicao.Rows(0)

                            If Not bMultiloja Then
                                ' In single-store mode field 3 is converted to a decimal; text
                                ' that does not convert throws and the outer Catch stops the rest
                                ' of the restore.
                                Preencher_Loja(True, sbUpdateLoja, Convert.ToDecimal(objSTR.RetString(sReg, ";", 3)))
                            Else
                                ' The store lists are built only while empty, from the first
                                ' matched multi-store record, and later records reuse them.
                                If _arrCodLoja.Count = 0 Then

                                    For i As Integer = 1 To objSTR.Occurs(sReg, ";") - 1
                                        sComando = objSTR.RetString(sReg, ";", i)
                                        ' A field counts as a store's quantity column when it
                                        ' contains "COMPRA" but neither "VCOMPRA" nor "DTCOMPRA";
                                        ' its store code is the piece before "-" with "COMPRA"
                                        ' removed, e.g. "COMPRA03-12" gives "03".
                                        If sComando.ToUpper.IndexOf("VCOMPRA") < 0 AndAlso sComando.ToUpper.IndexOf("DTCOMPRA") < 0 AndAlso sComando.ToUpper.IndexOf("COMPRA") >= 0 Then

                                            _arrCodLoja.Add(objSTR.RetString(sComando, "-", 1).ToUpper.Replace("COMPRA", ""))
                                            dtProduto = New DataTable
                                            _oComando.CommandText = CommandAutomatico.DscLoja(objSTR.RetString(sComando, "-", 1).ToUpper.Replace("COMPRA", ""))
                                            ' A description is added only when the store query
                                            ' returns rows.
                                            If _oAdo.GenericReadSql(dtProduto, _oComando, "Loja", Nothing, True) AndAlso dtProduto.Rows.Count > 0 Then
                                                _arrDscLoja.Add(dtProduto.Rows(0).Item("DSC_LOJA"))
                                            End If
                                        End If
                                    Next

                                End If
                                ' Cuts the record so it starts at the text of field 2, the product
                                ' code, which is the form Preencher_Multiloja receives here.
                                sReg = sReg.Substring(sReg.IndexOf(objSTR.RetString(sReg, ";", 2)), sReg.Length - sReg.IndexOf(objSTR.RetString(sReg, ";", 2)))

                                Preencher_Multiloja(True, sReg)
                            End If
                        End If
                    End If

                Loop

                ' One query loads the history of every restored product for sCodLoja, which
                ' Produto then finds in the cache.
                If sCodProduto <> String.Empty Then

                    _dsHisCpa = New DataSet
                    _oComando.CommandText = Historico(sCodLoja, sCodProduto, String.Empty)
                    _oAdo.GenericReadSql(_dsHisCpa, _oComando, "Prod", Nothing, True)

                End If

            End If

        Catch ex As Exception

            ' An error shows a message and abandons the remaining lines; products already filled
            ' stay on screen.
            MessageBox.Show(Me, ex.Message, "Erro Preenche_Restore", MessageBoxButtons.OK, MessageBoxIcon.Error)

        Finally

            If oSR IsNot Nothing Then oSR.Close()

            If Not BackupTimer.Enabled Then
                BackupTimer.Enabled = True
            End If

        End Try

    End Sub

    ''' <summary>
    ''' Searches the product in ProdutoTextBox, shows its description, makes sure its purchase
    ''' history is in _dsHisCpa, then refills and sorts the product grid.
    ''' </summary>
    Private Sub Produto()

        Dim iCodFab As String = String.Empty
        Dim bAchou As Boolean = 0
        Dim dsProduto As New DataSet
        Dim drHisMax As DataRow()
        Dim osbUpdateLoja As New StringBuilder()

        Try

            _oMsg = New Auxiliares.FrmShowAlert
            _oMsg.lblMSG.Text = "Aguarde..."
            _oMsg.Show(Me)
            _oMsg.lblMSG.Refresh()
            _oMsg.Refresh()

            ' Marks product processing as running; each normal return sets it back to False.
            _bProd = True
            _drProduto = Nothing
            If _drFabricante IsNot Nothing Then
                iCodFab = _drFabricante("COD_FABRICANTE").ToString()
            End If
            Dim sTipoPesquisa As String = "A"
            ' Text starting with a digit switches the search type from "A" to "AE".
            If Me.ProdutoTextBox.Text.Trim <> String.Empty AndAlso objAUX.TestNumero(Me.ProdutoTextBox.Text.Trim.Substring(0, 1)) Then
                sTipoPesquisa = "AE"
            End If
            If bMultiloja Then
                ' In multi-store mode the search uses the first store code, so _arrCodLoja must
                ' already hold at least one entry.
                PsqProduto(Trim(Me.ProdutoTextBox.Text), iCodFab, sTipoPesquisa, _oComando, _drProduto, CStr(_arrCodLoja(0)), 1, bAchou, True, "P1", False, False)
            Else
                PsqProduto(Trim(Me.ProdutoTextBox.Text), iCodFab, sTipoPesquisa, _oComando, _drProduto, sCodLoja, 1, bAchou, True, "P1", False, False)
            End If
            FechaShow(_oMsg)
            If _drProduto IsNot Nothing Then

                ' A status other than "A" asks for confirmation; Cancel abandons the product, OK
                ' carries on with it.
                If _drProduto("STATUS_PRODUTO").ToString <> "A" Then
                    FechaShowAndNull(_oMsg)
                    Application.DoEvents()
                    If MessageBox.Show("Produto Excluído !", "Atenção", MessageBoxButtons.OKCancel, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Cancel Then
                        _bProd = False
                        Return
                    End If
                End If

                ' Technical description is shown only when _bTecnica is set and the product has
                ' one.
                If _bTecnica AndAlso _drProduto("DSC_TECNICO").ToString <> String.Empty Then
                    Me.ProdutoTextBox.Text = _drProduto("DSC_TECNICO").ToString
                Else
                    Me.ProdutoTextBox.Text = _drProduto("DSC_PRODUTO").ToString
                End If

                ' History is cached only when _sHist is "S", in either case.
                If _sHist.ToUpper = "S" Then

                    If bMultiloja Then

                        For i As Integer = 0 To _arrCodLoja.Count - 1

                            If _dsHisCpa.Tables.Count > 0 AndAlso _dsHisCpa.Tables(0).Rows.Count > 0 Then
                                ' Looks up cached history for this product and store before going
                                ' to the database.
                                drHisMax = _dsHisCpa.Tables(0).Select("COD_PRODUTO = '" & _drProduto.Item("COD_PRODUTO").ToString & "' AND COD_LOJA = '" & _arrCodLoja(i) & "'")

                            End If
                            ' On a cache miss the history is read and merged: the first row of
                            ' result table 0 and every row of result table 1 are imported.
                            If drHisMax Is Nothing OrElse drHisMax.Count = 0 Then

                                dsProduto = New DataSet
                                _oComando.CommandText = Historico(CStr(_arrCodLoja(i)), _drProduto("COD_PRODUTO").ToString, String.Empty)
                                If _oAdo.GenericReadSql(dsProduto, _oComando, "Historico", Nothing, True) AndAlso dsProduto.Tables.Count > 0 AndAlso dsProduto.Tables(0).Rows.Count > 0 Then

                                    If _dsHisCpa.Tables.Count = 0 Then
                                        ' Two empty tables are added so indexes 0 and 1 exist when
                                        ' nothing was cached yet.
                                        _dsHisCpa.Tables.Add()
                                        _dsHisCpa.Tables.Add()
                                    End If
                                    ' Columns are copied from the first result only while the
                                    ' cache table has none, so later imports keep that schema.
                                    If _dsHisCpa.Tables(0).Columns.Count = 0 Then
                                        For j As Integer = 0 To dsProduto.Tables(0).Columns.Count - 1
                                            _dsHisCpa.Tables(0).Columns.Add(dsProduto.Tables(0).Columns(j).ColumnName, dsProduto.Tables(0).Columns(j).DataType)
                                        Next
                                    End If
                                    _dsHisCpa.Tables(0).ImportRow(dsProduto.Tables(0).Rows(0))
                                    If _dsHisCpa.Tables(1).Columns.Count = 0 Then
                                        For j As Integer = 0 To dsProduto.Tables(1).Columns.Count - 1
                                            _dsHisCpa.Tables(1).Columns.Add(dsProduto.Tables(1).Columns(j).ColumnName, dsProduto.Tables(1).Columns(j).DataType)
                                        Next
                                    End If
                                    For j As Integer = 0 To dsProduto.Tables(1).Rows.Count - 1
                                        _dsHisCpa.Tables(1).ImportRow(dsProduto.Tables(1).Rows(j))
                                    Next

                                End If

                            End If

                        Next

                    Else
                        ' Single-store branch repeating the same cache check and merge for
                        ' sCodLoja.
                        If _dsHisCpa.Tables.Count > 0 AndAlso _dsHisCpa.Tables(0).Rows.Count > 0 Then
                            drHisMax = _dsHisCpa.Tables(0).Select("COD_PRODUTO = '" & _drProduto.Item("COD_PRODUTO").ToString & "' AND COD_LOJA = '" & sCodLoja & "'")
                        End If
                        If drHisMax Is Nothing OrElse drHisMax.Count = 0 Then

                            _oComando.CommandText = Historico(sCodLoja, _drProduto("COD_PRODUTO").ToString, String.Empty)
                            ' dsProduto is not recreated here; the read goes into the same DataSet
                            ' declared at the top.
                            If _oAdo.GenericReadSql(dsProduto, _oComando, "Historico", Nothing, True) AndAlso dsProduto.Tables.Count > 0 AndAlso dsProduto.Tables(0).Rows.Count > 0 Then

                                If _dsHisCpa.Tables.Count = 0 Then
                                    _dsHisCpa.Tables.Add()
                                    _dsHisCpa.Tables.Add()
                                End If
                                If _dsHisCpa.Tables(0).Columns.Count = 0 Then
                                    For j As Integer = 0 To dsProduto.Tables(0).Columns.Count - 1
                                        _dsHisCpa.Tables(0).Columns.Add(dsProduto.Tables(0).Columns(j).ColumnName, dsProduto.Tables(0).Columns(j).DataType)
                                    Next
                                End If
                                _dsHisCpa.Tables(0).ImportRow(dsProduto.Tables(0).Rows(0))
                                If _dsHisCpa.Tables(1).Columns.Count = 0 Then
                                    For j As Integer = 0 To dsProduto.Tables(1).Columns.Count - 1
                                        _dsHisCpa.Tables(1).Columns.Add(dsProduto.Tables(1).Columns(j).ColumnName, dsProduto.Tables(1).Columns(j).DataType)
                                    Next
                                End If
                                For j As Integer = 0 To dsProduto.Tables(1).Rows.Count - 1
                                    _dsHisCpa.Tables(1).ImportRow(dsProduto.Tables(1).Rows(j))
                                Next

                            End If

                        End If

                    End If

                End If

                ' After the history step the store grid is refilled, sorted by Descricao,
                ' F8Button_Click is run and the row position is checked for the product code.
                If Not bMultiloja Then
                    Preencher_Loja(True, osbUpdateLoja, 0D)
                    Grid_Loja(False, True)
                Else
                    Preencher_Multiloja(True, String.Empty)
                    Grid_Multiloja()
                End If
                ProdutosDataGridView.Sort(ProdutosDataGridView.Columns("Descricao"), System.ComponentModel.ListSortDirection.Ascending)
                ProdutosDataGridView.Refresh()
                F8Button_Click(New Object, New System.EventArgs)
                VerificaPosicao(_drProduto("cod_produto"))
                _bProd = False
                Return
            Else
                ' The not-found message appears only while bAchou is still False after the search.
                If Not bAchou Then MessageBox.Show(Me, "Produto Não Localizado.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                _bProd = False
                Return

            End If

        Catch ex As Exception
            ' Errors are rethrown with the method name prefixed, leaving display to the caller.
            Throw New Exception("Erro Produto" & vbNewLine & ex.Message)

        End Try

    End Sub

    ''' <summary>
    ''' Returns True when leaving goes ahead; bMensagem asks for confirmation first, and bClosing
    ''' True skips Me.Close, leaving the form open.
    ''' </summary>
    Private Function Sair(bClosing As Boolean, bMensagem As Boolean) As Boolean

        Try

            Sair = True
            ' Set before the question and reset when the user answers No.
            _bSair = True
            If bMensagem AndAlso MessageBox.Show(Me, "Confirma Abandono da Manutenção de Pedido ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.No Then
                Sair = False
                _bSair = False
                Return False
            End If

            If FocusTimer.Enabled Then FocusTimer.Enabled = False
            If BackupTimer.Enabled Then BackupTimer.Enabled = False

            ' Any failure stopping the backup thread, including an unset _thBackup, is swallowed
            ' so cleanup continues.
            Try
                If _thBackup.IsAlive Then
                    _thBackup.Abort()
                End If
            Catch ex As Exception

            End Try

            ' Removing the restore and CPA<user>.BKP files in sPathArq means the order is not
            ' restored on the next opening.
            If File.Exists(_sRestore) Then File.Delete(_sRestore)
            If File.Exists(sPathArq & "CPA" & sUser & ".BKP") Then
                File.Delete(sPathArq & "CPA" & sUser & ".BKP")
            End If
            If Not bClosing Then Me.Close()

        Catch ex As Exception
            ' Any other error shows a message and reports False.
            MessageBox.Show(Me, ex.Message, "Erro Sair", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Sums the TOTAL column of the product grid, opens FormVenc with the current installments,
    ''' supplier and order, then writes every installment the dialog returns.
    ''' </summary>
    Private Sub Vencimento()

        Dim frmVenc As New FormVenc
        Dim dVlrPed As Decimal
        Dim sbVencimento As New StringBuilder

        Try
            frmVenc._strVenc = _strVenc

            If _drFabricante IsNot Nothing Then
                frmVenc._sFab = _drFabricante("COD_FABRICANTE")
            End If
            If _drPedidoNew IsNot Nothing Then
                frmVenc._sIdePed = _drPedidoNew("IDE_PEDIDO")
            End If
            For i As Integer = 0 To ProdutosDataGridView.Rows.Count - 1
                dVlrPed += ProdutosDataGridView.Rows(i).Cells("TOTAL").Value
            Next
            frmVenc._dVlrPedido = dVlrPed
            frmVenc.ShowDialog(Me)

            ' Whatever installment list the dialog holds on closing replaces the form's list.
            _strVenc = frmVenc._strVenc
            If _strVenc.Count > 0 Then
                For Each i In _strVenc
                    ' One statement per installment, one per line, all executed in a single call.
                    sbVencimento.AppendLine(CommandAutomatico.Vencimento(i.iIDE_PEDIDO, i.sCOD_LOJA, i.sCOD_RELACIONA, i.iIDE_SEQFIS, i.sDTA_VENCIMENTO, i.dVLR_VALOR, i.iNRO_PARCELA))
                Next

                If sbVencimento.ToString.Trim <> String.Empty Then
                    _oComando.CommandText = sbVencimento.ToString
                    _oAdo.GenericExecSqlNonQuery(_oComando, True, False, True, True)
                End If
            End If

        Catch ex As Exception
            Throw New Exception("Erro Vencimento" & vbNewLine & ex.Message)
        Finally
            ' The dialog is disposed on both success and failure.
            frmVenc.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Replaces dtFab through ByRef and returns True only when the discount query succeeds with at
    ''' least one row; an exception shows a message and the function keeps its initial False.
    ''' </summary>
    Private Function VerificaFornecedor(ByRef dtFab As DataTable) As Boolean

        Try

            VerificaFornecedor = False

            dtFab = New DataTable
            _oComando.CommandText = CommandAutomatico.Fornecedor_Desconto
            dtFab = New DataTable
            VerificaFornecedor = _oAdo.GenericReadSql(dtFab, _oComando, "", Nothing, True) AndAlso dtFab.Rows.Count > 0

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro VerificaFornecedor", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Function


End Class
