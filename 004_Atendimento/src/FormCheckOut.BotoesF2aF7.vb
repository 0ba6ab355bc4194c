' Handles the check-out form's function-key buttons (FaltaButton and F2 to F7) and changes the
' window class style. Handlers check their button's Enabled flag, and several disable the button
' while they work so a second click can't start the same work again. Permission checks go through
' Conexao.Permissao.Autoriza_Modulo_Funcao with a numeric module code. When that check fails, the
' user may ask for an override through FormLogSql or FuncoesClass.Autoriza, and FormLogSql
' overrides are logged with Conexao.Util.Registra_Ocor. All handlers share the local command
' _oComandoLocal, the cash-register row _drCaixa and the sale number in NroVendaTextBox, and most
' of them end by returning focus to ProdutoTextBox with its text selected.
Imports System.Data.SqlClient
Imports Conexao.ADOSeven
Imports Conexao.GenericCommand
Imports Almevik.ProPublicas
Imports Auxiliares

Partial Public Class FormCheckOut
    Inherits System.Windows.Forms.Form

#Region "DECLARAÇÕES"
#End Region
#Region " DECLARAÇÕES DE CONTROLES"
    Public WithEvents LiquidoLabel As System.Windows.Forms.Label
#End Region

    ''' <summary>
    ''' Adds one extra bit to the window class style the form registers; the Or keeps every style
    ''' bit the base Form already set.
    ''' </summary>
    Protected Overrides ReadOnly Property CreateParams As System.Windows.Forms.CreateParams
        Get
            Dim cp As System.Windows.Forms.CreateParams = MyBase.CreateParams
            cp.ClassStyle = cp.ClassStyle Or 512
            Return cp
        End Get
    End Property

    ''' <summary>
    ''' Runs FuncoesClass.FaltaButton_Click with the current seller row, then checks the local
    ''' database connection. If ConectarLocal fails, the form is flagged with _bFecha and closed
    ''' through Sair. Focus returns to ProdutoTextBox even when the button was disabled.
    ''' </summary>
    Private Sub FaltaButton_Click(sender As Object, e As EventArgs) Handles FaltaButton.Click
        Try
            If FaltaButton.Enabled Then
                FuncoesClass.FaltaButton_Click(Me, sender, _drVendedor)
                If Not FuncoesClass.ConectarLocal(_oComandoLocal) Then
                    MessageBox.Show(Me, "Conexão Com o Base Local Fechada .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    _bFecha = True
                    Sair()
                End If
            End If
            ProdutoTextBox.Focus()
            ProdutoTextBox.Select()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FaltaButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub F2Button_Click(sender As Object, e As EventArgs) Handles F2Button.Click
        Dim bAutorizado As Boolean = False
        Try
            If F2Button.Enabled Then
                ' Selecting the button before disabling it moves focus onto the button, and
                ' disabling it blocks repeat clicks while the permission dialogs are open.
                F2Button.Select()
                F2Button.Enabled = False
                ' When _bFixaPromo is set, the handler returns without touching the promotion; the
                ' Finally block still restores focus to the product field.
                If _bFixaPromo Then
                    Exit Sub
                End If
                ' Module 350 is checked against the cashier's COD_USUARIO_SISTEMA from _drCaixa,
                ' not against the seller.
                bAutorizado = Conexao.Permissao.Autoriza_Modulo_Funcao(350, CStr(_drCaixa("COD_USUARIO_SISTEMA")), Almevik.ProPublicas.sCodLoja, CType(_oComandoLocal.Connection, SqlConnection), False, "", False)
                ' Because of AndAlso, the Yes/No prompt appears only when the direct check failed.
                ' Its default button is No. Answering Yes hands off to FuncoesClass.Autoriza with
                ' the sale number, and that result replaces bAutorizado.
                If Not bAutorizado AndAlso MessageBox.Show(Me, "Usuário Não Autorizado a Executar a Função Tabelas." & vbCrLf & "Autoriza?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                    bAutorizado = FuncoesClass.Autoriza(350, True, _oComandoLocal, NroVendaTextBox.Text.Trim, _drCaixa("COD_USUARIO_SISTEMA").ToString.Trim, Nothing, "", Nothing, False, False)
                End If
                If bAutorizado Then
                    _drPromocao = Nothing
                    ' PesquisaPromocao is called with an empty filter and returns a row or
                    ' Nothing. The label changes only when a row comes back, so an empty result
                    ' leaves the previous label text in place.
                    _drPromocao = FuncoesClass.PesquisaPromocao(String.Empty, _oComandoLocal)
                    If _drPromocao IsNot Nothing Then
                        ' With a client row loaded in TorneRia.publica, the label reads
                        ' "description / NOME_FANTASIA". For example, "PROMO X / LOJA Y". Without
                        ' a client, only the trimmed DSC_PROMOCAO is shown.
                        If TorneRia.publica.oCliDataRow Is Nothing Then
                            PromoLabel.Text = Trim(_drPromocao("DSC_PROMOCAO").ToString)
                        Else
                            PromoLabel.Text = Trim(_drPromocao("DSC_PROMOCAO").ToString) & " / " & Trim(TorneRia.publica.oCliDataRow("NOME_FANTASIA").ToString)
                        End If
                    End If
                End If
                F2Button.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F2Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            If ProdutoTextBox.Enabled Then
                ProdutoTextBox.Focus()
                ProdutoTextBox.Select()
                ProdutoTextBox.SelectAll()
            End If
        End Try
    End Sub

    Private Sub F3Button_Click(sender As Object, e As EventArgs) Handles F3Button.Click
        Dim sCodCliente As String = String.Empty
        Dim dtOrcamento As New DataTable
        ' The global _bPopKeyAll stays raised for the whole handler and is lowered in Finally, so
        ' it resets even when an exception escapes.
        Auxiliares.Publicas._bPopKeyAll = True
        Try
            If F3Button.Visible AndAlso F3Button.Enabled Then
                F3Button.Enabled = False
                ProdutoTextBox.Focus()
                Auxiliar.FechaShowAndNull(_oMsg)
                Dim bTerminal As Boolean = False
                Dim bCarregou As Boolean = False
                ' Work continues only when VerificaAbandono allows leaving the current sale. The
                ' client code is read before FinalizaOrc and LimpaTela1 run, so the quote search
                ' can be limited to that client.
                If CBool(VerificaAbandono()) Then
                    If TorneRia.publica.oCliDataRow IsNot Nothing Then
                        sCodCliente = CStr(TorneRia.publica.oCliDataRow("COD_CLIENTE"))
                    End If
                    FinalizaOrc(True)
                    EncerraTelaCheck(False)
                    LimpaTela1(True, False)
                    Auxiliar.IniciaShow(_oMsg, "Aguarde Verificando Orçamentos !", Me, 0, False)
                    F3Button.Enabled = False
                    _sVenda = "V"
                    ' The terminal flag is true when FLG_TIPO_TERMINAL, trimmed and upper-cased,
                    ' is "S" or "F". For example, " f " counts and "N" does not. The flag is
                    ' passed into the search SQL.
                    bTerminal = _drCaixa("FLG_TIPO_TERMINAL").ToString.Trim.ToUpper = "S" OrElse _drCaixa("FLG_TIPO_TERMINAL").ToString.Trim.ToUpper = "F"
                    _oComandoLocal.CommandText = ComandoClass.PesquisaOrcamento(Almevik.ProPublicas.sCodLoja, sCodCliente, String.Empty, String.Empty, String.Empty, True, String.Empty, bTerminal, True)
                    ' The browser opens only when the read succeeded and returned at least one
                    ' row. Otherwise the "none found" message appears, ending with "para este
                    ' CLIENTE !" when a client code was captured, and a fresh quote is started.
                    If _oAdo.GenericReadSql(dtOrcamento, _oComandoLocal, "TB_ORCAMENTO", Nothing, True) AndAlso dtOrcamento.Rows.Count > 0 Then
                        _oBrowser = New Almevik.Formbrowser
                        _oBrowser._sTipo = "O"
                        _oBrowser._sTitulo = "Vendas não Impressas / Orçamentos"
                        _oBrowser._objData = dtOrcamento
                        If _drCaixa IsNot Nothing Then
                            ' _bNotEcf is true when COD_IMPRESSORA_FISCAL upper-cased is "M" or
                            ' "N". When _drCaixa is Nothing, the browser's own default is kept.
                            _oBrowser._bNotEcf = _drCaixa("COD_IMPRESSORA_FISCAL").ToString.ToUpper = "M" OrElse _drCaixa("COD_IMPRESSORA_FISCAL").ToString.ToUpper = "N"
                        End If
                        ' The browser is shown modally, owned by the wait-message form _oMsg.
                        ' After it closes, its _dtSel holds the rows the user picked.
                        _oBrowser.ShowDialog(_oMsg)
                        dtOrcamento = New DataTable
                        dtOrcamento = _oBrowser._dtSel
                        ' An empty selection falls to the ElseIf below, which starts a new quote
                        ' instead of loading one.
                        If dtOrcamento.Rows.Count > 0 Then
                            FinalizaOrc(True)
                            LimpaTela1(False, False)
                            ' Two or more rows are merged through JuntaOrcamentos only after an
                            ' explicit Yes. Picking 3 rows asks "Confirma a UNIFICAÇÃO de 3 Vendas
                            ' ?" with No as the default. A single row is loaded with PreencheF3.
                            If dtOrcamento.Rows.Count > 1 Then
                                If MessageBox.Show(Me, "Confirma a UNIFICAÇÃO de " & CStr(dtOrcamento.Rows.Count) & " Vendas ? Esta Operação Não Poderá Ser Revertida !", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                                    bCarregou = JuntaOrcamentos(dtOrcamento)
                                Else
                                    bCarregou = False
                                End If
                            Else
                                bCarregou = PreencheF3(dtOrcamento.Rows(0), True, False)
                            End If
                            ' Any load failure, including a declined merge, shows an error,
                            ' finishes the partial quote and clears the screen. IniciaTelaCheck
                            ' then runs only if IniciaOrcamento succeeds.
                            If Not bCarregou Then
                                MessageBox.Show(Me, "Não foi Possível Carregar Vendas não " & vbCrLf & "Impressas / Orçamentos !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
                                FinalizaOrc(True)
                                LimpaTela1(True, False)
                                If IniciaOrcamento() Then
                                    IniciaTelaCheck(True, False)
                                End If
                            End If
                        ElseIf IniciaOrcamento() Then
                            IniciaTelaCheck(True, False)
                        End If
                    Else
                        MessageBox.Show(Me, "Não há Vendas não Impressas / Orçamentos" & IIf(sCodCliente <> String.Empty, " para este CLIENTE !", " !"), "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        If IniciaOrcamento() Then
                            IniciaTelaCheck(True, False)
                        End If
                    End If
                End If
                ' On the normal path the wait form is closed and the button re-enabled here. The
                ' Catch block repeats both steps when an exception occurs.
                Auxiliar.FechaShowAndNull(_oMsg)
                F3Button.Enabled = True
            End If
        Catch ex As Exception
            Auxiliar.FechaShowAndNull(_oMsg)
            MessageBox.Show(Me, "F3Button_Click: " & vbCrLf & ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
            F3Button.Enabled = True
        Finally
            If ProdutoTextBox.Enabled Then
                ProdutoTextBox.Focus()
                ProdutoTextBox.Select()
                ProdutoTextBox.SelectAll()
            End If
            Auxiliares.Publicas._bPopKeyAll = False
        End Try
    End Sub

    Private Sub F4Button_Click(sender As Object, e As EventArgs) Handles F4Button.Click
        Dim bQtd As Boolean
        Dim bLiberado As Boolean
        Dim oLog As New Conexao.FormLogSql
        Try
            ' When _bHabF4 is false, the user may request a FormLogSql login for module 357.
            ' bLiberado becomes true only if the dialog ends with _bF9 unset and the login has
            ' _bTotal, _bMaster or _bAcesso.
            If Not _bHabF4 Then
                If MessageBox.Show(Me, "Digitação de Quantidade Não Permitida para Esse Usuário, Autoriza ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) = DialogResult.Yes Then
                    oLog._iModulo = 357
                    oLog._oConexao = _oComandoLocal.Connection
                    oLog._sCodLoja = Almevik.ProPublicas.sCodLoja
                    oLog._bCaixa = True
                    oLog.ShowDialog(Me)
                    If Not oLog._bF9 Then
                        If oLog._bTotal OrElse oLog._bMaster OrElse oLog._bAcesso Then
                            ' Records the authorizing user, the sale number, the store code, type
                            ' "K" and the cashier's user code on the local connection. The current
                            ' date is formatted through _oData.DToST.
                            Conexao.Util.Registra_Ocor("Usuário " & oLog._drUsuario("COD_USUARIO_SISTEMA") & " Autorizou Quantidade na Venda: " & NroVendaTextBox.Text.Trim & "!", _oData.DToST(Conexao.Util.PegaData(), False), Almevik.ProPublicas.sCodLoja, "K", Almevik.ProPublicas.sCodLoja, _drCaixa("COD_USUARIO_SISTEMA").ToString.Trim, _oComandoLocal.Connection)
                            bLiberado = True
                        Else
                            bLiberado = False
                        End If
                    End If
                End If
            Else
                bLiberado = True
            End If
            ' The Enabled check comes after authorization. QtdTextBox is then enabled or disabled
            ' from bQtd after the call to FuncoesClass.F4Button_Click; bQtd starts out False.
            If bLiberado AndAlso F4Button.Enabled Then
                F4Button.Enabled = False
                FuncoesClass.F4Button_Click(F4Button, bQtd)
                QtdTextBox.Enabled = bQtd
                F4Button.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F4Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            If ProdutoTextBox.Enabled Then
                ProdutoTextBox.Focus()
                ProdutoTextBox.Select()
                ProdutoTextBox.SelectAll()
            End If
        End Try
    End Sub

    Private Sub F5Button_Click(sender As Object, e As EventArgs) Handles F5Button.Click
        Try
            If F5Button.Enabled Then
                F5Button.Enabled = False
                Dim oPosicao As FormPosicaoPix
                Dim bContinua As Boolean = True
                ' If the grid has items, leaving the sale requires AutorizaAbandono and then a Yes
                ' (default No). If the grid is empty, the handler goes straight on.
                If ProdutoDataGridView.Rows.Count > 0 Then
                    If FuncoesClass.AutorizaAbandono(True, Trim(_drCaixa("COD_USUARIO_SISTEMA").ToString), _oComandoLocal, Trim(NroVendaTextBox.Text)) Then
                        If MessageBox.Show(Me, "Abandona Venda ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.No Then
                            bContinua = False
                        End If
                    Else
                        MessageBox.Show(Me, "Usuário Não Tem Permissão Para Abandonar Venda!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        bContinua = False
                    End If
                End If
                If bContinua Then
                    ' The current quote is finished before FormPosicaoPix opens. Afterwards
                    ' _drCaixa is replaced by the row the dialog returns, and every later check
                    ' reads that new row.
                    FinalizaOrc(True)
                    oPosicao = New FormPosicaoPix
                    oPosicao._drUsuario = _drVendedor
                    oPosicao._sCaixa = CStr(_drCaixa("COD_USUARIO_SISTEMA"))
                    oPosicao._bCheck = True
                    oPosicao.ShowDialog(Me)
                    _drCaixa = Nothing
                    _drCaixa = oPosicao._drCaixa
                    ' The connection is reconnected only when its state is Closed. Any other state
                    ' skips the reconnect and goes to InformacoesCaixa.
                    If _oComandoLocal.Connection.state = ConnectionState.Closed AndAlso Not FuncoesClass.ConectarLocal(_oComandoLocal) Then
                        MessageBox.Show(Me, "Conexão Com o Base Local Fechada .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        _bFecha = True
                        Sair()
                    Else
                        InformacoesCaixa()
                        ' The screen is reinitialised only when STS_CAIXA is "A" or "U". Any other
                        ' status sets _bFecha and closes the form through Sair.
                        If _drCaixa("STS_CAIXA") = "A" OrElse _drCaixa("STS_CAIXA") = "U" Then
                            LimpaTela1(True, False)
                            VerificaPaf(True)
                            MyBase.Show()
                            Vias()
                            EncerraTelaCheck(True)
                        Else
                            _bFecha = True
                            Sair()
                        End If
                    End If
                End If
                ' MyBase.Show runs whether or not the user chose to continue.
                MyBase.Show()
                F5Button.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F5Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            If ProdutoTextBox.Enabled Then
                ProdutoTextBox.Focus()
                ProdutoTextBox.Select()
                ProdutoTextBox.SelectAll()
            End If
        End Try
    End Sub

    Private Sub F6Button_Click(sender As Object, e As EventArgs) Handles F6Button.Click
        Try
            If F6Button.Enabled Then
                F6Button.Focus()
                F6Button.Select()
                ' With items on the grid, F6 cancels an item through CancelaItem. With an empty
                ' grid, it finishes the quote and then leaves or enters cancellation mode
                ' depending on _bF6.
                If ProdutoDataGridView.Rows.Count > 0 Then
                    F6Button.Enabled = False
                    CancelaItem()
                    F6Button.Enabled = True
                Else
                    FinalizaOrc(True)
                    If _bF6 Then
                        EncerraTelaCheck(True)
                    Else
                        ' Entering cancellation mode changes the title, lets StatusCamposF6 set
                        ' the fields, and replaces a non-empty sale number with
                        ' FuncoesClass.PegaOrcamento(_sTerminal, "V").
                        Text = "Check-Out - CANCELAMENTO - " & FuncoesClass._sVersao
                        StatusCamposF6()
                        If NroVendaTextBox.Text.Trim <> String.Empty Then
                            NroVendaTextBox.Text = FuncoesClass.PegaOrcamento(_sTerminal, "V")
                        End If
                        ' The Finally block below moves focus to ProdutoTextBox when it is
                        ' enabled. NroVendaTextBox therefore keeps focus only if StatusCamposF6
                        ' leaves the product field disabled.
                        NroVendaTextBox.Select()
                        NroVendaTextBox.SelectAll()
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F6Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            If ProdutoTextBox.Enabled Then
                ProdutoTextBox.Focus()
                ProdutoTextBox.Select()
                ProdutoTextBox.SelectAll()
            End If
        End Try
    End Sub

    Private Sub F7Button_Click(sender As Object, e As EventArgs) Handles F7Button.Click
        Dim bAutorizado As Boolean = False
        Dim oLog As New Conexao.FormLogSql
        Try
            ' Changing the seller requires FLG_ALTERA_VENDEDOR = "S" on the cashier row. Otherwise
            ' the click only refocuses the product field, or the sale number if product entry is
            ' disabled.
            If F7Button.Enabled AndAlso _drCaixa("FLG_ALTERA_VENDEDOR") = "S" Then
                F7Button.Select()
                ' Unlike F2, the module 348 check uses the seller code typed in VendedorTextBox,
                ' not the cashier user.
                bAutorizado = Conexao.Permissao.Autoriza_Modulo_Funcao(348, VendedorTextBox.Text.Trim, Almevik.ProPublicas.sCodLoja, CType(_oComandoLocal.Connection, SqlConnection), False, "", False)
                ' The override follows the same FormLogSql rules as F4, logging "Autorizou Trocar
                ' Vendedor" instead.
                If Not bAutorizado AndAlso MessageBox.Show(Me, "Usuário Não Tem Permissão. Autoriza?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) = DialogResult.Yes Then
                    oLog._iModulo = 348
                    oLog._oConexao = _oComandoLocal.Connection
                    oLog._sCodLoja = Almevik.ProPublicas.sCodLoja
                    oLog._bCaixa = True
                    oLog.ShowDialog(Me)
                    If Not oLog._bF9 Then
                        If oLog._bTotal OrElse oLog._bMaster OrElse oLog._bAcesso Then
                            Conexao.Util.Registra_Ocor("Usuário " & oLog._drUsuario("COD_USUARIO_SISTEMA") & " Autorizou Trocar Vendedor Venda: " & NroVendaTextBox.Text.Trim & "!", _oData.DToST(Conexao.Util.PegaData(), False), Almevik.ProPublicas.sCodLoja, "K", Almevik.ProPublicas.sCodLoja, _drCaixa("COD_USUARIO_SISTEMA").ToString.Trim, _oComandoLocal.Connection)
                            bAutorizado = True
                        End If
                    End If
                End If
                ' Once authorized, product entry is disabled and VendedorTextBox is opened with
                ' its text selected for editing. F7 stays disabled when this handler returns.
                If bAutorizado Then
                    F7Button.Enabled = False
                    ProdutoTextBox.Enabled = False
                    VendedorTextBox.Enabled = True
                    VendedorTextBox.Select()
                    VendedorTextBox.SelectAll()
                ElseIf ProdutoTextBox.Enabled Then
                    ProdutoTextBox.Select()
                    ProdutoTextBox.SelectAll()
                ElseIf NroVendaTextBox.Enabled Then
                    NroVendaTextBox.Select()
                    NroVendaTextBox.SelectAll()
                End If
            ElseIf ProdutoTextBox.Enabled Then
                ProdutoTextBox.Select()
                ProdutoTextBox.SelectAll()
            ElseIf NroVendaTextBox.Enabled Then
                NroVendaTextBox.Select()
                NroVendaTextBox.SelectAll()
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F7Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
End Class
