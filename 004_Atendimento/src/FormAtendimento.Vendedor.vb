' Handles the seller side of the sale screen. It fills the quote structure from the on-screen
' fields and swaps the logged-in seller, taking and releasing usage locks. It also switches the
' toolbar buttons on and off, cancels one grid item through a selection browser, and opens client
' identification. The methods share form state: _drVendedor, _strOrcamento, _strPbmAut,
' _strOrcPbm, the alert _oMsg and the F-key flags. Order matters because AlimentaStructOrcamento
' indexes _drVendedor, so a seller must already be set by AlteraVendedor. CancelaItem changes the
' grid first and then persists the quote through FuncoesClass.AtualizaOrcamento.
Imports System.Data.SqlClient
Imports Entregas
Imports Almevik
Imports Auxiliares
Imports Almevik.ImpressaoClass
Imports TorneRia
Imports System.Drawing.Printing
Imports System.Type
Imports Quitacao
Imports PBM.ClassPBM
Imports ClassAutorizado
Imports Boleto
Imports ImpressoraFiscal
Imports ClassNota
Imports clsTEF
Imports Administracao
Imports ZenreRa
Imports Integracao
Imports GeraPaf
Imports PDVVUF.ClassSAT
Imports ClassPrint
Imports clsBarrasQrCode
Imports clsBalanca
Imports Conexao

Partial Public Class FormAtendimento
    Inherits System.Windows.Forms.Form

#Region "Declarações"

