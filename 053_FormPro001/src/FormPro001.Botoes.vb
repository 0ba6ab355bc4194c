' Runs the function-key toolbar, check boxes and tax-reduction button of the product maintenance
' form. Most handlers follow one pattern: return unless the button is enabled, and often unless
' the product tab is showing. They then disable the button so a second click cannot re-enter while
' a modal child form is open, and call VerificaAlteracao. Next they seed the child form with the
' current code, description, search row (_drPesquisa) or selected stores (_frmLoja.arrCodLojas),
' and re-enable the button when it closes. F4 puts the form into insert mode through _bInserir,
' which F12 later reads to insert, seed stock, move on and run the reception follow-ups driven by
' _bRecepcao, _bCadAlt and _bFiscal.
Imports System.Data.SqlClient
Imports Conexao.ADOSeven
Imports System.ServiceModel

Partial Public Class FormPro001
    Inherits System.Windows.Forms.Form

#Region "Variaveis"

#End Region

#Region "Controles"
#End Region

#Region "Botões"
    ''' <summary>
    ''' Starts a new product. This method re-enables F4 only when the user declines or an exception
    ''' occurs, so after a confirmed insertion F4 stays disabled here.
    ''' </summary>
    Private Sub F4Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles F4Button.Click
        Try
            If F4Button.Enabled Then
                If ProdutoTabControl.SelectedTab.Name = ProdutoTabPage.Name Then
                    ' Selecting the button first takes focus from whatever editor had it, so that
                    ' editor's leave and validation events run before VerificaAlteracao.
                    F4Button.Select()
                    F4Button.Enabled = False
                    VerificaAlteracao(Nothing)

                    ' Button2 (No) is the default, so pressing Enter does not start an insertion
                    ' by accident.
                    If MessageBox.Show(Me, "Cadastrar Novo Produto ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                        ' F12Button_Click reads this flag to take the insert path instead of the
                        ' edit path.
                        _bInserir = True
                        HabButton(False)

                        ' The answer goes to LimpaForm as its flag: Yes passes True, No passes
                        ' False.
                        If MessageBox.Show(Me, "Manter Dados do Produto Visualizado ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                            LimpaForm(True)
                        Else
                            LimpaForm(False)
                        End If

                        ' With the company flag "S" the code comes from AdicionarCodigo and is
                        ' locked, so focus goes to the description. Any other value leaves the
                        ' code for the user to type.
                        If Auxiliares.Publicas.drEmpresa("FLG_CODIGO_PRODUTO").ToString = "S" Then
                            CodigoTextBox.Text = AdicionarCodigo()
                            CodigoTextBox.Enabled = False
                            DescricaoTextBox.Select()
                        Else
                            CodigoTextBox.Enabled = True
                            CodigoTextBox.Select()
                        End If
                    Else
                        F4Button.Enabled = True
                    End If

                End If
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F4Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            F4Button.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Opens FormDet003 modally for the trimmed product code, blocked on every tab but the product
    ''' tab.
    ''' </summary>
    Private Sub F5Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles F5Button.Click
        Dim frmDet003 As New FormDet003
        Try
            If F5Button.Enabled Then
                If ProdutoTabControl.SelectedTab.Name = ProdutoTabPage.Name Then
                    F5Button.Enabled = False
                    VerificaAlteracao(F5Button)

                    ' Disabled again after VerificaAlteracao so the button stays off for as long
                    ' as the modal dialog is open.
                    F5Button.Enabled = False
                    frmDet003.sCodPro = Trim(CodigoTextBox.Text)
                    frmDet003.ShowDialog(Me)
                    F5Button.Enabled = True
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F5Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            F5Button.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Opens FormPro002 for the current product. F12Button_Click also calls this handler directly
    ''' after saving a received product that has pending alterations.
    ''' </summary>
    Private Sub F6Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles F6Button.Click
        Dim frmPro002 As New FormPro002
        Try
            If F6Button.Enabled Then
                If ProdutoTabControl.SelectedTab.Name = ProdutoTabPage.Name Then
                    F6Button.Enabled = False
                    VerificaAlteracao(F6Button)

                    F6Button.Enabled = False
                    If Almevik.ProPublicas.bMultiloja Then
                        frmPro002._arrLoja = _frmLoja.arrCodLojas
                    End If
                    frmPro002._sCodigo = Trim(CodigoTextBox.Text)
                    ' The label shows "code - description", for example "123 - CAFE".
                    frmPro002.ProdutoLabel.Text = CodigoTextBox.Text & " - " & DescricaoTextBox.Text
                    ' The pending alteration list is handed over only when _bCadAlt is set and the
                    ' list has at least one entry; otherwise FormPro002 keeps its own lsAlt.
                    If _bCadAlt AndAlso _strRecepcao.lsAlt.Count > 0 Then
                        frmPro002.lsAlt = _strRecepcao.lsAlt
                    End If
                    frmPro002.ShowDialog(Me)
                    F6Button.Enabled = True
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F6Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            F6Button.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Opens the print form with the current selection object (_oSele), the selected stores in
    ''' multi-store mode, and the current store code in every case.
    ''' </summary>
    Private Sub F7Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles F7Button.Click
        Dim frmImprime As New FormImprime
        Try
            If F7Button.Enabled Then
                If ProdutoTabControl.SelectedTab.Name = ProdutoTabPage.Name Then
                    F7Button.Select()

                    F7Button.Enabled = False
                    VerificaAlteracao(Nothing)

                    frmImprime._oSele = _oSele

                    If Almevik.ProPublicas.bMultiloja Then
                        frmImprime.arrCodLoja = _frmLoja.arrCodLojas
                    End If

                    frmImprime.sCodLoja = Almevik.ProPublicas.sCodLoja
                    frmImprime.ShowDialog(Me)
                    F7Button.Enabled = True
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F7Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            F7Button.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Opens FormPro004 for the trimmed code. The code and description are appended to its existing
    ''' title, so a title "Produto" becomes "Produto 123 - CAFE".
    ''' </summary>
    Private Sub F8Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles F8Button.Click
        Dim frmPro004 As New FormPro004
        Try
            If F8Button.Enabled Then
                If ProdutoTabControl.SelectedTab.Name = ProdutoTabPage.Name Then
                    F8Button.Enabled = False
                    VerificaAlteracao(F8Button)
                    F8Button.Enabled = False
                    frmPro004.sCodPro = Trim(CodigoTextBox.Text)
                    frmPro004.Text &= " " & CodigoTextBox.Text & " - " & DescricaoTextBox.Text
                    frmPro004.ShowDialog(Me)
                    F8Button.Enabled = True
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F8Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            F8Button.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Hands the exit routine the control that was active before the click.
    ''' </summary>
    Private Sub F9Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles F9Button.Click
        Dim ActControl As Control
        Try
            If F9Button.Enabled Then
                If ProdutoTabControl.SelectedTab.Name = ProdutoTabPage.Name Then
                    ' Read before Select, because selecting the button makes it the active
                    ' control.
                    ActControl = Me.ActiveControl
                    ' Capture is held while Sair runs and released on both the normal path and the
                    ' error path.
                    F9Button.Capture = True
                    F9Button.Select()
                    F9Button.Enabled = False

                    Sair(True, ActControl)

                    F9Button.Capture = False
                    F9Button.Enabled = True
                End If
            End If

        Catch ex As Exception
            F9Button.Capture = False
            MessageBox.Show(Me, ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            F9Button.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Jumps to the fiscal tab and puts the cursor in ClassificacaoTextBox. Unlike the other keys
    ''' it works from any tab and does not call VerificaAlteracao.
    ''' </summary>
    Private Sub F10Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles F10Button.Click
        Try
            If F10Button.Enabled Then
                F10Button.Enabled = False

                ' The tab is changed only when another tab is showing.
                If Not ProdutoTabControl.SelectedTab.Name = FiscalTabPage.Name Then
                    ProdutoTabControl.SelectedTab = FiscalTabPage
                End If
                FiscalTabPage.Capture = True
                ClassificacaoTextBox.Capture = True

                ClassificacaoTextBox.Select()
                ClassificacaoTextBox.Focus()

                F10Button.Enabled = True
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F10Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Mirror of F10Button_Click for the product tab: switches back to ProdutoTabPage if needed and
    ''' focuses DescricaoTextBox.
    ''' </summary>
    Private Sub F10ProdButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles F10ProdButton.Click
        Try
            If F10ProdButton.Enabled Then
                F10ProdButton.Enabled = False

                If Not ProdutoTabControl.SelectedTab.Name = ProdutoTabPage.Name Then
                    ProdutoTabControl.SelectedTab = ProdutoTabPage
                End If
                ProdutoTabPage.Capture = True
                DescricaoTextBox.Capture = True

                DescricaoTextBox.Select()
                DescricaoTextBox.Focus()
                F10ProdButton.Enabled = True
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F10ProdButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Same behaviour as F10ProdButton_Click, bound to the info button.
    ''' </summary>
    Private Sub F10infoButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles F10InfoButton.Click
        Try
            If F10InfoButton.Enabled Then
                F10InfoButton.Enabled = False

                If Not ProdutoTabControl.SelectedTab.Name = ProdutoTabPage.Name Then
                    ProdutoTabControl.SelectedTab = ProdutoTabPage
                End If
                ProdutoTabPage.Capture = True
                DescricaoTextBox.Capture = True

                DescricaoTextBox.Select()
                DescricaoTextBox.Focus()
                F10InfoButton.Enabled = True
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F8ProdButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Opens FormPrm003 with the sale price and product code taken from the current search row. A
    ''' Nothing _drPesquisa raises an exception here, which the Catch reports.
    ''' </summary>
    Private Sub F11Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles F11Button.Click
        Dim frmPrm003 As New FormPrm003
        Try
            If F11Button.Enabled Then
                If ProdutoTabControl.SelectedTab.Name = ProdutoTabPage.Name Then
                    F11Button.Select()
                    F11Button.Enabled = False
                    VerificaAlteracao(Nothing)

                    frmPrm003.dVenda = _drPesquisa.Item("VALOR_VENDA")
                    frmPrm003.sCodPrd = _drPesquisa.Item("COD_PRODUTO")

                    ' In multi-store mode only the first selected store is passed as the single
                    ' store code. Otherwise the company row's COD_LOJA is used. The full store
                    ' list is passed separately below in both cases.
                    If Almevik.ProPublicas.bMultiloja Then
                        frmPrm003.sCodLoja = _frmLoja.arrCodLojas(0)
                    Else
                        frmPrm003.sCodLoja = Auxiliares.Publicas.drEmpresa("COD_LOJA")
                    End If

                    frmPrm003._drLoja = _frmLoja.arrCodLojas
                    frmPrm003.ShowDialog(Me)
                    F11Button.Enabled = True
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F11Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            F11Button.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Saves the product. VerificaCampos must pass first; then _bInserir selects the insert
    ''' sequence, and without it VerificaAlteracao(Nothing) takes the edit path.
    ''' </summary>
    Private Sub F12Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles F12Button.Click
        Dim dt As New DataTable

        Try
            If F12Button.Enabled Then
                If ProdutoTabControl.SelectedTab.Name = ProdutoTabPage.Name Then
                    F12Button.Select()
                    F12Button.Capture = True
                    F12Button.Enabled = False

                    If VerificaCampos() Then
                        If _bInserir Then

                            ' When codes are generated, the code about to be inserted is looked up
                            ' again in Produto. If a row already exists, a new code replaces it
                            ' before Insert runs.
                            If Auxiliares.Publicas.drEmpresa("FLG_CODIGO_PRODUTO").ToString = "S" Then
                                _oComando.CommandText = Almevik.StringConexao.Produto_Basico(CodigoTextBox.Text.Trim)
                                If _oAdo.GenericReadSql(dt, _oComando, "Produto") AndAlso dt.Rows.Count > 0 Then
                                    CodigoTextBox.Text = AdicionarCodigo()
                                End If
                            End If

                            ' In multi-store mode Insert runs only when at least one store is
                            ' selected. With no stores selected Insert is skipped and the steps
                            ' below still run.
                            If Almevik.ProPublicas.bMultiloja Then
                                If Not _frmLoja.arrCodLojas Is Nothing AndAlso _frmLoja.arrCodLojas.Count > 0 Then
                                    If Not Insert() Then
                                        ' A failed Insert re-enables the button and leaves, so
                                        ' stock, navigation and reload are not attempted.
                                        F12Button.Enabled = True
                                        Exit Sub
                                    End If
                                End If
                            Else
                                If Not Insert() Then
                                    F12Button.Enabled = True
                                    Exit Sub
                                End If
                            End If

                            ' Initial stock is forced only for non-empty numeric text above zero.
                            ' "5" calls ForcaInventario, while "0", "" or "abc" skip it.
                            If Not EstoqueTextBox.Text = String.Empty AndAlso Auxiliares.Publicas.objAUX.TestNumero(EstoqueTextBox.Text) Then
                                If Convert.ToDecimal(EstoqueTextBox.Text) > 0 Then
                                    ForcaInventario()
                                End If
                            End If

                            ' Moves on with Proximo only when the search table has rows. In
                            ' reception mode VerificaRemoto(True) has its own Try, so a failure
                            ' there is shown without aborting the rest of the save.
                            If _dtPesquisa.Rows.Count >= 1 Then
                                Proximo(False, True)
                                If _bRecepcao Then
                                    Try
                                        VerificaRemoto(True)
                                    Catch ex As Exception
                                        MessageBox.Show(Me, ex.Message, "Erro F12Button_Click (VerificaRemoto)", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
                                    End Try
                                End If
                            End If

                            Try
                                ' After a received product with pending alterations is saved, the
                                ' F6 dialog opens automatically. _bCadAlt is then cleared so it
                                ' opens only once. Errors in this step are swallowed.
                                If _bRecepcao AndAlso _bCadAlt AndAlso _strRecepcao.lsAlt.Count > 0 Then
                                    F6Button_Click(F6Button, New EventArgs)
                                    _bCadAlt = False
                                End If
                            Catch ex As Exception
                            End Try

                            Try
                                ' VerificaRemoto(False) runs once per reception. _bFiscal is set
                                ' only when the call returns without an exception, so a failure
                                ' lets the next save try again.
                                If _bRecepcao AndAlso Not _bFiscal Then
                                    VerificaRemoto(False)
                                    _bFiscal = True
                                End If
                            Catch ex As Exception

                            End Try

                            ' Reloads the table after a completed insertion.
                            LerTabela()
                        Else
                            VerificaAlteracao(Nothing)
                        End If
                    End If
                    ' _iLoja is reset after every save attempt on the product tab, except when a
                    ' failed Insert exited early.
                    _iLoja = 0
                    F12Button.Enabled = True
                End If
            End If

        Catch ex As Exception
            F12Button.Enabled = True
            MessageBox.Show(Me, ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Opens FormFCP for the loaded product on any tab. Without a search row it only re-enables the
    ''' button.
    ''' </summary>
    Private Sub FCPButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles FCPButton.Click
        Dim fFCP As New FormFCP()
        Try
            If FCPButton.Enabled Then
                FCPButton.Enabled = False
                If _drPesquisa IsNot Nothing Then
                    fFCP._sCodProd = _drPesquisa.Item("COD_PRODUTO")

                    fFCP.ShowDialog(Me)
                End If
                FCPButton.Enabled = True
            End If
        Catch ex As Exception
            FCPButton.Enabled = True
            MessageBox.Show(Me, ex.Message, "Erro FCPButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

#End Region

#Region "Check"
    ''' <summary>
    ''' Red text marks a kit product. The kit dialog opens only when neither _bf4 nor _bPreenche is
    ''' set; otherwise only the colour changes.
    ''' </summary>
    Private Sub KitCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles KitCheckBox.CheckedChanged
        Try
            If KitCheckBox.Checked Then
                KitCheckBox.ForeColor = Color.Red

                If Not _bf4 AndAlso Not _bPreenche Then
                    VerificaAlteracao(KitCheckBox)
                    _frmKit = New FormKit001
                    _frmKit._sCodPrd = Trim(CodigoTextBox.Text)
                    If Almevik.ProPublicas.bMultiloja Then
                        _frmKit._arrLoja = _frmLoja.arrCodLojas
                    End If
                    _frmKit.ShowDialog(Me)
                    ' The dialog's result is written back. Setting False raises CheckedChanged
                    ' again and runs the Else branch, turning the text black. Setting True on an
                    ' already checked box raises no event.
                    KitCheckBox.Checked = _frmKit._bKit
                End If
            Else
                KitCheckBox.ForeColor = Color.Black
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro KitCheckBox_CheckedChanged", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the lot routine only when the loaded search row matches the code on screen after
    ''' trimming, so "00123" and "00123 " match. Otherwise a warning is shown and nothing is opened.
    ''' </summary>
    Private Sub LoteButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LoteButton.Click
        Dim frmLot001 As New FormLot001
        Try
            If LoteButton.Enabled Then
                LoteButton.Enabled = False
                VerificaAlteracao(LoteButton)

                If _drPesquisa IsNot Nothing AndAlso _drPesquisa("COD_PRODUTO").ToString.Trim = CodigoTextBox.Text.Trim Then
                    Lote()
                    ' After the lot routine, focus moves on to the label combo box.
                    EtiquetaComboBox.Focus()
                    EtiquetaComboBox.Select()
                Else
                    MessageBox.Show(Me, "Dados do Produto não Confere !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If

                LoteButton.Enabled = True
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro LoteButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            LoteButton.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Only recolours the box. Any exception here is ignored.
    ''' </summary>
    Private Sub MargemCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MargemCheckBox.CheckedChanged
        Try
            If MargemCheckBox.Checked Then
                MargemCheckBox.ForeColor = Color.Red
            Else
                MargemCheckBox.ForeColor = Color.Black
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Only recolours the box: red when checked, black when cleared.
    ''' </summary>
    Private Sub ProprioCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ProprioCheckBox.CheckedChanged

        Try
            If ProprioCheckBox.Checked Then
                ProprioCheckBox.ForeColor = Color.Red
            Else
                ProprioCheckBox.ForeColor = Color.Black
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ProprioCheckBox_CheckedChanged", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Besides the colour, ReducaoButton is enabled exactly when the box is checked.
    ''' ReducaoButton_Click restores the same rule when it finishes.
    ''' </summary>
    Private Sub ReducaoCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ReducaoCheckBox.CheckedChanged
        Try

            If ReducaoCheckBox.Checked Then
                ReducaoCheckBox.ForeColor = Color.Red
            Else
                ReducaoCheckBox.ForeColor = Color.Black
            End If

            ReducaoButton.Enabled = ReducaoCheckBox.Checked

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ReducaoCheckBox_CheckedChanged", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
#End Region

    ''' <summary>
    ''' Opens the tax-reduction form for the loaded product. It requires F4Button to be enabled, and
    ''' F4Button_Click itself leaves F4 disabled once a new product is confirmed.
    ''' </summary>
    Private Sub ReducaoButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ReducaoButton.Click
        Try
            If F4Button.Enabled Then
                If ReducaoButton.Enabled Then
                    ReducaoButton.Enabled = False
                    VerificaAlteracao(ReducaoButton)

                    If ReducaoCheckBox.Checked Then

                        Dim frmRed002 As New FormRed002
                        ' Uses the product code from the search row, not the text box, so a
                        ' Nothing _drPesquisa raises an exception that the Catch reports.
                        frmRed002.sCodProduto = _drPesquisa("COD_PRODUTO").ToString.Trim

                        ' Uses the selected stores when multi-store mode has at least one
                        ' selected. Otherwise it builds a one-item list holding the current store
                        ' code.
                        If Almevik.ProPublicas.bMultiloja AndAlso _frmLoja.arrCodLojas.Count > 0 Then
                            frmRed002.asCodLoja = _frmLoja.arrCodLojas
                        Else
                            frmRed002.asCodLoja = New ArrayList
                            frmRed002.asCodLoja.Add(Almevik.ProPublicas.sCodLoja)
                        End If

                        frmRed002.ShowDialog(Me)

                    End If

                    ' Re-enabled from the checkbox state rather than unconditionally, keeping the
                    ' button tied to ReducaoCheckBox. Focus then moves on to FCPButton.
                    ReducaoButton.Enabled = ReducaoCheckBox.Checked

                    FCPButton.Focus()
                    FCPButton.Select()

                End If
            End If

        Catch ex As Exception
            ReducaoButton.Enabled = ReducaoCheckBox.Checked
            MessageBox.Show(Me, ex.Message, "Erro ReducaoButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
