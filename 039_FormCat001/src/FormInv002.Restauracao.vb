' Code-behind for an inventory count form, covering report printing, screen reset, bulk marking of
' grid rows, status messages from worker threads, report headers, row-by-row navigation, recovery
' of counts from a backup file, inventory number lookup and product lookup. Several members share
' form state. MontaCabecalho writes the report text into _sLinha and Imprimir writes that text to
' disk. NavegaGrid stores the target row in _iSel and raises _bSel so PreencheCampos reads that
' row instead of CurrentRow. PegaBackup fills the grid and _dsLote from the backup file, so it
' needs the products already loaded in ProdutoDataGridView.
Option Strict Off
Imports System.IO
Imports System.Threading
Imports System.Text

Imports Conexao
Imports Conexao.CommandClass
Imports Auxiliares
Imports Almevik
Imports Almevik.ProPublicas
Imports Microsoft
Partial Public Class FormInv002
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Writes the report text to a per-user file in the current directory and hands the path to
    ''' SReport.EnvImp. If _sLinha is still empty after AlimentaString, it shows a warning and
    ''' writes no file.
    ''' </summary>
    Private Sub Imprimir()
        Dim arquivo As FileStream = Nothing
        Dim sCab As String

        Try

            Dim sNomeArq As String
            ' Cleared first so the emptiness check below sees only what this call produced.
            _sLinha = String.Empty

            ' For user code 7 this gives "<current dir>\INV1017.TXT".
            sNomeArq = FileSystem.CurDir & "\INV101" & sUser & ".TXT"

            Call AlimentaString()

            If _sLinha = String.Empty Then
                MessageBox.Show(Me, "Não foi Possível Gerar Relatório !", vbNewLine & "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                ' Deleted first so no content from an earlier report remains in the file.
                If File.Exists(sNomeArq) Then
                    File.Delete(sNomeArq)
                End If
                _oGrava.CriarArquivo(sNomeArq, arquivo, 5000)
                _oGrava.AddText(arquivo, _sLinha)

                ' The stream is closed before the path goes to SReport.EnvImp, so the file is
                ' complete when it is read.
                If arquivo IsNot Nothing Then
                    arquivo.Close()
                End If

                sCab = "CLI001"

                Call SReport.EnvImp("Relatório Gerado com Sucesso.", sCab, sNomeArq, Me, "")

            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Imprimir", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Puts the form back to its empty state, discarding the loaded products and any lot data.
    ''' </summary>
    Private Sub LimpaTela()
        Try
            ' New empty containers also drop every lot table that PegaBackup merged into _dsLote.
            _dtInvPrd = New DataTable
            _dsLote = New DataSet

            ProdutoDataGridView.Rows.Clear()
            ProdutoDataGridView.Columns.Clear()

            ProdutoLabel.Text = String.Empty

            CodProdutoTextBox.Text = String.Empty
            Atributo1Label.Text = String.Empty
            Atributo2Label.Text = String.Empty
            EnderecoLabel.Text = String.Empty
            EstoqueLabel.Text = String.Empty

            ' Quantity fields show zero with iCasasQtd decimals; the value labels below use
            ' iCasasVlr instead.
            QtdTextBox.Text = objAUX.FormatDec(0, iCasasQtd, True)
            MinTextBox.Text = objAUX.FormatDec(0, iCasasQtd, True)
            DemTextBox.Text = objAUX.FormatDec(0, iCasasQtd, True)

            VlrInformadoLabel.Text = objAUX.FormatDec(0, iCasasVlr, True)
            VlrEstoqueLabel.Text = objAUX.FormatDec(0, iCasasVlr, True)
            VlrDiferencaLabel.Text = objAUX.FormatDec(0, iCasasVlr, True)

            EstDemCheckBox.Checked = False
            VencCheckBox.Checked = False

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro LimpaTela", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Sets the column-36 checkbox of every grid row to bMarcar and shows a progress alert while it
    ''' runs.
    ''' </summary>
    Private Sub MarcaProduto(bMarcar As Boolean)
        Try
            Dim i As Integer
            _oMsg = New FrmShowAlert
            _oMsg.Show(Me)
            _oMsg.lblMSG.Text = "Aguarde..."
            _oMsg.lblMSG.Refresh()
            _oMsg.Refresh()

            ' The form is disabled during the loop so the user cannot edit the grid while rows are
            ' being changed.
            Enabled = False

            For i = 0 To ProdutoDataGridView.Rows.Count - 1
                ProdutoDataGridView.Rows(i).Cells(36).Value = bMarcar
                ' The total in the progress text is the row count of _dtInvPrd, not of the grid.
                _oMsg.lblMSG.Text = "Produto " & (i + 1) & " de " & _dtInvPrd.Rows.Count
                _oMsg.Refresh()
                _oMsg.lblMSG.Refresh()
            Next i

            Enabled = True

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro MarcaProduto", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Runs on both success and failure, so the alert never stays open.
            Call FechaShowAndNull(_oMsg)
        End Try
    End Sub
    ''' <summary>
    ''' Shows a status text in MsgLabel and can be called from any thread.
    ''' </summary>
    Private Sub Mensagem(ByVal smsg As String)
        Dim oDelega As _MSG = Nothing
        ' A ThreadAbortException is swallowed silently, so a thread aborted while inside this
        ' method ends without a dialog; other errors are shown.
        Try
            ' Off the UI thread, the call is re-run through Invoke with the same text, because
            ' controls may only be touched on their own thread.
            If Me.InvokeRequired Then
                oDelega = New _MSG(AddressOf Mensagem)
                Me.Invoke(oDelega, New Object() {smsg})
            Else
                MsgLabel.Text = smsg
                MsgLabel.Refresh()
                Me.Refresh()
                ' DoEvents lets the label repaint while the UI thread is busy with a long task.
                Application.DoEvents()
                Me.Refresh()
            End If
        Catch TH As System.Threading.ThreadAbortException
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Mensagem", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the header lines, each marked "CAB=", in front of the body sAux and stores the whole
    ''' report text in _sLinha.
    ''' </summary>
    Private Sub MontaCabecalho(sAux As String, iItens As Integer)
        Dim sDt As String = String.Empty
        Try


            ' The current date comes from Util.PegaData and is turned into a string once, for use
            ' in either layout.
            sDt = _oData.DToST(Util.PegaData, False)
            ' Only "E", "F" and " L" (with its leading space) are handled. For any other value
            ' _sImprimir leaves _sLinha unchanged.
            Select Case _sImprimir
                Case "E", "F"

                    ' Assignment, not append, so any earlier text is replaced. The page number is
                    ' fixed at 1, padded to "001". This layout formats the date with SToC, while
                    ' the " L" layout inserts sDt as it is.
                    _sLinha = "CAB=GERAÇÃO DE CATÁLOGO" & objSTR.PadL("", 48, " ") & "Posição de: " & _oData.SToC(sDt) & Space(2) & "Pág: " & objSTR.PadL(1, 3, "0") & vbNewLine
                    _sLinha &= "CAB=SISTEMA RALRARO" & objSTR.PadL("", 30, " ") & ">INV101<" & objSTR.PadL(" Inventário:  ", 40, " ") & objSTR.PadL(_sNroInv, 4, " ") & vbNewLine
                    _sLinha &= " CAB=" & objSTR.PadL(" _", 100, " ") & vbNewLine
                    _sLinha &= " CAB=" & objSTR.PadR(" CÓDIGO", 15, " ") & objSTR.PadR(" DESCRIÇÃO", 39, " ")
                    _sLinha &= objSTR.PadR(" END.", 6, " ") & objSTR.PadR(" QTDE", 9, " ") & objSTR.PadL(" ESTOQUE", 9, " ") & objSTR.PadL(" COMPRA", 10, " ") & objSTR.PadL(" VENDA", 10, " ") & vbNewLine
                    _sLinha &= sAux

                ' This layout lists lots (code, product, expiry, lot quantity, stock quantity and
                ' difference) and is the only one that uses iItens.
                Case " L"
                    _sLinha = " CAB=GERAÇÃO DE CATÁLOGO" & objSTR.PadL("", 48, " ") & " Posição de: " & sDt & Space(2) & " Pág: " & objSTR.PadL(1, 3, " ") & vbNewLine
                    _sLinha &= " CAB=SISTEMA RALRARO" & objSTR.PadL("", 30, " ") & ">INV108<" & objSTR.PadL(" Inventário:  ", 40, " ") & objSTR.PadL(_sNroInv, 4, " ") & vbNewLine
                    _sLinha &= " CAB=" & objSTR.PadL(" _", 100, " ") & vbNewLine
                    _sLinha &= " CAB=" & objSTR.PadR(" Código", 15, " ") & objSTR.PadR(" Produto", 32, " ")
                    _sLinha &= objSTR.PadL(" Validade", 9, " ") & objSTR.PadL(" Qt.Lote", 13, " ") & " -" & objSTR.PadL(" Qt.Estoque", 13, " ") & " -> " & objSTR.PadR("Diferença", 13, " ") & vbNewLine

                    _sLinha &= sAux
                    ' Footer after the body; for iItens = 12 it is "Itens: " padded to 15
                    ' characters followed by "12" padded to 32.
                    _sLinha &= objSTR.PadR("Itens: ", 15, " ") & objSTR.PadR(iItens, 32, " ")


            End Select


        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro MontaCabecalho", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Moves the selection one row down for sTipo "P" or one row up for "A", after saving the
    ''' current entry through AtualizaGrid(bQtd).
    ''' </summary>
    Private Sub NavegaGrid(ByVal sender As Object, ByVal sTipo As String, ByVal bQtd As Boolean)
        Dim grid As DataGridView
        Try
            If ProdutoDataGridView.Rows.Count > 0 Then

                ' Runs before the move so the values entered for the current row are saved to that
                ' row.
                Call AtualizaGrid(bQtd)

                If sTipo = "P" Then

                    ' Pressing forward on the last row with VencCheckBox unchecked confirms the
                    ' count through the F12 handler instead of moving.
                    If ProdutoDataGridView.CurrentRow.Index = ProdutoDataGridView.Rows.Count - 1 AndAlso VencCheckBox.Checked = False Then
                        Call F12ConfirmaButton_Click(sender, New EventArgs)
                        Exit Sub
                    ElseIf VencCheckBox.Checked Then
                        _bSel = True
                    End If

                Else
                    If ProdutoDataGridView.CurrentRow.Index <> 0 Then
                        _bSel = True
                    End If
                End If
                _iSel = ProdutoDataGridView.CurrentRow.Index

                ' For example, with 5 rows and the current index 2, "P" moves to 3 and "A" moves
                ' to 1. From index 4, "P" takes the Else branch.
                If (_iSel < (ProdutoDataGridView.Rows.Count - 1) AndAlso sTipo = "P") OrElse (_iSel > 0 AndAlso sTipo = "A") Then

                    grid = ProdutoDataGridView
                    ' _bSel is True while the selection changes, so PreencheCampos reads _iSel
                    ' instead of CurrentRow. It is reset once the new row is selected.
                    grid.Rows(_iSel).Selected = False
                    _bSel = True

                    If sTipo = "P" Then
                        _iSel += 1
                    Else
                        _iSel -= 1
                    End If

                    grid.Rows(_iSel).Selected = True
                    _bSel = False

                    ' Column 34 is preferred for the current cell when it is visible; otherwise
                    ' column 6 is used.
                    If grid.Rows(_iSel).Cells(34).Visible Then
                        grid.CurrentCell = grid.Rows(_iSel).Cells(34)
                    Else
                        grid.CurrentCell = grid.Rows(_iSel).Cells(6)
                    End If

                    If CodProdutoTextBox.Enabled Then
                        CodProdutoTextBox.Focus()
                        CodProdutoTextBox.Select()
                        CodProdutoTextBox.SelectAll()
                    Else
                        QtdTextBox.Focus()
                        QtdTextBox.Select()
                        QtdTextBox.SelectAll()
                    End If
                    grid = Nothing
                Else
                    ' At the first or last row nothing moves; row 0 is deselected and focus goes
                    ' to the quantity box.
                    ProdutoDataGridView.Rows(0).Selected = False
                    QtdTextBox.Focus()
                    QtdTextBox.Select()
                    QtdTextBox.SelectAll()
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro NavegaGrid", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Looks for this inventory page's backup file. With bInicio True it replays the saved counts
    ''' and lots into the grid and _dsLote. In every case it deletes the file and then shows row 0
    ''' in the fields.
    ''' </summary>
    Private Function PegaBackup(ByRef bInicio As Boolean) As Boolean
        Dim i As Integer = Nothing
        Dim j As Integer = Nothing
        Dim sReg As String = New String(String.Empty)
        Dim sCod As String = New String(String.Empty)
        Dim sQtd As String = New String(String.Empty)
        Dim sLote As String = New String(String.Empty)

        Dim sarqInv As String = New String(String.Empty)
        Dim sRestauracao As String = New String(String.Empty)
        Dim stxBkp As New StringBuilder
        Dim dtCod As DataTable = New DataTable
        Dim bAtu As Boolean = Nothing
        Dim oArquivo As StreamReader = Nothing

        Try

            ' The user code is part of the name only when the checkbox column is visible. For
            ' inventory 15, user 3 and page 2 the names are INV153.2 and INV15.2.
            If ProdutoDataGridView.Rows(0).Cells(36).Visible Then
                sarqInv = FileSystem.CurDir & "\INV" & _sNroInv & sUser & "." & _iPage
            Else
                sarqInv = FileSystem.CurDir & "\INV" & _sNroInv & "." & _iPage
            End If

            ' Outside a restore, the backup timer and its thread are stopped first, so nothing
            ' writes the file while it is being deleted.
            If bInicio = False Then
                PararTimer()
            End If

                If File.Exists(sarqInv) Then
                    If bInicio Then
                        ' Encoding.Default reads the file in the system's default ANSI code page.
                        oArquivo = New StreamReader(New FileStream(sarqInv, FileMode.Open), System.Text.Encoding.Default)

                        Call FechaShowAndNull(_oMsg)

                        _oMsg = New FrmShowAlert
                        _oMsg.Show(Me)
                        _oMsg.lblMSG.Text = "Recuperando Inventário..."
                        _oMsg.Refresh()
                        _oMsg.lblMSG.Refresh()

                        Do While oArquivo.EndOfStream = False

                            sReg = oArquivo.ReadLine
                            ' Every line is kept, blank ones included, so the full backup text can
                            ' be logged below.
                            stxBkp.AppendLine(sReg)

                            If sReg.Trim <> String.Empty Then
                                ' A counted product line has the form "01;code;quantity".
                                If Trim(objSTR.RetString(sReg, ";", 1)) = "01" Then
                                    'Produto Contados 
                                    sCod = Trim(objSTR.RetString(sReg, ";", 2))
                                    sQtd = Trim(objSTR.RetString(sReg, ";", 3))

                                    i += 1
                                    ' The alert is updated every 10th product; at i = 10 it shows
                                    ' "Lendo Produto 11".
                                    If i > 0 AndAlso i Mod 10 = 0 Then
                                        _oMsg.lblMSG.Text = "Lendo Produto " & (i + 1) & " Backup"
                                        _oMsg.Refresh()
                                        _oMsg.lblMSG.Refresh()
                                    End If

                                    ' Only the first row whose column 0 matches the code is
                                    ' updated. Codes not present in the grid are skipped.
                                    For j = 0 To ProdutoDataGridView.Rows.Count - 1
                                        With ProdutoDataGridView.Rows(j)
                                            If sCod = .Cells(0).Value Then
                                                ProdutoDataGridView.CurrentCell = ProdutoDataGridView.Rows(j).Cells(1)
                                                QtdTextBox.Text = objAUX.FormatDec(sQtd, iCasasQtd, True)
                                                If ProdutoDataGridView.Rows(j).Cells(36).Visible Then
                                                    ProdutoDataGridView.Rows(j).Cells(36).Value = True
                                                End If
                                                Call AtualizaGrid(True)
                                                Exit For
                                            End If
                                        End With
                                    Next j


                                    'lotes
                                ElseIf Trim(objSTR.RetString(sReg, ";", 1)) = "02" Then

                                    ' A lot line has the form
                                    ' "02;code;lot;quantity;expiry;manufacture". Both dates go
                                    ' through SToCT.
                                    sCod = Trim(objSTR.RetString(sReg, ";", 2))
                                    sLote = Trim(objSTR.RetString(sReg, ";", 3))

                                    ' The lot is wrapped in a one-row table named after the
                                    ' product code, ready to be merged or added as it is.
                                    dtCod = New DataTable
                                    With dtCod.Columns
                                        .Add("QTD")
                                        .Add("VENCIMENTO")
                                        .Add("FABRICACAO")
                                        .Add("LOTE")
                                    End With
                                    dtCod.TableName = sCod
                                    dtCod.Rows.Add(Trim(objSTR.RetString(sReg, ";", 4)), _oData.SToCT(Trim(objSTR.RetString(sReg, ";", 5))), _oData.SToCT(Trim(objSTR.RetString(sReg, ";", 6))), sLote)

                                    ' Merge step: any stored lot with the same lot number under a
                                    ' matching table is overwritten. j keeps the last matching
                                    ' table, so a new lot can be appended to it.
                                    If _dsLote.Tables.Count > 0 Then
                                        j = -1
                                        bAtu = False
                                        For iTab As Integer = 0 To _dsLote.Tables.Count - 1
                                            For k As Integer = 0 To _dsLote.Tables(iTab).Rows.Count - 1
                                                ' Table names are compared with hyphens removed, so
                                                ' a table named "123-4" matches code "1234". j is
                                                ' only set for tables that already hold rows.
                                                If sCod = _dsLote.Tables(iTab).TableName.ToString.Replace("-", "") Then
                                                    j = iTab
                                                    If _dsLote.Tables(iTab).Rows(k)("LOTE") = sLote Then
                                                        bAtu = True
                                                        With _dsLote.Tables(iTab).Rows(k)
                                                            .Item("QTD") = dtCod.Rows(0)("QTD")
                                                            .Item("VENCIMENTO") = dtCod.Rows(0)("VENCIMENTO")
                                                            .Item("FABRICACAO") = dtCod.Rows(0)("FABRICACAO")
                                                        End With
                                                    End If
                                                End If
                                            Next
                                        Next

                                        ' If no lot matched, the row goes into the matching table;
                                        ' if no table matched either, the new one-row table is
                                        ' added.
                                        If bAtu = False Then
                                            If j >= 0 Then
                                                With dtCod.Rows(0)
                                                    _dsLote.Tables(j).Rows.Add(.Item("QTD"), .Item("VENCIMENTO"), .Item("FABRICACAO"), .Item("LOTE"))
                                                End With
                                            Else
                                                _dsLote.Tables.Add(dtCod)
                                            End If
                                        End If

                                    Else
                                        _dsLote.Tables.Add(dtCod)
                                    End If
                                End If
                            End If


                        Loop

                        ' The restore is logged with the full backup content, the billing date
                        ' from drEmpresa and the current store and user.
                        Call Registra_Ocor("Restaurou Invetário " & CatalogoTextBox.Text & " Arquivo " & sarqInv & vbNewLine & stxBkp.ToString, _oData.DToS(drEmpresa.Item("DTA_FATURAMENTO")), ProPublicas.sCodLoja, "X", "", sUser, Nothing)

                        sRestauracao = "Restauração Concluida, "

                        If _dsLote.Tables.Count > 0 Then
                            sReg = String.Empty
                            sRestauracao &= "Verifique Lotes Informados !"
                        Else
                            sRestauracao &= ""
                        End If

                        _oMsg.lblMSG.Text = "Recuperação Concluída !"
                        _oMsg.Refresh()
                        _oMsg.lblMSG.Refresh()

                        MessageBox.Show(sRestauracao, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)

                        ' Having lots turns VencCheckBox on, which changes how NavegaGrid treats
                        ' the last row.
                        If _dsLote.Tables.Count > 0 Then
                            VencCheckBox.Checked = True
                        End If

                        If Not oArquivo Is Nothing Then
                            oArquivo.Close()
                        End If

                    End If

                    ' Deleted on both paths. Without a restore this is all the method does with
                    ' the file.
                    File.Delete(sarqInv)

                End If

                ' The grid is repositioned to row 0, column 34 if visible or else column 1, and
                ' its values are copied into the fields.
                If ProdutoDataGridView.Rows(0).Cells(34).Visible Then
                    ProdutoDataGridView.CurrentCell = ProdutoDataGridView.Rows(0).Cells(34)
                Else
                    ProdutoDataGridView.CurrentCell = ProdutoDataGridView.Rows(0).Cells(1)
                End If
                Call PreencheCampos()

                If _dsLote.Tables.Count > 0 Then
                    VencCheckBox.Checked = True
                End If

                Return True

        Catch ex As Exception
            ' Only a failed restore is reported: the calls that only delete the file run after
            ' IniciaTela has emptied the grid.
            If bInicio Then MessageBox.Show(Me, ex.Message, "Erro PegaBackup", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        Finally
            If Not oArquivo Is Nothing Then
                oArquivo.Close()
            End If
            Call FechaShowAndNull(_oMsg)

        End Try
    End Function
    ''' <summary>
    ''' Asks the database for the inventory number of store _sCodLoja. It returns that number only
    ''' when the query yields exactly one row and returns an empty string otherwise, after showing a
    ''' message.
    ''' </summary>
    Private Function PegaNroInv() As String
        Dim dt As New DataTable
        Try
            PegaNroInv = String.Empty

            _oCommando.CommandText = SQLCommandClass.NroInventario
            With _oCommando.Parameters
                .Clear()
                .AddWithValue("@CODLOJA", _sCodLoja)
            End With

            ' Zero rows and several rows are both treated as failure.
            If THGenericReadSql(dt, _oCommando, "Inventario", Nothing, True) AndAlso dt.Rows.Count = 1 Then
                PegaNroInv = dt.Rows(0)("NRO_INVENTARIO").ToString
            Else
                MessageBox.Show(Me, "Não foi Possível Gerar Número de Inventário !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

        Catch ex As Exception
            PegaNroInv = String.Empty
            MessageBox.Show(Me, ex.Message, "Erro PegaNroInv", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function
    ''' <summary>
    ''' Disables TimerBkp and aborts _thBackup if it is still running. When the timer is already
    ''' disabled, the thread is left alone.
    ''' </summary>
    Private Sub PararTimer()
        Try

            If TimerBkp.Enabled Then
                TimerBkp.Enabled = False
                If _thBackup.IsAlive Then
                    _thBackup.Abort()
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro PararTimer", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Opens the product search with the typed text and returns the chosen COD_PRODUTO, or an empty
    ''' string when drCod is still Nothing after PsqProduto.
    ''' </summary>
    Private Function PesquisaProduto(sProd As String) As String
        Dim drCod As DataRow = Nothing


        Dim objPadraoSelecao As New PadraoSelecao

        Try
            PesquisaProduto = String.Empty

            Call PsqProduto(Trim(sProd), "A", True, objPadraoSelecao, drCod, _oCommando, sCodLoja)

            If Not drCod Is Nothing Then
                PesquisaProduto = drCod.Item("COD_PRODUTO").ToString
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro PesquisaProduto", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            PesquisaProduto = String.Empty
        Finally
            ' Also closes any open _oMsg alert, on every path.
            Call FechaShowAndNull(_oMsg)
        End Try
    End Function
    ''' <summary>
    ''' Copies the selected grid row into the text boxes and labels. That row is _iSel while _bSel
    ''' is True, otherwise the current row.
    ''' </summary>
    Private Sub PreencheCampos()
        Dim dgr As DataGridViewRow
        Try

            If _bSel = False Then
                _iSel = ProdutoDataGridView.CurrentRow.Index
            End If

            With ProdutoDataGridView
                dgr = .Rows(_iSel)

                ' Column map: 0 code, 1 product, 3 and 4 attributes, 5 address, 11 stock, 6
                ' counted quantity, 12 minimum, 13 demand.
                CodProdutoTextBox.Text = dgr.Cells(0).Value.ToString
                ProdutoLabel.Text = dgr.Cells(1).Value.ToString
                Atributo1Label.Text = dgr.Cells(3).Value.ToString
                Atributo2Label.Text = dgr.Cells(4).Value.ToString
                EnderecoLabel.Text = dgr.Cells(5).Value.ToString
                ' Stock and quantity are formatted with iCasasQtd decimals and converted through
                ' Decimal before being shown.
                EstoqueLabel.Text = CStr(Convert.ToDecimal(objAUX.FormatDec(dgr.Cells(11).Value, iCasasQtd, True)))
                QtdTextBox.Text = CStr(Convert.ToDecimal(objAUX.FormatDec(dgr.Cells(6).Value, iCasasQtd, True)))
                MinTextBox.Text = dgr.Cells(12).Value.ToString
                DemTextBox.Text = dgr.Cells(13).Value.ToString

            End With

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro PreencheCampos", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
End Class
