' Click handlers for the attendance form's action buttons: delivery, promotion search (F2),
' reopening stored quotes (F3), quantity and discount modes (F4, F8), client (F5), item cancel and
' exchange recalculation (F6), salesperson change (F7) and abandon or exit (F9). Most handlers
' disable their button while working so a second click cannot re-enter, then enable it again.
' Errors go to a message box titled with the handler name, and most Finally blocks return focus to
' ProdutoTextBox. The handlers share form state: the quote in _strOrcamento, the command
' _oComandoLocal, the product grid and the selected client in Padroes.oCliDataRow.
Imports System.Data
Imports System.Data.SqlClient
Imports Auxiliares.Auxiliar
Imports System.Windows.Forms
Imports Conexao
Imports Almevik
Imports Almevik.ClassEstrutura
Imports TorneRia
Imports Almevik.ClassEstrutura.TB_GRADES_HORARIAS
Imports Integracao
Imports ImpressoraFiscal
Imports ClassSAT
Imports Auxiliares.Publicas
Imports Padroes = TorneRia.publica
Imports System.Data.OleDb
Imports System.Drawing
Imports clsTEF
Imports System.Linq
Imports Identificacao
Imports Quitacao
Imports PBM
Imports Entregas
Imports Administracao
Imports Boleto
Imports ZenreRa
Imports GeraPaf
Imports PDVVUF
Imports clsBarrasQrCode
Imports ClassPrint
Imports System.Data.Odbc

Partial Public Class FormAtendimento
    Inherits System.Windows.Forms.Form

#Region "Métodos privados"

