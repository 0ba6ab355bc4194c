' Routines behind the inventory screen: they record a catalogue as an inventory in the database,
' load product pages, print a report, reset the screen and move through the product grid.
' InserirCatalogo updates the inventory header first and only then sends product insert statements
' built from the grid rows, in batches of about fifty. InventarioProduto reads one page of
' products for the current store and inventory. Imprimir clears the shared _sLinha text and calls
' AlimentaString; it writes a per-user text file only when _sLinha is no longer empty.
' MontaCabecalho also fills _sLinha, and the progress window _oMsg is shared, opened and closed by
' several routines.
Imports System.IO
Imports Auxiliares
Imports Almevik

Partial Public Class FormInv001
    Inherits System.Windows.Forms.Form

#Region "ROTINAS DA TELA"

    ''' <summary>
    ''' Writes the header with status "A", type "M" and zero stock and informed values, then sends
    ''' one insert statement per grid row. If the header update returns False, no rows are sent and
    ''' no error is raised.
    ''' </summary>
    Private Sub InserirCatalogo()
        Dim oCommand As New Conexao.GenericCommand
        Dim mValor As Decimal
        Dim oDadoProduto As New FormCat002.StrDado
        Dim iCont050 As Integer = 50
        Dim sAux As New System.Text.StringBuilder
        Try

            oCommand.Connection = Me._oCommando.Connection
            ' The header update and the later batches share this command object and the form's
            ' connection; only CommandText and Parameters change between calls.
            oCommand.CommandText = SQLCommandClass.UpdateCabInventario()

            With oCommand.Parameters
                .Clear()
                .AddWithValue("@NROINVENTARIO", Me.CatalogoTextBox.Text.Trim)
                .AddWithValue("@STATUSINVENTARIO", "A")
                .AddWithValue("@TIPINVENTARIO", "M")
                .AddWithValue("@DTAMOVIMENTACAO", Me._oData.DToS(Publicas.drEmpresa("DTA_FATURAMENTO")))
                .AddWithValue("@CODUSUARIO", ProPublicas.sUser)
                .AddWithValue("@VLRESTOQUE", 0)
                .AddWithValue("@CODLOJA", Me._sCodLoja)
                .AddWithValue("@VLRINFORMADO", 0)
                .AddWithValue("@CODTIPODIGITACAO", "1")
            End With

            If Me._oAdo.GenericExecSqlNonQuery(oCommand, True, False, True, True) Then
                For i As Integer = 0 To Me.ProdutoDataGridView.Rows.Count - 1

                    ' Refreshes the progress text every 50 rows rather than on each row, so a
                    ' 1,000-row grid repaints it 19 times.
                    If i > 0 Then
                        If i Mod iCont050 = 0 Then
                            Me._oMsg.lblMSG.Text = "Verificando Produto " & (i + 1) & " De " & Me.ProdutoDataGridView.Rows.Count
                            Me._oMsg.Refresh()
                            Me._oMsg.lblMSG.Refresh()
                        End If
                    End If

                    With Me.ProdutoDataGridView.Rows(i)
                        mValor = CDec((.Cells("QTAESTOQUE").Value * .Cells("VALORCOMPRA").Value) + mValor)
                    End With

                    With oDadoProduto
                        .sCodProd = Me.ProdutoDataGridView.Rows(i).Cells("CODIGO").Value.ToString
                        .sDscProd = Me.ProdutoDataGridView.Rows(i).Cells("DESCRICAO").Value.ToString
                        ' Cell values are read as they stand, so an empty CODIGO or DESCRICAO cell
                        ' fails on ToString and the whole routine throws.
                        .iNroSeq = Me.ProdutoDataGridView.Rows(i).Cells("NROSEQ").Value
                        .dQtdEstMin = Convert.ToDecimal(0)
                        .dQtdEst = Convert.ToDecimal(Me.ProdutoDataGridView.Rows(i).Cells("QTAESTOQUE").Value)
                    End With

                    ' The statement is built as text, so single quotes are removed from the
                    ' description before it goes into the SQL.
                    sAux.AppendLine(SQLCommandClass.InsertProdInventario(oDadoProduto.sCodProd,
                                                                         oDadoProduto.sDscProd.Replace("'", ""),
                                                                         oDadoProduto.dQtdEst,
                                                                         oDadoProduto.iNroSeq,
                                                                         oDadoProduto.dQtdEstMin, 1))

                    ' A batch is sent at i = 50, 100, 150 and so on, and at the last row. For 120
                    ' rows that gives 51 statements at i = 50, 50 at i = 100 and 19 at i = 119.
                    If i = (Me.ProdutoDataGridView.Rows.Count - 1) OrElse (i > 0 AndAlso i Mod iCont050 = 0) Then
                        ' The parameters are reset for the insert batch, because the header
                        ' parameters set above no longer match the statements.
                        With oCommand.Parameters
                            .Clear()
                            .AddWithValue("@NROINVENTARIO", Me.CatalogoTextBox.Text.Trim)
                            .AddWithValue("@CODLOJA", Me._sCodLoja)
                            .AddWithValue("@STATUSINVENTARIOPRODUTO", "A")
                            .AddWithValue("@QTDINFORMADO", 0)
                        End With

                        oCommand.CommandText = sAux.ToString()
                        If Me._oAdo.GenericExecSqlNonQuery(oCommand, True, False, False, True) Then
                            sAux.Clear()
                            ' Lets the form repaint and handle messages between batches so the
                            ' screen does not freeze on large grids.
                            Application.DoEvents()
                        Else
                            Throw New Exception("Erro InserirCatalogo" & ControlChars.NewLine & "Erro ao gravar Catalogo no Banco de Dados!")
                        End If
                    End If
                Next

                ' Sends whatever is still buffered once the loop ends. With an empty grid the loop
                ' never runs and nothing is sent here.
                If sAux.ToString <> String.Empty Then
                    oCommand.CommandText = sAux.ToString()
                    If Me._oAdo.GenericExecSqlNonQuery(oCommand, True, False, False, True) Then
                        sAux.Clear()
                        Application.DoEvents()
                    Else
                        Throw New Exception("Erro InserirCatalogo" & ControlChars.NewLine & "Erro ao gravar Catalogo no Banco de Dados!")
                    End If
                End If

            End If

        Catch ex As Exception
            ' Every failure, including the batch errors thrown above, reaches the caller with this
            ' prefix added, so the caller must catch it.
            Throw New Exception("Erro InserirCatalogo" & ControlChars.NewLine & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Returns the products for the store, inventory number and page held in the form fields, using
    ''' the query chosen by sStatus. Any failed read or error gives an empty table instead of
    ''' Nothing.
    ''' </summary>
    Private Function InventarioProduto(ByVal sStatus As String) As DataTable
        Dim oDTTemp As DataTable = New DataTable
        Dim oDT As DataTable = New DataTable
        Dim mMsgErro As Exception = Nothing

        Try
            ' Closes any progress window left open before showing a new one, and the Finally block
            ' closes it again on every path.
            Call Auxiliar.FechaShowAndNull(_oMsg)
            Call Auxiliar.IniciaShow(_oMsg, "Verificando Produtos...", Me, 0, True)

            _oCommando.CommandText = SQLCommandClass.InventarioPrd(sStatus)

            With _oCommando.Parameters
                .Clear()
                .AddWithValue("@CODLOJA", _sCodLoja)
                .AddWithValue("@NROINVENTARIO", _sNroInv)
                .AddWithValue("@NROPAGINA", _iPage)
            End With

            ' oDT is only handed back when THGenericReadSql reports success; otherwise the empty
            ' table created above is returned.
            If Me.THGenericReadSql(oDT, _oCommando, "INV", mMsgErro, True) Then
                oDTTemp = oDT
            End If
        Catch Ex As Exception
            ' Errors are shown here and not passed on, so callers only see an empty result.
            MessageBox.Show(Me, Ex.Message, "Erro Inventario", MessageBoxButtons.OK, MessageBoxIcon.Error)
            oDTTemp = New DataTable
        Finally
            Call Auxiliar.FechaShowAndNull(_oMsg)
        End Try

        Return oDTTemp
    End Function

    Private Sub Imprimir()
        Dim fsArq As FileStream = Nothing
        Dim sArquivo As String, sArqPdf As String
        Try
            _sLinha = String.Empty

            ' The file goes in the current directory and is named after the user, so different
            ' users do not overwrite each other's report.
            sArquivo = CurDir() & "\INV101" & ProPublicas.sUser & ".TXT"
            AlimentaString()

            ' An empty _sLinha after AlimentaString means there is nothing to print, and no file
            ' is written.
            If _sLinha <> String.Empty Then
                ' Deletes a report left by an earlier run so the new file starts empty.
                If File.Exists(sArquivo) Then
                    File.Delete(sArquivo)
                End If

                _oGrava.CriarArquivo(sArquivo, fsArq, 5000)
                _oGrava.AddText(fsArq, _sLinha)

                ' The stream is closed before the file is passed on for printing, so its contents
                ' are complete when the report is sent.
                If Not fsArq Is Nothing Then
                    fsArq.Close()
                End If

                sArqPdf = "CLI001"
                SReport.EnvImp("Relatório Gerado com Sucesso.", sArqPdf, sArquivo, Me, "")
            Else
                MessageBox.Show(Me, "Não foi Possível Gerar Relatório !", vbNewLine & "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch Ex As Exception
            MessageBox.Show(Me, Ex.Message, "Erro Imprimir", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Drops the cached product table and lot dataset and clears both rows and columns of the grid,
    ''' so the next load builds the columns again.
    ''' </summary>
    Private Sub LimpaTela()
        Try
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
            ' Quantity fields are formatted with the quantity decimal setting and value labels
            ' with the value decimal setting, so zero shows with the right number of places.
            QtdTextBox.Text = Publicas.objAUX.FormatDec(0, ProPublicas.iCasasQtd, True)
            MinTextBox.Text = Publicas.objAUX.FormatDec(0, ProPublicas.iCasasQtd, True)
            DemTextBox.Text = Publicas.objAUX.FormatDec(0, ProPublicas.iCasasQtd, True)
            VlrInformadoLabel.Text = Publicas.objAUX.FormatDec(0, ProPublicas.iCasasVlr, True)
            VlrEstoqueLabel.Text = Publicas.objAUX.FormatDec(0, ProPublicas.iCasasVlr, True)
            VlrDiferencaLabel.Text = Publicas.objAUX.FormatDec(0, ProPublicas.iCasasVlr, True)
            EstDemCheckBox.Checked = False
            VencCheckBox.Checked = False
        Catch Ex As Exception
            MessageBox.Show(Me, Ex.Message, "Erro LimpaTela", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Sets the selection column of every grid row to bMarcar. The form is disabled during the loop
    ''' and the progress text is updated on each row.
    ''' </summary>
    Private Sub MarcaProduto(ByVal bMarcar As Boolean)
        Try

            _oMsg = New FrmShowAlert
            _oMsg.Show(Me)

            _oMsg.lblMSG.Text = "Aguarde..."
            _oMsg.lblMSG.Refresh()
            _oMsg.Refresh()

            Me.Enabled = False
            For indice_corrente As Integer = 0 To Me.ProdutoDataGridView.Rows.Count - 1
                Me.ProdutoDataGridView.Rows(indice_corrente).Cells(Colunas.SEL).Value = bMarcar
                _oMsg.lblMSG.Text = "Produto " & (indice_corrente + 1) & " de " & Me.ProdutoDataGridView.Rows.Count
                _oMsg.Refresh()
                _oMsg.lblMSG.Refresh()
            Next
            Me.Enabled = True

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro MarcaProduto", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' The progress window is always closed, even when marking fails partway.
            Call Auxiliar.FechaShowAndNull(_oMsg)
        End Try
    End Sub

    ''' <summary>
    ''' Can be called from any thread: off the UI thread it re-invokes itself through the _MSG
    ''' delegate so the label is only changed on the form's thread.
    ''' </summary>
    Private Sub Mensagem(ByVal smsg As String)

        Dim MSG As _MSG = Nothing
        Try
            If Me.InvokeRequired Then
                MSG = New _MSG(AddressOf Mensagem)
                Me.Invoke(MSG, New Object() {(smsg)})
            Else
                MsgLabel.Text = smsg
                MsgLabel.Refresh()
            End If
        Catch ex As Threading.ThreadAbortException

        Catch Ex As Exception
            MessageBox.Show(Ex.Message, "Erro Mensagem", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Replaces _sLinha with header lines marked "CAB=" followed by the body text in sAux. Any
    ''' _sImprimir value other than "E", "F" or "L" leaves _sLinha untouched.
    ''' </summary>
    Private Sub MontaCabecalho(ByVal sAux As String, ByVal iItens As Integer)
        Dim sPosDe As String = String.Empty
        Try
            sPosDe = Me._oData.DToST(Conexao.Util.PegaData)
            Select Case Me._sImprimir
                Case "E", "F"
                    ' "E" and "F" print the date through SToC, and the page number is padded with
                    ' zeros, giving "001".
                    _sLinha = "CAB= CATÁLOGO" & Publicas.objSTR.PadL("", 48, " ") & "Posição de: " & Me._oData.SToC(sPosDe) & Space(2) & "Pág: " & Publicas.objSTR.PadL(1, 3, "0") & vbNewLine
                    _sLinha += "CAB=SISTEMA RALRARO" & Publicas.objSTR.PadL("", 30, " ") & ">INV101<" & Publicas.objSTR.PadL(" Inventário:  ", 40, " ") & Publicas.objSTR.PadL(Me._sNroInv, 4, " ") & vbNewLine
                    _sLinha += " CAB=" & Publicas.objSTR.PadL(" _", 100, " ") & vbNewLine
                    _sLinha += " CAB=" & Publicas.objSTR.PadR(" CÓDIGO", 15, " ") & Publicas.objSTR.PadR(" DESCRIÇÃO", 39, " ")
                    _sLinha += Publicas.objSTR.PadR(" END.", 6, " ") & Publicas.objSTR.PadR(" QTDE", 9, " ") & Publicas.objSTR.PadL(" ESTOQUE", 9, " ") & Publicas.objSTR.PadL(" COMPRA", 10, " ") & Publicas.objSTR.PadL(" VENDA", 10, " ") & vbNewLine
                    _sLinha += sAux
                ' "L" lays out lot columns (validity, lot quantity, stock quantity, difference),
                ' prints the date without SToC and adds an item count line after the body.
                Case "L"
                    _sLinha = " CAB= CATÁLOGO" & Publicas.objSTR.PadL("", 48, " ") & " Posição de: " & sPosDe & Space(2) & " Pág: " & Publicas.objSTR.PadL(1, 3, " ") & vbNewLine
                    _sLinha += " CAB=SISTEMA RALRARO" & Publicas.objSTR.PadL("", 30, " ") & ">INV108<" & Publicas.objSTR.PadL(" Inventário:  ", 40, " ") & Publicas.objSTR.PadL(Me._sNroInv, 4, " ") & vbNewLine
                    _sLinha += " CAB=" & Publicas.objSTR.PadL(" _", 100, " ") & vbNewLine
                    _sLinha += " CAB=" & Publicas.objSTR.PadR(" Código", 15, " ") & Publicas.objSTR.PadR(" Produto", 32, " ")
                    _sLinha += Publicas.objSTR.PadL(" Validade", 9, " ") & Publicas.objSTR.PadL(" Qt.Lote", 13, " ") & " -" & Publicas.objSTR.PadL(" Qt.Estoque", 13, " ") & " -> " & Publicas.objSTR.PadR("Diferença", 13, " ") & vbNewLine
                    _sLinha += sAux
                    _sLinha += Publicas.objSTR.PadR("Itens: ", 15, " ") & Publicas.objSTR.PadR(iItens, 32, " ")
            End Select

        Catch Ex As Exception
            MessageBox.Show(Me, Ex.Message, "Erro MontaCabecalho", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' sTipo "P" moves to the next row and "A" to the previous one. The grid edits are saved first
    ''' through AtualizaGrid, and nothing happens on an empty grid.
    ''' </summary>
    Private Sub NavegaGrid(ByVal sender As Object, ByVal sTipo As String, ByVal bQtd As Boolean)
        Dim bAux As Boolean
        Try
            If ProdutoDataGridView.Rows.Count > 0 Then
                Call AtualizaGrid(bQtd)

                ' In manual mode, confirming is only allowed once the grid holds as many rows as
                ' _dtInvPrd; otherwise it is always allowed.
                If _bManual Then
                    bAux = ProdutoDataGridView.RowCount = _dtInvPrd.Rows.Count
                Else
                    bAux = True
                End If

                ' Moving forward from the last row with VencCheckBox unchecked runs the confirm
                ' button handler instead of moving.
                If sTipo = "P" Then
                    If ProdutoDataGridView.CurrentRow.Index = (ProdutoDataGridView.Rows.Count - 1) Then
                        If VencCheckBox.Checked = False Then
                            If bAux Then
                                Call F12ConfirmaButton_Click(sender, New EventArgs)
                                Exit Sub
                            End If
                        End If
                    End If

                    If VencCheckBox.Checked Then
                        _bSel = True
                    End If

                Else
                    If ProdutoDataGridView.CurrentRow.Index <> 0 Then
                        _bSel = True
                    End If
                End If

                _iSel = ProdutoDataGridView.CurrentRow.Index

                ' A move happens only away from the edges. With 10 rows, "P" at index 3 goes to 4,
                ' but "P" at index 9 or "A" at index 0 falls to the Else branch.
                If (_iSel < (ProdutoDataGridView.Rows.Count - 1) AndAlso sTipo = "P") OrElse (_iSel > 0 AndAlso sTipo = "A") Then
                    With ProdutoDataGridView
                        .Rows(_iSel).Selected = False
                        ' _bSel stays True while the old row is unselected and the new one
                        ' selected, and it is reset afterwards.
                        _bSel = True
                        If sTipo = "P" Then
                            _iSel = _iSel + 1
                        Else
                            _iSel = _iSel - 1
                        End If

                        .Rows(_iSel).Selected = True
                        _bSel = False

                        ' The cursor lands on the final quantity column when it is shown,
                        ' otherwise on the informed quantity column.
                        If .Rows(_iSel).Cells(Colunas.QTD_FINAL).Visible Then
                            .CurrentCell = .Rows(_iSel).Cells(Colunas.QTD_FINAL)
                        Else
                            .CurrentCell = .Rows(_iSel).Cells(Colunas.QTD_INFORMADA)
                        End If

                        ' Focus returns to the product code box when it is enabled, so the next
                        ' entry can be typed at once; otherwise it goes to the quantity box.
                        If CodProdutoTextBox.Enabled Then
                            CodProdutoTextBox.Focus()
                            CodProdutoTextBox.Select()
                            CodProdutoTextBox.SelectAll()
                        Else
                            QtdTextBox.Focus()
                            QtdTextBox.Select()
                            QtdTextBox.SelectAll()
                        End If
                    End With
                Else

                    ' At an edge, row 0 is unselected and focus goes to the quantity box, or in
                    ' manual mode to the code box when it is enabled.
                    If _bManual = False Then
                        With ProdutoDataGridView
                            .Rows(0).Selected = False
                            QtdTextBox.Focus()
                            QtdTextBox.Select()
                            QtdTextBox.SelectAll()
                        End With
                    Else
                        ProdutoDataGridView.Rows(0).Selected = False
                        If CodProdutoTextBox.Enabled Then
                            CodProdutoTextBox.Focus()
                            CodProdutoTextBox.Select()
                            CodProdutoTextBox.SelectAll()
                        Else
                            QtdTextBox.Focus()
                            QtdTextBox.Select()
                            QtdTextBox.SelectAll()
                        End If
                    End If

                End If

            End If
        Catch Ex As Exception
            MessageBox.Show(Me, Ex.Message, "Erro NavegaGrid", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

#End Region

End Class
