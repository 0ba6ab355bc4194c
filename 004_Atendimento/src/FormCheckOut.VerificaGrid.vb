' Recalculates the checkout totals from the product grid. When called to finalize (bF12), it also
' blocks the sale on missing controlled-product data, an empty quantity or a non-positive total,
' and it sums the trade-in grid into the order. Row totals are gathered in one pass, then the
' labels are rebuilt in order: item count, quantity, gross, subtotal, final and net, where net
' takes off the cashier discount and adds freight and service. A second routine switches the
' form's background and demo label for PAF sales without a fiscal printer, based on an INI setting
' or the operator's answer. A third routine scans a folder for pending loyalty files prefixed VDA
' or DEV, posts each one to the sale or return endpoint, and deletes a file only when the JSON
' reply's first cell reads OK.
Imports System.Data.OleDb
Imports System.Text
Imports System.Windows.Forms.Application
Imports System.Math

Imports Auxiliares.Publicas
Imports FuncoesClass
Imports Auxiliares.ClassAuxiliares.Printer

Imports Almevik.ProPublicas
Imports Almevik.ClassTab
Imports Almevik.ClassPublic
Imports Almevik.clsTEF
Imports Almevik.EstoqueDepositoClass
Imports Almevik.ClassEstrutura
Imports Almevik.ClassEstrutura.TB_VENDAS_ITENS

Imports TorneRia
Imports Integracao
Imports Integracao.ClassFranchisingBrasil
Imports Integracao.ClassFranchisingBrasil.Comunicacao
Imports PBM
Imports Entregas
Imports Entregas.ClAEntregas
Imports Almevik
Imports Administracao.ClassSefazEnviaNfce
Imports Identificacao
Imports Administracao.ClassErrosNota
Imports Boleto
Imports Almevik.ClassBarrasQrCode
Imports Administracao

