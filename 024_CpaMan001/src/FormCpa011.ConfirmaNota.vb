' Confirms changes to a purchase note that is already recorded. The confirm handler checks
' permission, the CNPJ/CPF and the grid state, and asks at most one confirmation before edits that
' change stock. It then writes expiry lots and builds one SQL batch from the grid rows, which it
' runs in a single call. Rows flagged "A" go through AltProd, rows flagged "N" go through AddProd,
' and the rest go through AtuProd. Each of these fills strProd with PreencheStruct and appends
' statements to the shared oComando.CommandText. The lot step must run before the batch is built,
' because AdicionaLote replaces oComando's text and parameters.
Imports System.IO
Imports Conexao
Imports Almevik
Imports Auxiliares.Auxiliar.TipoMsg
Imports Auxiliares
Imports CpaMan001.ModBusca.TipoBusca
Imports FormCom001.FormCom001

Partial Public Class FormCpa011
    Inherits Form

    ''' <summary>
    ''' The button is disabled on entry, so a second click during the save is ignored. Most exits
    ''' enable it again, either directly or through the dv label. The Finally block closes the
    ''' progress window oMsg on every exit, including the Exit Sub paths.
    ''' </summary>
    Private Sub F12ConfirmaButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles F12ConfirmaButton.Click
        Dim ResultAltera As DialogResult = New DialogResult
        Dim dv As New DataTable

        Try

            If F12ConfirmaButton.Enabled = False Then
                Exit Sub
            Else
                F12ConfirmaButton.Enabled = False
            End If
            ' Permission check for changing a note. When it fails, nothing is saved and the button
            ' is enabled again.
            If Permissao.Autoriza_Modulo_Funcao(463, sUser, sCodLoja, oComando.Connection, False, "", False) = False Then
                MessageBox.Show(Me, "Usuário Sem Permissão Para Alteração de Nota!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                GoTo dv
            End If
            bPedido = False
            _relatedCode = String.Empty
            ' With no CNPJ/CPF, the F7 handler sends the user to the data screen and the save
            ' stops.
            If CnpjTextBox.Text = String.Empty Then
                MessageBox.Show("Por Favor Informe um CNPJ\CPF Válido.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                F7DadosButton_Click(sender, New System.EventArgs)
                Exit Sub
            End If
            If ProdutoNotaDataGridView.RowCount <= 0 Then
                GoTo dv
            End If

            ' Saving works only from the NOTA tab; anywhere else the click just jumps to dv.
            If CpaTabControl.SelectedTab.Text.ToUpper <> "NOTA" Then
                GoTo dv
            End If

            F12ConfirmaButton.Select()
            F12ConfirmaButton.Enabled = False

            If VerificaPsico("E") = False Then
                F12ConfirmaButton.Enabled = True
                Exit Sub
            End If
            ' The scan looks for a new item (FLAGPROD "N") or for a changed quantity on an altered
            ' item ("A"), and asks at most one question. No leaves the note unsaved; Yes ends the
            ' scan.
            For i As Integer = 0 To ProdutoNotaDataGridView.Rows.Count - 1
                If ProdutoNotaDataGridView.Rows(i).Cells("FLAGPROD").Value = "N" Then
                    ResultAltera = MessageBox.Show("Foi Adicionado Novo Item(s), o Estoque Será Alterado." & vbNewLine &
                                                  "Confirma Mesmo Assim?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2)
                    If ResultAltera = vbNo Then

                        F12ConfirmaButton.Enabled = True
                        Exit Sub
                    End If
                    Exit For
                End If
                If ProdutoNotaDataGridView.Rows(i).Cells("FLAGPROD").Value = "A" Then
                    For j As Integer = 0 To dtNotaProd.Rows.Count - 1
                        ' The original line is matched by product code plus sequence, so two lines
                        ' of the same product stay apart.
                        If dtNotaProd.Rows(j)("COD_PRODUTO") = ProdutoNotaDataGridView.Rows(i).Cells("CODIGO").Value AndAlso
                           dtNotaProd.Rows(j)("IDE_SEQFIS") = ProdutoNotaDataGridView.Rows(i).Cells("ORDEM").Value Then
                            ' True when the received quantity differs from the ordered one. The
                            ' double conversion keeps the result of that comparison.
                            If Convert.ToBoolean(Convert.ToDecimal((ProdutoNotaDataGridView.Rows(i).Cells("RECEBIDO").Value <> dtNotaProd.Rows(j)("QTD_PEDIDO")))) = True Then
                                ResultAltera = MessageBox.Show("Foram Efetuadas Alterações de Quantidade de Entrada de Produto(s), " & vbNewLine &
                                                  "o Estoque Será Alterado.Confirma Mesmo Assim?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2)

                                If ResultAltera = vbNo Then
                                    F12ConfirmaButton.Enabled = True
                                    Exit Sub
                                End If
                                Exit For
                            End If
                        End If
                    Next
                    If ResultAltera = DialogResult.Yes Then Exit For

                End If
            Next
            ' The result of VerificaInformacao picks the path: Abort returns to editing through
            ' the F8 handler, OK saves, and Cancel only enables the button again.
            ResultAltera = VerificaInformacao()

            Select Case ResultAltera
                Case DialogResult.Abort
                    F8AlteraButton_Click(sender, New System.EventArgs)
                Case DialogResult.OK
                    For i As Integer = 0 To ProdutoNotaDataGridView.Rows.Count - 1

                        ' Lots for each product and CFOP are written before the batch, and each
                        ' call runs its own command. A failed write jumps to dv, so the item batch
                        ' below is neither built nor run.
                        If Not dsLote Is Nothing Then
                            If dsLote.Tables.Count > 0 Then
                                If AdicionaLote(New DataTable, True, Trim(ProdutoNotaDataGridView.Rows(i).Cells("CODIGO").Value), Trim(ProdutoNotaDataGridView.Rows(i).Cells("CFOP").Value)) = False Then
                                    GoTo dv
                                End If
                            End If
                        End If
                    Next
                    VerFabricante(dv)

                    ' The note number and CNPJ come from the loaded note row drPedido, not from
                    ' the text boxes.
                    strProd.sNroNota = drPedido("NRO_NOTA").ToString
                    _manufacturerCode = drPedido("COD_RELACIONA").ToString
                    _cnpj = drPedido("CNPJCPF").ToString
                    ParametrosNota(strProd.sNroNota, _cnpj, _relatedCode, bPedido)
                    ' The item statements are appended between AtivaCheck(False) and
                    ' AtivaCheck(True) and run together in the call below. An exception from any
                    ' item helper reaches the Catch, so the batch never runs.
                    oComando.CommandText &= CommandManutencao.AtivaCheck(False)
                    For i As Integer = 0 To ProdutoNotaDataGridView.Rows.Count - 1
                        ' Progress counts from 1, so the first of 5 rows shows "Atualizando Itens
                        ' 1 De 5".
                        oMsg.lblMSG.Text = "Atualizando Itens " & i + 1 & " De " & ProdutoNotaDataGridView.Rows.Count
                        oMsg.Refresh()
                        oMsg.lblMSG.Refresh()
                        If ProdutoNotaDataGridView.Rows(i).Cells("FLAGPROD").Value = "A" Then
                            AltProd(i)
                        ElseIf ProdutoNotaDataGridView.Rows(i).Cells("FLAGPROD").Value = "N" Then
                            AddProd(i)
                        Else
                            AtuProd(i)
                        End If
                    Next

                    oComando.CommandText &= CommandManutencao.AtivaCheck(True)
                    oMsg.lblMSG.Text = "Atualizando Banco De Dados."
                    oMsg.Refresh()
                    oMsg.lblMSG.Refresh()

                    ' The occurrence is logged, the screen cleared and the form closed only when
                    ' the batch succeeds.
                    If _adoSql.GenericExecSqlNonQuery(oComando, True, False, True, True) Then
                        GravaOcorrencia()
                        Limpatela(True)
                        MessageBox.Show("Nota Atualizada Com Sucesso.", "Informação", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Close()
                    Else
                        MessageBox.Show("Não Foi Possivel Atualizar Nota.", "Informação", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        F12ConfirmaButton.Enabled = True
                        Exit Sub
                    End If

                Case DialogResult.Cancel
                    F12ConfirmaButton.Enabled = True
            End Select
' This label is reached after the Select and by each GoTo, so the button ends enabled.
dv:
            F12ConfirmaButton.Enabled = True

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro F12ConfirmaButton",
                    MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            F12ConfirmaButton.Enabled = True
        Finally
            FechaShow(oMsg)
        End Try
    End Sub

    ''' <summary>
    ''' Works in two modes. With bGrava False, it merges the lots returned by the expiry dialog into
    ''' dsLote, whose tables are found by TableName. With bGrava True, it writes the lots of one
    ''' product and CFOP to the database. It returns False only after a failed write or an
    ''' exception.
    ''' </summary>
    Private Function AdicionaLote(ByVal dtLote As DataTable, ByVal bGrava As Boolean, sCodProd As String, sCfop As String) As Boolean
        Dim bNew As Boolean
        Dim bSec As Boolean
        Dim i As Integer = 0
        Dim sSql As String = String.Empty
        Dim iTab As Integer = -1


        Dim dj As New DataTable
        Try

            bNew = False
            bSec = False
            ' The note date from the screen is joined to the current clock time and passed to each
            ' queued lot insert.
            sDtNota = oData.CToS(DataMaskedTextBox.Text) & " " & oData.DToHS(Date.Now)
            If bGrava = False Then

                For i = 0 To dsLote.Tables.Count - 1
                    If dsLote.Tables(i).TableName = dtLote.TableName Then
                        bSec = True
                        ' An empty dialog result removes that product's lot table altogether.
                        If dtLote.Rows.Count = 0 Then
                            dsLote.Tables.Remove(dtLote.TableName)
                        Else
                            For n As Integer = 0 To dtLote.Rows.Count - 1
                                bNew = True
                                For j As Integer = 0 To dsLote.Tables(i).Rows.Count - 1
                                    With dsLote.Tables(i).Rows(j)
                                        ' A lot counts as the same when both its number and its
                                        ' expiry match. Its quantity is then replaced, not added.
                                        If .Item("LOTE") = dtLote.Rows(n)("LOTE") AndAlso .Item("VENCIMENTO") = dtLote.Rows(n)("VENCIMENTO") Then
                                            bNew = False
                                            .Item("QTD") = dtLote.Rows(n)("QTD")
                                            Exit For
                                        End If
                                    End With
                                Next
                                If bNew = True Then
                                    ' Values are passed by position, so the columns must be in the
                                    ' order QTD, VENCIMENTO, FABRICACAO, LOTE.
                                    dsLote.Tables(i).Rows.Add(dtLote.Rows(n)("QTD"), dtLote.Rows(n)("VENCIMENTO"), dtLote.Rows(n)("FABRICACAO"), dtLote.Rows(n)("LOTE"))
                                End If
                            Next
                        End If
                        Exit For
                    End If
                Next
                If Not bSec Then
                    dsLote.Tables.Add(dtLote)
                End If
            Else
                iTab = -1
                For i = 0 To dsLote.Tables.Count - 1
                    ' Save mode looks for the table named by the trimmed code and CFOP, for
                    ' example "123-5102". When no table has that name, nothing is written and the
                    ' result is True.
                    If dsLote.Tables(i).TableName = Trim(sCodProd) & "-" & Trim(sCfop) Then
                        iTab = i
                        Exit For
                    End If
                Next
                If iTab >= 0 Then
                    sSql = String.Empty
                    For i = 0 To dsLote.Tables(iTab).Rows.Count - 1
                        dj = New DataTable
                        oComando.CommandText = StringConexao.Lote1()

                        oComando.CommandText += " AND NRO_LOTE=@NROLOTE AND DTA_VENCIMENTO = @DTAVENCIMENTO "

                        With oComando.Parameters
                            .Clear()
                            .AddWithValue("@CODPRODUTO", sCodProd)
                            .AddWithValue("@CODLOJA", sCodLoja)
                            .AddWithValue("@NROLOTE", dsLote.Tables(iTab).Rows(i)("LOTE"))
                            .AddWithValue("@DTAVENCIMENTO", oData.CToST(dsLote.Tables(iTab).Rows(i)("VENCIMENTO")))
                            .AddWithValue("@DTAFABRICACAO", oData.CToST(dsLote.Tables(iTab).Rows(i)("FABRICACAO")))
                            .AddWithValue("@NROMOVIMENTACAO", drPedido("NRO_NOTA").ToString)
                        End With
                        ' A False lookup with no rows queues an insert, and found rows queue a
                        ' quantity update. A True lookup with no rows queues nothing.
                        If _adoSql.GenericReadSql(dj, oComando, "Lote", Nothing, True) = False AndAlso dj.Rows.Count = 0 Then
                            ' The last argument joins the table index and the row index, so table
                            ' 2, row 3 gives "23".
                            sSql += StringConexao.InsertLote(dsLote.Tables(iTab).Rows(i)("LOTE"), Trim(sCodProd), "A", dsLote.Tables(iTab).Rows(i)("QTD"), oData.CToDT(dsLote.Tables(iTab).Rows(i)("VENCIMENTO")), _
                                                  oData.CToDT(dsLote.Tables(iTab).Rows(i)("FABRICACAO")), sCodLoja, Trim(NotaTextBox.Text), sDtNota, CStr(iTab) & CStr(i), True)
                        ElseIf dj.Rows.Count > 0 Then
                            sSql += StringConexao.UpdateQtdLote(dsLote.Tables(iTab).Rows(i)("QTD"), Trim(sCodProd), dsLote.Tables(iTab).Rows(i)("LOTE"), sCodLoja, oData.CToDT(dsLote.Tables(iTab).Rows(i)("VENCIMENTO")), oData.CToDT(dsLote.Tables(iTab).Rows(i)("FABRICACAO")), "")
                        End If
                    Next
                    ' All queued statements run in one call, and with an empty text no call is
                    ' made.
                    oComando.CommandText = sSql
                    If Trim(oComando.CommandText) IsNot String.Empty Then
                        If _adoSql.GenericExecSqlNonQuery(oComando, True, True, True, True) = False Then
                            Return False
                        End If
                    End If
                End If
            End If
            Return True
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Adiciona Lote",
                             MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Deletes the per-user file sPathArq &amp; "MAN" &amp; sUser. It returns True when the file
    ''' was deleted or was already absent, and False after an exception.
    ''' </summary>
    Private Function ApagaArqMan() As Boolean
        Try
            ApagaArqMan = False
            If File.Exists(sPathArq & "MAN" & sUser) Then
                File.Delete(sPathArq & "MAN" & sUser)
                ApagaArqMan = True
            Else
                ApagaArqMan = True
            End If
        Catch ex As Exception
            ApagaArqMan = False
            MessageBox.Show(ex.Message, "Erro ApagaArqMan",
                        MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Function

    ''' <summary>
    ''' Queues SQL for a line that is new to the note. The struct is filled as an entry ("E") and
    ''' its PMU is computed. Then the stock insert and the stock movement for the full received
    ''' quantity are appended.
    ''' </summary>
    Private Sub AddProd(ByVal iCount As Integer)
        Try

            PreencheStruct(iCount, "E")
            With ProdutoNotaDataGridView.Rows(iCount)
                ' PMU is computed from the line's price, quantity, pack size, CFOP, discount,
                ' substitution and IPI. It also uses the note's repasse percent and _relatedCode
                ' as it stands when the batch is built.
                strProd.dVlrPmu = CalcImposto.PMU(Me, .Cells("UNITARIO").Value, .Cells("RECEBIDO").Value, .Cells("EMBALAGEM").Value, .Cells("CFOP").Value, .Cells("DESCONTO").Value, _
                                   .Cells("SUBSTITUICAO").Value, .Cells("IPI").Value, strNota.dPerRepasse, .Cells("CODIGO").Value, _relatedCode, drPedido("COD_LOJA"), TipoConexao.CLOUD)
            End With
            With strProd
                    oComando.CommandText += CommandManutencao.InsertEstoque(.sCodProd, .dPerDesc, .dPertri, .dVlrBase, .dVlrIcms, .dVlrIpi, .dVlrItem, .dVlrLiq, .dVlrSubs, .iSeq,  _
                                                             _cnpj, .sCodTrib, .sNroCfop, .sNroNota, .sDscProd, .dEntrada, .dQtdAnt, .dQtdEmb, .dQtdEst, .dQtdMov, _
                                                             .dVlrMVA, .dVlrPmu, .sCodUni, .sCodSit, .sFlgOpe, .sDtMov)

                    oComando.CommandText += CommandManutencao.InfoEstoque(.sCodProd, .sFlgOpe, .sDtMov, .dQtdMov)

            End With
        Catch ex As Exception
            ' Rethrown with a prefix, so the confirm handler shows the message and skips running
            ' the batch.
            Throw New Exception("Erro addProd" & vbNewLine & ex.Message)

        End Try
    End Sub

    ''' <summary>
    ''' The total received is the plain sum of RECEBIDO over all rows: 3 and 2.5 give 5.5.
    ''' </summary>
    Private Sub AtuValor()
        Try
            _quantity = 0

            For i As Integer = 0 To ProdutoNotaDataGridView.Rows.Count - 1
                _quantity += ProdutoNotaDataGridView.Rows(i).Cells("RECEBIDO").Value
            Next
            QtdeLabel.Text = objAux.FormatDec(_quantity, iCasasQtd, True)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro atuValor",
                           MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Shows the selected line in the detail boxes. LimpaInfo runs first, so values from the
    ''' previous line do not remain.
    ''' </summary>
    Private Sub AtualizaGridNota(ByVal iSel As Integer)
        Dim strTribut As String = String.Empty
        Try

            LimpaInfo()
            If ProdutoNotaDataGridView.Rows.Count <= 0 Then Exit Sub

            strTribut = ProPublicas.GetCodTab(ProdutoNotaDataGridView.Rows(iSel).Cells("TRIBUTADO").Value, "TRIBUTACAO", "", Nothing)
            With ProdutoNotaDataGridView.Rows(iSel)
                ' The tax code decides which boxes are filled. "T" fills the base with ICMS and
                ' IPI, "F" fills the base with substitution, and "I" fills the exempt box. Any
                ' other code leaves them cleared.
                If strTribut = "T" Then
                    BaseTextBox.Text = .Cells("LIQUIDO").Value
                    PercTextBox.Text = objAux.FormatDec(.Cells("ICMS").Value, iCasasVlr, True)
                    IPITextBox.Text = objAux.FormatDec(.Cells("IPI").Value, iCasasVlr, True)
                ElseIf strTribut = "F" Then
                    BaseTextBox.Text = .Cells("LIQUIDO").Value
                    SubstituicaoTextBox.Text = objAux.FormatDec(.Cells("SUBSTITUICAO").Value, iCasasVlr, True)
                ElseIf strTribut = "I" Then
                    IsentoTextBox.Text = .Cells("LIQUIDO").Value
                End If
                PercLabel.Text = objAux.FormatDec(.Cells("TRIBUTACAO").Value, 2, True) & "%"
                If .Cells("RECEBIDO").Value IsNot Nothing Then

                    TotalLabel.Text = .Cells("RECEBIDO").Value
                    RecebidoTextBox.Text = objAux.FormatDec(.Cells("RECEBIDO").Value, iCasasQtd, True)

                End If

                If .Cells("ESTOQUE").Value IsNot Nothing Then
                    EstLabel.Text = objAux.FormatDec(.Cells("ESTOQUE").Value.ToString, iCasasQtd, True)
                End If

                If .Cells("EMBALAGEM").Value IsNot Nothing Then
                    EmbLabel.Text = objAux.FormatDec(.Cells("EMBALAGEM").Value, iCasasQtd, True)
                End If
                If .Cells("DESCRICAO").Value IsNot Nothing Then
                    DscProdutoTextBox.Text = .Cells("DESCRICAO").Value
                End If
                QtdProdLabel.Text = .Cells("RECEBIDO").Value
                VlrProdLabel.Text = .Cells("LIQUIDO").Value
            End With

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro AtualizaGrid ",
             MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' Queues SQL for a changed line by comparing its received quantity with the original
    ''' QTD_PEDIDO for the same code and sequence. Only the first match is used, and with no match
    ''' nothing is queued.
    ''' </summary>
    Private Sub AltProd(ByVal iCount As Integer)
        Dim vType As String = New String(String.Empty)
        Dim dQtd As Decimal = 0
        Try

            For i As Integer = 0 To dtNotaProd.Rows.Count - 1
                If dtNotaProd.Rows(i)("COD_PRODUTO") = ProdutoNotaDataGridView.Rows(iCount).Cells("CODIGO").Value AndAlso
                    dtNotaProd.Rows(i)("IDE_SEQFIS") = ProdutoNotaDataGridView.Rows(iCount).Cells("ORDEM").Value Then
                    ' The difference gives direction and size. Ordered 10 and received 7 gives -3,
                    ' stored as 3 with "S". Received 12 gives 2 with "E". Equal quantities give 0
                    ' with no flag.
                    dQtd = Convert.ToDecimal(ProdutoNotaDataGridView.Rows(iCount).Cells("RECEBIDO").Value - dtNotaProd.Rows(i)("QTD_PEDIDO"))
                    If dQtd < 0 Then
                        vType = "S"
                        dQtd = (dQtd * -1)
                    ElseIf dQtd > 0 Then
                        vType = "E"
                    Else
                        dQtd = 0
                        vType = ""
                    End If
                    PreencheStruct(iCount, vType)
                    With strProd
                        oComando.CommandText += CommandManutencao.UpdateComisConto(strProd.sNroNota, strProd.sDtMov, strProd.iSeq, strProd.sCodProd)
                        oComando.CommandText += CommandManutencao.UpDateEstoque(strProd.sCodProd, strProd.dPerDesc, strProd.dPertri, strProd.dVlrBase, strProd.dVlrIcms, strProd.dVlrIpi, strProd.dVlrItem,
                                                              strProd.dVlrLiq, strProd.dVlrSubs, strProd.iSeq, strProd.sCodTrib, strProd.sNroCfop, strProd.sNroNota,
                                                              strProd.sDtMov, strProd.dQtdMov, dQtd, strProd.sFlgOpe, 0)
                        ' With no quantity change, the line values are still updated, but no
                        ' movement statement is added.
                        If dQtd = 0 Then Exit For
                        oComando.CommandText += CommandManutencao.InfoEstoque(strProd.sCodProd, strProd.sFlgOpe, strProd.sDtMov, dQtd)
                    End With
                    Exit For
                End If
            Next

        Catch ex As Exception
            Throw New Exception("Erro altProd" & vbNewLine & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Queues SQL for an unchanged line. The values are rewritten with zero quantities and an empty
    ''' flag, and no InfoEstoque statement is added.
    ''' </summary>
    Private Sub AtuProd(ByVal iCount As Integer)
        Try

            PreencheStruct(iCount, "")
            With strProd
                oComando.CommandText += CommandManutencao.UpdateComisConto(.sNroNota, .sDtMov, .iSeq, .sCodProd)
                oComando.CommandText += CommandManutencao.UpDateEstoque(.sCodProd, .dPerDesc, .dPertri, .dVlrBase, .dVlrIcms, .dVlrIpi, .dVlrItem,
                                                      .dVlrLiq, .dVlrSubs, .iSeq, .sCodTrib, .sNroCfop, .sNroNota, .sDtMov, 0, 0, "", 0)
            End With
        Catch ex As Exception
            Throw New Exception("Erro AtuProd" & vbNewLine & ex.Message)
        End Try
    End Sub


End Class