#Region "Botões de Acao"


    ''' <summary>
    ''' Opens the delivery screen through TelaEntrega. The Finally block styles the button from the
    ''' quote's courier code, so the look matches the quote's state even when TelaEntrega throws.
    ''' </summary>
    Private Sub EntregaButton_Click(sender As Object, e As EventArgs) Handles EntregaButton.Click
        Try
            If EntregaButton.Enabled = True Then
                EntregaButton.Enabled = False
                EntregaButton.Select()

                TelaEntrega()

                EntregaButton.Enabled = True
            End If
            ProdutoTextBox.Select()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro EntregaButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' A non-empty courier code shows the button blue with popup style. Nothing or an empty
            ' code resets it to black with standard style.
            If _strOrcamento.sCOD_ENTREGADOR IsNot Nothing AndAlso _strOrcamento.sCOD_ENTREGADOR <> String.Empty Then
                EntregaButton.ForeColor = Color.MediumBlue
                EntregaButton.FlatStyle = FlatStyle.Popup
            Else
                EntregaButton.ForeColor = Color.Black
                EntregaButton.FlatStyle = FlatStyle.Standard
            End If
        End Try
    End Sub


    ''' <summary>
    ''' Promotion search, guarded by permission 562 for the current user and store. It runs only
    ''' while the promotion is not fixed (_bFixaPromo False).
    ''' </summary>
    Private Sub F2Button_Click(sender As Object, e As EventArgs) Handles F2Button.Click
        Dim obrTransferencia As DataTable = New DataTable
        Dim bAutoriza As Boolean = False

        Try
            If F2Button.Enabled = True Then
                F2Button.Enabled = False
                F2Button.Select()

                'Pesquisa de Promocoes
                If _bFixaPromo = False Then
                    bAutoriza = Conexao.Permissao.Autoriza_Modulo_Funcao(562, Almevik.ProPublicas.sUser, Almevik.ProPublicas.sCodLoja, _oComandoLocal.Connection, False, "")

                    ' When the user lacks permission, a Yes answer asks for another user's
                    ' authorization through FuncoesClass.Autoriza, tied to the current sale
                    ' number. The default button is No.
                    If Not bAutoriza Then
                        If MessageBox.Show(Me, "Usuário Não Autorizado a Executar a Função Tabelas." + ControlChars.CrLf + "Autoriza?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                            bAutoriza = FuncoesClass.Autoriza(562, False, _oComandoLocal, NroVendaTextBox.Text.Trim(), "")
                        End If
                    End If

                    If bAutoriza Then
                        ' Clears the previous promotion first, so a search that returns nothing
                        ' leaves _drPromocao as Nothing. PromoLabel keeps its old text in that
                        ' case.
                        _drPromocao = Nothing
                        _drPromocao = FuncoesClass.PesquisaPromocao(String.Empty, _oComandoLocal)
                        If _drPromocao IsNot Nothing Then

                            ' The label shows the promotion description. When a client is
                            ' selected, the client's trade name is appended after " / ".
                            If Padroes.oCliDataRow Is Nothing Then
                                PromoLabel.Text = Trim(_drPromocao.Item("DSC_PROMOCAO").ToString)
                            Else
                                PromoLabel.Text = Trim(_drPromocao.Item("DSC_PROMOCAO").ToString) & " / " & Trim(Padroes.oCliDataRow.Item("NOME_FANTASIA").ToString)
                            End If

                        End If
                    End If
                End If

                F2Button.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F2Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Focus goes back to the product box only when it is enabled.
            If ProdutoTextBox.Enabled = True Then
                ProdutoTextBox.Select()
                ProdutoTextBox.SelectAll()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Lists unprinted sales and quotes for the store, user and selected client, and the user picks
    ''' rows in Formbrowser. The first picked row is locked to this user. If the lock fails, the
    ''' user must confirm, and may need a supervisor login, before an occurrence is logged. One
    ''' picked row is loaded by PreencheF3; several are merged by JuntaOrcamentos.
    ''' </summary>
    Private Sub F3Button_Click(sender As Object, e As EventArgs) Handles F3Button.Click

        Dim sCliente As String = String.Empty
        Dim bLock As Boolean

        Dim sLoja As String = String.Empty
        Dim sVenda As String = String.Empty
        Dim sModulo As String = String.Empty
        Dim sNome As String = String.Empty
        Dim sNomeModulo As String = String.Empty
        Dim sMsgFinal As String = String.Empty
        Dim dtaTemp As New DataTable
        Dim strLogSql As New Conexao.FormLogSql
        Dim Retirada As Boolean

        Try

            If F3Button.Enabled = True Then
                F3Button.Enabled = False

                ' Confirmation is asked only when the grid has items. Answering No, or
                ' AutorizaAbandono returning False, keeps the current quote and leaves.
                If ProdutoDataGridView.Rows.Count > 0 Then
                    If MessageBox.Show(Me, "Abandona Orçamento ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No OrElse Not FuncoesClass.AutorizaAbandono(False, Almevik.ProPublicas.sUser, _oComandoLocal, NroVendaTextBox.Text.Trim) Then
                        F3Button.Enabled = True
                        Return
                    End If
                End If

                ' sCliente stays empty when no client is selected. The empty-result message then
                ' leaves out the client wording.
                If Not Padroes.oCliDataRow Is Nothing Then
                    sCliente = Padroes.oCliDataRow("COD_CLIENTE")
                End If

                _sVenda = "V"
                _oComandoLocal.CommandText = ComandoClass.PesquisaOrcamento(Almevik.ProPublicas.sCodLoja, sCliente, Almevik.ProPublicas.sUser, String.Empty, String.Empty, True, String.Empty, True)
                If _oAdo.GenericReadSql(dtaTemp, _oComandoLocal, "TB_ORCAMENTO") AndAlso dtaTemp.Rows.Count > 0 Then

                    _oBrowser = New Formbrowser
                    _oBrowser._sTipo = "O"
                    _oBrowser._sQuemChamou = "atendimento"
                    _oBrowser._sTitulo = "Vendas Não Impressas / Orçamentos"
                    _oBrowser._objData = dtaTemp

                    _oBrowser.ShowDialog(Me)

                    dtaTemp = New DataTable

                    ' The browser's selection replaces the search result. When nothing was picked
                    ' it has no rows, so the lock step and the load at the end are both skipped.
                    dtaTemp = _oBrowser._dtSel

                    F3Button.Enabled = True

                    If dtaTemp.Rows.Count > 0 Then

                        ' The current screen is cleared only after a row was picked, before the
                        ' picked quote is locked and loaded.
                        LimpaTela(False)

                        ' The lock uses the first picked row's number and date, with the date
                        ' converted by DToST. When the lock fails, sLoja, sVenda, sModulo and
                        ' _sComanda describe the current holder.
                        If Not FuncoesClass.LockOrcamentoUsuario(_oComandoLocal, New Almevik.ClassEstrutura.TB_ORCAMENTOS With {.sNRO_ORCAMENTO = dtaTemp.Rows(0).Item("NRO_ORCAMENTO"), .sDTA_ORCAMENTO = objDATA.DToST(CDate(dtaTemp.Rows(0).Item("DTA_ORCAMENTO")))}, False, bLock, sLoja, sVenda, sModulo, _sComanda) Then
                            Retirada = False
                            If sLoja <> String.Empty Then
                                sModulo = sModulo.ToUpper
                                ' Module "A" is shown as Atendimento and "C" as Caixa. Any other
                                ' value leaves the module name empty in the warning.
                                If sModulo = "A"c Then
                                    sNomeModulo = "Atendimento"
                                ElseIf sModulo = "C"c Then
                                    sNomeModulo = "Caixa"
                                End If
                                sNome = "Orçamento em USO no " & sNomeModulo & " !" & ControlChars.CrLf & "Usuário " & sVenda & ControlChars.CrLf & "A Liberação para Uso neste Terminal Pode " & ControlChars.CrLf & "Causar DUPLICIDADE. Autoriza MESMO Assim ?"
                                ' Retirada is True when the holder is in Atendimento and the part
                                ' of sVenda that RetString takes at position 1 (space separator)
                                ' equals the current user. For example, holder text "USR1 T2" with
                                ' user "USR1" gives True, and the supervisor login is then
                                ' skipped.
                                If sModulo.ToUpper = "A" Then
                                    Retirada = (objSTR.RetString(sVenda, " ", 1).Trim = Almevik.ProPublicas.sUser)
                                End If
                            Else
                                sNome = "Orçamento em Uso !" & ControlChars.CrLf & "A Liberação para Uso neste Terminal Pode " & ControlChars.CrLf & "Causar DUPLICIDADE. Autoriza MESMO Assim ?"
                            End If

                            ' Two warnings in a row, both defaulting to No. Either No closes the
                            ' quote screen and exits without loading anything.
                            If MessageBox.Show(Me, sNome & ControlChars.CrLf & sLoja, "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Error, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then
                                EncerraTelaOrcamento(True)
                                Exit Sub
                            End If

                            If MessageBox.Show(Me, "Orçamento em USO, será LIBERADO, Isto pode Causar Erros na Gravação ! Confirma Mesmo Assim ?" & ControlChars.CrLf & sLoja, "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Error, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.No Then
                                EncerraTelaOrcamento(True)
                                Exit Sub
                            End If

                            If Not Retirada Then

                                ' The quote is held by someone else, so a login for module 560
                                ' (password check off) must approve. Approval counts through
                                ' _bAcesso, _bTotal, or master with a user row. The occurrence is
                                ' then logged under the approving user's code. F9 on the login
                                ' form, or a refusal, closes the quote screen.
                                strLogSql._iModulo = 560
                                strLogSql._bCaixa = False
                                strLogSql._oConexao = _oComandoLocal.Connection
                                strLogSql._sCodLoja = Almevik.ProPublicas.sCodLoja
                                strLogSql._bVerSenha = False

                                strLogSql.ShowDialog(Me)
                                If Not strLogSql._bF9 Then
                                    If strLogSql._bAcesso OrElse strLogSql._bTotal OrElse (strLogSql._bMaster AndAlso Not strLogSql._drUsuario Is Nothing) Then
                                        Conexao.Util.Registra_Ocor("Usuário " & Almevik.ProPublicas.sUser & " Abriu Orcamento em Uso " & dtaTemp.Rows(0).Item("NRO_ORCAMENTO") & " Data " & _oData.DToCT(CDate(dtaTemp.Rows(0).Item("DTA_ORCAMENTO"))) & "! Modulo " & sModulo & " Usuario " & sVenda, _oData.DToS(drEmpresa.Item("DTA_FATURAMENTO")), Almevik.ProPublicas.sCodLoja, "Y", dtaTemp.Rows(0).Item("NRO_ORCAMENTO"), strLogSql._drUsuario.Item("COD_USUARIO_SISTEMA"), _oComandoLocal.Connection)
                                    Else
                                        MessageBox.Show(Me, "Usuário Não Autorizado", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                        EncerraTelaOrcamento(True)
                                        Exit Sub
                                    End If
                                Else
                                    EncerraTelaOrcamento(True)
                                    Exit Sub
                                End If
                            Else
                                ' Same user holding the quote elsewhere: the occurrence is logged
                                ' under the current user. It records the quote's attendant and the
                                ' holder's module and user.
                                Conexao.Util.Registra_Ocor("Usuário " & Almevik.ProPublicas.sUser & " Abriu Orcamento em Uso " & dtaTemp.Rows(0).Item("NRO_ORCAMENTO") & " Data " & _oData.DToCT(CDate(dtaTemp.Rows(0).Item("DTA_ORCAMENTO"))) & " Usuario " & dtaTemp.Rows(0).Item("COD_ATENDENTE") & "! " & ControlChars.CrLf & "(Modulo " & sModulo & " Usuario " & sVenda & ")", _oData.DToS(drEmpresa.Item("DTA_FATURAMENTO")), Almevik.ProPublicas.sCodLoja, "Y", dtaTemp.Rows(0).Item("NRO_ORCAMENTO"), Almevik.ProPublicas.sUser, _oComandoLocal.Connection)
                            End If
                        Else
                            ' The lock succeeded, so the reopening is logged under the current
                            ' user.
                            Conexao.Util.Registra_Ocor("Usuário " & Almevik.ProPublicas.sUser & " Reabriu Orcamento " & dtaTemp.Rows(0).Item("NRO_ORCAMENTO") & " Data " & _oData.DToCT(CDate(dtaTemp.Rows(0).Item("DTA_ORCAMENTO"))) & " Usuario " & dtaTemp.Rows(0).Item("COD_ATENDENTE") & "! ", _oData.DToS(drEmpresa.Item("DTA_FATURAMENTO")), Almevik.ProPublicas.sCodLoja, "Y", dtaTemp.Rows(0).Item("NRO_ORCAMENTO"), Almevik.ProPublicas.sUser, _oComandoLocal.Connection)
                        End If

                    End If

                    ' Several picked rows are merged by JuntaOrcamentos and a single row is loaded
                    ' by PreencheF3. Either returning False shows an error and closes the quote
                    ' screen. With zero rows neither call runs.
                    If (dtaTemp.Rows.Count > 1 AndAlso Not JuntaOrcamentos(dtaTemp)) OrElse (dtaTemp.Rows.Count = 1 AndAlso Not PreencheF3(dtaTemp.Rows(0))) Then
                        MessageBox.Show(Me, "Não Foi Possível Carregar Vendas Não Impressas / Orçamentos ." & ControlChars.CrLf & sLoja, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        EncerraTelaOrcamento(True)
                    End If

                Else
                    ' IIf adds the client wording only when the search was filtered by a client.
                    MessageBox.Show(Me, "Não Há Vendas Não Impressas / Orçamentos" & IIf(sCliente <> String.Empty, " Para Este CLIENTE!", " ."), "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    F3Button.Enabled = True
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F3Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            If ProdutoTextBox.Enabled = True Then
                ProdutoTextBox.Select()
                ProdutoTextBox.SelectAll()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' FuncoesClass.F4Button_Click switches the quantity mode. The quantity box is then enabled to
    ''' match _bF4 as it was left.
    ''' </summary>
    Private Sub F4Button_Click(sender As Object, e As EventArgs) Handles F4Button.Click
        Try
            If F4Button.Enabled = True Then
                F4Button.Enabled = False
                FuncoesClass.F4Button_Click(F4Button, _bF4)
                QtdTextBox.Enabled = _bF4
                F4Button.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F4Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            If ProdutoTextBox.Enabled = True Then
                ProdutoTextBox.Select()
                ProdutoTextBox.SelectAll()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Cliente("F5") runs client selection. The button is enabled again only if no client ended up
    ''' selected, so one client cannot be replaced here.
    ''' </summary>
    Private Sub F5Button_Click(sender As Object, e As EventArgs) Handles F5Button.Click
        Try
            If F5Button.Enabled = True Then
                F5Button.Enabled = False
                F5Button.Select()

                Cliente("F5")

                F5Button.Enabled = (Padroes.oCliDataRow Is Nothing)

            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F5Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            If ProdutoTextBox.Enabled = True Then
                ProdutoTextBox.Select()
                ProdutoTextBox.SelectAll()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Reads the store setting "F6 ALTERAR COM BROWSE", defaulting to "S". With "N" an item is
    ''' cancelled directly by CancelaItem. Otherwise, when the grid has items, StatusCamposF6 runs
    ''' and the exchange discount is recalculated. This handler does not check whether the button is
    ''' enabled.
    ''' </summary>
    Private Sub F6Button_Click(sender As Object, e As EventArgs) Handles F6Button.Click
        Dim sCancelSeleciona As String = "S"
        Try
            F6Button.Select()
            Almevik.ProPublicas.Configuracao(Me, "ATENDIMENTO", "F6 ALTERAR COM BROWSE", sCancelSeleciona, ProPublicas.ConfiguracaoEnum.BOOLEAN, String.Empty, ProPublicas.sCodLoja, Auxiliares.Auxiliar.TipoConexao.Comando, "RW")
            If sCancelSeleciona = "N" Then
                F6Button.Enabled = False
                CancelaItem()
                F6Button.Enabled = True
            ElseIf ProdutoDataGridView.Rows.Count > 0 Then
                StatusCamposF6()

                'Permitir Cancelar Item e Incluir Quantidade Mantendo Desconto em Itens Trocados
                If Not _bF6 AndAlso _strOrcamento.dVLR_TROCA <> 0.0 Then
                    _strOrcamento.dVLR_TROCA = 0.0
                    For nCont As Integer = 0 To ProdutoDataGridView.RowCount - 1
                        With ProdutoDataGridView.Rows(nCont)
                            If .Cells(7).Value = "T" Then
                                _strOrcamento.dVLR_TROCA += .Cells(30).Value
                                _bTroca = True
                            End If
                        End With
                    Next
                End If

                If _strOrcamento.dVLR_TROCA <> 0.0 Then  'Evita processar caso não haja itens de troca

                    ' An exchange already applied (_bCalcTroca) is undone first, so Troca does not
                    ' stack a second discount. The grid is then checked and the quote saved with
                    ' the new values.
                    If _bCalcTroca Then
                        DesfazTroca(False)

                    End If
                    Troca(_strOrcamento.dVLR_TROCA)
                    VerificaGrid(False, Nothing, True)
                    FuncoesClass.AtualizaOrcamento(ProdutoDataGridView, _strOrcamento, _strItensOrc, _strItensRec, _oComandoLocal, _strPbmAut, _strOrcPbm, -1, _sComanda, "", True)

                End If

            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F6Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            If ProdutoTextBox.Enabled = True Then
                ProdutoTextBox.Select()
                ProdutoTextBox.SelectAll()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Runs only when _bF7 allows it. The current salesperson's code is saved first. If changing
    ''' the salesperson with an empty code fails, AlteraVendedor is called again with the saved code
    ''' to restore the previous one.
    ''' </summary>
    Private Sub F7Button_Click(sender As Object, e As EventArgs) Handles F7Button.Click
        Dim sCodVendedor As String = String.Empty

        Try
            If F7Button.Enabled AndAlso _bF7 Then
                F7Button.Select()
                F7Button.Enabled = False

                sCodVendedor = _drVendedor.Item("COD_USUARIO_SISTEMA").ToString.Trim
                If Not AlteraVendedor(False, 560, String.Empty, False) Then
                    AlteraVendedor(False, 560, sCodVendedor, False)
                End If

                F7Button.Enabled = True
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F7Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            If ProdutoTextBox.Enabled = True Then
                ProdutoTextBox.Select()
                ProdutoTextBox.SelectAll()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Switches the discount mode, and the discount-percent box follows _bF8. This handler does not
    ''' disable its button while it runs.
    ''' </summary>
    Private Sub F8Button_Click(sender As Object, e As EventArgs) Handles F8Button.Click
        Try
            If F8Button.Enabled = True Then
                FuncoesClass.F8Button_Click(F8Button, _bF8)
                PerDescTextBox.Enabled = _bF8

                ' The value box can follow _bF8 only when value changes are on (_bAlteracaoValor)
                ' and the salesperson's ID_ALTERA_VALORES is not "N". The check is
                ' case-insensitive, so "n" also blocks.
                If _bAlteracaoValor AndAlso _drVendedor.Item("ID_ALTERA_VALORES").ToString.ToUpper <> "N" Then
                    ValorTextBox.Enabled = _bF8
                Else
                    ValorTextBox.Enabled = False
                End If

            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F8Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            If ProdutoTextBox.Enabled = True Then
                ProdutoTextBox.Select()
                ProdutoTextBox.SelectAll()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Works only while the form is visible. With items in the grid, the quote is abandoned only
    ''' after confirmation and AutorizaAbandono. With an empty grid, the user is asked whether to
    ''' leave the module.
    ''' </summary>
    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        Dim bCancela As Boolean = False
        Try
            If F9Button.Enabled = True AndAlso Me.Visible Then
                F9Button.Enabled = False

                If ProdutoDataGridView.Rows.Count > 0 Then
                    If MessageBox.Show(Me, "Abandona Orçamento ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                        bCancela = FuncoesClass.AutorizaAbandono(False, Almevik.ProPublicas.sUser, _oComandoLocal, NroVendaTextBox.Text.Trim)
                    End If

                    ' Abandon refused or not authorized: sets _bCancelClose, restarts the quote
                    ' screen (Encerra, then Inicia) and exits. The Finally block still re-enables
                    ' the button.
                    If Not bCancela Then
                        _bCancelClose = True

                        EncerraTelaOrcamento(False)
                        IniciaTelaOrcamento(False)
                        Exit Sub
                    End If
                    ' The abandon was accepted: the use record for the logged-on user in module
                    ' 560 is released. _sVenda becomes "X" when the quote does not exist (_bExiste
                    ' False).
                    If Not _drLogon Is Nothing Then
                        Almevik.ProPublicas.DadosUso(_oComandoLocal.Connection, Almevik.ProPublicas.Uso.Uso_Libera, _drLogon.Item("COD_USUARIO_SISTEMA").ToString, "560", Almevik.ProPublicas.sCodLoja, Auxiliares.Auxiliar.TipoConexao.Comando)
                    End If
                    If Not _bExiste Then
                        _sVenda = "X"
                    End If
                    ' A new card's comanda is written back with DBNull values for both fields.
                    If _bCartaoNovo Then
                        FuncoesClass.GravaComanda(Me, _oComandoLocal, _sComanda, DBNull.Value, DBNull.Value)
                    End If
                Else
                    If MessageBox.Show(Me, "Confirma Abandono Do Módulo Atendimento ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then

                        ' _bFecha is set before Sair so the close is treated as a confirmed exit.
                        _bFecha = True

                        If _bCartaoNovo Then
                            FuncoesClass.GravaComanda(Me, _oComandoLocal, _sComanda, DBNull.Value, DBNull.Value)
                        End If
                        Sair()
                        Exit Sub
                    Else
                        If _bCartaoNovo Then
                            FuncoesClass.GravaComanda(Me, _oComandoLocal, _sComanda, DBNull.Value, DBNull.Value)
                        End If
                        If Not _drLogon Is Nothing Then
                            Almevik.ProPublicas.DadosUso(_oComandoLocal.Connection, Almevik.ProPublicas.Uso.Uso_Libera, _drLogon.Item("COD_USUARIO_SISTEMA").ToString, "560", Almevik.ProPublicas.sCodLoja, Auxiliares.Auxiliar.TipoConexao.Comando)
                        End If
                    End If
                End If

                ' The screen is cleared before a salesperson login is asked for again.
                LimpaTela(True)

                ' Repeats the salesperson change, starting from the company's COD_USUARIO, until
                ' it succeeds. A failure with _bCancelClose False leaves the module through Sair.
                While Not AlteraVendedor(True, 560, drEmpresa.Item("COD_USUARIO").ToString.Trim, True)
                    If Not _bCancelClose Then
                        Sair()
                        Exit Sub
                    End If
                End While
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Finally also runs on each Exit Sub above, so F9 is enabled again on every path.
            If F9Button.Enabled = False Then
                F9Button.Enabled = True
            End If
            If ProdutoTextBox.Enabled = True Then
                ProdutoTextBox.Select()
                ProdutoTextBox.SelectAll()
            End If
        End Try
    End Sub

#End Region


#End Region


End Class