Partial Public Class FormCheckOut
    Inherits System.Windows.Forms.Form



    ' ReSharper disable once InconsistentNaming

    Public Function VerificaGrid(bF12 As Boolean, ByRef bPermiteDesc As Boolean, Optional bZera As Boolean = False) As Boolean
        ' Running totals that only rows with a quantity in column 14 and without status "C" in
        ' column 6 feed.
        Dim dTotQtd As Decimal = 0
        Dim dTotVlr As Decimal = 0
        Dim iTotItens As Integer = 0
        Dim dTotpDesc As Decimal = 0
        Dim dTotVlrDesc As Decimal = 0
        Dim dTotFinal As Decimal = 0

        ' Once any row sets bProdutoControlado, it stays True for every later row, so those rows
        ' skip the controlled-product warning below.
        Dim bControlado As Boolean = False
        Dim bProdutoControlado As Boolean = False

        Try
            ' The result starts True, so an empty grid, or a first row with no value in column 2,
            ' returns True and leaves every label unchanged.
            VerificaGrid = True
            If ProdutoDataGridView.Rows.Count > 0 Then
                If ProdutoDataGridView.Rows(0).Cells(2).Value Is Nothing Then Exit Function
                _bDescontoItem = False
                For i As Integer = 0 To ProdutoDataGridView.Rows.Count - 1
                    Dim drOrc As DataGridViewRow = ProdutoDataGridView.Rows(i)
                    If drOrc.Cells(14).Value.ToString <> String.Empty AndAlso drOrc.Cells(6).Value <> "C" Then
                        ' The item count adds each quantity formatted with zero decimals, while
                        ' dTotQtd keeps the raw quantity, so fractional quantities can count
                        ' differently in the two totals.
                        iTotItens += Convert.ToInt32(objAUX.FormatDec(drOrc.Cells(14).Value, 0, True))
                        dTotQtd += drOrc.Cells(14).Value
                        dTotVlr += drOrc.Cells(15).Value
                        If drOrc.Cells(19).Value.ToString <> String.Empty Then
                            dTotpDesc += drOrc.Cells(19).Value
                        End If
                        If drOrc.Cells(21).Value.ToString <> String.Empty Then
                            dTotVlrDesc += drOrc.Cells(21).Value
                        End If
                        dTotFinal += drOrc.Cells(30).Value
                        ' This code only ever raises the caller's ByRef permission, never clears
                        ' it here: one row with columns 58 and 55 not "N" and a blank column 32 is
                        ' enough.
                        If Not bPermiteDesc Then
                            If drOrc.Cells(58).Value <> "N" AndAlso drOrc.Cells(55).Value <> "N" AndAlso drOrc.Cells(32).Value.ToString.Trim = String.Empty Then
                                bPermiteDesc = True
                            End If
                        End If
                    End If

                    If bF12 Then
                        If drOrc.Cells(14).Value.ToString = String.Empty OrElse drOrc.Cells(14).Value = 0 OrElse drOrc.Cells(6).Value = "C" Then
                            bProdutoControlado = True
                        Else
                            ' _bDescontoItem, reset to False before the loop, becomes True when
                            ' any row with a valid quantity has a positive column 24.
                            If Not _bDescontoItem AndAlso drOrc.Cells(24).Value > 0 Then
                                _bDescontoItem = True
                            End If
                        End If

                        bControlado = True

                        'manter processamento de controlados ainda que cliente esteja setado
                        bControlado = _bPbmReceita

                        ' A row flagged "S" in column 60, a seller without
                        ' FLG_CONTROLADOS_SEM_RECEITA = "S" and an empty column 77 trigger the
                        ' warning. Focus returns to the product box, EncerraTelaCheck(False) runs
                        ' and the method returns False.
                        If drOrc.Cells(60).Value = "S" AndAlso _drVendedor("FLG_CONTROLADOS_SEM_RECEITA").ToString.Trim <> "S" Then
                            If Convert.ToString(drOrc.Cells(77).Value).Trim = String.Empty Then
                                If Not bProdutoControlado Then
                                    If bControlado Then
                                        MessageBox.Show(Me, drOrc.Cells(3).Value & vbNewLine & "Controlado SEM Identificação de Cliente e/ou Receita !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                        ProdutoTextBox.Focus()
                                        ProdutoTextBox.Select()
                                        ProdutoTextBox.SelectAll()
                                        VerificaGrid = False
                                        EncerraTelaCheck(False)
                                        Exit Function
                                    End If
                                End If
                            End If
                        End If
                    End If
                Next

                If bF12 Then
                    ' Client settings override the row-based permission. A limiter of "N" forces
                    ' False even if rows allowed a discount, and a positive DESCONTO forces True.
                    ' With no client, _bSobrepoeDescCli can force True.
                    If publica.oCliDataRow IsNot Nothing Then
                        If publica.oCliDataRow("COD_LIMITADOR_DESCONTO").ToString.ToUpper.Trim = "N" Then
                            bPermiteDesc = False
                        ElseIf publica.oCliDataRow("DESCONTO") IsNot DBNull.Value AndAlso publica.oCliDataRow("DESCONTO") > 0 Then
                            bPermiteDesc = True
                        End If
                    ElseIf _bSobrepoeDescCli Then
                        bPermiteDesc = True
                    End If

                    ' The message appears only if some row had an empty or zero quantity or status
                    ' C; otherwise the method returns False silently.
                    If dTotQtd <= 0 Then
                        If bProdutoControlado Then
                            MessageBox.Show(Me, "Selecione os Produtos Antes de Finalizar o Orçamento.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            ProdutoTextBox.Focus()
                            ProdutoTextBox.Select()
                        End If

                        VerificaGrid = False
                        Exit Function
                    End If

                    If dTotFinal <= 0 Then
                        MessageBox.Show(Me, "Valor Total Inválido!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        VerificaGrid = False
                        Exit Function
                    End If

                    If _dgvTroca.Rows.Count > 0 Then
                        ' The trade-in total is rebuilt from zero on each call, and each numeric
                        ' column-30 value is added negated, so a 50,00 trade stores -50,00.
                        _strOrcamento.dVLR_TROCA = 0

                        For i As Integer = 0 To _dgvTroca.Rows.Count - 1
                            Dim drOrc As DataGridViewRow = _dgvTroca.Rows(i)
                            If drOrc.Cells(30).Value IsNot Nothing Then
                                If objAUX.TestNumero(drOrc.Cells(30).Value) Then
                                    _strOrcamento.dVLR_TROCA += -objAUX.FormatDec(drOrc.Cells(30).Value, iCasasVlr, True)
                                End If
                            End If
                        Next
                    End If
                End If

                ItensLabel.Text = iTotItens

                ' A non-empty VlrDescTLabel replaces the discount summed from the rows when the
                ' subtotal and the percentage are worked out.
                If VlrDescTLabel.Text <> String.Empty Then
                    dTotVlrDesc = Convert.ToDecimal(VlrDescTLabel.Text)
                End If

                ' Tax goes into both gross and final, so it does not show up as a difference in
                ' the discount comparison below.
                If _strVenda.dVLR_IMPOSTO > 0 Then
                    dTotVlr += _strVenda.dVLR_IMPOSTO
                    dTotFinal += _strVenda.dVLR_IMPOSTO
                End If

                TotalQtdLabel.Text = objAUX.FormatDec(dTotQtd, iCasasQtd, True)
                TotalVlrLabel.Text = objAUX.FormatDec(dTotVlr, 2, True)
                ' Subtotal is final plus discount; for example, final 180 and discount 20 give
                ' 200.
                VlrSubTotalLabel.Text = objAUX.FormatDec(dTotFinal + dTotVlrDesc, 2, True)
                TotalFinalLabel.Text = objAUX.FormatDec(dTotFinal, 2, True)

                ' Net starts from the final label text, subtracts the cashier discount, and then
                ' adds freight and service when each is positive.
                If VlrDescCxTextBox.Text <> String.Empty Then
                    LiquidoLabel.Text = objAUX.FormatDec(Convert.ToDecimal(TotalFinalLabel.Text) - Convert.ToDecimal(VlrDescCxTextBox.Text), 2, True)
                Else
                    LiquidoLabel.Text = TotalFinalLabel.Text
                End If
                If _strOrcamento.dVLR_FRETE > 0 Then
                    LiquidoLabel.Text = objAUX.FormatDec(Convert.ToDecimal(LiquidoLabel.Text) + _strOrcamento.dVLR_FRETE, 2, True)
                End If
                If _strOrcamento.dVLR_SERVICO > 0 Then
                    LiquidoLabel.Text = objAUX.FormatDec(Convert.ToDecimal(LiquidoLabel.Text) + _strOrcamento.dVLR_SERVICO, 2, True)
                End If

                If Convert.ToDecimal(TotalVlrLabel.Text) <> Convert.ToDecimal(TotalFinalLabel.Text) Then
                    ' Percentage is 100 minus (gross minus discount) times 100 divided by gross.
                    ' With gross 200 and discount 20, that is 180*100/200 = 90, so 10. A zero
                    ' gross makes this division throw, which lands in the Catch below. The value
                    ' label, in contrast, is gross minus final.
                    dTotpDesc = (dTotVlr - dTotVlrDesc)
                    dTotpDesc = dTotpDesc * 100
                    dTotpDesc = dTotpDesc / dTotVlr
                    dTotpDesc = 100 - dTotpDesc
                    TotalPerDescLabel.Text = objAUX.FormatDec(dTotpDesc, 2, True)
                    dTotVlrDesc = dTotVlr
                    dTotVlrDesc = dTotVlrDesc - dTotFinal
                    TotalVlrDescLabel.Text = objAUX.FormatDec(dTotVlrDesc, 2, True)
                Else
                    TotalPerDescLabel.Text = String.Empty
                    TotalVlrDescLabel.Text = String.Empty
                End If

                ' bZera clears the discount entry fields after the totals are computed, writing
                ' comma-decimal text.
                If bZera Then
                    VlrDescTLabel.Text = "0,00"
                    PerDescTextBox.Text = "0,00"
                    PerDescTotTextBox.Text = "0,00"
                End If
            End If
        Catch ex As Exception
            ' Any exception, such as a cell whose value cannot be converted, is shown to the
            ' operator and turns the result False instead of reaching the caller.
            MessageBox.Show(Me, ex.Message, "Erro VerificaGrid", MessageBoxButtons.OK, MessageBoxIcon.Error)
            VerificaGrid = False
        End Try

    End Function

    Private Sub VerificaPaf(bPermissao As Boolean)
        Dim bPaf As Boolean
        Try
            ' Nothing happens unless _bPaf is set, and only printer code "M" can enable the PAF
            ' look; other codes reset the default background.
            If _bPaf Then
                If _drCaixa("COD_IMPRESSORA_FISCAL").ToString = "M" Then
                    If bPermissao Then
                        Dim sPaf As String = "S"
                        ' Reads PAF / "Sem Permissao de Impressao" from online.ini in the current
                        ' directory, defaulting to "S". "S" enables PAF mode without asking; any
                        ' other value prompts with No as the default button.
                        objINI.VarInis("PAF", "Sem Permissao de Impressao", sPaf, IO.Path.Combine(CurDir(), "online.ini"), "R")
                        sPaf = If(sPaf, "").Trim
                        If sPaf <> "S" Then
                            bPaf = (MessageBox.Show(Me, "Autoriza Venda PAF sem Impressora Fiscal?",
                                                  "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question,
                                                  MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes)

                        Else
                            bPaf = True
                        End If

                    End If
                    ' When bPermissao is False, bPaf keeps its default of False, so the background
                    ' is reset without any prompt.
                    If bPaf Then
                        BackColor = SystemColors.ControlDark
                        _sDemoLabelFiscal = "Venda PAF ECF SEM Impressora Fiscal"
                        DemoLabel.Text = _sDemoLabelFiscal
                    Else
                        BackColor = SystemColors.Control
                    End If
                Else
                    BackColor = SystemColors.Control
                End If
            End If
        Catch ex As Exception
            ' The error is wrapped with the routine's name and rethrown, leaving the display to
            ' the caller.
            Throw New Exception("Erro VerificaPaf" & vbNewLine & ex.Message)
        End Try
    End Sub

    Private Sub VerificaPendFidel(strCom As Integracao.ClassFranchisingBrasil.Comunicacao)
        Dim sDirOri As String = New String(String.Empty)
        Dim sFile As String = New String(String.Empty)
        Dim mStreamReader As IO.StreamReader = Nothing
        Dim sb, sbRet As New System.Text.StringBuilder
        Dim aArq() As String
        Dim strCli As ClassFranchisingBrasil.Comunicacao = New ClassFranchisingBrasil.Comunicacao
        Dim ds As DataSet = New DataSet
        Try

            ' Runs only in loyalty mode "3"; every file in the configured folder is checked by its
            ' uppercased name prefix.
            If _sFidel = "3" Then
                sDirOri = _strFidel.sPasta
                objAUX.AjeitaPath(sDirOri, "\")
                aArq = IO.Directory.GetFiles(sDirOri)
                For i As Integer = 0 To aArq.Length - 1
                    sFile = IO.Path.GetFileName(aArq(i)).ToUpper
                    ' strCli is taken from the passed object for each file before the endpoint
                    ' name is appended to sApi.
                    strCli = strCom
                    sb.Clear()
                    If sFile.StartsWith("VDA", StringComparison.Ordinal) Then
                        mStreamReader = New IO.StreamReader(New IO.FileStream(aArq(i), IO.FileMode.Open), System.Text.Encoding.Default)
                        sb.AppendLine(mStreamReader.ReadToEnd)
                        mStreamReader.Close()
                        objAUX.AjeitaPath(strCli.sApi, "/")
                        strCli.sApi &= "venda"
                    ElseIf sFile.StartsWith("DEV", StringComparison.Ordinal) Then
                        mStreamReader = New IO.StreamReader(New IO.FileStream(aArq(i), IO.FileMode.Open), System.Text.Encoding.Default)
                        sb.AppendLine(mStreamReader.ReadToEnd)
                        mStreamReader.Close()
                        objAUX.AjeitaPath(strCli.sApi, "/")
                        strCli.sApi &= "devolucao"
                    End If

                    ' Files without a VDA or DEV prefix leave the buffer empty and are skipped, as
                    ' are files with only blank content.
                    If sb.ToString.Trim <> String.Empty Then
                        ' The inner Try swallows each file's errors, so one failed post does not
                        ' stop the remaining files, and a file that is not deleted stays for the
                        ' next call.
                        Try
                            If Comunica(strCli, sb, sbRet, "POST") Then
                                If sbRet.ToString <> String.Empty Then
                                    ds = objAUX.DatasetJson(sbRet.ToString)
                                    ' A file is deleted only on an OK reply, so failed posts and
                                    ' other replies leave it in the folder to be resent.
                                    If ds.Tables(0).Rows(0).Item(0).ToString.ToUpper = "OK" Then
                                        IO.File.Delete(aArq(i))
                                    End If
                                End If
                            End If
                        Catch ex As Exception

                        Finally
                            ' The reader is disposed and the buffer cleared here, so the next file
                            ' starts from an empty request body.
                            If mStreamReader IsNot Nothing Then mStreamReader.Dispose()
                            sb.Clear()
                        End Try
                    End If
                Next
            End If
        Catch ex As Exception

        End Try
    End Sub

End Class
