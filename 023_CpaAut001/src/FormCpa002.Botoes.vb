' Runs the function-key actions of a purchase form built around the product grid. F2 opens a
' detail dialog for the selected product and feeds it rows from _dsHisCpa. F5 and F6 call Marcar,
' F7 calls PED101 once per store, F8 switches between the grid and the product text box, and F9
' calls Sair. F12 runs the price, delivery and manufacturer dialogs and then saves the order or a
' transfer. BackupTimer and _thBackup run GravaBackup in the background, and F12 stops both before
' saving. CalcularSugestaoCompra computes a suggested purchase quantity.
Imports System.Threading
Imports Conexao.Conexao
Imports Almevik.Produto

Partial Public Class FormCpa002
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Opens FormVerCur for the product in the current grid row. It passes the first matching row
    ''' of table 0 and all matching rows of table 1 of _dsHisCpa, both filtered by product code and
    ''' store. In multi-store mode the store comes from the current column's name, and the dialog
    ''' opens only on a "Compra" column. Otherwise the store is ProPublicas.sCodLoja and any column
    ''' works.
    ''' </summary>
    Private Sub F2Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles F2Button.Click

        ' The dialog is created before the Try so that the Finally block can dispose it on every
        ' path.
        Dim _oFormVerCur As New Almevik.FormVerCur
        Dim _drVen As DataRow()
        Dim _drCpa As DataRow()
        ' -1 means no cell has been read yet. Both indexes are trusted only after the CurrentCell
        ' check.
        Dim i As Integer = -1
        Dim j As Integer = -1

        Try

            ' Checking Enabled and then disabling the button at once keeps a second click or key
            ' press from re-entering while the dialog is open. The button is enabled again on
            ' normal exit and in the Catch.
            If F2Button.Enabled Then

                F2Button.Select()
                F2Button.Enabled = False

                ' These are reset so the Nothing checks below can tell when a table was missing or
                ' empty and Select never ran.
                _drVen = Nothing
                _drCpa = Nothing

                ' The wait message is shown modelessly and closed before ShowDialog so it does not
                ' sit over the dialog. Finally closes it again in case an exception or a branch
                ' that never opens the dialog skipped that step.
                _oMsg = New Auxiliares.FrmShowAlert
                _oMsg.lblMSG.Text = "Aguarde..."
                _oMsg.Show(Me)
                _oMsg.Refresh()

                If Almevik.ProPublicas.bMultiloja Then
                    ' Encontra o produto do botao no grid
                    If Not ProdutosDataGridView.CurrentCell Is Nothing Then
                        i = ProdutosDataGridView.CurrentCell.RowIndex
                        j = ProdutosDataGridView.CurrentCell.ColumnIndex
                        If ProdutosDataGridView.Enabled Then
                            ' Only purchase columns map to a store. For example, a column named
                            ' "Compra001" becomes sLoja "001" after the Replace below.
                            If ProdutosDataGridView.Columns(j).Name.IndexOf("Compra") >= 0 Then
                                If ProdutosDataGridView.Rows.Count > 0 Then
                                    If i >= 0 Then
                                        With _oFormVerCur
                                            .sLoja = ProdutosDataGridView.Columns(j).Name
                                            .sLoja = .sLoja.Replace("Compra", "")
                                            .sCodProduto = ProdutosDataGridView.Rows(i).Cells("CODIGO").Value
                                            .ProdutoLabel.Text = (.sLoja + " - ") & ProdutosDataGridView.Rows(i).Cells("DESCRICAO").Value
                                            If _dsHisCpa.Tables.Count > 0 Then
                                                If _dsHisCpa.Tables(0).Rows.Count > 0 Then
                                                    ' Product code and store are matched as literal
                                                    ' strings in a DataTable filter expression. Select
                                                    ' returns an empty array when nothing matches, which
                                                    ' the Count check below handles.
                                                    _drVen = _dsHisCpa.Tables(0).Select("COD_PRODUTO = '" & ProdutosDataGridView.Rows(i).Cells("CODIGO").Value & "' AND COD_LOJA = '" & .sLoja & "'")
                                                End If
                                            End If
                                            If Not _drVen Is Nothing Then
                                                If _drVen.Count > 0 Then
                                                    ' Only the first matching sales row is handed to the
                                                    ' dialog.
                                                    ._drVdaCpa = _drVen(0)
                                                End If
                                            End If
                                            If _dsHisCpa.Tables.Count > 1 Then
                                                If _dsHisCpa.Tables(1).Rows.Count > 0 Then
                                                    _drCpa = _dsHisCpa.Tables(1).Select("COD_PRODUTO = '" & ProdutosDataGridView.Rows(i).Cells("CODIGO").Value & "' AND COD_LOJA = '" & .sLoja & "'")
                                                End If
                                            End If
                                            If Not _drCpa Is Nothing Then
                                                If _drCpa.Count > 0 Then
                                                    ' The purchase rows go over as a whole array, and
                                                    ' only when at least one matched. Otherwise this
                                                    ' method leaves the dialog's _drCpa unset.
                                                    ._drCpa = _drCpa
                                                End If
                                            End If
                                            Auxiliares.Auxiliar.FechaShow(_oMsg)
                                            ' The dialog is marked verified when _sHist is "S" in
                                            ' either letter case.
                                            ._bVerificado = (_sHist.ToUpper = "S")
                                            .ShowDialog(Me)
                                        End With
                                    End If
                                End If
                            End If
                        End If
                    End If
                Else
                    ' Single-store branch: the same two lookups as above, but with the fixed store
                    ' code. Here the wait message closes before the lookups rather than after
                    ' them.
                    If Not ProdutosDataGridView.CurrentCell Is Nothing Then
                        If ProdutosDataGridView.Enabled Then
                            If ProdutosDataGridView.Rows.Count > 0 Then
                                i = ProdutosDataGridView.CurrentCell.RowIndex
                                j = ProdutosDataGridView.CurrentCell.ColumnIndex
                                If i >= 0 Then
                                    With _oFormVerCur
                                        .sCodProduto = ProdutosDataGridView.Rows(i).Cells("CODIGO").Value
                                        .ProdutoLabel.Text = (Almevik.ProPublicas.sCodLoja + " - ") & ProdutosDataGridView.Rows(i).Cells("DESCRICAO").Value
                                        Auxiliares.Auxiliar.FechaShow(_oMsg)
                                        If _dsHisCpa.Tables.Count > 0 Then
                                            If _dsHisCpa.Tables(0).Rows.Count > 0 Then
                                                _drVen = _dsHisCpa.Tables(0).Select("COD_PRODUTO = '" & ProdutosDataGridView.Rows(i).Cells("CODIGO").Value & "' AND COD_LOJA = '" & Almevik.ProPublicas.sCodLoja & "'")
                                            End If
                                        End If
                                        If Not _drVen Is Nothing Then
                                            If _drVen.Count > 0 Then
                                                ._drVdaCpa = _drVen(0)
                                            End If
                                        End If
                                        If _dsHisCpa.Tables.Count > 1 Then
                                            If _dsHisCpa.Tables(1).Rows.Count > 0 Then
                                                _drCpa = _dsHisCpa.Tables(1).Select("COD_PRODUTO = '" & ProdutosDataGridView.Rows(i).Cells("CODIGO").Value & "' AND COD_LOJA = '" & Almevik.ProPublicas.sCodLoja & "'")
                                            End If
                                        End If
                                        If Not _drCpa Is Nothing Then
                                            If _drCpa.Count > 0 Then
                                                ._drCpa = _drCpa
                                            End If
                                        End If
                                        ._bVerificado = (_sHist.ToUpper = "S")
                                        .ShowDialog(Me)
                                    End With
                                End If
                            End If
                        End If
                    End If
                    ' Focus returns to the grid after the dialog closes, but only in the
                    ' single-store branch.
                    ProdutosDataGridView.Select()
                End If

                F2Button.Enabled = True

            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F2Button_click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            F2Button.Enabled = True
        Finally
            Auxiliares.Auxiliar.FechaShow(_oMsg)
            ' Finally runs on every path, so the dialog is disposed even when it was never shown.
            _oFormVerCur.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Uses the same disable and re-enable guard as F2. F5 and F6 differ only in the Boolean passed
    ''' to Marcar.
    ''' </summary>
    Private Sub F5Button_Click(sender As Object, e As EventArgs) Handles F5Button.Click

        Try

            If F5Button.Enabled Then

                F5Button.Select()
                F5Button.Enabled = False

                Marcar(False)

                F5Button.Enabled = True

            End If


        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F5Button", MessageBoxButtons.OK, MessageBoxIcon.Error)
            F5Button.Enabled = True
        End Try

    End Sub

    ''' <summary>
    ''' Same guard as F5, calling Marcar with True.
    ''' </summary>
    Private Sub F6Button_Click(sender As Object, e As EventArgs) Handles F6Button.Click

        Try

            If F6Button.Enabled Then

                F6Button.Select()
                F6Button.Enabled = False

                Marcar(True)

                F6Button.Enabled = True

            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F6Button", MessageBoxButtons.OK, MessageBoxIcon.Error)
            F6Button.Enabled = True
        End Try

    End Sub

    Private Sub F7Button_Click(sender As Object, e As EventArgs) Handles F7Button.Click

        Try

            If F7Button.Enabled Then

                F7Button.Select()
                F7Button.Enabled = False

                ' In multi-store mode PED101_MultiLoja runs once per store. Each code in
                ' _arrCodLoja is paired with the description at the same index in _arrDscLoja, so
                ' the two lists must keep the same length and order.
                If Almevik.ProPublicas.bMultiloja Then
                    If _arrCodLoja.Count > 0 Then
                        For intCont As Integer = 0 To _arrCodLoja.Count - 1
                            Call PED101_MultiLoja(_arrCodLoja(intCont).ToString, _arrDscLoja(intCont).ToString)
                        Next
                    End If
                Else
                    Call PED101_Loja()
                End If

                F7Button.Enabled = True

            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F7Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            F7Button.Enabled = True
        End Try

    End Sub

    ''' <summary>
    ''' Calls Sair(False, True). The F12 save paths call Sair(False, False) instead.
    ''' </summary>
    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click

        Try

            If F9Button.Enabled Then

                F9Button.Select()
                F9Button.Enabled = False

                Sair(False, True)

                F9Button.Enabled = True

            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            F9Button.Enabled = True
        End Try

    End Sub

    ''' <summary>
    ''' Switches between grid mode and text-box mode by flipping the grid's Enabled and the text
    ''' box's ReadOnly together. The two stay opposite only if they start opposite.
    ''' </summary>
    Private Sub F8Button_Click(sender As Object, e As EventArgs) Handles F8Button.Click

        Try

            If F8Button.Enabled Then

                F8Button.Select()
                F8Button.Enabled = False

                ProdutosDataGridView.Enabled = Not ProdutosDataGridView.Enabled
                ProdutoTextBox.ReadOnly = Not ProdutoTextBox.ReadOnly

                ' A read-only box takes the form's back color so it looks inactive. An editable
                ' box turns white.
                If ProdutoTextBox.ReadOnly Then
                    ProdutoTextBox.BackColor = BackColor
                    ProdutoTextBox.ForeColor = Color.Black
                Else
                    ProdutoTextBox.BackColor = Color.White
                    ProdutoTextBox.ForeColor = Color.Black
                End If

                If ProdutosDataGridView.Enabled Then
                    ' Botao sets F2, F5 and F6 from the grid's Enabled state, so it has to run
                    ' after the toggle above.
                    Call Botao(False)
                    ProdutosDataGridView.Focus()
                    ProdutosDataGridView.Refresh()
                    ProdutosDataGridView.Select()
                    ' DoEvents lets the grid repaint before the handler returns.
                    Application.DoEvents()
                Else
                    Call Botao(True)
                    ProdutoTextBox.Focus()
                    ProdutoTextBox.Select()
                    ProdutoTextBox.SelectAll()
                End If

                F8Button.Enabled = True

            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F8Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            F8Button.Enabled = True
        End Try

    End Sub

    ''' <summary>
    ''' Saves the order step by step. It checks the supplier and may show the price dialog, then
    ''' asks for a delivery date, then asks for a manufacturer in FormCpa005. Finally it inserts the
    ''' order or generates a store transfer, pausing the background backup while it does so.
    ''' </summary>
    Private Sub F12Button_Click(sender As Object, e As EventArgs) Handles F12Button.Click


        ' All three dialogs are created before the Try so that Finally can dispose them on every
        ' path.
        Dim _oFormCpa005 As New Almevik.FormCpa005
        Dim _oFormPreco As New FormPreco
        Dim _oFormEntrega As New FormEntrega
        Dim _dtFab As New DataTable
        Dim _bOK As Boolean

        Try

            If F12Button.Enabled Then

                F12Button.Select()
                F12Button.Enabled = False

                _oFormCpa005.bPesqLoja = False
                _bOK = True

                ' When VerificaFornecedor returns True it also fills _dtFab. The price dialog
                ' receives that table, the store lists and the grid itself. If the price dialog
                ' closes with _bSair False, Sair(False, False) runs and _bOK skips every later
                ' step.
                If VerificaFornecedor(_dtFab) Then
                    _oFormPreco._dtFab = _dtFab
                    _oFormPreco._arrCodLoja = _arrCodLoja
                    _oFormPreco._arrDscLoja = _arrDscLoja
                    _oFormPreco._dgProduto = ProdutosDataGridView
                    _oFormPreco._bMsg = False
                    _oFormPreco.ShowDialog(Me)

                    If Not _oFormPreco._bSair Then
                        _bOK = False
                        Sair(False, False)
                    End If
                End If
                If _bOK Then

                    With _oFormEntrega
                        ' The delivery dialog starts from the current _sDtEntrega. Its date is
                        ' kept only when it closed with _bSair False and returned a non-empty
                        ' value.
                        ._sDtaPrazoEntrega = _sDtEntrega
                        .ShowDialog(Me)
                        If Not ._bSair Then
                            If Not (._sDtaPrazoEntrega = String.Empty) Then
                                _sDtEntrega = ._sDtaPrazoEntrega
                            End If
                        End If
                    End With

                    _oFormCpa005.ShowDialog(Me)
                    If Not _oFormCpa005.drFabricante Is Nothing Then

                        ' The timer is stopped and any running backup thread is aborted before
                        ' saving, so GravaBackup does not overlap the insert. Exceptions from the
                        ' abort are ignored.
                        If BackupTimer.Enabled Then
                            BackupTimer.Enabled = False
                        End If

                        Try
                            If _thBackup.IsAlive Then
                                _thBackup.Abort()
                            End If
                        Catch ex As Exception

                        End Try

                        _drFabricante = _oFormCpa005.drFabricante

                        ' When bLoja is False, the order is inserted in multi-store or
                        ' single-store form and the form exits. Otherwise InsertTrans builds a
                        ' transfer. If that fails, or leaves _drTrans Nothing, the timer is turned
                        ' back on and the form stays open.
                        If Not _oFormCpa005.bLoja Then

                            If Almevik.ProPublicas.bMultiloja Then
                                Call Insert_Multiloja()
                            Else
                                Call Insert_Loja()
                            End If
                            Call Sair(False, False)

                        Else

                            If InsertTrans() AndAlso Not _drTrans Is Nothing Then
                                MessageBox.Show(Me, "Transferência " & _drTrans("NRO_TRANSLOJA").ToString & "Gerada !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                Call Sair(False, False)
                            Else
                                BackupTimer.Enabled = True
                            End If

                        End If

                    Else
                        ' Reached when FormCpa005 closed without a manufacturer. Only this message
                        ' is shown, and the backup timer was never touched.
                        MessageBox.Show(Me, "Selecione Fábricante !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    End If
                End If

                F12Button.Enabled = True

            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F12Button_click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            F12Button.Enabled = True
            ' Turns the timer back on in case the save threw after the backup was stopped above.
            BackupTimer.Enabled = True
        Finally
            _oFormCpa005.Dispose()
            _oFormPreco.Dispose()
            _oFormEntrega.Dispose()
        End Try


    End Sub

    ''' <summary>
    ''' Sets BackupTimer.Enabled from any thread. Off the UI thread it calls itself again through
    ''' the _Bkp delegate with Invoke, which runs it on the form's thread and waits for it to
    ''' finish.
    ''' </summary>
    Private Sub Ativa(bTimer As Boolean)

        Try

            If Me.InvokeRequired Then
                Dim _oBkp As New _Bkp(AddressOf Ativa)
                Me.Invoke(_oBkp, New Object() {bTimer})
            Else
                BackupTimer.Enabled = bTimer
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Ativa", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Returns True when the file at _sRestore is absent or was deleted. It returns False only when
    ''' an exception occurs, and then shows a message first.
    ''' </summary>
    Private Function ApagaArq() As Boolean
        Try
            ApagaArq = False
            If IO.File.Exists(_sRestore) Then
                IO.File.Delete(_sRestore)
                ApagaArq = True
            Else
                ApagaArq = True
            End If
        Catch ex As Exception
            ApagaArq = False
            MessageBox.Show(Me, ex.Message, "Erro ApagaArq", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function

    ''' <summary>
    ''' Each tick first reloads the interval. sTmp starts as "120" and goes to VarInis with the
    ''' "Restore"/"Tempo" key of online.ini in the current directory. Whatever string comes back is
    ''' read as whole seconds, so "120" becomes 120000 ms. A non-numeric value makes Convert.ToInt32
    ''' throw into the Catch.
    ''' </summary>
    Private Sub BackupTimer_Tick(sender As Object, e As EventArgs) Handles BackupTimer.Tick

        Dim sTmp As String

        sTmp = String.Empty

        Try

            sTmp = "120"
            Auxiliares.Publicas.objINI.VarInis("Restore", "Tempo", sTmp, CurDir() & "\online.ini", "RW")

            If BackupTimer.Interval <> Convert.ToInt32(sTmp) * 1000 Then
                BackupTimer.Interval = Convert.ToInt32(sTmp) * 1000
            End If

            ' A new backup thread starts only when the previous one has finished. The timer is
            ' disabled first, and this handler does not turn it back on after a successful start.
            ' IsBackground keeps the thread from holding the process open at exit.
            If Not _thBackup.IsAlive Then
                BackupTimer.Enabled = False
                _thBackup = New Threading.Thread(AddressOf GravaBackup) With {
                    .IsBackground = True
                }
                _thBackup.Start()
            End If

        Catch ex As Exception
            ' On error the timer stays off while the message is shown and any live backup thread
            ' is aborted. The timer is then enabled again so backups resume.
            BackupTimer.Enabled = False
            MessageBox.Show(Me, ex.Message, "Erro BackupTimer_Tick", MessageBoxButtons.OK, MessageBoxIcon.Error)
            If _thBackup.IsAlive Then
                _thBackup.Abort()
            End If
            BackupTimer.Enabled = True
        End Try

    End Sub

    ''' <summary>
    ''' Computes the suggested quantity in place on oSugestao, which is passed ByRef. The number of
    ''' decimals used for rounding comes back through iCasasDecimais. Any error is rethrown with the
    ''' method name added.
    ''' </summary>
    Private Sub CalcularSugestaoCompra(ByRef oSugestao As Almevik.ProPublicas.CalcSugestao,
                                       ByRef iCasasDecimais As Integer,
                                       bFalta As Boolean,
                                       bForcaSugestao As Boolean,
                                       sQtdVendaSugestao As String)
        Try

            oSugestao.dSugestao = 0
            ' Daily demand is scaled to iDias and reduced by stock, and minimum stock is reduced
            ' by stock too. The suggestion starts as the largest of the three. Example: dDemCalc
            ' 2, iDias 30, dEstoque 20 gives 40. dDemInf 1 gives 10 and dEstMin 50 gives 30, so
            ' the suggestion is 40.
            oSugestao.dDemCalc = oSugestao.dDemCalc * oSugestao.iDias - oSugestao.dEstoque
            oSugestao.dDemInf = oSugestao.dDemInf * oSugestao.iDias - oSugestao.dEstoque
            oSugestao.dEstMin = oSugestao.dEstMin - oSugestao.dEstoque
            oSugestao.dSugestao = oSugestao.dDemCalc

            If oSugestao.dSugestao < oSugestao.dDemInf Then
                oSugestao.dSugestao = oSugestao.dDemInf
            End If

            If oSugestao.dSugestao < oSugestao.dEstMin Then
                oSugestao.dSugestao = oSugestao.dEstMin
            End If

            Dim _dPrevisao As Decimal

            ' A positive dQtdVenda replaces the computed suggestion outright.
            If oSugestao.dQtdVenda > 0 Then
                If _sSugestao = "N" Then
                    If oSugestao.dSugestao < 0 Then
                        oSugestao.dSugestao = 0
                    End If
                End If
                _dPrevisao = oSugestao.dQtdVenda
                If _dPrevisao > 0 Then
                    oSugestao.dSugestao = _dPrevisao
                End If
            End If

            ' Negatives are cleared to 0 before the budget, shortage and order quantities are
            ' added on top.
            If oSugestao.dSugestao < 0 Then
                oSugestao.dSugestao = 0
            End If

            If oSugestao.dQtdOrcamento > 0 Then
                _dPrevisao = oSugestao.dSugestao + oSugestao.dQtdOrcamento
                If _dPrevisao > 0 Then
                    oSugestao.dSugestao = _dPrevisao
                End If
            End If

            If bFalta Then
                _dPrevisao = oSugestao.dQtdFalta
                If _dPrevisao > 0 Then
                    oSugestao.dSugestao += _dPrevisao
                End If
                _dPrevisao = oSugestao.dQtdEncomenda
                If _dPrevisao > 0 Then
                    oSugestao.dSugestao += _dPrevisao
                End If
            End If

            ' Pending quantity is taken off only when the suggestion is positive. The result is
            ' then divided by the package size to give packages. Example: 40 minus pending 4 is
            ' 36, and with dEmbalagem 12 that gives 3.
            If oSugestao.dSugestao > 0 Then
                'Desconta o pendente
                oSugestao.dSugestao = oSugestao.dSugestao - oSugestao.dPendente

                If oSugestao.dEmbalagem > 0 Then
                    oSugestao.dSugestao = oSugestao.dSugestao / oSugestao.dEmbalagem
                End If
            End If

            ' The suggestion and the three components are clamped at 0, so none of the values
            ' written back is negative.
            If oSugestao.dSugestao < 0 Then
                oSugestao.dSugestao = 0
            End If

            If oSugestao.dDemCalc < 0 Then
                oSugestao.dDemCalc = 0
            End If

            If oSugestao.dDemInf < 0 Then
                oSugestao.dDemInf = 0
            End If

            If oSugestao.dEstMin < 0 Then
                oSugestao.dEstMin = 0
            End If

            ' bForcaSugestao guarantees a suggestion of at least 1 when everything above came to
            ' 0.
            If bForcaSugestao Then
                If oSugestao.dSugestao = 0 Then
                    oSugestao.dSugestao = 1
                End If
            End If

            ' A result of 0 or more is a decimal count, and the four values are truncated to it,
            ' but only when the suggestion is positive. A negative result rounds all four up to
            ' integers and reports 0 decimals. For example, a suggestion of 3.4 becomes 4.
            iCasasDecimais = FormatarSugestao(oSugestao)

            If iCasasDecimais >= 0 Then

                If oSugestao.dSugestao > 0 Then

                    oSugestao.dSugestao = Auxiliares.Publicas.objAUX.Trunca(oSugestao.dSugestao, iCasasDecimais)
                    oSugestao.dEstMin = Auxiliares.Publicas.objAUX.Trunca(oSugestao.dEstMin, iCasasDecimais)
                    oSugestao.dDemCalc = Auxiliares.Publicas.objAUX.Trunca(oSugestao.dDemCalc, iCasasDecimais)
                    oSugestao.dDemInf = Auxiliares.Publicas.objAUX.Trunca(oSugestao.dDemInf, iCasasDecimais)

                End If

            Else
                iCasasDecimais = 0
                oSugestao.dSugestao = Math.Ceiling(oSugestao.dSugestao)
                oSugestao.dEstMin = Math.Ceiling(oSugestao.dEstMin)
                oSugestao.dDemCalc = Math.Ceiling(oSugestao.dDemCalc)
                oSugestao.dDemInf = Math.Ceiling(oSugestao.dDemInf)
            End If


        Catch ex As Exception
            Throw New Exception("Erro CalcularSugestaoCompra" & vbNewLine & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Botao sets F2, F5 and F6 to match the grid's Enabled state, so these keys work only in grid
    ''' mode.
    ''' </summary>
    Private Sub Botao(bHab As Boolean)

        Try

            F2Button.Enabled = ProdutosDataGridView.Enabled
            F5Button.Enabled = ProdutosDataGridView.Enabled
            F6Button.Enabled = ProdutosDataGridView.Enabled

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Botão", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

End Class
