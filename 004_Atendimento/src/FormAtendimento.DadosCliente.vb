' Applies the selected customer's discount settings to the order grid, spreads a trade-in amount
' across grid rows, shows product images and closes the order screen. DadosCliente reads
' publica.oCliDataRow and drEmpresa to set _bSobrepoeDescCli, _bFixaPromo, _drPromocao and
' _EnumTipoDesconto, then reprices grid rows through DescontoMargem and DescontoVda. DesfazTroca
' does work only while _bCalcTroca is set and clears that flag when it finishes. FormClosing calls
' F9Button_Click and reads _bCancelClose afterwards to decide whether the close goes ahead;
' EncerraTelaOrcamento loops on the same flag.
Imports System.Data.SqlClient
Imports Conexao

Imports System.IO
Imports System.Drawing.Printing
Imports Auxiliares.NumericasECampos.Classificadores
Imports AlmeVik.Desconto

Imports Auxiliares
Imports Auxiliares.Auxiliar
Imports Auxiliares.Publicas
Imports AlmeVik.ClassEstrutura
Imports AlmeVik.ProPublicas
Imports TorneRia

Partial Public Class FormAtendimento
    Inherits Form

#Region "Dados Cliente"


    'Tratar Desconto por Produto 
    Private Sub DadosCliente()
        ' Starts empty and is filled by DadosVendedor only when a seller row exists; the Select
        ' below runs only in that same case.
        Dim dtGrupos As New DataTable
        Try
            'Se ja estiver selecionado pega os Parametros do Cliente
            If publica.oCliDataRow IsNot Nothing Then

                ' Each flag is True only when the column holds "S" after trimming and uppercasing;
                ' any other value, including empty, gives False.
                _bSobrepoeDescCli = (publica.oCliDataRow("COD_SOBREPOSICAO_DESCONTO").ToString.ToUpper.Trim = "S")
                _bFixaPromo = (publica.oCliDataRow("FLAG_FIXA_PROMOCAO").ToString.ToUpper.Trim = "S")

                ' With no promotion code, _drPromocao keeps whatever it held before, so an earlier
                ' promotion still reaches PromoLabel below.
                If Trim(publica.oCliDataRow("COD_PROMOCAO").ToString) <> String.Empty Then

                    _drPromocao = Nothing
                    _drPromocao = PesquisaPromocao(Trim(publica.oCliDataRow("COD_PROMOCAO")), _oComandoLocal)

                End If


                ' Tries the customer's discount type first, then the company default, then
                ' Preco_Base. CInt throws on non-numeric text, which the Catch below reports.
                If Trim(publica.oCliDataRow("COD_TIPO_DESCONTO").ToString) <> String.Empty Then
                    _EnumTipoDesconto = CInt(Trim(publica.oCliDataRow("COD_TIPO_DESCONTO").ToString))
                ElseIf drEmpresa("COD_DESCONTO_VENDEDOR").ToString.Trim <> String.Empty Then
                    _EnumTipoDesconto = CInt(drEmpresa("COD_DESCONTO_VENDEDOR").ToString.Trim)
                Else
                    _EnumTipoDesconto = TipoDesconto.Preco_Base
                End If

                ' Repricing runs only when the grid already has products; with an empty grid only
                ' the settings above change.
                If ProdutoDataGridView.Rows.Count > 0 Then

                    ' Closes any alert left open before a new one is created; the Finally block
                    ' closes this one again.
                    FechaShow(_oMsg)

                    _oMsg = New FrmShowAlert
                    _oMsg.lblMSG.Text = "Recalculando Produtos, Aguarde "
                    _oMsg.Show(Me)
                    ' Refreshing makes the message paint before the loop below keeps the UI thread
                    ' busy.
                    _oMsg.lblMSG.Refresh()
                    _oMsg.Refresh()

                    Dim bMargemOk As Boolean
                    Dim dPerDescCli As Decimal = 0
                    Dim dLimVend As Decimal = 0

                    ' The customer discount is used only when it is not null and passes
                    ' TestNumero; otherwise it stays 0.
                    If publica.oCliDataRow("DESCONTO") IsNot DBNull.Value _
                    AndAlso objAUX.TestNumero(CStr(publica.oCliDataRow("DESCONTO"))) Then
                        dPerDescCli = publica.oCliDataRow("DESCONTO")
                    End If

                    If _drVendedor IsNot Nothing Then
                        If _drVendedor("LIM_DESC_DIGITADO") IsNot DBNull.Value Then
                            dLimVend = _drVendedor("LIM_DESC_DIGITADO")
                        End If
                    End If

                    If _drVendedor IsNot Nothing Then dtGrupos = DadosVendedor(Me, _drVendedor("COD_USUARIO_SISTEMA"), sCodLoja)

                    For I = 0 To ProdutoDataGridView.Rows.Count - 1

                        ' Only rows whose column 24 exceeds the customer discount are repriced:
                        ' with a customer discount of 5, a row at 8 is processed and a row at 3 is
                        ' left alone.
                        If ProdutoDataGridView.Rows(I).Cells(24).Value > dPerDescCli Then
                            Dim drLIn() As DataRow = Nothing
                            Dim dLimite As Decimal = 0

                            ' The first matching line row supplies PER_LIMITADOR; with no seller
                            ' or no match the limit stays 0.
                            If _drVendedor IsNot Nothing Then drLIn = dtGrupos.Select("COD_LINHA_PRODUTO = '" & ProdutoDataGridView.Rows(I).Cells(63).Value & "'")
                            If drLIn IsNot Nothing AndAlso drLIn.Length > 0 Then
                                dLimite = drLIn(0).Item("PER_LIMITADOR")
                            End If

                            ' bMargemOk is set only here, and dPerDescCli is fixed for the whole
                            ' loop, so with a customer discount of 0 it stays False and
                            ' DescontoVda never runs.
                            If dPerDescCli > 0 Then
                                bMargemOk = DescontoMargem(Me, False, _oComandoLocal, Me.NroVendaTextBox.Text.Trim, _
                                                       dPerDescCli, _bDescCusto, _dDescMargem, _sDescLinha, ProdutoDataGridView.Rows(I))
                            End If

                            If bMargemOk Then
                                Dim dCalculado As Decimal = 0
                                Dim dDesconto As Decimal = 0
                                ' DescontoVda receives the customer discount, the seller's
                                ' typed-discount limit and the product line limit for this row.
                                DescontoVda(dPerDescCli, True, ProdutoDataGridView.Rows(I), _strRetornoDesc, False, False, publica.oCliDataRow, 0, dLimVend, dLimite, False, dCalculado, dDesconto)

                            End If

                        End If

                    Next


                End If
            Else
                ' Without a customer both flags are cleared and the type comes from the company
                ' default or Preco_Base; _drPromocao is not reset here.
                _bSobrepoeDescCli = False
                _bFixaPromo = False

                If drEmpresa("COD_DESCONTO_VENDEDOR").ToString.Trim <> String.Empty Then
                    _EnumTipoDesconto = CInt(drEmpresa("COD_DESCONTO_VENDEDOR").ToString.Trim)
                Else
                    _EnumTipoDesconto = TipoDesconto.Preco_Base
                End If

            End If

            ' Label reads the promotion description, then " / " and the customer's trade name;
            ' with no customer only the description remains.
            If _drPromocao IsNot Nothing Then
                PromoLabel.Text = Trim(_drPromocao("DSC_PROMOCAO").ToString)
            Else
                PromoLabel.Text = String.Empty
            End If

            If publica.oCliDataRow IsNot Nothing Then

                PromoLabel.Text &= " / " & Trim(publica.oCliDataRow("NOME_FANTASIA").ToString)

            End If

        Catch ex As Exception

            MessageBox.Show(Me, ex.Message, "Erro DadosCliente", MessageBoxButtons.OK, MessageBoxIcon.Error)

        Finally
            FechaShow(_oMsg)
        End Try

    End Sub

