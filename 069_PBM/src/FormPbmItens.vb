' Windows Forms screen where an operator picks sale items for a pharmacy benefit request and then
' either obtains an authorization or reverses an earlier one. Load reads the public fields
' (_sTipo, _sTipoPbm, _dgvProdutos, _dtReceita, _dtVenda, _dtItens, _DateOrc) and fills
' ProdutoDataGridView, either by copying the caller's grid or from the item table. Function keys
' and buttons then drive marking (F5, Space, click), quantity editing (F6), abandon (F9) and
' confirmation (F12). F12 routes to GeraAutorizacao, which prices promotions and calls
' NsuFarmaciaPopular or AutorizacaoEpharma, or builds an Estorno for EstornoPbm. The result lands
' in _strAutorizacao, and Sair closes the form.
Imports Auxiliares
Imports Almevik

Public Class FormPbmItens
    ''' <summary>
    ''' Single gateway object for the benefit operations: PreAutorizacao and EstornoPbm both go
    ''' through this instance, with the form passed as owner.
    ''' </summary>
    Dim _oPbm As New ClassPBM
    ''' <summary>
    ''' Runs whatever SQL is in _oComandoLocal.CommandText. Each query sets that text just before
    ''' its read or write call, and the last text stays in the command afterwards.
    ''' </summary>
    Dim _oAdo As New Conexao.ADOSeven.GenericSql
    ''' <summary>
    ''' Shared command for every local query; Load hands its Connection to VerDadosInicial before
    ''' any query runs.
    ''' </summary>
    Dim _oComandoLocal As New Conexao.GenericCommand
    ''' <summary>
    ''' Result holder for Rtdsc002, shared by DescontoPopular and CellValidated. CellValidated
    ''' replaces it with a fresh instance before each of its calls, so it holds only the most recent
    ''' discount calculation.
    ''' </summary>
    Dim _strRetornoDesc As New Almevik.Desconto.strRetorno
    ''' <summary>
    ''' Created in Load from the designer positions and read by SizeGrid and LabelTotais. A resize
    ''' that fires before Load gets here relies on the ColumnCount checks in those paths.
    ''' </summary>
    Private _oPositionComponents As PositionComponents
    ''' <summary>
    ''' True while quantity-edit mode is on. Only F6Button_Click sets it, and CellBeginEdit reads it
    ''' to decide which column may enter edit.
    ''' </summary>
    Dim _bF6 As Boolean = False
    ''' <summary>
    ''' Created in Load and used by AutorizacaoEpharma for the time part of the receipt date.
    ''' F12Button_Click and NsuFarmaciaPopular declare locals with the same name, which hide this
    ''' field.
    ''' </summary>
    Dim _oData As Auxiliares.Data
    ''' <summary>
    ''' Modal lookup shown in Load for provider "E". If its card number is empty after it closes,
    ''' Load closes this form.
    ''' </summary>
    Dim _oEpharma As FormConsulta

    ''' <summary>
    ''' Holds the "MARCA PRODUTOS" setting, where "S" means True. When True, SEL_PBM is shown and
    ''' rows start unmarked; when False, the column is hidden and every copied row starts marked.
    ''' </summary>
    Dim _bMarca As Boolean = False
    ''' <summary>
    ''' Source grid for authorization mode. Load copies its columns and rows, and writes 0 back into
    ''' any empty VLR_DESCONTO cell it finds there.
    ''' </summary>
    Public _dgvProdutos As DataGridView
    ''' <summary>
    ''' Receipt rows keyed by IDE_RECEITA, read for the CRM number, document number, date and
    ''' council type. NsuFarmaciaPopular throws if this table has no rows.
    ''' </summary>
    Public _dtReceita As DataTable
    ''' <summary>
    ''' Its first row supplies the reversal's sale numbers: NRO_CONTROLE or COO, NRO_AUTORIZACAO,
    ''' NRO_ORCAMENTO, DTA_ORCAMENTO and COD_LOJA. CANCELAMENTO needs a row here; the forced mode
    ''' reads only NRO_AUTORIZACAO from it.
    ''' </summary>
    Public _dtVenda As DataTable
    ''' <summary>
    ''' Original items of the authorized sale. Both cancellation modes build the grid from it, and
    ''' CellValidated reads each item's original quantity and net value to use as the cap and the
    ''' unit base.
    ''' </summary>
    Public _dtItens As DataTable

    ''' <summary>
    ''' Result of the last authorization, filled by PreAutorizacao. Its bTrnOk and sNroAutorizacao
    ''' let F12 close the form directly, and Sair(True) swaps it for an empty instance when a
    ''' successful authorization is abandoned.
    ''' </summary>
    Public _strAutorizacao As New ClassPBM.ConfirmacaoAutorizacao
    ''' <summary>
    ''' Formatted as yyMMddHHmmss into sFCodigoFar by NsuFarmaciaPopular.
    ''' </summary>
    Public _DateOrc As Date
    ''' <summary>
    ''' Holds one of the strTipoFuncao codes, and every mode switch in the form compares against it.
    ''' Any other value leaves Load's grid empty, and F12 then sends nothing.
    ''' </summary>
    Public _sTipo As String
    ''' <summary>
    ''' Provider code. "E" and "F" change the logo, the message, row merging and which request is
    ''' sent. "B" is accepted by GeraAutorizacao but does nothing, and only "F" opens the web page
    ''' from the logo.
    ''' </summary>
    Public _sTipoPbm As String

    ''' <summary>
    ''' Mode codes compared with _sTipo. A builds an authorization; C reverses one with selectable
    ''' items and quantities; CF reverses with F5 and F6 off and judges success by bTrnOk.
    ''' </summary>
    Public Structure strTipoFuncao
        Public Const AUTORIZACAO As String = "A"
        Public Const CANCELAMENTO As String = "C"
        Public Const CANCELAMENTO_FORCADO As String = "CF"
    End Structure

    ''' <summary>
    ''' Stores where the five total labels sit in the designer layout and the column widths to use
    ''' on a wide grid. LabelTotais puts the labels back at these points when the grid is narrower
    ''' than 580; otherwise SizeGrid applies the widths.
    ''' </summary>
    Public Class PositionComponents
        Public pointXY_TotalQtdLabel As Point = New Point()
        Public pointXY_TotalVlrLabel As Point = New Point()
        Public pointXY_TotalPerDescLabel As Point = New Point()
        Public pointXY_TotalVlrDescLabel As Point = New Point()
        Public pointXY_TotalFinalLabel As Point = New Point()

        Public igridCOD_TIPO_PRODUTO As Integer
        Public igridDSC_PRODUTO As Integer
        Public igridCOD_PRODUTO As Integer
        Public igridVALOR_VENDA As Integer
        Public igridQTD_PEDIDO As Integer
        Public igridVALOR_TOTAL As Integer

        ''' <summary>
        ''' Load calls this before any layout change, so the saved points are the designer
        ''' positions. With Nothing, every point stays at the origin.
        ''' </summary>
        Public Sub New(clsForm As FormPbmItens)
            If clsForm IsNot Nothing Then
                pointXY_TotalQtdLabel = clsForm.TotalQtdLabel.Location
                pointXY_TotalVlrLabel = clsForm.TotalVlrLabel.Location
                pointXY_TotalPerDescLabel = clsForm.TotalPerDescLabel.Location
                pointXY_TotalVlrDescLabel = clsForm.TotalVlrDescLabel.Location
                pointXY_TotalFinalLabel = clsForm.TotalFinalLabel.Location
            End If
        End Sub
    End Class

    ''' <summary>
    ''' Toggles the current row's SEL_PBM mark, shading the row Snow when marked and White when not.
    ''' Space and a click on the SEL_PBM cell do the same toggle. Disabling the button first makes a
    ''' repeated key press during the work fail the Enabled check.
    ''' </summary>
    Private Sub F5Button_Click(sender As Object, e As EventArgs) Handles F5Button.Click
        Try
            If F5Button.Enabled = True Then
                F5Button.Enabled = False
                Dim irowindex As Integer = ProdutoDataGridView.CurrentCell.RowIndex
                If irowindex >= 0 Then
                    With ProdutoDataGridView.Rows(irowindex)
                        .Cells("SEL_PBM").Value = Not .Cells("SEL_PBM").Value
                        If .Cells("SEL_PBM").Value Then
                            .DefaultCellStyle.BackColor = Color.Snow
                        Else
                            .DefaultCellStyle.BackColor = Color.White
                        End If
                    End With
                End If
                ' Only cancellation mode shows a running total of marked rows, so only there does
                ' a mark change LiquidoLabel through AtualizaGrid.
                If _sTipo = strTipoFuncao.CANCELAMENTO Then
                    AtualizaGrid()
                End If
                F5Button.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F5Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Focus returns to the grid on every path, so Space and the arrow keys keep working
            ' after a button or key triggered the toggle.
            ProdutoDataGridView.Focus()
        End Try
    End Sub


    ''' <summary>
    ''' Switches quantity-edit mode on or off. The button's text colour doubles as the mode flag:
    ''' black means off, so a press while black turns the mode on and paints the button blue.
    ''' </summary>
    Private Sub F6Button_Click(sender As Object, e As EventArgs) Handles F6Button.Click
        Try

            If F6Button.Enabled = True Then
                _bF6 = (F6Button.ForeColor = Color.Black)
                If _bF6 Then
                    F6Button.ForeColor = Color.MediumBlue
                    F6Button.FlatStyle = FlatStyle.Popup
                Else
                    F6Button.ForeColor = Color.Black
                    F6Button.FlatStyle = FlatStyle.Standard
                End If

                ' While quantities are being edited, F5 and F12 are disabled, so neither marking
                ' nor confirmation can happen in this mode. Switching back enables both again.
                F5Button.Enabled = Not _bF6
                F12Button.Enabled = Not _bF6
                If _bF6 Then
                    ' Cell selection lets the QTD_PEDIDO cell itself be current and selected,
                    ' which CellValidated checks before it recalculates. Row 0 is the starting
                    ' cell, so an empty grid raises an error that the Catch reports.
                    ProdutoDataGridView.SelectionMode = DataGridViewSelectionMode.CellSelect
                    ProdutoDataGridView.Select()
                    ProdutoDataGridView.Focus()
                    ProdutoDataGridView.CurrentCell = ProdutoDataGridView.Rows(0).Cells("QTD_PEDIDO")
                    ProdutoDataGridView.Rows(0).Cells("QTD_PEDIDO").Selected = True
                Else
                    ' Returns to whole-row selection and gives focus back to F12.
                    ProdutoDataGridView.SelectionMode = DataGridViewSelectionMode.FullRowSelect
                    F12Button.Select()
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F6Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Abandons the screen after a Yes. The second button (No) is the default, so a stray Enter
    ''' keeps the form open. Sair(True) also discards a completed authorization.
    ''' </summary>
    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        Try

            If F9Button.Enabled = True Then
                If MessageBox.Show(Me, "Confirma Abandono ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                    Sair(True)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Confirms the current mode's action. In authorization mode it sends the request, or closes if
    ''' an authorization is already held. In both cancellation modes it gathers the marked rows into
    ''' one Estorno, calls EstornoPbm, reports the result and closes on success.
    ''' </summary>
    Private Sub F12Button_Click(sender As Object, e As EventArgs) Handles F12Button.Click
        Dim strItemPbm As New ClassPBM.Medicamento
        Dim dQtdCaixa As Decimal = 0
        Dim iIndex As Integer = 0
        Dim bCaixa As Boolean = False
        Dim bCanc As Boolean = False

        ' Progress alert opened around the reversal call. The Finally closes it on every exit,
        ' including an early Exit Sub or an exception.
        Dim FrmShowAlert As New Auxiliares.FrmShowAlert
        Dim strEstorno As New ClassPBM.Estorno
        Dim strRetCancSucesso As New ClassPBM.ConfirmacaoEstorno
        ' Local instance used for the DToST date conversion in the database update; it hides the
        ' form field of the same name.
        Dim _oData As New Auxiliares.Data
        Try
            If F12Button.Enabled = True Then
                ' Disabled while it runs so a second press fails the Enabled check. The normal
                ' paths and the Catch enable it again.
                F12Button.Enabled = False
                bCanc = False
                ' A second F12 after a successful authorization closes with Sair(False), which
                ' keeps _strAutorizacao intact, instead of sending another request.
                If _sTipo = strTipoFuncao.AUTORIZACAO AndAlso _strAutorizacao.bTrnOk AndAlso Not String.IsNullOrEmpty(_strAutorizacao.sNroAutorizacao) Then
                    Sair(False)
                    Exit Sub
                End If

                If MessageBox.Show(Me, "Confirma ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                    Select Case _sTipo
                        Case strTipoFuncao.AUTORIZACAO
                            ' Errors from GeraAutorizacao arrive here as exceptions carrying its
                            ' prefix, and the Catch below shows them.
                            GeraAutorizacao()

                        Case strTipoFuncao.CANCELAMENTO
                            ' Builds one Medicamento per product code. Rows with the same
                            ' COD_PRODUTO are merged, through FindIndex, into the entry already in
                            ' the list, so the request carries each code once.
                            For irowitens = 0 To ProdutoDataGridView.Rows.Count - 1
                                With ProdutoDataGridView.Rows(irowitens)
                                    If CType(.Cells("SEL_PBM").Value, Boolean) Then
                                        strItemPbm = New ClassPBM.Medicamento
                                        strItemPbm.sCodPrd = .Cells("COD_PRODUTO").Value.trim
                                        iIndex = -1
                                        ' strItem starts as Nothing and is created only when the
                                        ' first marked row is stored, so the lookup is skipped for
                                        ' that first row.
                                        If strEstorno.strItem IsNot Nothing Then
                                            iIndex = strEstorno.strItem.FindIndex(Function(x) x.sCodPrd = strItemPbm.sCodPrd)
                                            If iIndex >= 0 Then
                                                strItemPbm = strEstorno.strItem(iIndex)
                                            End If
                                        End If
                                        ' Sets a factor of 1 and no box flag before
                                        ' VerificaQtdCaixa, so the quantity stays as entered
                                        ' unless the call replaces these values.
                                        dQtdCaixa = 1
                                        bCaixa = False
                                        ClassPBM.VerificaQtdCaixa(.Cells("COD_PRODUTO").Value.trim, dQtdCaixa, bCaixa)
                                        ' Unit price is the row's net total divided by its
                                        ' quantity. For a merged product, the last marked row's
                                        ' value is the one kept.
                                        strItemPbm.dVlrPrecoVendaLiq = .Cells("VALOR_TOTAL").Value / .Cells("QTD_PEDIDO").Value

                                        ' Quantities add up across merged rows. Rows of 2 and 1
                                        ' with factor 1 and no box flag give 3 prescribed and 3
                                        ' requested. With factor 30 and the box flag set, a row of
                                        ' 2 gives 2 × 30 / 20 = 3 requested.
                                        strItemPbm.strItemPopular.dFqtPrescrita += .Cells("QTD_PEDIDO").Value
                                        Dim dQtdSolLinha As Decimal = .Cells("QTD_PEDIDO").Value * dQtdCaixa
                                        If bCaixa Then
                                            dQtdSolLinha = dQtdSolLinha / 20
                                        End If
                                        strItemPbm.strItemPopular.dFqtSolicitada += dQtdSolLinha
                                        ' The returned quantity is set to the requested total so
                                        ' far, so after the loop it equals the product's full
                                        ' requested quantity.
                                        strItemPbm.strItemPopular.dFqtDevolvida = strItemPbm.strItemPopular.dFqtSolicitada
                                        ' The subsidized value is the sum of the rows'
                                        ' VLR_REEMBOLSO, which Load copied from the sale items.
                                        strItemPbm.strItemPopular.dFvlPrecoSubsidiado += .Cells("VLR_REEMBOLSO").Value

                                        If strEstorno.strItem Is Nothing Then
                                            strEstorno.strItem = New List(Of ClassPBM.Medicamento)
                                        End If
                                        If iIndex >= 0 Then
                                            strEstorno.strItem(iIndex) = strItemPbm
                                        Else
                                            strEstorno.strItem.Add(strItemPbm)
                                        End If
                                    End If
                                End With
                            Next

                            ' With no marked row the list stays Nothing: no request is sent and no
                            ' message is shown. The form stays open, with F5 and F6 disabled
                            ' below.
                            If strEstorno.strItem IsNot Nothing Then
                                ' Closing first makes sure a fresh alert opens even if one was
                                ' already showing.
                                Auxiliares.Auxiliar.FechaShow(FrmShowAlert)

                                Auxiliares.Auxiliar.IniciaShow(FrmShowAlert, "Aguarde Cancelando Autorização...", Me, 0, False)

                                strEstorno.sCodVendedorSistema = Almevik.ProPublicas.sUser
                                ' The coupon number is NRO_CONTROLE when that has text, otherwise
                                ' COO.
                                Dim dr As DataRow = _dtVenda.Rows(0)
                                If dr.Item("NRO_CONTROLE").ToString.Trim = String.Empty Then
                                    strEstorno.sNroCupom = dr.Item("COO").ToString.Trim
                                Else
                                    strEstorno.sNroCupom = dr.Item("NRO_CONTROLE").ToString.Trim
                                End If
                                strEstorno.sNroAutorizacao = dr.Item("NRO_AUTORIZACAO").ToString.Trim
                                strEstorno.strPopular.sFCnpj = String.Empty
                                ' A "CNPJ TESTE" entry under "Farmacia Popular" in debug.ini in
                                ' the current directory overrides the CNPJ. Without one, the
                                ' company's NRO_CNPJ is used.
                                Publicas.objINI.VarIni("Farmacia Popular", "CNPJ TESTE", strEstorno.strPopular.sFCnpj, CurDir() & "\debug.ini", "R")
                                If strEstorno.strPopular.sFCnpj = String.Empty Then
                                    strEstorno.strPopular.sFCnpj = Publicas.drEmpresa.Item("NRO_CNPJ").ToString.Trim
                                End If
                                ' There are three outcomes. Failure with no message shows a
                                ' generic error, enables F12 and leaves. Failure with a message
                                ' falls through to show it, with bCanc still False. Success stores
                                ' the returned number on the quote.
                                If Not _oPbm.EstornoPbm(Me, "F", strEstorno, strRetCancSucesso) Then
                                    If strRetCancSucesso.sMsg = String.Empty Then
                                        MessageBox.Show(Me, "Não Foi Possível Cancelar Venda Entre em Contato Com o Seu Suporte.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                        F12Button.Enabled = True
                                        Exit Sub
                                    End If
                                Else
                                    'GRAVAR NUMERO AUTORIZACAO CANCELADO
                                    _oComandoLocal.CommandText = ClassComando.UpdateAutorizacaoOrcamento(strRetCancSucesso.sNroAutorizacao, dr("NRO_ORCAMENTO"), _oData.DToST(CDate(dr.Item("DTA_ORCAMENTO")), False), dr("COD_LOJA"), String.Empty)

                                    ' Only a successful update sets bCanc, so the form closes only
                                    ' when both the reversal and the local record succeed. A
                                    ' failed update warns and keeps the form open.
                                    If Not _oAdo.GenericExecSqlNonQuery(_oComandoLocal, False, False, True, True) Then
                                        MessageBox.Show(Me, "Não Foi Possível Atualizar Informação de Autorização de Cancelamento.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                    Else
                                        bCanc = True
                                    End If
                                End If
                                ' The provider's message is shown on both success and failure,
                                ' with the return code in parentheses.
                                If strRetCancSucesso.sMsg <> String.Empty Then
                                    MessageBox.Show(Me, strRetCancSucesso.sMsg & " (" & strRetCancSucesso.strPopular.sFCodigoRet.Trim & ")", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                End If


                                Auxiliares.Auxiliar.FechaShow(FrmShowAlert)
                            End If

                        ' In the forced reversal, only the returned quantity is sent per product:
                        ' no price, prescribed or subsidized value, and no coupon number.
                        Case strTipoFuncao.CANCELAMENTO_FORCADO
                            For irowitens = 0 To ProdutoDataGridView.Rows.Count - 1
                                With ProdutoDataGridView.Rows(irowitens)
                                    If CType(.Cells("SEL_PBM").Value, Boolean) Then
                                        strItemPbm = New ClassPBM.Medicamento
                                        strItemPbm.sCodPrd = .Cells("COD_PRODUTO").Value.trim
                                        iIndex = -1
                                        If strEstorno.strItem IsNot Nothing Then
                                            iIndex = strEstorno.strItem.FindIndex(Function(x) x.sCodPrd = strItemPbm.sCodPrd)
                                            If iIndex >= 0 Then
                                                strItemPbm = strEstorno.strItem(iIndex)
                                            End If
                                        End If
                                        dQtdCaixa = 1
                                        bCaixa = False
                                        ClassPBM.VerificaQtdCaixa(.Cells("COD_PRODUTO").Value.trim, dQtdCaixa, bCaixa)
                                        ' Uses the same conversion as the normal reversal:
                                        ' quantity × factor, divided by 20 when the box flag is
                                        ' set, summed over merged rows.
                                        Dim dQtdDevLinha As Decimal = .Cells("QTD_PEDIDO").Value * dQtdCaixa
                                        If bCaixa Then
                                            dQtdDevLinha = dQtdDevLinha / 20
                                        End If
                                        strItemPbm.strItemPopular.dFqtDevolvida += dQtdDevLinha

                                        If strEstorno.strItem Is Nothing Then
                                            strEstorno.strItem = New List(Of ClassPBM.Medicamento)
                                        End If
                                        If iIndex >= 0 Then
                                            strEstorno.strItem(iIndex) = strItemPbm
                                        Else
                                            strEstorno.strItem.Add(strItemPbm)
                                        End If
                                    End If
                                End With
                            Next

                            If strEstorno.strItem IsNot Nothing Then
                                Auxiliares.Auxiliar.FechaShow(FrmShowAlert)

                                Auxiliares.Auxiliar.IniciaShow(FrmShowAlert, "Aguarde Cancelando Autorização...", Me, 0, False)

                                strEstorno.sCodVendedorSistema = Almevik.ProPublicas.sUser
                                ' Only the authorization number comes from _dtVenda here, so this
                                ' mode needs just that column in its first row.
                                strEstorno.sNroAutorizacao = _dtVenda.Rows(0).Item("NRO_AUTORIZACAO").ToString.Trim
                                strEstorno.strPopular.sFCnpj = String.Empty
                                Publicas.objINI.VarIni("Farmacia Popular", "CNPJ TESTE", strEstorno.strPopular.sFCnpj, CurDir() & "\debug.ini", "R")
                                If strEstorno.strPopular.sFCnpj = String.Empty Then
                                    strEstorno.strPopular.sFCnpj = Publicas.drEmpresa.Item("NRO_CNPJ").ToString.Trim
                                End If
                                ' The return value is not used; success is read from bTrnOk.
                                ' Missing text is filled with a default message and code "9999" on
                                ' failure or "00" on success, so the operator always sees a line
                                ' with a code.
                                _oPbm.EstornoPbm(Me, "F", strEstorno, strRetCancSucesso)
                                If Not strRetCancSucesso.bTrnOk Then
                                    If strRetCancSucesso.sMsg = String.Empty Then
                                        strRetCancSucesso.sMsg = "Não Foi Possível Cancelar Venda Entre em Contato Com o Seu Suporte."
                                    End If
                                    If strRetCancSucesso.strPopular.sFCodigoRet = String.Empty Then
                                        strRetCancSucesso.strPopular.sFCodigoRet = "9999"
                                    End If
                                Else
                                    bCanc = True
                                    If strRetCancSucesso.sMsg = String.Empty Then
                                        strRetCancSucesso.sMsg = "Autorização-Produto(s) Cancelado(s) com Sucesso"
                                    End If
                                    If strRetCancSucesso.strPopular.sFCodigoRet = String.Empty Then
                                        strRetCancSucesso.strPopular.sFCodigoRet = "00"
                                    End If
                                End If
                                Auxiliares.Auxiliar.FechaShow(FrmShowAlert)

                                If strRetCancSucesso.sMsg <> String.Empty Then
                                    MessageBox.Show(Me, strRetCancSucesso.sMsg & " (" & strRetCancSucesso.strPopular.sFCodigoRet.Trim & ")", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                End If
                            End If
                    End Select
                    ' Either reversal mode closes only on success, and outside authorization mode
                    ' Sair(True) does nothing beyond closing. In authorization mode bCanc stays
                    ' False, so the form stays open to show the result.
                    If bCanc Then
                        Sair(True)
                    End If
                    ' After a confirmed attempt that did not close the form, marking and quantity
                    ' editing are switched off, so a retry uses the rows as they now stand.
                    F5Button.Enabled = False
                    F6Button.Enabled = False
                End If
                F12Button.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            F12Button.Enabled = True
        Finally
            Auxiliares.Auxiliar.FechaShow(FrmShowAlert)

        End Try
    End Sub

    ''' <summary>
    ''' For provider "F", clicking the logo opens a fixed portal address through the system's
    ''' default handler. Other codes do nothing.
    ''' </summary>
    Private Sub LogoPbmPicBox_Click(sender As Object, e As EventArgs) Handles LogoPbmPicBox.Click
        Try
            Select Case _sTipoPbm
                Case "F"
                    System.Diagnostics.Process.Start("https://aplicacao.saude.gov.br/portalfarmacia/login.jsf")
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro LogoFarmaciaPopularPictureBox_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' When the current cell is in SEL_PBM, toggles the mark with the same colours as F5 and Space.
    ''' Clicks in other columns are ignored.
    ''' </summary>
    Private Sub ProdutoDataGridView_Click(sender As Object, e As EventArgs) Handles ProdutoDataGridView.Click
        Try
            If ProdutoDataGridView.CurrentCell IsNot Nothing Then
                Dim irowindex As Integer = ProdutoDataGridView.CurrentCell.RowIndex
                Dim iCellIndex As Integer = ProdutoDataGridView.CurrentCell.ColumnIndex
                Select Case ProdutoDataGridView.Columns(iCellIndex).Name.ToUpper
                    Case "SEL_PBM"
                        If irowindex >= 0 Then
                            With ProdutoDataGridView.Rows(irowindex)
                                .Cells("SEL_PBM").Value = Not .Cells("SEL_PBM").Value
                                If .Cells("SEL_PBM").Value Then
                                    .DefaultCellStyle.BackColor = Color.Snow
                                Else
                                    .DefaultCellStyle.BackColor = Color.White
                                End If
                            End With
                        End If
                End Select

            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ProdutoDataGridView_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Sets LiquidoLabel to the sum of VALOR_TOTAL over the rows that pass both conversions in the
    ''' test below, formatted to iCasasVlr decimals. Cancellation mode calls it after marks or
    ''' quantities change; for example, rows worth 20.00 and 15.50 give 35.50.
    ''' </summary>
    Private Sub AtualizaGrid()
        Dim dTotalFinalItens As Decimal = 0
        Try
            For i = 0 To ProdutoDataGridView.Rows.Count - 1
                With ProdutoDataGridView.Rows(i)
                    If CBool(.Cells("SEL_PBM").Value) AndAlso CBool(.Cells("COD_PRODUTO").Value) Then
                        dTotalFinalItens += .Cells("VALOR_TOTAL").Value
                    End If
                End With
            Next
            LiquidoLabel.Text = Publicas.objAUX.FormatDec(CStr(dTotalFinalItens), ProPublicas.iCasasVlr, True)

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro AtualizaGrid", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the "E" provider request from marked rows that carry a receipt id, looks up the
    ''' prescriber's state, calls PreAutorizacao and rewrites sMsg as a summary. Returns False when
    ''' no state is found or an error occurs; otherwise it returns what PreAutorizacao returned.
    ''' </summary>
    Private Function AutorizacaoEpharma(ByRef sMsg As String) As Boolean
        Dim strSol As New ClassPBM.Solicitacao
        Dim strItemPbm As ClassPBM.Medicamento
        Dim dQtdCaixa As Decimal
        Dim iReceita As Integer = 0
        Dim bCaixa As Boolean = False
        Dim iDtaReceita As Integer = 0
        Dim sEstado As String = New String("")
        Dim dtEstado As New DataTable
        Try
            AutorizacaoEpharma = False
            strSol.strItem = New List(Of ClassPBM.Medicamento)
            With ProdutoDataGridView
                For irowitens = 0 To .Rows.Count - 1
                    With .Rows(irowitens)
                        ' CONFIGURAR MEDICAMENTO
                        If .Cells("IDE_RECEITA").Value IsNot Nothing AndAlso .Cells("IDE_RECEITA").Value.trim <> String.Empty AndAlso CBool(.Cells("SEL_PBM").Value) Then
                            ' The receipt id is converted implicitly to Integer. With several
                            ' marked rows the last one wins, and only that receipt is looked up
                            ' below.
                            iReceita = .Cells("IDE_RECEITA").Value.trim
                            dQtdCaixa = 1
                            bCaixa = False
                            ClassPBM.VerificaQtdCaixa(.Cells("COD_PRODUTO").Value.trim, dQtdCaixa, bCaixa)
                            strItemPbm = New ClassPBM.Medicamento
                            ' Unit price here uses VLR_TOTAL_FINAL, the value after discounts. The
                            ' requested quantity is quantity × factor, with no division by 20.
                            strItemPbm.dVlrPrecoVendaLiq = .Cells("VLR_TOTAL_FINAL").Value / .Cells("QTD_PEDIDO").Value
                            strItemPbm.sCodPrd = .Cells("COD_PRODUTO").Value.trim
                            strItemPbm.strItemEpharma.sPRD_EAN = .Cells("COD_PRODUTO").Value.trim
                            strItemPbm.strItemEpharma.dPRD_PMC = .Cells("VALOR_VENDA").Value
                            strItemPbm.strItemEpharma.dPRD_QTD_REC = .Cells("QTD_PEDIDO").Value
                            strItemPbm.strItemEpharma.dPRD_QTD = .Cells("QTD_PEDIDO").Value * dQtdCaixa

                            strSol.strItem.Add(strItemPbm)
                        Else
                            .Cells("SEL_PBM").Value = False
                            .DefaultCellStyle.BackColor = Color.White
                        End If
                    End With
                Next
            End With
            ' BUSCAR DADOS DO RECEITA
            For iCont = 0 To _dtReceita.Rows.Count - 1
                ' Finds the receipt matching iReceita. If none matches, sEstado stays empty and
                ' the warning below ends the function with False.
                If _dtReceita.Rows(iCont).Item("IDE_RECEITA") = iReceita Then
                    _oComandoLocal.CommandText = ClassComando.SelectUFCRM(_dtReceita.Rows(iCont).Item("NRO_CRM"))

                    If _oAdo.GenericReadSql(dtEstado, _oComandoLocal, "TB_FABRICANTE", Nothing, True) Then
                        If dtEstado.Rows.Count > 0 Then
                            sEstado = dtEstado.Rows(0).Item("COD_ORGAOUF").ToString.Trim
                        End If
                    End If
                    iDtaReceita = iCont
                    Exit For
                End If
            Next

            ' A missing state returns False without calling the provider. The warning is shown
            ' here, so the caller receives no message text.
            If sEstado = String.Empty Then
                MessageBox.Show(Me, "Dados Crm Não Cadastrados Verifique .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Function
            End If
            With strSol.strEpharma
                ' Joins the receipt's date text with the current time from DToHS and parses it
                ' with CDate, so the date must render as text CDate accepts in the current
                ' culture.
                .dateReceita = CDate(_dtReceita.Rows(iDtaReceita).Item("DTA_RECEITA").ToString & " " & _oData.DToHS(Date.Now))

                ' "CRO" selects the CRO council value; anything else, including an empty value,
                ' falls back to CRM.
                Select Case _dtReceita.Rows(iDtaReceita).Item("COD_ORGAO").ToString.Trim.ToUpper
                    Case "CRO"
                        .iCR = Epharma.CR.CRO
                    Case Else
                        .iCR = Epharma.CR.CRM
                End Select
                .sCodAtendente = ""
            End With
            strSol.sCodTerminal = String.Empty

            ' The return value is kept, but whatever PreAutorizacao put in sMsg is discarded. sMsg
            ' is rebuilt from _strAutorizacao as "Aut. " plus the number, then the message, the
            ' return code in parentheses and the holder's name, each added only when present.
            AutorizacaoEpharma = _oPbm.PreAutorizacao(Me, "F", strSol, _strAutorizacao, sMsg)
            sMsg = String.Empty
            If _strAutorizacao.sNroAutorizacao IsNot Nothing AndAlso _strAutorizacao.sNroAutorizacao <> String.Empty Then
                sMsg = "Aut. " & _strAutorizacao.sNroAutorizacao.Trim & vbNewLine
            End If
            If _strAutorizacao.sMsg IsNot Nothing AndAlso _strAutorizacao.sMsg.ToString.Trim <> String.Empty Then
                sMsg &= _strAutorizacao.sMsg.Trim
            End If
            If _strAutorizacao.strPopular.sFCodigoRet IsNot Nothing AndAlso _strAutorizacao.strPopular.sFCodigoRet.Trim <> String.Empty Then
                sMsg &= " (" & _strAutorizacao.strPopular.sFCodigoRet.Trim & ")" & vbNewLine
            End If
            If _strAutorizacao.strPopular.sFNome IsNot Nothing AndAlso _strAutorizacao.strPopular.sFNome.ToString.Trim <> String.Empty Then
                sMsg &= _strAutorizacao.strPopular.sFNome
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro AutorizacaoEpharma", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Applies one percentage as discount slot 3 on one grid row and rewrites the row's discount
    ''' and final-value cells from the Rtdsc002 result. It is called with the promotion percentage
    ''' to apply a promotion, and with 0 and an empty code to undo one.
    ''' </summary>
    Private Sub DescontoPopular(ByVal dPerDesc As Decimal, ByVal icount As Integer, sCodPromo As String)
        Dim sCodTipoDesc As String = New String("")
        Try
            ' The discount type comes from the current customer row when it has COD_TIPO_DESCONTO,
            ' otherwise from the company's COD_DESCONTO_VENDEDOR, otherwise "3". CellValidated
            ' picks the type the same way.
            If TorneRia.publica.oCliDataRow IsNot Nothing AndAlso TorneRia.publica.oCliDataRow.Item("COD_TIPO_DESCONTO").ToString.Trim <> String.Empty Then
                sCodTipoDesc = TorneRia.publica.oCliDataRow.Item("COD_TIPO_DESCONTO").ToString.Trim
            Else
                If Publicas.drEmpresa.Item("COD_DESCONTO_VENDEDOR").ToString.Trim <> String.Empty Then
                    sCodTipoDesc = Publicas.drEmpresa.Item("COD_DESCONTO_VENDEDOR").ToString.Trim
                Else
                    sCodTipoDesc = "3"
                End If
            End If


            With ProdutoDataGridView.Rows(icount)
                ' Only the third percentage is passed, and slots 1 and 2 are zeroed in the row
                ' afterwards, so a promotion replaces any earlier discounts on that row.
                Almevik.Desconto.Rtdsc002(0, 0, dPerDesc, 0, 0, CDec(.Cells("VALOR_VENDA").Value), sCodTipoDesc,
                                             CDec(.Cells("QTD_PEDIDO").Value), 0, _strRetornoDesc)
                ' A non-empty promotion code is stored with the "*" marker. GeraAutorizacao later
                ' compares COD_PROMOCAO with the configured code to find rows whose promotion it
                ' must undo.
                If sCodPromo.Trim <> String.Empty Then
                    .Cells("COD_PROMOCAO").Value = sCodPromo.Trim
                    .Cells("IDE_PROMO").Value = "*"
                Else
                    .Cells("COD_PROMOCAO").Value = String.Empty
                    .Cells("IDE_PROMO").Value = String.Empty
                End If
                .Cells("VLR_DESC_1").Value = 0
                .Cells("PER_DESC_1").Value = 0
                .Cells("VLR_DESC_2").Value = 0
                .Cells("PER_DESC_2").Value = 0
                .Cells("VLR_DESC_3").Value = Publicas.objAUX.FormatDec(CStr(_strRetornoDesc.dVlDesc3), ProPublicas.iCasasVlr, True)
                .Cells("PER_DESC_3").Value = dPerDesc
                .Cells("VLR_DESCONTO").Value = Publicas.objAUX.FormatDec(CStr(0), ProPublicas.iCasasVlr, True)
                .Cells("PER_DESCONTO").Value = Publicas.objAUX.FormatDec(CStr(0), 2, True)
                ' The final value comes from dVlLiq of the same call, while VLR_DESCONTO and
                ' PER_DESCONTO are reset to zero.
                .Cells("VLR_TOTAL_FINAL").Value = Publicas.objAUX.FormatDec(CStr(_strRetornoDesc.dVlLiq), ProPublicas.iCasasVlr, True)
            End With
        Catch ex As Exception
            ' Errors are rethrown with the method name, so GeraAutorizacao and then F12 can report
            ' where they happened.
            Throw New Exception("Erro DescontoPopular" & vbNewLine & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the fixed nine-column layout used by both cancellation modes, only when the grid has
    ''' no columns yet, and records the wide-layout widths. Load then adds rows by position, so the
    ''' column order must match the values passed to Rows.Add: IDE_SEQFIS, COD_PRODUTO, DSC_PRODUTO,
    ''' COD_UNIDADE, VALOR_VENDA, QTD_PEDIDO, VALOR_TOTAL, VLR_REEMBOLSO, SEL_PBM.
    ''' </summary>
    Private Sub Desenhar()
        Dim oDgvTextBoxColQtd As DataGridViewTextBoxColumn = New DataGridViewTextBoxColumn()

        Try

            If ProdutoDataGridView.ColumnCount = 0 Then
                With ProdutoDataGridView
                    ' This layout has no COD_TIPO_PRODUTO column, so its width is 0 and SizeGrid's
                    ' subtraction leaves DSC_PRODUTO unchanged.
                    _oPositionComponents.igridCOD_TIPO_PRODUTO = 0

                    .Columns.Add("IDE_SEQFIS", "IDE_SEQFIS")
                    .Columns("IDE_SEQFIS").Visible = False
                    .Columns("IDE_SEQFIS").SortMode = DataGridViewColumnSortMode.NotSortable
                    .Columns("IDE_SEQFIS").ValueType = GetType(System.String)

                    .Columns.Add("COD_PRODUTO", "Código")
                    .Columns("COD_PRODUTO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomLeft
                    .Columns("COD_PRODUTO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomLeft
                    .Columns("COD_PRODUTO").Visible = True
                    .Columns("COD_PRODUTO").SortMode = DataGridViewColumnSortMode.NotSortable
                    .Columns("COD_PRODUTO").ValueType = GetType(System.String)
                    _oPositionComponents.igridCOD_PRODUTO = 100

                    .Columns.Add("DSC_PRODUTO", "Produto")
                    .Columns("DSC_PRODUTO").Visible = True
                    .Columns("DSC_PRODUTO").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomLeft
                    .Columns("DSC_PRODUTO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomLeft
                    .Columns("DSC_PRODUTO").SortMode = DataGridViewColumnSortMode.NotSortable
                    .Columns("DSC_PRODUTO").ValueType = GetType(System.String)
                    .Columns("DSC_PRODUTO").ReadOnly = True

                    .Columns.Add("COD_UNIDADE", "COD_UNIDADE")
                    .Columns("COD_UNIDADE").Visible = False
                    .Columns("COD_UNIDADE").SortMode = DataGridViewColumnSortMode.NotSortable
                    .Columns("COD_UNIDADE").ValueType = GetType(System.String)

                    .Columns.Add("VALOR_VENDA", "Unitário")
                    .Columns("VALOR_VENDA").Visible = True
                    .Columns("VALOR_VENDA").DefaultCellStyle.ForeColor = Color.MediumBlue
                    .Columns("VALOR_VENDA").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                    .Columns("VALOR_VENDA").HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomCenter
                    .Columns("VALOR_VENDA").SortMode = DataGridViewColumnSortMode.NotSortable
                    ' Numeric columns are typed as String. They store the formatted text from
                    ' FormatDec, and arithmetic elsewhere relies on Visual Basic converting that
                    ' text back.
                    .Columns("VALOR_VENDA").ValueType = GetType(System.String)
                    _oPositionComponents.igridVALOR_VENDA = 150

                    oDgvTextBoxColQtd.Visible = True
                    oDgvTextBoxColQtd.HeaderText = "Qtde"
                    oDgvTextBoxColQtd.Name = "QTD_PEDIDO"

                    ' Input length allows five integer digits plus the configured quantity
                    ' decimals, e.g. 8 characters when iCasasQtd is 3.
                    oDgvTextBoxColQtd.MaxInputLength = 5 + ProPublicas.iCasasQtd

                    oDgvTextBoxColQtd.DefaultCellStyle.ForeColor = Color.MediumBlue
                    oDgvTextBoxColQtd.DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                    oDgvTextBoxColQtd.HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomCenter

                    .Columns.Add(oDgvTextBoxColQtd)

                    .Columns("QTD_PEDIDO").SortMode = DataGridViewColumnSortMode.NotSortable
                    .Columns("QTD_PEDIDO").ValueType = GetType(System.String)
                    _oPositionComponents.igridQTD_PEDIDO = 100

                    .Columns.Add("VALOR_TOTAL", "Valor")
                    .Columns("VALOR_TOTAL").Visible = True
                    .Columns("VALOR_TOTAL").DefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomRight
                    .Columns("VALOR_TOTAL").HeaderCell.Style.Alignment = DataGridViewContentAlignment.BottomCenter
                    .Columns("VALOR_TOTAL").SortMode = DataGridViewColumnSortMode.NotSortable
                    .Columns("VALOR_TOTAL").ValueType = GetType(System.String)
                    _oPositionComponents.igridVALOR_TOTAL = 200

                    .Columns.Add("VLR_REEMBOLSO", "VLR_REEMBOLSO")
                    .Columns("VLR_REEMBOLSO").Visible = False
                    .Columns("VLR_REEMBOLSO").SortMode = DataGridViewColumnSortMode.NotSortable
                    ' Hidden Decimal column; the normal reversal sums it as the subsidized value.
                    .Columns("VLR_REEMBOLSO").ValueType = GetType(System.Decimal)

                    Dim oDgvCheckBoxColSel As New DataGridViewCheckBoxColumn
                    oDgvCheckBoxColSel.FalseValue = False
                    oDgvCheckBoxColSel.TrueValue = True
                    oDgvCheckBoxColSel.ValueType = System.Type.GetType("Boolean")
                    oDgvCheckBoxColSel.Name = "SEL_PBM"
                    oDgvCheckBoxColSel.HeaderText = ""
                    oDgvCheckBoxColSel.Width = 30
                    ProdutoDataGridView.Columns.Add(oDgvCheckBoxColSel)
                    ProdutoDataGridView.Columns("SEL_PBM").Visible = True

                    ' The description takes the width the other visible columns leave. For
                    ' example, a 900-pixel grid gives 900 − 100 − 150 − 100 − 200 − 30 − 6 = 314.
                    _oPositionComponents.igridDSC_PRODUTO = .Size.Width - _oPositionComponents.igridCOD_PRODUTO - _oPositionComponents.igridVALOR_VENDA - _oPositionComponents.igridQTD_PEDIDO - _oPositionComponents.igridVALOR_TOTAL - oDgvCheckBoxColSel.Width - 6


                    ' Both run only after every column exists, because SizeGrid and LabelTotais
                    ' look columns up by name.
                    SizeGrid()
                    LabelTotais()

                End With
            End If
        Catch ex As Exception
            Throw New Exception("Desenhar" & vbNewLine & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Prepares the form according to _sTipo and _sTipoPbm. It checks the local connection, reads
    ''' the marking setting, saves label positions, shows the provider branding and builds the grid,
    ''' then sizes the grid and places the totals.
    ''' </summary>
    Private Sub FormPbmItens_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim dQtTotal As Decimal = 0
        Dim dVrTotalLQ As Decimal = 0
        Dim dDescontoTotal As Decimal = 0
        Dim dVrTotalFinal As Decimal = 0
        Dim iTotalItens As Integer = 0
        Dim iPos As Integer = 0
        Dim oServer As Conexao.Util.Server
        Dim sRet As String = New String("")

        Dim colImg As New DataGridViewCheckBoxColumn

        Try
            ' Kept hidden while the connection check and any modal lookup run, so a form that
            ' closes early never appears.
            Me.Hide()
            _oData = New Auxiliares.Data


            ' Without a usable local connection, the form closes at once.
            If Not Almevik.ProPublicas.VerDadosInicial(Nothing, oServer, _oComandoLocal.Connection, False, False, Almevik.ProPublicas.sCodLoja, False, False, False, Auxiliares.Auxiliar.TipoConexao.LOCAL, False) Then
                MessageBox.Show(Me, "Conexão Com o Base Local Fechada.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Sair(True)
                Exit Sub
            End If

            F5Button.Enabled = False
            sRet = "N"
            ' The setting defaults to "N" when absent, so marking is off unless configured.
            Almevik.ProPublicas.Configuracao(Nothing, "PBM", "MARCA PRODUTOS", sRet, Almevik.ProPublicas.ConfiguracaoEnum.TB_CONFIGURACAO, String.Empty, Almevik.ProPublicas.sCodLoja, Auxiliares.Auxiliar.TipoConexao.LOCAL, "R")
            _bMarca = sRet = "S"

            ' Must run before SizeGrid or LabelTotais move anything, so the saved points are the
            ' designer ones.
            _oPositionComponents = New PositionComponents(Me)

            Select Case _sTipoPbm
                Case "E"
                    LogoPbmPicBox.Image = My.Resources.ePharma
                    MsgLabel.Text = "Selecione os Produtos Epharma"
                    MsgLabel.ForeColor = Color.DarkBlue
                    _oEpharma = New FormConsulta
                    _oEpharma._bTelaAutorizacao = True
                    _oEpharma.ShowDialog(Me)
                    ' An empty card number after the lookup closes the screen before it is shown.
                    If _oEpharma._strEpharmaE.strSaldo.sNroCartao Is Nothing OrElse _oEpharma._strEpharmaE.strSaldo.sNroCartao.Trim = String.Empty Then
                        Sair(True)
                        Exit Sub
                    End If
                Case "F"
                    LogoPbmPicBox.Image = My.Resources.FarmaPop
                    MsgLabel.Text = "Selecione os Produtos Farmácia Popular"
            End Select

            ' Shown before it is maximized: on Mono, showing again a window maximized while hidden hangs.
            Me.Show()
            Me.WindowState = FormWindowState.Maximized

            Select Case _sTipo
                Case strTipoFuncao.AUTORIZACAO
                    F6Button.Enabled = False
                    ' Copies every source column except SEL_PBM, which is rebuilt below as a
                    ' checkbox. Each copy is addressed by the source index, so the two grids stay
                    ' aligned only while SEL_PBM comes after all copied columns in the source.
                    For icolumn = 0 To _dgvProdutos.ColumnCount - 1
                        If _dgvProdutos.Columns(icolumn).Name.ToUpper <> "SEL_PBM" Then
                            ProdutoDataGridView.Columns.Add(_dgvProdutos.Columns(icolumn).Name, _dgvProdutos.Columns(icolumn).HeaderText)
                            ProdutoDataGridView.Columns(icolumn).DefaultCellStyle = _dgvProdutos.Columns(icolumn).DefaultCellStyle
                            ProdutoDataGridView.Columns(icolumn).Visible = _dgvProdutos.Columns(icolumn).Visible
                            ProdutoDataGridView.Columns(icolumn).HeaderCell.Style.Alignment = _dgvProdutos.Columns(icolumn).HeaderCell.Style.Alignment
                            ProdutoDataGridView.Columns(icolumn).SortMode = _dgvProdutos.Columns(icolumn).SortMode
                            ProdutoDataGridView.Columns(icolumn).ValueType = _dgvProdutos.Columns(icolumn).ValueType
                            ProdutoDataGridView.Columns(icolumn).Width = _dgvProdutos.Columns(icolumn).Width
                        End If
                    Next

                    ' Saves the copied widths as SizeGrid's wide layout. The source grid must have
                    ' COD_TIPO_PRODUTO, DSC_PRODUTO, COD_PRODUTO, VALOR_VENDA, QTD_PEDIDO and
                    ' VALOR_TOTAL columns.
                    _oPositionComponents.igridCOD_TIPO_PRODUTO = ProdutoDataGridView.Columns("COD_TIPO_PRODUTO").Width
                    _oPositionComponents.igridDSC_PRODUTO = ProdutoDataGridView.Columns("DSC_PRODUTO").Width
                    _oPositionComponents.igridCOD_PRODUTO = ProdutoDataGridView.Columns("COD_PRODUTO").Width
                    _oPositionComponents.igridVALOR_VENDA = ProdutoDataGridView.Columns("VALOR_VENDA").Width
                    _oPositionComponents.igridQTD_PEDIDO = ProdutoDataGridView.Columns("QTD_PEDIDO").Width
                    _oPositionComponents.igridVALOR_TOTAL = ProdutoDataGridView.Columns("VALOR_TOTAL").Width

                    colImg.FalseValue = False
                    colImg.TrueValue = True
                    colImg.ValueType = System.Type.GetType("Boolean")
                    colImg.Name = "SEL_PBM"
                    colImg.HeaderText = ""
                    colImg.Width = 30
                    ProdutoDataGridView.Columns.Add(colImg)
                    ProdutoDataGridView.Columns("SEL_PBM").Visible = _bMarca


                    ' Hidden per-unit prices, one after the slot-3 discount and one after all
                    ' discounts, both filled by CellValidated.
                    ProdutoDataGridView.Columns.Add("VALOR_UNITARIO_DSC_PRD", "VALOR_UNITARIO_DSC_PRD")
                    ProdutoDataGridView.Columns("VALOR_UNITARIO_DSC_PRD").Visible = False
                    ProdutoDataGridView.Columns("VALOR_UNITARIO_DSC_PRD").ValueType = GetType(System.Decimal)

                    ProdutoDataGridView.Columns.Add("VALOR_UNITARIO_DSC_TOTAL", "VALOR_UNITARIO_DSC_TOTAL")
                    ProdutoDataGridView.Columns("VALOR_UNITARIO_DSC_TOTAL").Visible = False
                    ProdutoDataGridView.Columns("VALOR_UNITARIO_DSC_TOTAL").ValueType = GetType(System.Decimal)

                    ' Copies only rows whose quantity is numeric and positive. For provider "F",
                    ' rows with the same product code go into one grid row; for other providers,
                    ' each source row gets its own row.
                    For irowitens = 0 To _dgvProdutos.Rows.Count - 1
                        If Publicas.objAUX.TestNumero(_dgvProdutos.Rows(irowitens).Cells("QTD_PEDIDO").Value) Then
                            If _dgvProdutos.Rows(irowitens).Cells("QTD_PEDIDO").Value > 0 Then
                                iPos = -1
                                If _sTipoPbm = "F" Then
                                    iPos = ClassPBM.findInDataGridView(ProdutoDataGridView, "COD_PRODUTO", _dgvProdutos.Rows(irowitens).Cells("COD_PRODUTO").Value)
                                End If
                                If iPos = -1 Then
                                    ProdutoDataGridView.Rows.Add()
                                    iPos = ProdutoDataGridView.Rows.Count - 1
                                End If
                                For icolumn = 0 To _dgvProdutos.Columns.Count - 1
                                    Select Case _dgvProdutos.Columns(icolumn).Name.ToUpper
                                        Case "QTD_PEDIDO"
                                            ' Sums start from the new row's empty cell, which CDec
                                            ' turns into 0. For example, rows of 1 unit at 10.00
                                            ' and 2 units at 20.00 of one product become one row
                                            ' of 3 units at 30.00. Columns that are not summed
                                            ' take the later row's values.
                                            ProdutoDataGridView.Rows(iPos).Cells(icolumn).Value = CDec(ProdutoDataGridView.Rows(iPos).Cells(icolumn).Value) + CDec(_dgvProdutos.Rows(irowitens).Cells(icolumn).Value)
                                            ' ItensLabel counts the quantity formatted with no
                                            ' decimals, while TotalQtdLabel uses the unrounded
                                            ' sum.
                                            iTotalItens += Publicas.objAUX.FormatDec(_dgvProdutos.Rows(irowitens).Cells(icolumn).Value, 0, False)
                                            dQtTotal += _dgvProdutos.Rows(irowitens).Cells(icolumn).Value
                                        Case "VALOR_TOTAL"
                                            ProdutoDataGridView.Rows(iPos).Cells(icolumn).Value = CDec(_dgvProdutos.Rows(irowitens).Cells(icolumn).Value) + CDec(ProdutoDataGridView.Rows(iPos).Cells(icolumn).Value)
                                            dVrTotalLQ += _dgvProdutos.Rows(irowitens).Cells(icolumn).Value
                                        Case "VLR_DESCONTO"
                                            ' An empty discount is written back into the source
                                            ' grid as 0, then added.
                                            If String.IsNullOrEmpty(_dgvProdutos.Rows(irowitens).Cells(icolumn).Value) Then
                                                _dgvProdutos.Rows(irowitens).Cells(icolumn).Value = 0
                                            End If
                                            ProdutoDataGridView.Rows(iPos).Cells(icolumn).Value = CDec(ProdutoDataGridView.Rows(iPos).Cells(icolumn).Value) + CDec(_dgvProdutos.Rows(irowitens).Cells(icolumn).Value)
                                            dDescontoTotal += CDec(_dgvProdutos.Rows(irowitens).Cells(icolumn).Value)
                                        Case "VLR_TOTAL_FINAL"
                                            ProdutoDataGridView.Rows(iPos).Cells(icolumn).Value = CDec(ProdutoDataGridView.Rows(iPos).Cells(icolumn).Value) + CDec(_dgvProdutos.Rows(irowitens).Cells(icolumn).Value)
                                            dVrTotalFinal += _dgvProdutos.Rows(irowitens).Cells(icolumn).Value

                                        Case Else
                                            ProdutoDataGridView.Rows(iPos).Cells(icolumn).Value = _dgvProdutos.Rows(irowitens).Cells(icolumn).Value

                                    End Select
                                Next
                                ' Rows start marked when marking is off and unmarked when it is
                                ' on.
                                ProdutoDataGridView.Rows(iPos).Cells("SEL_PBM").Value = Not _bMarca
                            End If
                        End If
                    Next
                    ' DSC_PRODUTO takes over the width of the column being hidden, so the visible
                    ' columns keep the source grid's overall width.
                    ProdutoDataGridView.Columns("DSC_PRODUTO").Width = ProdutoDataGridView.Columns("DSC_PRODUTO").Width - ProdutoDataGridView.Columns("COD_TIPO_PRODUTO").Width

                    ProdutoDataGridView.Columns("COD_TIPO_PRODUTO").Visible = False
                    ItensLabel.Text = iTotalItens

                    TotalQtdLabel.Text = Publicas.objAUX.FormatDec(CStr(dQtTotal), ProPublicas.iCasasQtd, True)
                    TotalVlrLabel.Text = Publicas.objAUX.FormatDec(CStr(dVrTotalLQ), 2, True)
                    TotalVlrDescLabel.Text = Publicas.objAUX.FormatDec(CStr(dDescontoTotal), 2, True)

                    TotalFinalLabel.Text = Publicas.objAUX.FormatDec(CStr(dVrTotalFinal), 2, True)
                    LiquidoLabel.Text = TotalFinalLabel.Text
                    ProdutoDataGridView.Focus()
                ' Hides every total except LiquidoLabel, which shows the sum of marked rows. F6 is
                ' enabled only in this mode.
                Case strTipoFuncao.CANCELAMENTO

                    MsgLabel.Text = "Selecione os Produtos a Serem Cancelados"

                    F6Button.Enabled = True
                    ItemLabel.Visible = False
                    ItensLabel.Visible = False
                    TotaisLabel.Visible = False
                    TotalFinalLabel.Visible = False
                    TotalVlrDescLabel.Visible = False
                    TotalPerDescLabel.Visible = False
                    TotalVlrLabel.Visible = False
                    TotalQtdLabel.Visible = False

                    ' Needs both the sale and its items; otherwise the grid stays without columns
                    ' and a warning is shown.
                    If _dtVenda.Rows.Count > 0 AndAlso _dtItens.Rows.Count > 0 Then
                        Desenhar()
                        For irowitens = 0 To _dtItens.Rows.Count - 1
                            Dim dr As DataRow = _dtItens.Rows(irowitens)
                            ' All rows start marked and Snow-coloured, so the first LiquidoLabel
                            ' equals the whole sale's net value.
                            ProdutoDataGridView.Rows.Add(dr.Item("IDE_SEQFIS").ToString, dr.Item("COD_PRODUTO").ToString, dr.Item("DSC_PRODUTO").ToString, dr.Item("COD_UNIDADE").ToString, Publicas.objAUX.FormatDec(CStr(dr.Item("VLR_ITEM")), ProPublicas.iCasasVlr, True),
                                                         Publicas.objAUX.FormatDec(CStr(dr.Item("QTD_PEDIDO")), ProPublicas.iCasasQtd, True), Publicas.objAUX.FormatDec(CStr(dr.Item("VLR_LIQUIDO")), ProPublicas.iCasasVlr, True), dr.Item("VLR_REEMBOLSO"), True)
                            dVrTotalFinal += dr.Item("VLR_LIQUIDO")
                            ProdutoDataGridView.Rows(ProdutoDataGridView.Rows.Count - 1).DefaultCellStyle.BackColor = Color.Snow

                        Next
                        LiquidoLabel.Text = Publicas.objAUX.FormatDec(CStr(dVrTotalFinal), ProPublicas.iCasasVlr, True)
                    Else
                        MessageBox.Show(Me, "Não Foi Possível Localizar Autorização .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End If
                    F12Button.Select()

                ' Loads the same rows as the normal reversal but disables F5 and F6, so quantities
                ' cannot be edited. It needs only _dtItens here.
                Case strTipoFuncao.CANCELAMENTO_FORCADO

                    MsgLabel.Text = "Produto(s) a Ser(em) Cancelado(s)"

                    F6Button.Enabled = False
                    F5Button.Enabled = False
                    ItemLabel.Visible = False
                    ItensLabel.Visible = False
                    TotaisLabel.Visible = False
                    TotalFinalLabel.Visible = False
                    TotalVlrDescLabel.Visible = False
                    TotalPerDescLabel.Visible = False
                    TotalVlrLabel.Visible = False
                    TotalQtdLabel.Visible = False

                    If _dtItens.Rows.Count > 0 Then
                        Desenhar()
                        For irowitens = 0 To _dtItens.Rows.Count - 1
                            Dim dr As DataRow = _dtItens.Rows(irowitens)
                            ProdutoDataGridView.Rows.Add(dr.Item("IDE_SEQFIS").ToString, dr.Item("COD_PRODUTO").ToString, dr.Item("DSC_PRODUTO").ToString, dr.Item("COD_UNIDADE").ToString, Publicas.objAUX.FormatDec(CStr(dr.Item("VLR_ITEM")), ProPublicas.iCasasVlr, True),
                                                         Publicas.objAUX.FormatDec(CStr(dr.Item("QTD_PEDIDO")), ProPublicas.iCasasQtd, True), Publicas.objAUX.FormatDec(CStr(dr.Item("VLR_LIQUIDO")), ProPublicas.iCasasVlr, True), dr.Item("VLR_REEMBOLSO"), True)
                            dVrTotalFinal += dr.Item("VLR_LIQUIDO")
                            ProdutoDataGridView.Rows(ProdutoDataGridView.Rows.Count - 1).DefaultCellStyle.BackColor = Color.Snow

                        Next
                        LiquidoLabel.Text = Publicas.objAUX.FormatDec(CStr(dVrTotalFinal), ProPublicas.iCasasVlr, True)
                    End If
                    F12Button.Select()
            End Select


            ' Runs for every mode, once the grid has its final columns.
            SizeGrid()
            LabelTotais()


        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro  FormPbmItens_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Resize can fire before Load builds the grid, so LabelTotais runs only when columns exist;
    ''' SizeGrid has its own check.
    ''' </summary>
    Private Sub FormPbmItens_Resize(sender As Object, e As EventArgs) Handles MyBase.Resize
        Try
            SizeGrid()
            If ProdutoDataGridView.ColumnCount > 0 Then
                LabelTotais()
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormPbmItens_Resize", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Prices promotions on the marked rows, refreshes the totals, sends the authorization for the
    ''' current provider and shows the result. For "F" it then copies each authorized item's
    ''' subsidy, authorized quantity and status back into the grid. On failure it removes the
    ''' promotion discounts it applied.
    ''' </summary>
    Private Sub GeraAutorizacao()

        Dim dtPromo As New DataTable
        Dim dDescProm As Decimal

        Dim dQtTotal As Decimal = 0
        Dim dVrTotalLQ As Decimal = 0
        Dim dVrTotalFinal As Decimal = 0
        Dim dVrPbm As Decimal = 0

        Dim iTotalItens As Integer = 0
        Dim iRows As Integer = -1
        Dim iRowsAut As Integer = -1
        Dim dQtdCaixa As Decimal = 0
        Dim bCaixa As Boolean = False
        Dim bTelaPbm As Boolean = False
        Dim sMsgAux As String = New String("")
        Dim sCodPromocao As String = New String("")
        Dim sMsgFinalAut As String
        Dim sMsgFinalProdutos As String

        Dim _oSms As New Auxiliares.SMessages
        Dim FrmShowAlert As New Auxiliares.FrmShowAlert
        Try

            bTelaPbm = False
            If _sTipoPbm = "F" Then
                ' Provider "F" needs the promotion table code from configuration; without it,
                ' nothing is priced or sent.
                Almevik.ProPublicas.Configuracao(Me, "Farmacia Popular", "Promocao", sCodPromocao, Almevik.ProPublicas.ConfiguracaoEnum.TB_CONFIGURACAO, String.Empty, Almevik.ProPublicas.sCodLoja, Auxiliares.Auxiliar.TipoConexao.LOCAL, "R")
                If sCodPromocao.Trim = String.Empty Then
                    MessageBox.Show(Me, "Tabela de Promoção Farmacia Popular Não Configurado .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Exit Sub
                End If
            End If
            For irowitens = 0 To ProdutoDataGridView.Rows.Count - 1
                With ProdutoDataGridView.Rows(irowitens)
                    If _sTipoPbm <> "F" Then
                        If CBool(.Cells("SEL_PBM").Value) Then
                            bTelaPbm = True
                        End If
                    Else
                        ' Each marked row looks up its product in the configured promotion, and a
                        ' positive NRO_DESCONTO becomes discount slot 3 through DescontoPopular.
                        If CBool(.Cells("SEL_PBM").Value) Then
                            bTelaPbm = True
                            dtPromo = New DataTable
                            _oComandoLocal.CommandText = ClassComando.SelectPromocaoFarmaciaPopular(.Cells("COD_PRODUTO").Value, Almevik.ProPublicas.sCodLoja, sCodPromocao)
                            If _oAdo.GenericReadSql(dtPromo, _oComandoLocal, "TB_PROMO_PRODUTO", Nothing, True) AndAlso dtPromo.Rows.Count > 0 Then
                                dDescProm = dtPromo.Rows(0).Item("NRO_DESCONTO")
                                If dDescProm > 0 Then
                                    DescontoPopular(dDescProm, irowitens, dtPromo.Rows(0).Item("COD_PROMOCAO"))
                                End If
                            End If
                        Else
                            ' An unmarked row that still carries this promotion code has the
                            ' discount undone, so only marked products keep the promotional price.
                            If .Cells("COD_PROMOCAO").Value = sCodPromocao Then
                                DescontoPopular(0, irowitens, String.Empty)
                            End If
                        End If
                    End If

                    ' Totals include every row, marked or not, and read the cells after the
                    ' discounts above changed them.
                    iTotalItens += Publicas.objAUX.FormatDec(ProdutoDataGridView.Rows(irowitens).Cells("QTD_PEDIDO").Value, 0, False)
                    dQtTotal += ProdutoDataGridView.Rows(irowitens).Cells("QTD_PEDIDO").Value
                    dVrTotalLQ += ProdutoDataGridView.Rows(irowitens).Cells("VALOR_TOTAL").Value
                    dVrTotalFinal += ProdutoDataGridView.Rows(irowitens).Cells("VLR_TOTAL_FINAL").Value
                End With
            Next

            ' With no marked row, nothing is sent and the total labels are not rewritten.
            If Not bTelaPbm Then
                MessageBox.Show(Me, "Não Há Itens Marcados, Verifique !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If

            ItensLabel.Text = iTotalItens
            TotalQtdLabel.Text = Publicas.objAUX.FormatDec(CStr(dQtTotal), ProPublicas.iCasasQtd, True)
            TotalVlrLabel.Text = Publicas.objAUX.FormatDec(CStr(dVrTotalLQ), ProPublicas.iCasasVlr, True)
            TotalFinalLabel.Text = Publicas.objAUX.FormatDec(CStr(dVrTotalFinal), ProPublicas.iCasasVlr, True)
            LiquidoLabel.Text = TotalFinalLabel.Text


            Auxiliares.Auxiliar.IniciaShow(FrmShowAlert, "Recalculando Produtos, Aguarde !", Me, 0, False)
            Select Case _sTipoPbm
                Case "E"
                    If AutorizacaoEpharma(sMsgAux) Then
                        ' After a successful "E" request, a second PreAutorizacao call goes out
                        ' with an empty provider code and an empty Solicitacao, reusing
                        ' _strAutorizacao and sMsgAux.
                        _oPbm.PreAutorizacao(Me, "", New ClassPBM.Solicitacao, _strAutorizacao, sMsgAux)
                    End If

                Case "F"
                    sMsgFinalAut = String.Empty
                    sMsgFinalProdutos = String.Empty
                    If NsuFarmaciaPopular(sMsgAux) Then
                        ' The progress alert is closed before the label update and the message
                        ' boxes so it does not cover them.
                        Auxiliares.Auxiliar.FechaShow(FrmShowAlert)
                        MsgLabel.Text = "NSU: " & _strAutorizacao.sNroAutorizacao
                        ' Row-by-row reconciliation runs only if the response lists items. The
                        ' summary labels are padded to line up in the message form.
                        If _strAutorizacao.strItem.Count > 0 Then
                            If Not String.IsNullOrEmpty(_strAutorizacao.sNroAutorizacao) Then
                                sMsgFinalAut &= "Autorização: " & _strAutorizacao.sNroAutorizacao.Trim & vbNewLine
                            End If
                            If Not String.IsNullOrEmpty(_strAutorizacao.strPopular.sFCodigoRet) Then
                                sMsgFinalAut &= "Código     : " & _strAutorizacao.strPopular.sFCodigoRet.Trim & vbNewLine
                            End If
                            If Not String.IsNullOrEmpty(_strAutorizacao.sMsg) Then
                                sMsgFinalAut &= "Mensagem   : " & _strAutorizacao.sMsg.Trim & vbNewLine
                            End If
                            If Not String.IsNullOrEmpty(_strAutorizacao.strPopular.sFNome) Then
                                sMsgFinalAut &= "Nome       : " & _strAutorizacao.strPopular.sFNome & vbNewLine
                            End If

                            iRows = -1
                            iRowsAut = -1
                            For irowitens = 0 To ProdutoDataGridView.Rows.Count - 1

                                With ProdutoDataGridView.Rows(irowitens)
                                    ' Matches a grid row to the response item with the same
                                    ' product code. Unmarked rows and products absent from the
                                    ' response are left untouched.
                                    iRowsAut = _strAutorizacao.strItem.FindIndex(Function(x) x.sCodPrd = .Cells("COD_PRODUTO").Value)
                                    If CBool(.Cells("SEL_PBM").Value) AndAlso iRowsAut >= 0 Then
                                        iRows += 1
                                        ' A rejected product is listed with its reason and painted
                                        ' white on red.
                                        If Not FPopular.RetornoOkProduto(_strAutorizacao.strItem(iRowsAut).strItemPopular.sFinAutorizacaoMedicamento) Then
                                            sMsgFinalProdutos &= .Cells("COD_PRODUTO").Value & " - " & .Cells("DSC_PRODUTO").Value.Trim & vbNewLine & "   " & _strAutorizacao.strItem(iRowsAut).strItemPopular.sFinAutorizacaoMedicamento & vbNewLine
                                            .DefaultCellStyle.ForeColor = Color.White
                                            .DefaultCellStyle.BackColor = Color.Red
                                        Else
                                            dQtdCaixa = 1
                                            Dim dVlrUnitBrutClient As Decimal = .Cells("VALOR_TOTAL").Value / .Cells("QTD_PEDIDO").Value

                                            .Cells("VLR_REEMBOLSO").Value = _strAutorizacao.strItem(iRowsAut).strItemPopular.dFvlPrecoSubsidiado
                                            dVrPbm = dVrPbm + _strAutorizacao.strItem(iRowsAut).strItemPopular.dFvlPrecoSubsidiado
                                            .Cells("COD_ADMINISTRADOR").Value = "F"
                                            ClassPBM.VerificaQtdCaixa(.Cells("COD_PRODUTO").Value.trim, dQtdCaixa, bCaixa)
                                            Dim sQtdAtual As Decimal = Convert.ToDecimal(.Cells("QTD_PEDIDO").Value)
                                            ' Converts the authorized quantity back to grid units:
                                            ' divided by the factor, then multiplied by 20 when
                                            ' the box flag is set. For example, 60 authorized with
                                            ' factor 30 and no flag gives 2; if 3 were requested,
                                            ' the cell becomes 2 and a note is added.
                                            Dim sQtdPdo As Decimal = _strAutorizacao.strItem(iRowsAut).dQtdAutorizada / dQtdCaixa

                                            If bCaixa = True Then
                                                sQtdPdo = sQtdPdo * 20
                                            End If
                                            If sQtdAtual <> sQtdPdo Then
                                                .Cells("QTD_PEDIDO").Value = Publicas.objAUX.FormatDec(sQtdPdo, ProPublicas.iCasasQtd, True)
                                                sMsgFinalProdutos &= .Cells("COD_PRODUTO").Value & " - " & .Cells("DSC_PRODUTO").Value.Trim & vbNewLine & "   " &
                                                                    "Qtde " & "Solicitada " & Publicas.objAUX.FormatDec(sQtdAtual.ToString, 0, True) & ", Difere da " & "Autorizada " & Publicas.objAUX.FormatDec(sQtdPdo.ToString, 0, True) & vbNewLine
                                            End If
                                            ' CellValidated works from the current cell, not from
                                            ' its arguments. So the row's QTD_PEDIDO cell is made
                                            ' current and selected, then CellValidated is called
                                            ' with Nothing to recalculate discounts and totals for
                                            ' the new quantity.
                                            Me.ProdutoDataGridView.Rows(irowitens).Selected = True
                                            Me.ProdutoDataGridView.Rows(irowitens).Cells("QTD_PEDIDO").Selected = True
                                            Me.ProdutoDataGridView.CurrentCell = Me.ProdutoDataGridView.Rows(irowitens).Cells("QTD_PEDIDO")
                                            Me.ProdutoDataGridView_CellValidated(ProdutoDataGridView, Nothing)

                                        End If
                                    End If
                                End With

                            Next
                            ' The sum of subsidized values is stored in _strAutorizacao and shown
                            ' in VlrSubsidioLabel.
                            _strAutorizacao.dVlrPbm = dVrPbm
                            VlrSubsidioLabel.Text = Publicas.objAUX.FormatDec(CStr(dVrPbm), ProPublicas.iCasasVlr, True)
                            VlrSubsidioLabel.Visible = True
                        End If
                        If sMsgAux.ToString.Trim <> String.Empty Then
                            _oSms.SvMsgBox("Atenção", sMsgAux, MessageBoxIcon.Information, "OK;", "OK;", Me, DialogResult.OK, ContentAlignment.MiddleCenter)
                        End If

                    Else
                        ' On failure, rejected products in the response are still listed, and
                        ' every row with the configured promotion has it removed.
                        If Not _strAutorizacao.strItem Is Nothing Then
                            For i = 0 To _strAutorizacao.strItem.Count - 1
                                With _strAutorizacao.strItem(i)
                                    If Not FPopular.RetornoOkProduto(.strItemPopular.sFinAutorizacaoMedicamento) Then
                                        sMsgFinalProdutos &= .sCodPrd.Trim & vbNewLine & "   " & .strItemPopular.sFinAutorizacaoMedicamento & vbNewLine
                                    End If
                                End With
                            Next
                        End If


                        For irowitens = 0 To ProdutoDataGridView.Rows.Count - 1
                            If Me.ProdutoDataGridView.Rows(irowitens).Cells("COD_PROMOCAO").Value = sCodPromocao Then
                                DescontoPopular(0, irowitens, String.Empty)
                            End If
                        Next

                        If sMsgAux.ToString.Trim <> String.Empty Then
                            sMsgFinalAut = sMsgFinalAut & "Sistema    : " & sMsgAux.ToString.Trim & vbNewLine
                        End If

                        If Not String.IsNullOrEmpty(_strAutorizacao.strPopular.sFCodigoRet) Then
                            sMsgFinalAut &= "Código     : " & _strAutorizacao.strPopular.sFCodigoRet.Trim & vbNewLine
                        End If
                        If Not String.IsNullOrEmpty(_strAutorizacao.sMsg) Then
                            sMsgFinalAut &= "Mensagem   : " & _strAutorizacao.sMsg.Trim & vbNewLine
                        End If

                    End If
                    Auxiliares.Auxiliar.FechaShow(FrmShowAlert)
                    ' The message form shows the authorization summary, followed by a products
                    ' section when there are product notes.
                    If sMsgFinalAut IsNot String.Empty Then
                        Dim FrmMsgAux As New FormMsg
                        If sMsgFinalProdutos IsNot String.Empty Then
                            sMsgFinalAut &= vbNewLine & ">> PRODUTOS <<" & vbNewLine & sMsgFinalProdutos
                        End If
                        FrmMsgAux.rtMensagem.Text = sMsgFinalAut
                        FrmMsgAux.ShowDialog(Me)
                        FrmMsgAux.Dispose()
                        Application.DoEvents()
                    End If

                ' Provider "B" reaches this branch and sends no request.
                Case "B"

            End Select


        Catch ex As Exception
            ' Rethrown with the method name. F12Button_Click shows it and enables F12 again, and
            ' the Finally closes the alert either way.
            Throw New Exception("Erro GeraAutorizacao" & vbNewLine & ex.Message)
        Finally
            Auxiliares.Auxiliar.FechaShow(FrmShowAlert)
        End Try
    End Sub

    ''' <summary>
    ''' Places each visible total label so its right edge lines up with the right edge of its
    ''' column. Narrow grids use the designer positions; wider grids follow the column's displayed
    ''' rectangle.
    ''' </summary>
    Private Sub LabelTotais()
        Dim oPointXY_ColTotalQtdWpLocat As New Point()
        Dim oPointXY_ColTotalVlrWpLocat As New Point()
        Dim oPointXY_ColTotalPerDescWpLocat As New Point()
        Dim oPointXY_ColTotalVlrDescWpLocat As New Point()
        Dim oPointXY_ColTotalFinalWpLocat As New Point()

        Try
            Dim iColi_ColTotalQtd As Integer = ProdutoDataGridView.Columns("QTD_PEDIDO").Index
            Dim iColi_ColTotalVlr As Integer = ProdutoDataGridView.Columns("VALOR_TOTAL").Index
            ' PER_DESCONTO, VLR_DESCONTO and VLR_TOTAL_FINAL are not in Desenhar's layout. Their
            ' labels are hidden in the cancellation modes, so the -1 values are not used there.
            Dim iColi_ColTotalPerDesc As Integer = -1
            Dim iColi_ColTotalVlrDesc As Integer = -1
            Dim iColi_ColTotalFinal As Integer = -1

            If ProdutoDataGridView.Columns.Contains("PER_DESCONTO") Then
                iColi_ColTotalPerDesc = ProdutoDataGridView.Columns("PER_DESCONTO").Index
            End If
            If ProdutoDataGridView.Columns.Contains("VLR_DESCONTO") Then
                iColi_ColTotalVlrDesc = ProdutoDataGridView.Columns("VLR_DESCONTO").Index
            End If
            If ProdutoDataGridView.Columns.Contains("VLR_TOTAL_FINAL") Then
                iColi_ColTotalFinal = ProdutoDataGridView.Columns("VLR_TOTAL_FINAL").Index
            End If

            ' Below 580 pixels SizeGrid uses fixed widths, so the labels return to the points
            ' saved by PositionComponents.
            If ProdutoDataGridView.Size.Width < 580 Then
                If TotalQtdLabel.Visible Then
                    TotalQtdLabel.Location = _oPositionComponents.pointXY_TotalQtdLabel
                End If
                If TotalVlrLabel.Visible Then
                    TotalVlrLabel.Location = _oPositionComponents.pointXY_TotalVlrLabel
                End If
                If TotalPerDescLabel.Visible Then
                    TotalPerDescLabel.Location = _oPositionComponents.pointXY_TotalPerDescLabel
                End If
                If TotalVlrDescLabel.Visible Then
                    TotalVlrDescLabel.Location = _oPositionComponents.pointXY_TotalVlrDescLabel
                End If
                If TotalFinalLabel.Visible Then
                    TotalFinalLabel.Location = _oPositionComponents.pointXY_TotalFinalLabel
                End If
            Else
                If TotalQtdLabel.Visible Then
                    ' Left = column X + column width − label width. For example, a column at X 400
                    ' with width 100 and a 60-pixel label gives Left 440.
                    oPointXY_ColTotalQtdWpLocat = ProdutoDataGridView.PointToScreen(ProdutoDataGridView.GetColumnDisplayRectangle(iColi_ColTotalQtd, False).Location)
                    TotalQtdLabel.Left = oPointXY_ColTotalQtdWpLocat.X + (ProdutoDataGridView.Columns("QTD_PEDIDO").Width - TotalQtdLabel.Width)
                End If
                If TotalVlrLabel.Visible Then
                    oPointXY_ColTotalVlrWpLocat = ProdutoDataGridView.PointToScreen(ProdutoDataGridView.GetColumnDisplayRectangle(iColi_ColTotalVlr, False).Location)
                    TotalVlrLabel.Left = oPointXY_ColTotalVlrWpLocat.X + (ProdutoDataGridView.Columns("VALOR_TOTAL").Width - TotalVlrLabel.Width)
                End If
                If TotalPerDescLabel.Visible Then
                    oPointXY_ColTotalPerDescWpLocat = ProdutoDataGridView.PointToScreen(ProdutoDataGridView.GetColumnDisplayRectangle(iColi_ColTotalPerDesc, False).Location)
                    TotalPerDescLabel.Left = oPointXY_ColTotalPerDescWpLocat.X + (ProdutoDataGridView.Columns("PER_DESCONTO").Width - TotalPerDescLabel.Width)
                End If
                If TotalVlrDescLabel.Visible Then
                    oPointXY_ColTotalVlrDescWpLocat = ProdutoDataGridView.PointToScreen(ProdutoDataGridView.GetColumnDisplayRectangle(iColi_ColTotalVlrDesc, False).Location)
                    TotalVlrDescLabel.Left = oPointXY_ColTotalVlrDescWpLocat.X + (ProdutoDataGridView.Columns("VLR_DESCONTO").Width - TotalVlrDescLabel.Width)
                End If
                If TotalFinalLabel.Visible Then
                    oPointXY_ColTotalFinalWpLocat = ProdutoDataGridView.PointToScreen(ProdutoDataGridView.GetColumnDisplayRectangle(iColi_ColTotalFinal, False).Location)
                    TotalFinalLabel.Left = oPointXY_ColTotalFinalWpLocat.X + (ProdutoDataGridView.Columns("VLR_TOTAL_FINAL").Width - TotalFinalLabel.Width)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the "F" provider request from marked rows that carry a receipt id, fills prescriber,
    ''' patient, date and CNPJ from the receipt and configuration, and calls PreAutorizacao. Returns
    ''' False without calling when the prescriber's state is not found, and throws when no receipt
    ''' was given.
    ''' </summary>
    Private Function NsuFarmaciaPopular(ByRef sMsg As String) As Boolean
        Dim strSol As New ClassPBM.Solicitacao
        Dim strItemPbm As ClassPBM.Medicamento
        Dim bCaixa As Boolean = False
        Dim sEstado As String = New String("")
        Dim dQtde As Decimal
        Dim _oData As New Auxiliares.Data

        Dim dtEstado As New DataTable
        Dim iContNsu As Integer
        Dim iDtaReceita As Integer

        Try
            NsuFarmaciaPopular = False
            If _dtReceita.Rows.Count = 0 Then
                Throw New Exception("   Necessário Informar os Dados da Receita !")
            End If
            strSol.strItem = New List(Of ClassPBM.Medicamento)
            With ProdutoDataGridView
                For irowitens = 0 To .Rows.Count - 1
                    With .Rows(irowitens)
                        ' CONFIGURAR MEDICAMENTO
                        If (.Cells("IDE_RECEITA").Value IsNot Nothing AndAlso .Cells("IDE_RECEITA").Value.trim <> String.Empty) AndAlso CBool(.Cells("SEL_PBM").Value) Then
                            iContNsu = .Cells("IDE_RECEITA").Value.trim
                            dQtde = 1
                            bCaixa = False
                            ClassPBM.VerificaQtdCaixa(.Cells("COD_PRODUTO").Value.trim, dQtde, bCaixa)

                            strItemPbm = New ClassPBM.Medicamento
                            strItemPbm.dVlrPrecoVendaLiq = .Cells("VLR_TOTAL_FINAL").Value / .Cells("QTD_PEDIDO").Value
                            strItemPbm.sCodPrd = .Cells("COD_PRODUTO").Value.trim
                            ' The prescribed quantity is the daily-use value when that is positive
                            ' and the box flag is off; otherwise it is the grid quantity.
                            If Not bCaixa AndAlso .Cells("QTD_UTILIZACAO_DIA").Value > 0 Then
                                strItemPbm.strItemPopular.dFqtPrescrita = .Cells("QTD_UTILIZACAO_DIA").Value
                            Else
                                strItemPbm.strItemPopular.dFqtPrescrita = .Cells("QTD_PEDIDO").Value
                            End If
                            ' Requested quantity is grid quantity × factor, divided by 20 when the
                            ' box flag is set. For example, 2 with factor 30 gives 3 with the flag
                            ' and 60 without it.
                            strItemPbm.strItemPopular.dFqtSolicitada = .Cells("QTD_PEDIDO").Value * dQtde
                            If bCaixa Then
                                strItemPbm.strItemPopular.dFqtSolicitada = strItemPbm.strItemPopular.dFqtSolicitada / 20
                            End If
                            ' The seller code comes from the first row that qualifies.
                            If String.IsNullOrEmpty(strSol.sCodVendedorSistema) Then
                                strSol.sCodVendedorSistema = .Cells("COD_VENDEDOR").Value.ToString.Trim
                            End If
                            strSol.strItem.Add(strItemPbm)
                        Else
                            .Cells("SEL_PBM").Value = False
                            .DefaultCellStyle.BackColor = Color.White
                        End If
                    End With
                Next
            End With
            ' BUSCAR DADOS DO RECEITA
            For iCont = 0 To _dtReceita.Rows.Count - 1
                ' Looks up the receipt of the last qualifying row. With no match, the state stays
                ' empty and the function returns False after the warning.
                If _dtReceita.Rows(iCont).Item("IDE_RECEITA") = iContNsu Then
                    _oComandoLocal.CommandText = ClassComando.SelectUFCRM(_dtReceita.Rows(iCont).Item("NRO_CRM"))
                    If _oAdo.GenericReadSql(dtEstado, _oComandoLocal, "TB_FABRICANTE", Nothing, True) Then
                        If dtEstado.Rows.Count > 0 Then
                            sEstado = dtEstado.Rows(0).Item("COD_ORGAOUF").ToString.Trim
                        End If
                    End If
                    iDtaReceita = iCont
                    Exit For
                End If
            Next

            If sEstado = String.Empty Then
                MessageBox.Show(Me, "Dados Crm Não Cadastrados Verifique .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Function
            End If

            With strSol.strPopular
                .sFCnpj = String.Empty
                Publicas.objINI.VarIni("Farmacia Popular", "CNPJ TESTE", .sFCnpj, CurDir() & "\debug.ini", "R")
                If .sFCnpj = String.Empty Then
                    .sFCnpj = Publicas.drEmpresa.Item("NRO_CNPJ").ToString.Trim
                End If

                .sFCrm = _dtReceita.Rows(iDtaReceita).Item("NRO_CRM")
                .sFCpf = _dtReceita.Rows(iDtaReceita).Item("NRO_DOCUMENTO")
                ' The emission date is the receipt date text followed by the current time.
                .sFDtEmis = _dtReceita.Rows(iDtaReceita).Item("DTA_RECEITA").ToString & " " & _oData.DToHS(Date.Now)
                .sFUFCrm = sEstado
                ' Twelve digits from _DateOrc: two-digit year, month, day, hour, minute and
                ' second.
                .sFCodigoFar = _DateOrc.ToString("yyMMddHHmmss")
            End With
            strSol.sCodTerminal = String.Empty

            ' The response is written into _strAutorizacao, which GeraAutorizacao reads next.
            NsuFarmaciaPopular = _oPbm.PreAutorizacao(Me, "F", strSol, _strAutorizacao, sMsg)
        Catch ex As Exception
            Throw New Exception("Erro NsuFarmaciaPopular" & vbNewLine & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Only one column may be edited: SEL_PBM outside quantity-edit mode and QTD_PEDIDO inside it.
    ''' Every other column cancels its edit.
    ''' </summary>
    Private Sub ProdutoDataGridView_CellBeginEdit(sender As Object, e As DataGridViewCellCancelEventArgs) Handles ProdutoDataGridView.CellBeginEdit
        Dim scolValidacao As String
        Dim icolumnIndex As Integer = -1
        Try
            icolumnIndex = e.ColumnIndex
            scolValidacao = ProdutoDataGridView.Columns(icolumnIndex).Name.ToUpper
            If _bF6 = False Then
                If scolValidacao <> "SEL_PBM" Then
                    e.Cancel = True
                End If
            Else
                If scolValidacao <> "QTD_PEDIDO" Then
                    e.Cancel = True
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ProdutoDataGridView_CellBeginEdit", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Closes the form. In authorization mode it first shows COD_TIPO_PRODUTO and hides SEL_PBM,
    ''' undoing the column changes Load made.
    ''' </summary>
    Private Sub Sair(ByVal bF9 As Boolean)
        Try
            If _sTipo = strTipoFuncao.AUTORIZACAO Then
                If ProdutoDataGridView.Rows.Count > 0 Then
                    ProdutoDataGridView.Columns("COD_TIPO_PRODUTO").Visible = True
                    ProdutoDataGridView.Columns("SEL_PBM").Visible = False
                End If
            End If
            If _sTipo = strTipoFuncao.AUTORIZACAO Then
                ' Only an abandon (bF9) of a successful authorization clears it. F12's Sair(False)
                ' keeps the result, so it can still be read after the form closes.
                If bF9 AndAlso _strAutorizacao.bTrnOk AndAlso Not String.IsNullOrEmpty(_strAutorizacao.sNroAutorizacao) Then
                    _strAutorizacao = New ClassPBM.ConfirmacaoAutorizacao
                End If
            End If
            Me.Close()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Sair", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Sets column widths: fixed widths on a grid narrower than 580, otherwise the widths saved in
    ''' _oPositionComponents, with DSC_PRODUTO taking the rest.
    ''' </summary>
    Private Sub SizeGrid()
        Try
            If ProdutoDataGridView.ColumnCount > 0 Then
                With ProdutoDataGridView
                    .Columns("COD_PRODUTO").Width = 100
                    If .Size.Width < 580 Then
                        .Columns("VALOR_VENDA").Width = 100
                        .Columns("QTD_PEDIDO").Width = 80
                        .Columns("VALOR_TOTAL").Width = 150
                        ' For example, a 560-pixel grid with a 30-pixel SEL_PBM gives 560 − 100 −
                        ' 100 − 80 − 150 − 30 − 6 = 94 for the description.
                        .Columns("DSC_PRODUTO").Width = .Size.Width - .Columns("COD_PRODUTO").Width - .Columns("VALOR_VENDA").Width - .Columns("QTD_PEDIDO").Width - .Columns("VALOR_TOTAL").Width - .Columns("SEL_PBM").Width - 6
                    Else

                        ' The wide layout uses the saved description width minus
                        ' COD_TIPO_PRODUTO's width, which is 0 in the cancellation layout.
                        .Columns("DSC_PRODUTO").Width = _oPositionComponents.igridDSC_PRODUTO - _oPositionComponents.igridCOD_TIPO_PRODUTO
                        .Columns("COD_PRODUTO").Width = _oPositionComponents.igridCOD_PRODUTO
                        .Columns("VALOR_VENDA").Width = _oPositionComponents.igridVALOR_VENDA
                        .Columns("QTD_PEDIDO").Width = _oPositionComponents.igridQTD_PEDIDO
                        .Columns("VALOR_TOTAL").Width = _oPositionComponents.igridVALOR_TOTAL
                    End If
                    ' A negative description width falls back to 50.
                    If .Columns("DSC_PRODUTO").Width < 0 Then
                        .Columns("DSC_PRODUTO").Width = 50
                    End If
                End With
            End If
        Catch ex As Exception
            Throw New Exception("Erro SizeGrid" & vbNewLine & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Maps F5, F6, F9 and F12 to the button handlers. Each handler checks its own button's
    ''' Enabled, so a disabled button ignores its key too. F7 and F8 are matched and do nothing.
    ''' </summary>
    Private Sub FormPbmItens_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try
            Select Case e.KeyValue
                Case Keys.F5
                    Me.F5Button_Click(sender, New EventArgs())
                Case Keys.F6
                    Me.F6Button_Click(sender, New EventArgs())
                Case Keys.F9
                    Me.F9Button_Click(sender, New EventArgs())
                Case Keys.F12
                    Me.F12Button_Click(sender, New EventArgs())

                Case Keys.F7
                Case Keys.F8
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormPbmItens_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Space toggles the current row's mark, with the same colours as F5 and a click on SEL_PBM.
    ''' </summary>
    Private Sub ProdutoDataGridView_KeyDown(sender As Object, e As KeyEventArgs) Handles ProdutoDataGridView.KeyDown
        Try
            If ProdutoDataGridView.CurrentCell IsNot Nothing Then
                Dim irowindex As Integer = ProdutoDataGridView.CurrentCell.RowIndex
                If irowindex >= 0 Then
                    Select Case e.KeyValue
                        Case Keys.Space
                            With ProdutoDataGridView.Rows(irowindex)
                                .Cells("SEL_PBM").Value = Not .Cells("SEL_PBM").Value
                                If .Cells("SEL_PBM").Value Then
                                    .DefaultCellStyle.BackColor = Color.Snow
                                Else
                                    .DefaultCellStyle.BackColor = Color.White
                                End If
                            End With

                    End Select
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ProdutoDataGridView_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Characters that are neither digits nor control keys are marked handled, so the grid drops
    ''' them.
    ''' </summary>
    Private Sub ProdutoDataGridView_KeyPress(sender As Object, e As KeyPressEventArgs) Handles ProdutoDataGridView.KeyPress
        Try
            If Not [Char].IsDigit(e.KeyChar) AndAlso Not [Char].IsControl(e.KeyChar) Then
                e.Handled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ProdutoDataGridView_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Recalculates a row after its quantity is edited: discounts and totals in authorization mode,
    ''' clamping and the prorated value in cancellation mode. It runs as an edit ends and as the cell
    ''' is left, where .NET raises CellValidated: Mono raises that only inside the edit's commit,
    ''' before the cell takes the typed value.
    ''' </summary>
    Private Sub ProdutoDataGridView_CellValidated(sender As Object, e As DataGridViewCellEventArgs) Handles ProdutoDataGridView.CellEndEdit, ProdutoDataGridView.CellLeave
        Dim irowindex As Integer = -1
        Dim dQtde As Decimal = 0
        Dim dVl_Unitario As Decimal = 0
        Dim dVl_TotalLq As Decimal = 0
        Dim dVl_Desc_Itens As Decimal = 0
        Dim scol_Nome As String = New String("")

        Dim sTipoDesconto As String = New String("")
        Dim dQtdeDestino As Decimal = 0

        Try
            ' Row and column come from CurrentCell, not from the event arguments, which lets
            ' GeraAutorizacao call this with Nothing.
            irowindex = ProdutoDataGridView.CurrentCell.RowIndex
            scol_Nome = ProdutoDataGridView.Columns(ProdutoDataGridView.CurrentCell.ColumnIndex).Name.ToUpper
            With ProdutoDataGridView.Rows(irowindex)
                Select Case _sTipo
                    Case strTipoFuncao.AUTORIZACAO
                        If ProdutoDataGridView.Enabled Then
                            If scol_Nome = "QTD_PEDIDO" Then
                                ' Runs only when the QTD_PEDIDO cell itself is selected, and not
                                ' for rows whose STS_ITEM is "T".
                                If ProdutoDataGridView.CurrentRow.Cells("QTD_PEDIDO").Selected Then
                                    If .Cells("STS_ITEM").Value <> "T" Then
                                        dQtde = Convert.ToDecimal(.Cells("QTD_PEDIDO").Value)
                                        .Cells("QTD_PEDIDO").Value = Publicas.objAUX.FormatDec(dQtde, ProPublicas.iCasasQtd, True)
                                        ' Gross total = quantity × unit price, rounded to
                                        ' iCasasVlr. The last FormatDec argument is True unless
                                        ' the company's FLG_ARREDONDAMENTO is "S".
                                        dVl_TotalLq = Publicas.objAUX.FormatDec(dQtde * .Cells("VALOR_VENDA").Value, ProPublicas.iCasasVlr, Trim(Publicas.drEmpresa.Item("FLG_ARREDONDAMENTO").ToString.ToUpper) <> "S")
                                        dVl_Unitario = .Cells("VALOR_VENDA").Value

                                        If TorneRia.publica.oCliDataRow IsNot Nothing AndAlso TorneRia.publica.oCliDataRow.Item("COD_TIPO_DESCONTO").ToString.Trim <> String.Empty Then
                                            sTipoDesconto = TorneRia.publica.oCliDataRow.Item("COD_TIPO_DESCONTO").ToString.Trim
                                        Else
                                            If Publicas.drEmpresa.Item("COD_DESCONTO_VENDEDOR").ToString.Trim <> String.Empty Then
                                                sTipoDesconto = Publicas.drEmpresa.Item("COD_DESCONTO_VENDEDOR").ToString.Trim
                                            Else
                                                sTipoDesconto = "3"
                                            End If
                                        End If

                                        ' A positive quantity recalculates slots 1 and 3 from
                                        ' their stored percentages, and a slot whose value comes
                                        ' out zero also gets a zero percentage. A zero quantity
                                        ' clears every slot.
                                        If dQtde > 0 Then
                                            _strRetornoDesc = New Desconto.strRetorno
                                            Almevik.Desconto.Rtdsc002(.Cells("PER_DESC_1").Value, 0, .Cells("PER_DESC_3").Value, 0, 0, dVl_Unitario, sTipoDesconto, .Cells("QTD_PEDIDO").Value, 0, _strRetornoDesc)
                                            dVl_Desc_Itens = _strRetornoDesc.dVlDescTotal
                                            .Cells("VLR_DESC_1").Value = _strRetornoDesc.dVlDesc1
                                            .Cells("VLR_DESC_2").Value = _strRetornoDesc.dVlDesc2
                                            .Cells("VLR_DESC_3").Value = _strRetornoDesc.dVlDesc3
                                            If .Cells("VLR_DESC_1").Value = 0 Then
                                                .Cells("PER_DESC_1").Value = 0
                                            End If
                                            If .Cells("VLR_DESC_2").Value = 0 Then
                                                .Cells("PER_DESC_2").Value = 0
                                            End If
                                            If .Cells("VLR_DESC_3").Value = 0 Then
                                                .Cells("PER_DESC_3").Value = 0
                                            End If
                                        Else
                                            .Cells("PER_DESC_1").Value = 0
                                            .Cells("VLR_DESC_1").Value = 0
                                            .Cells("PER_DESC_2").Value = 0
                                            .Cells("VLR_DESC_2").Value = 0
                                            .Cells("PER_DESC_3").Value = 0
                                            .Cells("VLR_DESC_3").Value = 0
                                        End If

                                        ' PER_DESCONTO mirrors slot 1's percentage, and
                                        ' VLR_DESCONTO is slot 1's value times the quantity.
                                        .Cells("PER_DESCONTO").Value = Publicas.objAUX.FormatDec(.Cells("PER_DESC_1").Value, 2, True)
                                        .Cells("VLR_DESCONTO").Value = Publicas.objAUX.FormatDec(.Cells("VLR_DESC_1").Value * dQtde, ProPublicas.iCasasVlr, True)

                                        .Cells("QTD_PEDIDO").Value = Publicas.objAUX.FormatDec(dQtde, ProPublicas.iCasasQtd, True)
                                        ' VALOR_TOTAL deducts only slot 3 per unit, while
                                        ' VLR_TOTAL_FINAL deducts the full discount. For example,
                                        ' 2 × 10.00 = 20.00 with a dVlDesc3 of 1.00 gives a
                                        ' VALOR_TOTAL of 18.00.
                                        .Cells("VALOR_TOTAL").Value = Publicas.objAUX.FormatDec(dVl_TotalLq - (_strRetornoDesc.dVlDesc3 * dQtde), ProPublicas.iCasasVlr, True)
                                        .Cells("VLR_TOTAL_FINAL").Value = Publicas.objAUX.FormatDec(dVl_TotalLq - dVl_Desc_Itens, ProPublicas.iCasasVlr, True)

                                        ' A second run for a single unit supplies the per-unit
                                        ' prices stored in the hidden columns.
                                        _strRetornoDesc = New Desconto.strRetorno
                                        Almevik.Desconto.Rtdsc002(.Cells("PER_DESC_1").Value, 0, .Cells("PER_DESC_3").Value, 0, 0, dVl_Unitario, sTipoDesconto, 1, 0, _strRetornoDesc)
                                        ProdutoDataGridView.Rows(irowindex).Cells("VALOR_UNITARIO_DSC_PRD").Value = dVl_Unitario - _strRetornoDesc.dVlDesc3
                                        ProdutoDataGridView.Rows(irowindex).Cells("VALOR_UNITARIO_DSC_TOTAL").Value = dVl_Unitario - _strRetornoDesc.dVlDescTotal
                                    End If
                                End If
                            End If
                        End If
                    Case strTipoFuncao.CANCELAMENTO
                        If ProdutoDataGridView.Enabled Then
                            If scol_Nome = "QTD_PEDIDO" Then
                                If ProdutoDataGridView.CurrentRow.Cells("QTD_PEDIDO").Selected Then
                                    ' Finds the original item by product code and IDE_SEQFIS. Its
                                    ' quantity caps the entry, and its net value divided by that
                                    ' quantity is the unit value.
                                    For i = 0 To _dtItens.Rows.Count - 1
                                        If .Cells("COD_PRODUTO").Value = _dtItens.Rows(i).Item("COD_PRODUTO").ToString AndAlso .Cells("IDE_SEQFIS").Value = _dtItens.Rows(i).Item("IDE_SEQFIS") Then
                                            dQtdeDestino = _dtItens.Rows(i).Item("QTD_PEDIDO")
                                            dVl_Unitario = _dtItens.Rows(i).Item("VLR_LIQUIDO") / dQtdeDestino
                                            Exit For
                                        End If
                                    Next
                                    ' Clamping goes in order: non-numeric or negative becomes 1;
                                    ' anything above the original becomes the original (5 typed
                                    ' against 3 gives 3); otherwise blank, UN, CX and BL units are
                                    ' rounded to whole numbers. With no matching item the cap is
                                    ' 0, so any positive entry becomes 0.
                                    If Not IsNumeric(.Cells("QTD_PEDIDO").Value) OrElse .Cells("QTD_PEDIDO").Value < 0 Then
                                        .Cells("QTD_PEDIDO").Value = 1

                                    ElseIf Convert.ToDecimal(.Cells("QTD_PEDIDO").Value) > dQtdeDestino Then
                                        .Cells("QTD_PEDIDO").Value = dQtdeDestino

                                    ElseIf .Cells("COD_UNIDADE").Value.TRIM = String.Empty OrElse
                                    .Cells("COD_UNIDADE").Value.Trim = "UN" OrElse
                                    .Cells("COD_UNIDADE").Value.Trim = "CX" OrElse
                                    .Cells("COD_UNIDADE").Value.Trim = "BL" Then

                                        .Cells("QTD_PEDIDO").Value = Publicas.objAUX.FormatDec(.Cells("QTD_PEDIDO").Value, 0, False)

                                        If Convert.ToDecimal(.Cells("QTD_PEDIDO").Value) < 0 Then
                                            .Cells("QTD_PEDIDO").Value = 1
                                        End If

                                    End If

                                    dQtde = Convert.ToDecimal(.Cells("QTD_PEDIDO").Value)
                                    .Cells("QTD_PEDIDO").Value = Publicas.objAUX.FormatDec(dQtde, ProPublicas.iCasasQtd, True)
                                    ' The unit value is the original line value divided by the
                                    ' original quantity, then multiplied by the chosen quantity.
                                    ' For example, 30.00 for 3 with 2 entered gives 10.00 × 2 = 20.00.
                                    dVl_TotalLq = dVl_Unitario * dQtde


                                    .Cells("QTD_PEDIDO").Value = Publicas.objAUX.FormatDec(dQtde, ProPublicas.iCasasQtd, True)
                                    .Cells("VALOR_TOTAL").Value = Publicas.objAUX.FormatDec(dVl_TotalLq, ProPublicas.iCasasVlr, True)
                                    ' Editing a quantity marks the row and refreshes LiquidoLabel.
                                    .Cells("SEL_PBM").Value = True
                                    AtualizaGrid()
                                End If
                            End If
                        End If
                End Select
            End With
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "ErroProdutoDataGridView_CellValidated", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
