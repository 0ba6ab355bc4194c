' Handles the F8 to F11 function keys on the check-out form. F8 unlocks discount entry, F9
' abandons the current sale or the whole check-out, F10 runs FuncoesClass.Receita, and F11 runs a
' remote quitação that can end as a finalized sale. F8 and F11 share a supervisor-override
' pattern: if the current user lacks permission, FormLogSql is shown for a module number, and a
' master, total or access login is logged with Util.Registra_Ocor against the cashier's code. Most
' handlers disable their own button while working and return focus to ProdutoTextBox in Finally.
' The handlers share form state such as _bF8, _sOnline and the local connection in _oComandoLocal.
Imports Conexao
Imports Almevik
Partial Public Class FormCheckOut
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' bAutoriza starts False and becomes True in one of two ways: _bHabF4 is already set, or a
    ''' supervisor logs in through FormLogSql for module 358. Only then does the shared
    ''' FuncoesClass.F8Button_Click run, and the _bF8 it leaves drives which entry boxes are
    ''' enabled.
    ''' </summary>
    Private Sub F8Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles F8Button.Click
        Dim bAutoriza As Boolean

        bAutoriza = False

        Dim oForm As Conexao.FormLogSql = New Conexao.FormLogSql

        Try

            If Not _bHabF4 Then
                ' The override is offered only when _bHabF4 is False; answering No leaves
                ' bAutoriza False, so only the Finally block runs.
                If MessageBox.Show(Me, "Digitação de Desconto Não Permitida para Esse Usuário, Autoriza ?",
                                    "Atenção",
                                    System.Windows.Forms.MessageBoxButtons.YesNo,
                                    System.Windows.Forms.MessageBoxIcon.Warning) = Windows.Forms.DialogResult.Yes Then

                    oForm._iModulo = 358
                    oForm._oConexao = _oComandoLocal.Connection
                    oForm._sCodLoja = ProPublicas.sCodLoja
                    ' _bCaixa is set on the dialog here but not in the F11 override.
                    oForm._bCaixa = True
                    oForm.ShowDialog(Me)

                    ' _bF9 on the dialog is treated as a cancelled login; bAutoriza then stays
                    ' False.
                    If Not oForm._bF9 Then
                        If oForm._bTotal Or oForm._bMaster Or oForm._bAcesso Then

                            ' The message carries the authorizing user's code and the sale number,
                            ' while the user argument is the cashier's code from _drCaixa.
                            Util.Registra_Ocor("Usuário " & oForm._drUsuario("COD_USUARIO_SISTEMA") & " Autorizou Desconto (F8) na Venda: " & NroVendaTextBox.Text.Trim & "!",
                                _oData.DToST(Util.PegaData()),
                                ProPublicas.sCodLoja,
                                "K",
                                ProPublicas.sCodLoja,
                                _drCaixa("COD_USUARIO_SISTEMA").ToString.Trim,
                                _oComandoLocal.Connection)

                            bAutoriza = True
                        Else
                            bAutoriza = False
                        End If
                    End If
                End If
            Else
                bAutoriza = True
            End If

            If bAutoriza Then
                ' A disabled F8Button makes the authorization have no effect.
                If F8Button.Enabled Then
                    FuncoesClass.F8Button_Click(F8Button, _bF8)

                    PerDescTextBox.Enabled = _bF8

                    ' ValorTextBox follows _bF8 only when _bAlteracaoValor is True and the
                    ' salesperson row's ID_ALTERA_VALORES is not "N" after ToUpper. For example,
                    ' "n" disables it, while "S" or an empty value lets it follow _bF8.
                    If _bAlteracaoValor Then
                        If Not _drVendedor("ID_ALTERA_VALORES").ToString.ToUpper = "N" Then
                            ValorTextBox.Enabled = _bF8
                        Else
                            ValorTextBox.Enabled = False
                        End If
                    Else
                        ValorTextBox.Enabled = False
                    End If
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F8Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Focus returns to product entry on success and on error, but only while that box is
            ' enabled.
            If ProdutoTextBox.Enabled Then
                ProdutoTextBox.Focus()
                ProdutoTextBox.Select()
                ProdutoTextBox.SelectAll()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Closes out the current sale or the whole check-out, depending on whether the grid holds
    ''' items and on the operator's answers.
    ''' </summary>
    Private Sub F9Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles F9Button.Click
        ' When _bPopKeyAll is set, a call carrying real EventArgs only pumps messages and leaves;
        ' a call passing Nothing for e skips this guard.
        If Auxiliares.Publicas._bPopKeyAll Then
            If Not e Is Nothing Then
                Application.DoEvents()
                Exit Sub
            End If
        End If


        Try
            If F9Button.Enabled Then
                ' The button is disabled to block re-entry and is re-enabled at the end of this
                ' block or in Catch.
                F9Button.Enabled = False

                ' The form's controls are disabled through HabilitarControles; the Catch path
                ' calls it with Nothing and True to restore them.
                oControles = Nothing
                HabilitarControles(Me.Controls, False)

                ' Items in the grid or a pending _bErro count as an open sale. The question
                ' defaults to No.
                If ProdutoDataGridView.Rows.Count > 0 Or _bErro Then
                    If MessageBox.Show(Me, "Abandona Venda ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then

                        ' If AutorizaAbandono succeeds, the budget is finalized with True and the
                        ' screen is closed with True. Otherwise _bCancelClose is set, and the
                        ' budget is finalized and the screen closed and reopened, all with False.
                        If FuncoesClass.AutorizaAbandono(True, Trim(_drCaixa("COD_USUARIO_SISTEMA").ToString), _oComandoLocal, Trim(NroVendaTextBox.Text)) Then
                            FinalizaOrc(True)
                            EncerraTelaCheck(True)
                        Else
                            _bCancelClose = True
                            FinalizaOrc()
                            EncerraTelaCheck(False)
                            IniciaTelaCheck(False)
                        End If
                    Else
                        ' Declining keeps the sale: the screen is closed and reopened without
                        ' abandoning it.
                        EncerraTelaCheck(False)
                        IniciaTelaCheck(False)

                    End If
                Else
                    ' With no open sale, FinalizaOrc(True) runs before the question. So even when
                    ' the operator declines, a fresh budget must be started through
                    ' IniciaOrcamento.
                    FinalizaOrc(True)

                    If MessageBox.Show(Me, "Confirma Abandono do Check-Out ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                        _bFecha = True
                        Sair()

                    Else
                        LimpaTela1(True, False)

                        ' The screen is reinitialized only if IniciaOrcamento succeeds; otherwise
                        ' it stays cleared.
                        If IniciaOrcamento() Then
                            IniciaTelaCheck(True, True)
                        End If
                    End If

                End If

                F9Button.Enabled = True
            End If

        Catch ex As Exception
            HabilitarControles(Nothing, True) 'Restaura Status Inicial
            F9Button.Enabled = True
            MessageBox.Show(Me, ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)

        Finally
            If ProdutoTextBox.Enabled Then
                ProdutoTextBox.Focus()
                ProdutoTextBox.Select()
                ProdutoTextBox.SelectAll()
            End If
        End Try
    End Sub


    ''' <summary>
    ''' The result of FuncoesClass.Receita, which works on the grid, the promo text, _dtReceita and
    ''' _iRec, sets _bReceitaIde. It also sets the button's look: MediumBlue and Popup when True,
    ''' Black and Standard when False, so the key shows the current state.
    ''' </summary>
    Private Sub F10Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles F10Button.Click
        Try
            If F10Button.Enabled Then
                F10Button.Enabled = False

                If FuncoesClass.Receita(Me, ProdutoDataGridView, PromoLabel.Text.Trim, _dtReceita, _iRec) Then
                    F10Button.ForeColor = Color.MediumBlue
                    F10Button.FlatStyle = FlatStyle.Popup
                    _bReceitaIde = True
                Else
                    _bReceitaIde = False
                    F10Button.ForeColor = Color.Black
                    F10Button.FlatStyle = FlatStyle.Standard
                End If

                F10Button.Enabled = True
            End If
        Catch ex As Exception
            F10Button.Enabled = True
            MessageBox.Show(Me, ex.Message, "Erro F10Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            If ProdutoTextBox.Enabled Then
                ProdutoTextBox.Focus()
                ProdutoTextBox.Select()
                ProdutoTextBox.SelectAll()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Checks that the remote base can be reached and that the user has permission for module 342.
    ''' It then runs FormSl003 and FormQui001 on the remote connection and reconnects locally. A
    ''' confirmed payment above zero that passes VerificaQuitacao is finalized as a quitação sale;
    ''' any other outcome clears the screen and starts a new budget.
    ''' </summary>
    Private Sub F11Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles F11Button.Click
        Dim bFinaliza As Boolean

        Try
            If F11Button.Enabled Then

                Dim oForm As Quitacao.FormSl003
                Dim oForm1 As Quitacao.FormQui001
                Dim oComando As GenericCommand = New GenericCommand
                Dim bConec As Boolean
                Dim bAutoriza As Boolean

                Dim oForm2 As Conexao.FormLogSql = New Conexao.FormLogSql

                F11Button.Focus()
                F11Button.Select()
                F11Button.Enabled = False

                bConec = False
                ' A remote connection is tried only when _sOnline is "0" or empty. After a first
                ' failure from empty, _sOnline becomes "1", and later presses go straight to the
                ' offline message without retrying.
                If _sOnline = "0" Or _sOnline = String.Empty Then

                    ' Both the return value and bConec, as the call leaves it, must be True to go
                    ' online.
                    If FuncoesClass.ConectarRemoto(oComando, bConec) Then
                        If bConec Then
                            _sOnline = "0"

                            ' Permission is checked for the salesperson code typed in
                            ' VendedorTextBox, not for the cashier.
                            bAutoriza = Conexao.Permissao.Autoriza_Modulo_Funcao(342, VendedorTextBox.Text.Trim, ProPublicas.sCodLoja, _oComandoLocal.Connection, False, "", False)

                            If Not bAutoriza Then
                                If MessageBox.Show(Me, "Usuário Sem Permissão. Autoriza?",
                                               "Atenção",
                                                System.Windows.Forms.MessageBoxButtons.YesNo,
                                                System.Windows.Forms.MessageBoxIcon.Information) = Windows.Forms.DialogResult.Yes Then


                                    oForm2._oConexao = _oComandoLocal.Connection
                                    oForm2._sCodLoja = ProPublicas.sCodLoja
                                    oForm2._iModulo = 342
                                    oForm2.ShowDialog(Me)

                                    ' A cancelled or unprivileged override leaves bAutoriza False,
                                    ' which leads to the "Usuário Sem Permissão!" message.
                                    If Not oForm2._bF9 Then
                                        If oForm2._bMaster Or oForm2._bTotal Or oForm2._bAcesso Then
                                            bAutoriza = True
                                            Util.Registra_Ocor("Usuário " & oForm2._drUsuario("COD_USUARIO_SISTEMA") & " Autorizou Quitação !",
                                                                _oData.DToST(Util.PegaData()),
                                                                ProPublicas.sCodLoja,
                                                                "K",
                                                                ProPublicas.sCodLoja,
                                                                _drCaixa("COD_USUARIO_SISTEMA").ToString.Trim,
                                                                _oComandoLocal.Connection)

                                        End If
                                    End If


                                End If
                            End If

                            If bAutoriza Then
                                ' The remote connection from oComando is installed as
                                ' GenericCommand.GenericConnection before the quitação forms open.
                                GenericCommand.GenericConnection = oComando.Connection

                                oForm = New Quitacao.FormSl003
                                oForm._bCheck = True

                                ' If FormSl003 is not confirmed, F11 is re-enabled and focus moves
                                ' to the salesperson box.
                                If oForm.ShowDialog() = Windows.Forms.DialogResult.OK Then

                                    oForm1 = New Quitacao.FormQui001
                                    oForm1.bCheckOut = True
                                    oForm1.sLoja = ProPublicas.sCodLoja
                                    oForm1.sCaixa = _drCaixa("COD_USUARIO_SISTEMA")
                                    ' sLoja ends as the store typed in FormSl003, because it is
                                    ' assigned after ProPublicas.sCodLoja.
                                    oForm1.sLoja = Trim(oForm.LojaTextBox.Text)
                                    oForm1.sTerminal = _sTerminal
                                    oForm1._bTotal = _bTotal

                                    oForm1.ShowDialog(Me)

                                    Auxiliares.Auxiliar.FechaShow(_oMsg)

                                    ' The local connection is re-established after the remote
                                    ' forms close. If that fails, the form closes through Sair and
                                    ' nothing else runs.
                                    If Not FuncoesClass.ConectarLocal(_oComandoLocal) Then
                                        MessageBox.Show(Me, "Conexão Com o Base Local Fechada .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                        Me._bFecha = True
                                        Sair()
                                        Exit Sub
                                    Else
                                        FinalizaOrc()
                                    End If

                                    ' A sale is finalized only when bF12 is set, valorPgt converts
                                    ' to more than zero and VerificaQuitacao passes. The four
                                    ' total labels then show valorPgt formatted to two decimals.
                                    If oForm1.bF12 Then
                                        If CDec(TorneRia.Publicas.oTitulo.valorPgt) > 0 Then
                                            If VerificaQuitacao(TorneRia.Publicas.oTitulo) Then
                                                _sVenda = sQuitacao
                                                TotalFinalLabel.Text = Auxiliares.Publicas.objAUX.FormatDec(TorneRia.Publicas.oTitulo.valorPgt, 2)
                                                TotalVlrLabel.Text = Auxiliares.Publicas.objAUX.FormatDec(TorneRia.Publicas.oTitulo.valorPgt, 2)
                                                VlrSubTotalLabel.Text = Auxiliares.Publicas.objAUX.FormatDec(TorneRia.Publicas.oTitulo.valorPgt, 2)
                                                LiquidoLabel.Text = Auxiliares.Publicas.objAUX.FormatDec(TorneRia.Publicas.oTitulo.valorPgt, 2)
                                                ' bFinaliza is set before Finaliza so that an
                                                ' exception raised during finalization is logged in
                                                ' Catch.
                                                bFinaliza = True
                                                Finaliza(TorneRia.Publicas.oTitulo.valorPgt)
                                            Else
                                                LimpaTela1(True, False)

                                                If Not IniciaOrcamento() Then
                                                    Exit Sub
                                                End If

                                                IniciaTelaCheck(True, True)
                                            End If
                                        Else

                                            LimpaTela1(True, False)

                                            If Not IniciaOrcamento() Then
                                                Exit Sub
                                            End If

                                            IniciaTelaCheck(True, True)

                                        End If
                                    Else
                                        LimpaTela1(True, False)
                                        If Not IniciaOrcamento() Then
                                            Exit Sub
                                        End If
                                        IniciaTelaCheck(True, True)
                                    End If
                                Else
                                    F11Button.Enabled = True
                                    If VendedorTextBox.Enabled Then
                                        VendedorTextBox.Select()
                                        VendedorTextBox.SelectAll()
                                    End If

                                End If
                            Else
                                F11Button.Enabled = True
                                MessageBox.Show(Me, "Usuário Sem Permissão!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)

                            End If

                        End If
                    Else
                        bConec = False
                    End If
                Else
                    bConec = False
                End If


                ' On the offline path _sOnline changes only from empty to "1", so a "0" value
                ' keeps retrying the remote base on later presses.
                If Not bConec Then
                    F11Button.Enabled = True
                    MessageBox.Show(Me, "Trabalhando Offline !" & vbCrLf &
                                        "Não é Possível Efetuar a Função Quitação .",
                                        "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)

                    If _sOnline = String.Empty Then
                        _sOnline = "1"
                    End If
                    ' Both the offline path and the online path end at F11Empty. So the local
                    ' connection is checked again even after a completed quitação.
                    GoTo F11Empty
                End If

F11Empty:
                ' A closed local base ends the check-out through Sair.
                If Not FuncoesClass.ConectarLocal(_oComandoLocal) Then
                    MessageBox.Show(Me, "Conexão Com o Base Local Fechada .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Me._bFecha = True
                    Sair()
                    Exit Sub
                End If

            End If

        Catch ex As Exception
            ' Only errors raised after finalization began are logged. The entry is dated with the
            ' company's DTA_FATURAMENTO and carries the sale number and ProPublicas.sUser.
            If bFinaliza Then
                Util.Registra_Ocor("F11Button_Click (" & NroVendaTextBox.Text & ")=> " & ex.Message,
                                    _oData.DToS(Auxiliares.Publicas.drEmpresa("DTA_FATURAMENTO")),
                                    ProPublicas.sCodLoja,
                                    "K",
                                    NroVendaTextBox.Text,
                                    ProPublicas.sUser,
                                    _oComandoLocal.Connection)
            End If

            MessageBox.Show(Me, ex.Message, "Erro F11Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' _oMsg is closed whatever the outcome, including after it was already closed once
            ' following FormQui001.
            Auxiliares.Auxiliar.FechaShow(_oMsg)
        End Try
    End Sub


End Class