#End Region

#Region "Desfaz a troca sem gravar"
    ''' <summary>
    ''' Spreads the column 30 total over eligible rows as a per-unit reduction of column 27. Returns
    ''' True when _bCalcTroca was set and the work completed; returns False when the flag is off or
    ''' no row gives a positive base, and later calls return False until the flag is set again.
    ''' </summary>
    Private Function DesfazTroca(Optional ByVal bFinal As Boolean = False) As Boolean

        Dim dTotalRef As Decimal
        Dim dTotalDev As Decimal
        Dim dPerRateio As Decimal
        Dim dTotalTroca As Decimal
        Dim dPerDescont As Decimal

        Try
            Dim bRetorno As Boolean = False

            If _bCalcTroca Then

                If ProdutoDataGridView.RowCount > 0 Then

                    For iNumLinha As Integer = 0 To ProdutoDataGridView.RowCount - 1

                        With ProdutoDataGridView.Rows(iNumLinha)

                            ' Rows with empty column 70 and positive column 24 add (col12 - col28
                            ' - col29) * col14 to the base; e.g. 10, 1, 0 and quantity 2 add 18.
                            ' Every other row adds the absolute value of column 30 to the amount
                            ' to spread.
                            If (.Cells(70).Value Is Nothing OrElse .Cells(70).Value = String.Empty) _
                            AndAlso .Cells(24).Value > 0 Then

                                ' Empty cells are set to 0 so they enter the arithmetic below as
                                ' zero.
                                If .Cells(29).Value Is Nothing Then .Cells(29).Value = 0
                                If .Cells(28).Value Is Nothing Then .Cells(28).Value = 0

                                dTotalRef += (.Cells(12).Value - .Cells(28).Value - .Cells(29).Value) * .Cells(14).Value

                            ElseIf .Cells(30).Value < 0 Then
                                dTotalDev += .Cells(30).Value * -1
                            Else
                                dTotalDev += .Cells(30).Value
                            End If

                        End With

                    Next

                    If dTotalRef > 0 Then
                        ' Share of the base to spread, in percent: spreading 9 over a base of 180
                        ' gives 5.004 before FormatDec cuts it to 2 places.
                        dPerRateio = objAUX.FormatDec((((dTotalDev) * 100) / dTotalRef) + 0.004, 2, False)
                    Else
                        ' No eligible base: the flag is cleared and the grid is left untouched.
                        _bCalcTroca = False
                        Exit Function
                    End If


                    For iNumLinha As Integer = 0 To ProdutoDataGridView.RowCount - 1

                        With ProdutoDataGridView.Rows(iNumLinha)

                            If .Cells(70).Value Is Nothing OrElse .Cells(70).Value = String.Empty Then

                                If .Cells(24).Value > 0 Then

                                    If .Cells(29).Value Is Nothing Then .Cells(29).Value = 0
                                    If .Cells(28).Value Is Nothing Then .Cells(28).Value = 0

                                    ' Column 15 becomes the net row total; the per-unit share is
                                    ' col15 * rate / 100 / col14, so 18 at 5% with quantity 2
                                    ' gives 0.45 taken off column 27.
                                    .Cells(15).Value = objAUX.FormatDec((.Cells(12).Value - .Cells(28).Value - .Cells(29).Value) * .Cells(14).Value, iCasasVlr, True)

                                    dPerDescont = objAUX.FormatDec(((.Cells(15).Value * dPerRateio) / 100) / .Cells(14).Value, 2, True)

                                    .Cells(27).Value -= dPerDescont


                                    ' Column 27 never goes below 0; column 24 is then recomputed
                                    ' as that value's percentage of column 15.
                                    If .Cells(27).Value < 0 Then .Cells(27).Value = 0

                                    If .Cells(15).Value > 0 Then
                                        .Cells(24).Value = (100 * .Cells(27).Value * .Cells(14).Value) / .Cells(15).Value
                                    Else
                                        .Cells(24).Value = 0.0
                                    End If

                                    ' Running total of what was actually spread, compared with
                                    ' dTotalDev afterwards to find rounding residue.
                                    dTotalTroca += (dPerDescont * .Cells(14).Value)

                                    ' Only in the final pass are columns 30, 22 and 20 rewritten;
                                    ' col20 = col22 * 100 / (col12 * col14), so 3 over 10 * 2
                                    ' gives 15.
                                    If bFinal Then

                                        .Cells(30).Value = .Cells(15).Value - (.Cells(27).Value * .Cells(14).Value)
                                        .Cells(30).Value = objAUX.FormatDec(.Cells(30).Value, 2, True)

                                        .Cells(22).Value -= dPerDescont * .Cells(14).Value
                                        .Cells(22).Value = objAUX.FormatDec(.Cells(22).Value, iCasasVlr, True)

                                        dPerDescont = .Cells(22).Value * 100

                                        If .Cells(14).Value > 0 Then
                                            dPerDescont = dPerDescont / (.Cells(12).Value * .Cells(14).Value)
                                        Else
                                            dPerDescont = 0
                                        End If

                                        ' AndAlso binds tighter than OrElse, so this reads (col27
                                        ' set and above 0.1) or (col28 set and above 0.1);
                                        ' otherwise columns 20 and 22 are blanked.
                                        If .Cells(27).Value IsNot Nothing AndAlso .Cells(27).Value > 0.1 _
                                        OrElse .Cells(28).Value IsNot Nothing AndAlso .Cells(28).Value > 0.1 Then

                                            .Cells(20).Value = objAUX.FormatDec(dPerDescont, 2, True)

                                        Else
                                            .Cells(20).Value = String.Empty
                                            .Cells(22).Value = String.Empty

                                        End If

                                    End If 'bFinal

                                End If

                            End If

                        End With

                    Next

                    ' The residue goes to the first row with positive quantity whose column 27
                    ' covers it per unit; Exit For keeps it to one row, and this pass does not
                    ' check column 70. E.g. a residue of 0.02 over quantity 2 takes 0.01 per unit.
                    If dTotalTroca <> dTotalDev Then

                        Dim dDifer As Decimal = dTotalDev - dTotalTroca

                        For iNumLinha As Integer = 0 To ProdutoDataGridView.RowCount - 1

                            With ProdutoDataGridView.Rows(iNumLinha)

                                If .Cells(14).Value > 0 Then

                                    Dim dDiferUni As Decimal = dDifer / .Cells(14).Value

                                    If .Cells(27).Value >= dDiferUni Then
                                        .Cells(27).Value -= dDiferUni
                                        .Cells(27).Value = objAUX.FormatDec(.Cells(27).Value, iCasasVlr, True)

                                        If bFinal Then

                                            .Cells(30).Value += dDiferUni * .Cells(14).Value
                                            .Cells(30).Value = objAUX.FormatDec(.Cells(30).Value, 2, True)

                                        End If

                                        If .Cells(27).Value = 0 Then
                                            .Cells(24).Value = 0.0
                                        Else
                                            .Cells(24).Value = objAUX.FormatDec(((100 * .Cells(27).Value * .Cells(14).Value) / .Cells(15).Value), 2, True)
                                        End If

                                        Exit For

                                    End If
                                End If

                            End With

                        Next

                        ProdutoDataGridView.Refresh()

                    End If

                    ' Grid totals are rechecked before the flag is cleared.
                    VerificaGrid(False, False, True)

                    _bCalcTroca = False

                End If

                bRetorno = True

            End If

            DesfazTroca = bRetorno

        Catch ex As Exception
            ' Any failure is rethrown with the method name prefixed, leaving the caller to report
            ' it.
            Throw New Exception("Erro DesFazTroca" & vbNewLine & ex.Message)

        End Try

    End Function
#End Region

#Region "Manipula imagens dos produtos"


    Private Sub DisplayImagemProduto(ByVal sCodProduto As String)

        ' Appending String.Empty turns Nothing into "" so Trim cannot fail.
        sCodProduto = (sCodProduto & String.Empty).Trim

        If sCodProduto <> "" Then
            ' Images are looked up as <code>.jpg under "imagem" in the current working directory,
            ' which can differ from the executable's folder.
            sCodProduto = IO.Path.Combine(CurDir, "imagem\" & sCodProduto & ".jpg")
            If Not IO.File.Exists(sCodProduto) Then

                sCodProduto = ""

            Else
                Try

                    ' A failed load falls back to the default logo.
                    Dim oImagemAnterior As System.Drawing.Image = LogoPictureBox.Image
                    ' The old image is disposed only after the new one is assigned, so the box
                    ' never shows a disposed image.
                    LogoPictureBox.Image = New System.Drawing.Bitmap(sCodProduto)
                    If oImagemAnterior IsNot Nothing Then oImagemAnterior.Dispose()

                Catch ex As Exception
                    sCodProduto = ""
                End Try

            End If

        End If

        ' An empty code, a missing file and a failed load all end here.
        If sCodProduto = "" Then

            Dim oImagemPadraoAnt As System.Drawing.Image = LogoPictureBox.Image
            LogoPictureBox.Image = My.Resources.LogoPictureBox_Image
            If oImagemPadraoAnt IsNot Nothing Then oImagemPadraoAnt.Dispose()

            ' The RowsAdded handler is called with Nothing for sender and arguments, so it must
            ' cope with both being null.
            ProdutoDataGridView_RowsAdded(Nothing, Nothing)
        End If

    End Sub

#End Region

#Region "Encerra Tela de Pedido"

    Private Sub EncerraTelaOrcamento(ByVal bFinalizou As Boolean, _
                                             Optional ByVal bOrcamento As Boolean = False)

        Try

            ' When finished: log usage if someone is logged on, clear the screen, disable F9, then
            ' keep asking for a seller.
            If bFinalizou Then

                If _drLogon IsNot Nothing Then
                    'Declaração de Uso (Log Aleta). 
                    DadosUso(_oComandoLocal.Connection, Uso.Fechamento_Tela, _
                                            _drLogon("COD_USUARIO_SISTEMA").ToString, Form_MenuPrincipal.TelaPedido.EncerraTela, sCodLoja, Auxiliar.TipoConexao.SemWait)
                End If

                LimpaTela(True, bOrcamento)

                F9Button.Enabled = False

                ' Repeats while _bCancelClose stays True; a True result from AlteraVendedor leaves
                ' through Exit Try and skips Sair, while False with the flag cleared falls through
                ' to Sair.
                Do

                    Dim bRetAlt As Boolean
                    bRetAlt = AlteraVendedor(True, Form_MenuPrincipal.TelaPedido.EncerraTela, drEmpresa("COD_USUARIO").ToString.Trim, True)

                    If bRetAlt Then
                        Exit Try
                    End If

                Loop While _bCancelClose

                Sair()
            Else

                ' Not finished: buttons come back and totals are cleared, leaving the screen open.
                AtivaBotoes(True)

                LimpaTotais()

            End If

        Catch ex As Exception

            MessageBox.Show(Me, ex.Message, "Erro EncerraTelaOrcamento", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

    End Sub

#End Region

    Private Sub FormAtend_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Try
            ' Reset first so only the result of this F9Button_Click call decides e.Cancel.
            _bCancelClose = False

            ' When _bFecha is already set, closing goes ahead without the F9 routine.
            If _bFecha = False Then
                F9Button_Click(sender, New System.EventArgs)

                e.Cancel = _bCancelClose

            End If

            ' Runs even when the close was cancelled above.
            VoltaStsOrcamento(_strOrcamento, False, _sComanda)

        Catch ex As Exception

            MessageBox.Show(Me, ex.Message, "Erro FormAtend_FormClosing", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try
    End Sub

End Class
