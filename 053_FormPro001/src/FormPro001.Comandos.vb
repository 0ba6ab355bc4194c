' Handles the toolbar and field events of the product maintenance form: activating, inactivating
' or permanently deleting the current product, cancelling edits, searching for another product,
' and opening the controlled-product dialog. Every database action reuses the shared command
' _oComando: its parameters are cleared and refilled, its CommandText is set, and _oAdo runs it.
' _drPesquisa holds the loaded product row, while bMultiloja and _frmLoja decide whether an action
' runs once or once per store. The wait popup _oMsg is closed before a new one opens and again in
' each Finally. Option Strict Off allows the late-bound calls and the object-to-number comparisons
' on DataRow items.
Option Strict Off
Option Explicit On

Imports System.Linq
Imports Almevik.ProPublicas
Imports Auxiliares
Imports Conexao
Imports ZenreRa
Imports System.ServiceModel

Partial Public Class FormPro001
    Inherits System.Windows.Forms.Form

#Region " Declarações "
    ''' <summary>
    ''' Colours the checkbox red while it is checked and black when it is not.
    ''' </summary>
    Private Sub ArredCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ArredCheckBox.CheckedChanged
        Try
            If ArredCheckBox.Checked Then
                ArredCheckBox.ForeColor = Color.Red
            Else
                ArredCheckBox.ForeColor = Color.Black
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ArredCheckBox_CheckedChanged", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub
#End Region

#Region " Procedimentos Toolbar "

    Private Sub AtivaButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles AtivaButton.Click
        Dim bAtivo As Boolean = False

        Try
            ' The Enabled test plus disabling the button at once stops a second click from
            ' starting another activation while this one is still running; only a failed or
            ' declined activation turns it back on.
            If AtivaButton.Enabled Then
                AtivaButton.Enabled = False
                If MessageBox.Show(Me, "Confirma Ativação do Produto ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = System.Windows.Forms.DialogResult.Yes Then
                    ' One timestamp is taken here and reused for the @DTAULT parameter and the
                    ' occurrence log, so both carry the same value.
                    _sData = _oData.DToST(Util.PegaData, False)
                    ' Any earlier popup is closed before a new one is created, so at most one wait
                    ' popup exists; the Finally block closes this one.
                    Auxiliar.FechaShow(_oMsg)
                    _oMsg = New FrmShowAlert
                    _oMsg.lblMSG.Text = "Aguarde ..."
                    _oMsg.Show(Me)
                    ' The label is refreshed at once because the UI thread stays busy until the
                    ' SQL calls return.
                    _oMsg.lblMSG.Refresh()
                    With _oComando.Parameters

                        ' The shared command still holds parameters from the last action, so they
                        ' are cleared and only these four are sent.
                        .Clear()
                        .AddWithValue("@CODLOJA", sCodLoja)
                        .AddWithValue("@codprod", Trim(CodigoTextBox.Text))
                        .AddWithValue("@DTAULT", _sData)
                        .AddWithValue("@FLGEXCLUSAO", "N")
                    End With
                    ' The Boolean passed to AtivaProd is true only when the company flag
                    ' FLG_ATUALIZA_LOJAS is "S" or "s" (ToUpper makes the test case-insensitive).
                    _oComando.CommandText = Almevik.StringConexao.AtivaProd(Auxiliares.Publicas.drEmpresa("FLG_ATUALIZA_LOJAS").ToString.ToUpper = "S")
                    ' In multi-store mode the user first confirms the store list from _frmLoja; if
                    ' FormInfo returns bResult False, nothing runs and bAtivo stays False.
                    If bMultiloja Then
                        _frmInfo = New Almevik.FormInfo
                        _frmInfo.arrDscLojas = _frmLoja.arrDscLojas
                        _frmInfo.sMsg = " Ativar Produto Para a(s) Seguinte(s) Loja(s): "

                        _frmInfo.ShowDialog(Me)
                        If _frmInfo.bResult Then
                            ' With bGeral the command runs once as AtivaProd(True), whatever the
                            ' company flag says, and @CODLOJA keeps the current store.
                            If _frmLoja.bGeral Then
                                _oComando.CommandText = Almevik.StringConexao.AtivaProd(True)
                                bAtivo = _oAdo.GenericExecSqlNonQuery(_oComando, True, False, True, True)
                            Else
                                bAtivo = False
                                ' Only @CODLOJA is swapped on each pass and the other parameters
                                ' stay. bAtivo becomes True if any store succeeds: with stores 01
                                ' and 02, where 01 succeeds and 02 fails, the result is True.
                                For iCont As Integer = 0 To _frmLoja.arrCodLojas.Count - 1
                                    With _oComando.Parameters
                                        .RemoveAt("@CODLOJA")
                                        .AddWithValue("@CODLOJA", Trim(_frmLoja.arrCodLojas.Item(iCont).ToString))

                                    End With
                                    If _oAdo.GenericExecSqlNonQuery(_oComando, True, False, True, True) Then
                                        bAtivo = True
                                    End If
                                Next
                            End If

                        End If
                    Else
                        ' An occurrence is logged only on this single-store path, not after the
                        ' multi-store runs.
                        bAtivo = _oAdo.GenericExecSqlNonQuery(_oComando, True, False, True, True)
                        If bAtivo Then
                            Util.Registra_Ocor("Produto " & Trim(CodigoTextBox.Text) & " Ativado.", _sData, sCodLoja, "P", Trim(CodigoTextBox.Text), sUser, Nothing)
                        End If
                    End If
                End If

                If bAtivo Then
                    SituacaoLabel.Text = "ATIVO"
                    AtivaButton.Enabled = False
                    ExcluirButton.Enabled = True
                    ' In reception mode, _bSalva is set only when the activated code matches the
                    ' product being received, compared after trimming.
                    If _bRecepcao AndAlso _strRecepcao.sCodPrd.Trim = CodigoTextBox.Text.Trim Then
                        _bSalva = True
                    End If
                Else
                    ' A declined confirmation also ends here, because bAtivo is still False.
                    AtivaButton.Enabled = True
                End If


            End If
            ' Focus goes back to the description field whether or not anything ran.
            If DescricaoTextBox.Enabled = True Then DescricaoTextBox.Select()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro AtivaButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)

        Finally
            Auxiliar.FechaShow(_oMsg)
        End Try


    End Sub


    Private Sub CancelarButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CancelarButton.Click

        Try
            If CancelarButton.Enabled Then
                CancelarButton.Enabled = False
                LerTela()
                ' After LerTela, _sTela is compared with _sTabela; when they differ, the form is
                ' refilled from _drPesquisa and the edits are dropped. When they match, only the
                ' F4 flag is reset.
                If _sTabela <> _sTela Then
                    preenche(_drPesquisa, Nothing)
                Else
                    If _bf4 Then
                        _bf4 = False
                    End If
                End If

                CancelarButton.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro CancelarButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' The Catch block turns the button back on too, so an error does not leave Cancel
            ' disabled.
            CancelarButton.Enabled = True
        End Try


    End Sub


#End Region

    Private Sub ControleCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ControleCheckBox.CheckedChanged
        Dim FormControlados As New FormControl001.FormCadControlados
        Try
            ' The whole handler does anything only when the company's COD_RAMO is "M".
            If Auxiliares.Publicas.drEmpresa("COD_RAMO").ToString = "M" Then
                If ControleCheckBox.Checked Then
                    If Not bMultiloja Then
                        ' Only a user change (not F4 mode and not programmatic filling) opens the
                        ' dialog. If F4Button is disabled, F12Button_Click runs first.
                        If Not _bf4 AndAlso Not _bPreenche Then
                            If Not F4Button.Enabled Then
                                F12Button_Click(sender, New EventArgs)
                            End If
                            If Not VerificaLote() Then
                                ' Unchecking here raises this handler again with Checked False,
                                ' which goes to the black-colour branch.
                                ControleCheckBox.Checked = False
                                Exit Sub
                            End If

                            FormControlados = New FormControl001.FormCadControlados
                            With FormControlados
                                ._bAdmin = _bAdmin
                                ._drControlados = _drPesquisa
                                ._sCodProduto = _drPesquisa("COD_PRODUTO").ToString.Trim
                                If bMultiloja Then
                                    ._arrLojas = _frmLoja.arrCodLojas
                                End If
                                .ShowDialog(Me)
                                ' The final state comes from the dialog's bExiste. If that is
                                ' False, clearing the box raises the handler again and turns it
                                ' black.
                                ControleCheckBox.Checked = .bExiste
                                If ControleCheckBox.Checked Then
                                    ControleCheckBox.ForeColor = Color.Red
                                End If
                            End With
                            FormControlados.Dispose()

                        ElseIf _bPreenche Then

                            If ControleCheckBox.Checked Then
                                ControleCheckBox.ForeColor = Color.Red
                            Else
                                ControleCheckBox.ForeColor = Color.Black
                            End If
                        Else
                            ControleCheckBox.ForeColor = Color.Black
                        End If
                    Else

                        ' In multi-store mode the change is refused with a warning and the box is
                        ' painted black.
                        MessageBox.Show(Me, "Alteração de Controlado Não Permitida com Configuração MultiLoja !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        ControleCheckBox.ForeColor = Color.Black
                    End If
                Else
                    ControleCheckBox.ForeColor = Color.Black
                End If

            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ControleCheckBox_CheckedChanged", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' Any error also leaves the box unchecked.
            ControleCheckBox.Checked = False
        End Try
    End Sub


    Private Sub Campos_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles EstoqueTextBox.Click, _
MinimoTextBox.Click, DinformadaTextBox.Click, MaximoTextBox.Click, ValorDescontoTextBox.Click, DescontoTextBox.Click, _
PrecoVendaTextBox.Click, MargemTextBox.Click, EmbalagemTextBox.Click, PrecocompraTextBox.Click, IpiTextBox.Click, _
TributacaoTextBox.Click
        Try
            ' sender is typed as Object, so SelectAll is late-bound; a failure, for example on a
            ' sender without that method, is ignored.
            sender.SelectAll()
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Walks the given collection and all nested child collections depth-first, sending the same
    ''' window message with the same packed parameters to each control. Reading Handle makes
    ''' WinForms create any handle that does not exist yet.
    ''' </summary>
    Private Sub DotComponents(ByRef oControls As Control.ControlCollection)

        For Each ctDis As Control In oControls
            clsWin32.SendMessage(ctDis.Handle, 296, clsWin32.MakeParam(2, 1), 0)
            If ctDis.Controls IsNot Nothing AndAlso ctDis.Controls.Count > 0 Then
                Dim oControlsaux As Control.ControlCollection = ctDis.Controls
                DotComponents(oControlsaux)
            End If
        Next

    End Sub
    Private Sub ExcluirButton_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ExcluirButton.Click
        Dim bExcluir As Boolean
        Dim bInativo As Boolean
        Dim dcEstoque As Decimal = 0
        Dim sMsg As String = String.Empty
        Dim sMsgAux As String = String.Empty

        Dim dtLojas As New DataTable
        Try
            If ExcluirButton.Enabled Then
                ExcluirButton.Enabled = False
                bInativo = True
                bExcluir = False
                ' If QTA_ESTOQUE is zero, ESTOQUE_REAL is checked as well. Any error reading or
                ' converting it is swallowed and leaves dcEstoque at 0.
                Try
                    If _drPesquisa("QTA_ESTOQUE") = 0 Then
                        dcEstoque = _drPesquisa("ESTOQUE_REAL")
                    End If
                Catch ex As Exception

                End Try

                ' Either stock figure being non-zero blocks both deletion and inactivation. For
                ' example, QTA_ESTOQUE 0 with ESTOQUE_REAL 2.5 gives the message that quotes the
                ' real stock.
                If _drPesquisa("QTA_ESTOQUE") <> 0 OrElse dcEstoque <> 0 Then

                    If _drPesquisa("QTA_ESTOQUE") = 0 AndAlso dcEstoque <> 0 Then
                        sMsg = "Produto Com Estoque " & Auxiliares.Publicas.objAUX.FormatDec(dcEstoque, 3, True) & ". Exclusão Não Permitida!"
                    Else
                        sMsg = "Produto Com Estoque. Exclusão Não Permitida!"
                    End If

                    MessageBox.Show(Me, sMsg, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    ExcluirButton.Enabled = True
                    Exit Sub
                End If

                ' For admins, the stock of every row QtdEmpresas returns is checked. Any non-zero
                ' row adds a "Loja: x Estoque: y" line and the path stays on inactivation. With no
                ' stock anywhere, two confirmations switch to permanent deletion.
                If _bAdmin Then
                    _oComando.CommandText = CommandProduto.QtdEmpresas(CodigoTextBox.Text.Trim)

                    ' If the read fails or returns no rows, the admin check is skipped and
                    ' inactivation is offered as usual.
                    If _oAdo.GenericReadSql(dtLojas, _oComando, "Produto", Nothing, True) AndAlso dtLojas.Rows.Count > 0 Then
                        For iSubCont As Integer = 0 To dtLojas.Rows.Count - 1
                            If dtLojas.Rows(iSubCont)("QTA_ESTOQUE") <> 0 Then
                                sMsgAux = sMsgAux & "Loja: " & dtLojas.Rows(iSubCont)("COD_LOJA").ToString & " Estoque: " & dtLojas.Rows(iSubCont)("QTA_ESTOQUE") & vbNewLine
                            End If
                        Next

                        If sMsgAux = String.Empty Then
                            If MessageBox.Show(Me, "Deseja Excluir Produto do Banco de Dados?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = System.Windows.Forms.DialogResult.Yes Then
                                If MessageBox.Show(Me, "O Produto Sera Excluido do Banco de Dados. Continua?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = System.Windows.Forms.DialogResult.Yes Then
                                    bInativo = False
                                End If
                            End If
                        Else
                            MessageBox.Show(Me, sMsgAux, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                    End If
                End If

                If bInativo Then


                    If MessageBox.Show(Me, "Inativa Produto ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = System.Windows.Forms.DialogResult.Yes Then
                        _sData = _oData.DToST(Util.PegaData, False)
                        Auxiliar.FechaShow(_oMsg)
                        _oMsg = New FrmShowAlert
                        _oMsg.lblMSG.Text = "Aguarde ... "
                        _oMsg.Show(Me)
                        _oMsg.lblMSG.Refresh()
                        With _oComando.Parameters

                            .Clear()
                            .AddWithValue("@CODLOJA", sCodLoja)
                            .AddWithValue("@codprod", Trim(CodigoTextBox.Text))
                            .AddWithValue("@DTAULT", _sData)


                            ' The statement is chosen here, inside the parameter block, after
                            ' @CODLOJA, @codprod and @DTAULT are set.
                            If bMultiloja Then
                                If Auxiliares.Publicas.drEmpresa("FLG_ATUALIZA_LOJAS").ToString.ToUpper = "S" Then
                                    ' This branch runs only when the flag is "S", so ExcluiProd
                                    ' always receives True here and runs once.
                                    _oComando.CommandText = Almevik.StringConexao.ExcluiProd(Auxiliares.Publicas.drEmpresa("FLG_ATUALIZA_LOJAS").ToString.ToUpper = "S")
                                    bExcluir = _oAdo.GenericExecSqlNonQuery(_oComando, True, False, True, True)
                                    If bExcluir Then
                                        Util.Registra_Ocor("Produto " & Trim(CodigoTextBox.Text) & Auxiliares.Publicas.drEmpresa("FLG_ATUALIZA_LOJAS").ToString & " Excluido!", _sData, sCodLoja, "P", Trim(CodigoTextBox.Text), sUser, Nothing)
                                    End If
                                Else
                                    ' When the flag is not "S", the user confirms the store list
                                    ' and ExcluiProd(False) runs once per store with @CODLOJA
                                    ' swapped each time.
                                    _frmInfo = New Almevik.FormInfo
                                    _frmInfo.arrDscLojas = _frmLoja.arrDscLojas
                                    _frmInfo.sMsg = " Excluir Produto Para a(s) Seguinte(s) Loja(s): "
                                    _frmInfo.ShowDialog(Me)
                                    If _frmInfo.bResult Then
                                        bExcluir = False
                                        _oComando.CommandText = Almevik.StringConexao.ExcluiProd(False)
                                        For iCont As Integer = 0 To _frmLoja.arrCodLojas.Count - 1
                                            With _oComando.Parameters
                                                .RemoveAt("@CODLOJA")
                                                .AddWithValue("@CODLOJA", Trim(_frmLoja.arrCodLojas.Item(iCont).ToString))
                                            End With
                                            If _oAdo.GenericExecSqlNonQuery(_oComando, True, True, True, True) Then
                                                ' bExcluir reflects only the current store sCodLoja.
                                                ' With stores 01 (current) and 02, where 01 succeeds
                                                ' and 02 fails, the result is True and a stock
                                                ' warning appears for 02.
                                                If Trim(_frmLoja.arrCodLojas.Item(iCont).ToString) = sCodLoja Then
                                                    bExcluir = True
                                                End If
                                            Else
                                                MessageBox.Show(Me, "Loja " & Trim(_frmLoja.arrCodLojas.Item(iCont).ToString) & vbNewLine & "Produto Com Estoque.Exclusão Não Permitida!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                                            End If

                                        Next
                                    End If
                                End If
                            Else
                                _oComando.CommandText = Almevik.StringConexao.ExcluiProd(Auxiliares.Publicas.drEmpresa("FLG_ATUALIZA_LOJAS").ToString.ToUpper = "S")
                                bExcluir = _oAdo.GenericExecSqlNonQuery(_oComando, True, False, True, True)
                                If bExcluir Then
                                    ' The single-store log also records the executed command text
                                    ' after a line break.
                                    Util.Registra_Ocor("Produto " & Trim(CodigoTextBox.Text) & Auxiliares.Publicas.drEmpresa("FLG_ATUALIZA_LOJAS").ToString & " Excluido. " & vbNewLine & _oComando.CommandText, _sData, sCodLoja, "P", Trim(CodigoTextBox.Text), sUser, Nothing)
                                End If
                            End If

                        End With
                    End If

                    ' The screen shows EXCLUÍDO and activation becomes possible only when the run
                    ' for the current store succeeded; otherwise the delete button comes back.
                    If bExcluir Then
                        SituacaoLabel.Text = "EXCLUÍDO"
                        AtivaButton.Enabled = True
                        ExcluirButton.Enabled = False
                    Else
                        ExcluirButton.Enabled = True
                    End If
                Else

                    ' Permanent deletion reads every store first. The occurrence, with the store
                    ' count and the company's dta_faturamento date, must be logged before anything
                    ' is deleted.
                    _oComando.CommandText = CommandProduto.Lojas()
                    If _oAdo.GenericReadSql(dtLojas, _oComando, "Lojas", Nothing, True) AndAlso dtLojas.Rows.Count > 0 Then
                        If Util.Registra_Ocor("Usuário " & sUser & " Deletou Produto Definitivamente do Banco de Dados! Qtd Lojas " & dtLojas.Rows.Count & "!", _oData.DToS(Auxiliares.Publicas.drEmpresa("dta_faturamento")), sCodLoja, "P", CodigoTextBox.Text.Trim, sUser, Nothing) Then
                            _oComando.CommandText = CommandProduto.DeletaProduto(CodigoTextBox.Text.Trim)
                            For iItem As Integer = 0 To dtLojas.Rows.Count - 1
                                With dtLojas.Rows(iItem)

                                    ' One batch is built: the DeletaProduto statement plus one
                                    ' Deletado record per store. With three stores the batch has
                                    ' four statements and runs in a single call.
                                    _oComando.CommandText &= CommandProduto.Deletado(CodigoTextBox.Text.Trim, "P", String.Empty, .Item("COD_LOJA").ToString, 0, "Usuário " & sUser & " Deletou Produto")
                                End With
                            Next
                            If _oAdo.GenericExecSqlNonQuery(_oComando, True, False, True, True) Then
                                ' On success, Primeiro is called and the handler returns before
                                ' the re-enable and failure message below.
                                Primeiro()
                                Exit Sub
                            End If
                        End If
                    End If
                    ' This is reached when the store read, the log or the batch fails, and the
                    ' user is told nothing was deleted.
                    ExcluirButton.Enabled = True
                    MessageBox.Show(Me, "Exclusão Não Realizada!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)

                End If

            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
            ExcluirButton.Enabled = True
        Finally
            ' The wait popup is closed on every exit, including the Exit Sub paths and errors.
            Auxiliar.FechaShow(_oMsg)
        End Try

    End Sub

    ''' <summary>
    ''' Colours the loyalty checkbox red when checked and black otherwise, ignoring any error.
    ''' </summary>
    Private Sub FidelidadeCheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles FidelidadeCheckBox.CheckedChanged
        Try
            If FidelidadeCheckBox.Checked Then
                FidelidadeCheckBox.ForeColor = Color.Red
            Else
                FidelidadeCheckBox.ForeColor = Color.Black
            End If
        Catch ex As Exception

        End Try
    End Sub

    Private Sub F3Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles F3Button.Click
        Try
            ' The search works only while the product tab is selected, so clicks from other tabs
            ' do nothing.
            If F3Button.Enabled AndAlso
                ProdutoTabControl.SelectedTab.Name = ProdutoTabPage.Name Then
                ' Selecting the button moves focus off the field being edited before
                ' VerificaCampos runs.
                F3Button.Select()
                F3Button.Enabled = False
                If VerificaCampos() Then
                    ' VerificaAlteracao runs before the selection dialog opens, so the current
                    ' product is dealt with before another replaces it.
                    VerificaAlteracao(Nothing)
                    _frmSl001 = New Almevik.Formsl001
                    _frmSl001._bTecnica = _bTecnica
                    _frmSl001.oSelecao = _oSele
                    _frmSl001.ShowDialog(Me)
                    ' A cancelled search leaves drPesquisa as Nothing, and the current product
                    ' stays loaded.
                    If _frmSl001.drPesquisa IsNot Nothing Then
                        _drPesquisa = _frmSl001.drPesquisa
                        preenche(_drPesquisa, Nothing)
                        ' LerTabela runs after preenche, so whatever it records reflects the newly
                        ' loaded product.
                        LerTabela()
                    End If
                End If
                F3Button.Enabled = True
            End If
        Catch ex As Exception
            ' The button is turned back on before the error message, so a failed search does not
            ' leave it disabled.
            F3Button.Enabled = True
            MessageBox.Show(Me, ex.Message, "Erro F3Button_click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