#End Region


    ''' <summary>
    ''' Copies the form's current values into the structure passed by reference. The result is set
    ''' to True at the start. Any failure, such as _drVendedor being Nothing or unparsable text,
    ''' comes out as a rethrown exception whose message begins with the method name, so a caller
    ''' never sees False.
    ''' </summary>
    Private Function AlimentaStructOrcamento(ByRef strOrcamento As Almevik.ClassEstrutura.TB_ORCAMENTOS, sStatus As String) As Boolean
        Try
            AlimentaStructOrcamento = True

            strOrcamento.sNRO_ORCAMENTO = Trim(NroVendaTextBox.Text.Trim())
            strOrcamento.sDTA_ORCAMENTO = _oData.CToST(DataLabel.Text)
            strOrcamento.sCOD_LOJA = Almevik.ProPublicas.sCodLoja
            strOrcamento.sSTS_ORCAMENTO = sStatus
            strOrcamento.sCOD_ATENDENTE = _drVendedor("COD_USUARIO_SISTEMA").ToString()
            ' The terminal code is always written as the literal "000", whatever machine runs the
            ' form.
            strOrcamento.sCOD_TERMINAL = "000"

            ' An empty net-value label is seeded first so that Convert.ToDecimal below has text to
            ' parse. For example, with the label empty and dVLR_ORCAMENTO at 12.5, the label gets
            ' 12.5 formatted to two decimals and that text is read back. A value of 0 or less
            ' gives a formatted zero.
            If LiquidoLabel.Text = String.Empty Then
                If strOrcamento.dVLR_ORCAMENTO > 0 Then
                    LiquidoLabel.Text = objAUX.FormatDec(strOrcamento.dVLR_ORCAMENTO, 2, True)
                Else
                    LiquidoLabel.Text = objAUX.FormatDec("0", 2, True)
                End If
            End If

            ' The label text is parsed with the current culture. Non-numeric text throws, and the
            ' Catch below rethrows it with the method prefix.
            strOrcamento.dVLR_ORCAMENTO = Convert.ToDecimal(LiquidoLabel.Text)

            ' Payment type and change are cleared on every call, so the structure never carries
            ' them over from an earlier fill.
            strOrcamento.sTIP_PAGAMENTO = String.Empty
            strOrcamento.dVLR_TROCO = 0

            ' The comanda field is only overwritten when _sComanda has a value; otherwise the
            ' structure keeps whatever comanda it already held.
            If _sComanda <> String.Empty Then
                strOrcamento.sNRO_COMANDA = _sComanda
            End If
            ' A blank total-discount box counts as 0 percent. Any other text must parse as a
            ' decimal or the method throws.
            If PerDescTotTextBox.Text.Trim() <> String.Empty Then
                strOrcamento.dPER_DESCONTO = Convert.ToDecimal(PerDescTotTextBox.Text.Trim())
            Else
                strOrcamento.dPER_DESCONTO = 0
            End If

            ' A dependent code is recorded only when a client row is present. With no client, both
            ' codes are cleared even if oDepDataRow is set.
            If oCliDataRow IsNot Nothing Then
                strOrcamento.sCOD_CLIENTE = oCliDataRow("COD_CLIENTE").ToString()
                If oDepDataRow IsNot Nothing Then
                    strOrcamento.sCOD_DEPENDENTE = oDepDataRow("COD_CONSUMIDOR") _
                        .ToString()
                Else
                    strOrcamento.sCOD_DEPENDENTE = String.Empty
                End If
            Else
                strOrcamento.sCOD_CLIENTE = String.Empty
                strOrcamento.sCOD_DEPENDENTE = String.Empty
            End If

            ' PBM data is copied only when an authorization number is present and not blank.
            ' _strOrcPbm then mirrors the quote's key fields (number, date, store, PBM,
            ' authorization, card) plus the flags held in _strPbmAut.strDadosPadrao. Without an
            ' authorization, neither the PBM fields of the quote nor _strOrcPbm are touched.
            If _strPbmAut.sNroAutorizacao IsNot Nothing AndAlso _strPbmAut.sNroAutorizacao.ToString().Trim() <> String.Empty Then
                strOrcamento.sCOD_PBM = _strPbmAut.sCodPbm
                strOrcamento.sNRO_AUTORIZACAO = _strPbmAut.sNroAutorizacao
                strOrcamento.sNRO_CARTAO = _strPbmAut.sCartao

                _strOrcPbm.sNRO_ORCAMENTO = strOrcamento.sNRO_ORCAMENTO
                _strOrcPbm.sDTA_ORCAMENTO = strOrcamento.sDTA_ORCAMENTO
                _strOrcPbm.sCOD_LOJA = strOrcamento.sCOD_LOJA
                _strOrcPbm.sCOD_PBM = strOrcamento.sCOD_PBM
                _strOrcPbm.sNRO_AUTORIZACAO = strOrcamento.sNRO_AUTORIZACAO
                _strOrcPbm.sNRO_CARTAO = strOrcamento.sNRO_CARTAO
                _strOrcPbm.sFLG_FIDELIDADE = _strPbmAut.strDadosPadrao.sFLG_FIDELIDADE
                _strOrcPbm.sFLG_PROGRAMA = _strPbmAut.strDadosPadrao.sFLG_PROGRAMA
                _strOrcPbm.sFLG_SENHA = _strPbmAut.strDadosPadrao.sFLG_SENHA
                _strOrcPbm.dQTD_PONTOS = _strPbmAut.strDadosPadrao.dQTD_PONTOS
                _strOrcPbm.sCOD_CONVENIO = _strPbmAut.strDadosPadrao.sCOD_CONVENIO
            End If

        Catch ex As Exception
            Throw New Exception("AlimentaStructOrcamento - " & vbNewLine & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Sets _drVendedor in one of two ways. An empty sVendedor opens the login dialog and, when
    ''' bDadosUso is set, moves the usage lock from the old seller to the new one. A non-empty
    ''' sVendedor looks the user up and checks permission for iModulo. The return value is set in
    ''' Finally: True exactly when _drVendedor ends up not Nothing.
    ''' </summary>
    Private Function AlteraVendedor(ByVal bInicia As Boolean, ByVal iModulo As Integer, ByVal sVendedor As String, ByVal bDadosUso As Boolean) As Boolean
        Dim oAuxLogin As New FormLogSql
        Dim bUso As Boolean = False

        Try

            AlteraVendedor = False

            ' Closes any alert left open by earlier calls before creating a new one, since _oMsg
            ' is shared by the form.
            FechaShow(_oMsg)

            _oMsg = New FrmShowAlert
            _oMsg.lblMSG.Text = "Verificando Usuário"
            _oMsg.Show(Me)
            _oMsg.Refresh()

            If sVendedor = String.Empty Then

                oAuxLogin._sCodLoja = Almevik.ProPublicas.sCodLoja
                oAuxLogin._iModulo = iModulo
                oAuxLogin._bCaixa = True
                oAuxLogin._oConexao = _oComandoLocal.Connection
                oAuxLogin._bVerSenha = False

                ' The alert is closed before the modal login so it does not stay on screen over
                ' the dialog.
                FechaShow(_oMsg)
                oAuxLogin.ShowDialog(Me)

                If Not oAuxLogin._bF9 Then

                    If Not oAuxLogin._drUsuario Is Nothing Then

                        ' When a different seller is already set, that seller's usage record is
                        ' released first and the new user is locked only if the release succeeded.
                        ' Both calls pass the same 560 code.
                        If Not _drVendedor Is Nothing AndAlso _drVendedor("COD_USUARIO_SISTEMA").ToString() <> String.Empty AndAlso _drVendedor("COD_USUARIO_SISTEMA").ToString() <> oAuxLogin._drUsuario("COD_USUARIO_SISTEMA").ToString() Then

                            If bDadosUso Then

                                bUso = Almevik.ProPublicas.DadosUso(_oComandoLocal.Connection, Almevik.ProPublicas.Uso.Libera, _drVendedor("COD_USUARIO_SISTEMA").ToString(), CStr(560), Almevik.ProPublicas.sCodLoja, Auxiliares.Auxiliar.TipoConexao.Local)

                                If bUso Then
                                    bUso = Almevik.ProPublicas.DadosUso(_oComandoLocal.Connection, Almevik.ProPublicas.Uso.Bloqueia, oAuxLogin._drUsuario("COD_USUARIO_SISTEMA").ToString(), CStr(560), Almevik.ProPublicas.sCodLoja, Auxiliares.Auxiliar.TipoConexao.Local)
                                End If

                            Else
                                bUso = True
                            End If

                        Else
                            ' With no current seller, or the same user logging in again, only the
                            ' lock for the new user is taken.
                            If bDadosUso Then
                                bUso = Almevik.ProPublicas.DadosUso(_oComandoLocal.Connection, Almevik.ProPublicas.Uso.Bloqueia, oAuxLogin._drUsuario("COD_USUARIO_SISTEMA").ToString(), CStr(560), Almevik.ProPublicas.sCodLoja, Auxiliares.Auxiliar.TipoConexao.Local)
                            Else
                                bUso = True
                            End If

                        End If

                        ' When the release or lock fails, bUso stays False, _drVendedor keeps its
                        ' previous value and the "logged in another module" message is shown.
                        If bUso Then
                            _drVendedor = Nothing
                            _drVendedor = oAuxLogin._drUsuario

                            ' Access requires both _bAcesso and a non-blank user name. Otherwise
                            ' _drVendedor is cleared, so the method returns False.
                            If oAuxLogin._bAcesso AndAlso Trim(oAuxLogin.UsuarioTextBox.Text) <> String.Empty Then
                                If bDadosUso Then
                                    ' _drVendedor already holds the new user at this point. If
                                    ' marking the user as in use fails, the method still returns
                                    ' True while the seller boxes keep their old text.
                                    If Almevik.ProPublicas.DadosUso(_oComandoLocal.Connection, Almevik.ProPublicas.Uso.Usando, oAuxLogin._drUsuario("COD_USUARIO_SISTEMA").ToString(), CStr(560), Almevik.ProPublicas.sCodLoja, Auxiliares.Auxiliar.TipoConexao.Local) Then

                                        Almevik.ProPublicas.sUser = Trim(oAuxLogin.UsuarioTextBox.Text)

                                        VendedorTextBox.Text = Almevik.ProPublicas.sUser
                                        DscVendedorLabel.Text = _drVendedor("DSC_USUARIO_SISTEMA").ToString()

                                        ' Permission 563 decides _bF7, which is applied to
                                        ' F7Button right away here.
                                        _bF7 = Permissao.Autoriza_Modulo_Funcao(563, Almevik.ProPublicas.sUser, Almevik.ProPublicas.sCodLoja, _oComandoLocal.Connection, False, "", False)

                                        F7Button.Enabled = _bF7

                                    Else

                                        MessageBox.Show(Me, "Não Foi Possível Gravar No Banco de Dados!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                        _bCancelClose = True
                                    End If
                                Else
                                    ' Without usage tracking only _bF7 is updated;
                                    ' F7Button.Enabled picks it up later when AtivaBotoes(True)
                                    ' runs.
                                    Almevik.ProPublicas.sUser = Trim(oAuxLogin.UsuarioTextBox.Text)

                                    VendedorTextBox.Text = Almevik.ProPublicas.sUser
                                    DscVendedorLabel.Text = _drVendedor("DSC_USUARIO_SISTEMA").ToString()

                                    _bF7 = Permissao.Autoriza_Modulo_Funcao(563, Almevik.ProPublicas.sUser, Almevik.ProPublicas.sCodLoja, _oComandoLocal.Connection, False, "", False)
                                End If

                            Else
                                MessageBox.Show(Me, "Usuário Não Autorizado", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                ' _bCancelClose is raised on each refusal path so other code can
                                ' react to the failed change.
                                _bCancelClose = True
                                _drVendedor = Nothing
                            End If

                        Else
                            MessageBox.Show(Me, "Usuário Logado Em Outro Modulo!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            _bCancelClose = True

                        End If

                    End If

                Else

                    ' When the login dialog reports _bF9, the user is asked whether to leave, but
                    ' only while F9Button is disabled. Answering Yes sets _bFecha and calls Sair;
                    ' Finally still runs after Exit Function.
                    If Not F9Button.Enabled Then
                        If MessageBox.Show(Me, "Abandona Módulo de Atendimento ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                            _bFecha = True
                            Sair()
                            Exit Function

                        Else
                            _bCancelClose = True

                        End If

                    Else
                        _bCancelClose = True
                    End If

                End If

            Else
                ' The lookup uses drEmpresa("COD_USUARIO"), not sVendedor; sVendedor only appears
                ' in the refusal message. A user who passes the lookup must also be authorized for
                ' iModulo or _drVendedor is cleared.
                If FuncoesClass.Vendedor(Trim(drEmpresa("COD_USUARIO").ToString), _oComandoLocal, _drVendedor, False, _bF7) Then

                    If Permissao.Autoriza_Modulo_Funcao(iModulo, _drVendedor("COD_USUARIO_SISTEMA").ToString().Trim(), Almevik.ProPublicas.sCodLoja, _oComandoLocal.Connection, False, "", False) Then
                        F7Button.Enabled = _bF7
                        VendedorTextBox.Text = _drVendedor("COD_USUARIO_SISTEMA").ToString().Trim()
                        DscVendedorLabel.Text = _drVendedor("DSC_USUARIO_SISTEMA").ToString().Trim()
                        Almevik.ProPublicas.sUser = _drVendedor("COD_USUARIO_SISTEMA").ToString().Trim

                    Else
                        MessageBox.Show(Me, "Usuário " & sVendedor & " Não Autorizado!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        _drVendedor = Nothing
                    End If

                End If

            End If

            ' Whichever path ran, a seller that is set and bInicia together start a new quote.
            ' Only when IniciaOrcamento succeeds is the seller copied to _drLogon and the quote
            ' screen initialized.
            If Not _drVendedor Is Nothing Then

                If bInicia Then
                    If IniciaOrcamento() Then

                        FechaShow(_oMsg)

                        If Not _drVendedor Is Nothing Then
                            _drLogon = _drVendedor
                        End If

                        IniciaTelaOrcamento(True)

                    End If

                End If
            End If

        Catch ex As Exception
            ' Turns off MDI container mode before rethrowing with the method name prefixed.
            IsMdiContainer = False

            Throw New Exception("AlteraVendedor" & vbNewLine & ex.Message)
        Finally
            ' Computing the result in Finally covers every exit, including the early Exit
            ' Function. DoEvents lets the screen repaint after the alert closes.
            AlteraVendedor = CBool(Not _drVendedor Is Nothing)

            FechaShow(_oMsg)
            Application.DoEvents()

        End Try
    End Function

    ''' <summary>
    ''' Both switches the buttons and restyles them from the flags _bF4, _bF6, _bF7 and _bF8.
    ''' </summary>
    Private Sub AtivaBotoes(ByVal bAtiva As Boolean)
        ' Ativa ou desativa Botoes F2,F4,F5,F8
        Try

            F2Button.Enabled = bAtiva  'Atendente
            F4Button.Enabled = bAtiva  'Quantidade
            F5Button.Enabled = bAtiva  'Cliente
            F6Button.Enabled = bAtiva  'refresh
            F8Button.Enabled = bAtiva  'Desconto
            F10Button.Enabled = bAtiva  'Subtotal
            F11Button.Enabled = bAtiva  'Comanda
            F12Button.Enabled = bAtiva  'teclas rapidas
            EntregaButton.Enabled = bAtiva
            FaltaButton.Enabled = bAtiva
            SubsDetalheButton.Enabled = bAtiva
            ProdutoTextBox.Enabled = bAtiva

            ' Troca and PBM exclude each other: a MediumBlue ForeColor marks the active mode. If
            ' PbmButton is MediumBlue, activation leaves TrocaButton disabled and PbmButton
            ' enabled, and the reverse holds too.
            If bAtiva Then
                TrocaButton.Enabled = (PbmButton.ForeColor <> Color.MediumBlue)

            Else
                TrocaButton.Enabled = bAtiva

            End If

            If bAtiva Then
                PbmButton.Enabled = (TrocaButton.ForeColor <> Color.MediumBlue)

            Else
                PbmButton.Enabled = bAtiva

            End If

            If bAtiva Then

                ' MediumBlue with Popup style marks quantity mode as on, and the same styling is
                ' used for discount mode below.
                If _bF4 Then
                    F4Button.ForeColor = Color.MediumBlue
                    F4Button.FlatStyle = FlatStyle.Popup
                Else
                    F4Button.ForeColor = Color.Black
                    F4Button.FlatStyle = FlatStyle.Standard
                End If

                ' _bF6 is cleared whenever the buttons are re-enabled, so its highlight lasts only
                ' until the next activation.
                If _bF6 Then
                    _bF6 = False
                    F6Button.ForeColor = Color.Black
                    F6Button.FlatStyle = FlatStyle.Standard
                End If


                If _bF8 Then
                    F8Button.ForeColor = Color.MediumBlue
                    F8Button.FlatStyle = FlatStyle.Popup
                Else
                    F8Button.ForeColor = Color.Black
                    F8Button.FlatStyle = FlatStyle.Standard
                End If

                F7Button.Enabled = _bF7

                ' The quantity and discount boxes follow their mode flags. The value box needs
                ' both _bAlteracaoValor and _bF8.
                QtdTextBox.Enabled = _bF4
                PerDescTextBox.Enabled = _bF8
                If Not _bAlteracaoValor Then
                    ValorTextBox.Enabled = False
                Else
                    ValorTextBox.Enabled = _bF8
                End If

            Else
                F7Button.Enabled = False
                QtdTextBox.Enabled = False
                PerDescTextBox.Enabled = False
                ValorTextBox.Enabled = False

            End If

            ' _bF10 mirrors the activation state for use outside this method.
            _bF10 = bAtiva

        Catch ex As Exception
            ' Errors are shown to the user and not rethrown, so callers continue afterwards.
            MessageBox.Show(Me, ex.Message, "Erro AtivaBotoes", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Private Sub AtivaCampos(ByVal bAtiva As Boolean)
        Try

            ' The sale-number box is editable exactly when product entry is not.
            NroVendaTextBox.Enabled = Not bAtiva
            ProdutoTextBox.Enabled = bAtiva
            VlrSubTotalLabel.Enabled = bAtiva

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro AtivaCampos", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub CancelaItem()
        Dim bAutoriza As Boolean
        Dim drRow As DataRow = Nothing
        Dim drAutorizador As DataRow
        Dim bFuncAut As Boolean = False
        Dim bExterno As Boolean = False

        Try

            ' Permission 569 is checked first. Because of AndAlso, the override prompt appears
            ' only when it is missing, and a Yes asks FuncoesClass.Autoriza for authorization with
            ' code 345.
            bAutoriza = Permissao.Autoriza_Modulo_Funcao(569, Almevik.ProPublicas.sUser, Almevik.ProPublicas.sCodLoja, _oComandoLocal.Connection, False, "", False)

            If Not bAutoriza AndAlso MessageBox.Show(Me, "Usuário Não Autorizado a Efetuar Cancelamento de Item ." & vbNewLine & "Autoriza?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then

                bAutoriza = FuncoesClass.Autoriza(345, False, _oComandoLocal, NroVendaTextBox.Text.Trim(), String.Empty, drAutorizador, "", Nothing, bFuncAut, bExterno)

            End If

            If bAutoriza Then

                _oBrowser = New Almevik.Formbrowser
                _oBrowser._sTitulo = "Exclusão"
                _oBrowser._sTipo = "C"

                ' The browser table takes grid cells by index: 23, 2, 3, 14, 12, 30, 32 and 0.
                ' Only rows whose cell 14 is non-empty and above zero, and whose cell 7 is not "C"
                ' in any case, are listed.
                With _oBrowser._objData
                    .Columns.Add("IDE_SEQFIS")
                    .Columns.Add("COD_PRODUTO")
                    .Columns.Add("DSC_PRODUTO")
                    .Columns.Add("QTD_PEDIDO")
                    .Columns.Add("VALOR_VENDA")
                    .Columns.Add("VLR_TOTAL_FINAL")
                    .Columns.Add("COD_PBM")
                    .Columns.Add("NRO_SEQ")

                    For i As Integer = 0 To ProdutoDataGridView.Rows.Count - 1
                        With ProdutoDataGridView.Rows(i)
                            If .Cells(14).Value.ToString() <> String.Empty AndAlso .Cells(14).Value > 0 AndAlso .Cells(7).Value.ToString().ToUpper() <> "C" Then

                                _oBrowser._objData.Rows.Add(ProdutoDataGridView.Rows(i).Cells(23).Value, ProdutoDataGridView.Rows(i).Cells(2).Value, _
                                                            ProdutoDataGridView.Rows(i).Cells(3).Value, ProdutoDataGridView.Rows(i).Cells(14).Value,
                                                            ProdutoDataGridView.Rows(i).Cells(12).Value, ProdutoDataGridView.Rows(i).Cells(30).Value,
                                                            ProdutoDataGridView.Rows(i).Cells(32).Value, ProdutoDataGridView.Rows(i).Cells(0).Value)
                            End If

                        End With
                    Next

                End With

                ' With no eligible rows, the browser is not shown and no message appears.
                If _oBrowser._objData.Rows.Count > 0 Then

                    _oBrowser.ShowDialog(Me)

                    ' Only the first selected row is used, even if the browser returns several.
                    If _oBrowser._dtSel.Rows.Count > 0 Then
                        drRow = _oBrowser._dtSel.Rows(0)
                    End If

                    If Not drRow Is Nothing Then


                        If MessageBox.Show(Me, "Confirma Cancelamento do Item:" & vbNewLine & drRow("DSC_PRODUTO") & " ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then

                            ' Removo item do Grid
                            For i As Integer = 0 To ProdutoDataGridView.Rows.Count - 1
                                With ProdutoDataGridView.Rows(i)
                                    ' A grid row matches when both cell 23 and the product code
                                    ' equal the selection. The items label drops by that row's
                                    ' quantity: 5 items minus a quantity of 2 leaves 3.
                                    If .Cells(23).Value = drRow("IDE_SEQFIS") AndAlso .Cells(2).Value = drRow("COD_PRODUTO") Then
                                        ItensLabel.Text = Convert.ToInt32(objAUX.FormatDec(CStr(ItensLabel.Text - .Cells(14).Value), 0, True))

                                        FuncoesClass.SizeGridCancel(Me.ProdutoDataGridView, i)
                                        FuncoesClass.LimpaReceita(i, Me.ProdutoDataGridView)
                                        VerificaGrid(False, False, False)
                                        ' Exit For ensures only the first matching row is
                                        ' processed by the three calls above.
                                        Exit For

                                    End If
                                End With
                            Next

                            ' The quote is persisted after the grid change, passing -1, the
                            ' current comanda and True.
                            FuncoesClass.AtualizaOrcamento(ProdutoDataGridView, _strOrcamento, _strItensOrc, _strItensRec, _oComandoLocal, _strPbmAut, _strOrcPbm, -1, _sComanda, "", True)

                        End If

                    End If

                End If
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro CancelaItem", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub


    ''' <summary>
    ''' Hides this form while the client identification form runs modally and maximized, passing
    ''' _sOnline in and reading it back. sChamada is handed to that form, and "I" also triggers the
    ''' F9 action on exit.
    ''' </summary>
    Private Sub Cliente(Optional sChamada As String = "")

        Try
            _oIdeCliente = New Identificacao.FormCli010()
            ' A fresh delivery structure is created on every call, discarding any earlier one.
            _strEntrega = New Almevik.ClassEstrutura.TB_ENTREGAS()
            _oIdeCliente._sChamada = sChamada

            ' If the local connection cannot be opened, the module is closed through Sair instead
            ' of showing the client form.
            If Not FuncoesClass.ConectarLocal(_oComandoLocal) Then
                MessageBox.Show(Me, "Conexão Com o Base Local Fechada .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                _bFecha = True
                Sair()
                Exit Sub
            Else
                Me.Hide()
                _oIdeCliente.WindowState = FormWindowState.Maximized
                _oIdeCliente._sOnline = _sOnline
                _oIdeCliente.ShowDialog(Me)
                _sOnline = _oIdeCliente._sOnline
                Me.Visible = True

                ' Only when the identification form sets _bSair and the call was "I" does the form
                ' run the same handler as an F9 click.
                If _oIdeCliente._bSair AndAlso sChamada = "I" Then
                    F9Button_Click(New Object(), New EventArgs())
                End If

                ' F5 stays enabled only while no client row is held.
                F5Button.Enabled = (oCliDataRow Is Nothing)
                MyBase.Show()

                ' The promotion label shows _drPromocao's description, or is cleared when there is
                ' none.
                If _drPromocao IsNot Nothing Then
                    PromoLabel.Text = Trim(_drPromocao("DSC_PROMOCAO").ToString())
                Else
                    PromoLabel.Text = String.Empty
                End If


                DadosCliente()
            End If


        Catch ex As Exception
            ' Errors are shown to the user and not rethrown.
            MessageBox.Show(Me, ex.Message, "Erro Cliente", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try
    End Sub

End Class
