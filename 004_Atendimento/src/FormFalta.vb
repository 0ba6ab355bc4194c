' Records either a shortage ("Falta") or a customer order ("Encomenda") of a quantity of one
' product for the current store. On load the shared command _oCmdIxrovel is connected to the local
' database. Pressing Enter in the product box runs PesquisaProduto, which may reactivate an
' excluded product or, when it is not found, import it from a remote base through
' ProdutoBaseSeven, with Autoriza asking for a manager login when needed. A successful lookup sets
' _sCodProd and enables F12. F12Button_Click then checks the fields, asks for confirmation, runs
' the save on _oCmdIxrovel and closes the form. The caller must set the public fields before
' showing the form.
Imports Auxiliares
Imports Almevik

Public Class FormFalta

    ''' <summary>
    ''' Product row returned by the lookup, read back after PsqProduto runs. It is Nothing whenever
    ''' no usable product was found, and the Enter handler reads COD_PRODUTO and DSC_PRODUTO from
    ''' it.
    ''' </summary>
    Private _drProd As DataRow = Nothing
    Private _oAdo As New Conexao.ADOSeven.GenericSql
    ''' <summary>
    ''' Connected in Load by ConectarLocal and reused for the lookup, the reactivation, the local
    ''' inserts of an import and the final save. Each use overwrites CommandText, so no method may
    ''' rely on text left by another.
    ''' </summary>
    Private _oCmdIxrovel As New Conexao.GenericCommand
    ''' <summary>
    ''' Wait popup shown during a lookup; PesquisaProduto makes a new one on each call and closes it
    ''' in its Finally block.
    ''' </summary>
    Private _oMsg As New FrmShowAlert
    ''' <summary>
    ''' Code of the confirmed product. It is cleared on every Enter in the product box and set only
    ''' after a successful lookup; VerificaCampos refuses a blank value.
    ''' </summary>
    Private _sCodProd As String
    Private _oSelecao As ProPublicas.PadraoSelecao
    ''' <summary>
    ''' Set by the caller before the form is shown. When False, Load hides both radio buttons, so
    ''' the form stays in the Falta mode that LimpaTela selects.
    ''' </summary>
    Public _bEncomenda As Boolean = False
    Public _sDep As String
    ''' <summary>
    ''' Needed only for Encomenda; F12 refuses to save an order while this is Nothing.
    ''' </summary>
    Public _drCliente As DataRow
    ''' <summary>
    ''' Its MASTER column is read when a product is not found and a remote IP is configured, so the
    ''' caller must fill it before that path can run.
    ''' </summary>
    Public _drUsuario As DataRow

    ''' <summary>
    ''' The observation box is usable only for orders. Clearing it on every toggle stops text typed
    ''' for an order from being saved with a Falta. LimpaTela also fires this handler when it sets
    ''' the buttons.
    ''' </summary>
    Private Sub EncomendaRadioButton_CheckedChanged(sender As Object, e As EventArgs) Handles EncomendaRadioButton.CheckedChanged
        Try

            ObsTextBox.Enabled = EncomendaRadioButton.Checked
            ObsTextBox.Text = String.Empty

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro EncomendaRadioButton_CheckedChanged", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Closes without saving. Esc and F9 reach this handler through FormFalta_KeyDown.
    ''' </summary>
    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        Try
            Me.Close()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Saves the record shown on screen. Enter in the quantity or observation box and the F12 key
    ''' call this handler directly, not through a button click.
    ''' </summary>
    Private Sub F12Button_Click(sender As Object, e As EventArgs) Handles F12Button.Click

        Dim sMsg As New String(String.Empty)
        Dim dQtd As Decimal
        Dim sCliente As New String(String.Empty)

        Try

            ' The button's Enabled flag guards against re-entry: it is off until a product is
            ' found and is switched off during a save. Each exit path turns it back on, except a
            ' successful save, which closes the form.
            If F12Button.Enabled Then

                F12Button.Enabled = False

                If Not VerificaCampos() Then
                    F12Button.Enabled = True
                    Exit Sub
                End If

                ' In Falta mode sCliente stays an empty string, so @CODCLIENTE is sent empty
                ' rather than null.
                If FaltaRadioButton.Checked Then
                    sMsg = "Falta"
                Else

                    sMsg = "Encomenda"

                    If _drCliente Is Nothing Then
                        MessageBox.Show(Me, "Para Gravar uma Encomenda é Necessário Identificar um Cliente!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        F12Button.Enabled = True
                        Exit Sub
                    Else
                        ' COD_CLIENTE is converted implicitly to String.
                        sCliente = _drCliente("COD_CLIENTE")
                    End If

                End If

                ' Answering No leaves the form open with its data and re-enables the button
                ' further down.
                If MessageBox.Show(Me, "Grava " & sMsg & " de " & Trim(QuantidadeTextBox.Text) & " Para o Item " & Trim(ProdutoTextBox.Text) & "?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then

                    ' The text has already been formatted by FormatDec and is parsed with the
                    ' current culture. Text that is not a number throws into the Catch block,
                    ' which re-enables the button.
                    dQtd = Convert.ToDecimal(QuantidadeTextBox.Text)

                    ' Both possible command texts use this single parameter set. Clear stops a
                    ' retry after a failed save from adding the parameters twice.
                    With _oCmdIxrovel.Parameters

                        .Clear()

                        .AddWithValue("@CODLOJA", ProPublicas.sCodLoja)
                        .AddWithValue("@CODPRODUTO", _sCodProd)
                        .AddWithValue("@CODCLIENTE", sCliente)
                        .AddWithValue("@CODDEPENDENTE", IIf(_sDep Is Nothing, DBNull.Value, _sDep))
                        .AddWithValue("@CODUSUARIO", ProPublicas.sUser)
                        .AddWithValue("@DSCOBSERVACAO", ObsTextBox.Text.Trim.ToUpper)
                        ' The emission date and the order date both take the company's
                        ' DTA_FATURAMENTO rather than the system clock.
                        .AddWithValue("@DTAEMISSAO", Publicas.drEmpresa("DTA_FATURAMENTO"))
                        .AddWithValue("@DTAENCOMENDA", Publicas.drEmpresa("DTA_FATURAMENTO"))
                        .AddWithValue("@DTAENTREGA", DBNull.Value)
                        .AddWithValue("@DTAPREVISTO", DBNull.Value)
                        .AddWithValue("@NROPEDIDO", DBNull.Value)
                        .AddWithValue("@NROVENDA", DBNull.Value)
                        ' The ordered and attended quantities both get the typed amount, the
                        ' delivered quantity is 0 and the status is "A".
                        .AddWithValue("@QTDENCOMENDA", dQtd)
                        .AddWithValue("@QTDATENDIDO", dQtd)
                        .AddWithValue("@QTDENTREGA", 0)
                        .AddWithValue("@STSENCOMENDA", "A")
                        .AddWithValue("@VLRVENDA", DBNull.Value)

                    End With

                    ' When VerBancos is True, an order uses UpdateEncomenda and a Falta uses
                    ' UpdateFalta, which is built from the store, product and quantity values.
                    ' When VerBancos is False, both modes use UpdateEncomenda with the parameters
                    ' above.
                    If ProPublicas.VerBancos Then
                        If EncomendaRadioButton.Checked Then
                            _oCmdIxrovel.CommandText = ComandoClass.UpdateEncomenda
                        Else
                            _oCmdIxrovel.CommandText = ComandoClass.UpdateFalta(ProPublicas.sCodLoja, _sCodProd, dQtd)
                        End If
                    Else
                        _oCmdIxrovel.CommandText = ComandoClass.UpdateEncomenda
                    End If

                    ' On failure the form stays open with its fields intact so the user can retry.
                    If Not _oAdo.GenericExecSqlNonQuery(_oCmdIxrovel, False, False, True, True) Then
                        MessageBox.Show(Me, "Erro ao Grava Informações.", "Alerta", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        F12Button.Enabled = True
                        Exit Sub
                    End If

                    ' Closing the form is the only outcome of a successful save; no result value
                    ' is set for the caller.
                    Me.Close()

                End If

                F12Button.Enabled = True

            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            F12Button.Enabled = True
        End Try

    End Sub

    ''' <summary>
    ''' Opens the login dialog for module 369 on the same connection as _oCmdIxrovel. It returns
    ''' True only when the dialog was not left with F9, one of _bMaster, _bTotal or _bAcesso is set,
    ''' and a user name was typed.
    ''' </summary>
    Private Function Autoriza() As Boolean

        Dim frm As New Conexao.FormLogSql

        Try

            ' Starts as False so that every path not reaching the success branch returns False.
            Autoriza = False

            'Sistema pede a senha do gerente
            With frm
                ._sCodLoja = ProPublicas.sCodLoja
                ._iModulo = 369
                ._bCaixa = True
                ._oConexao = _oCmdIxrovel.Connection
                .ShowDialog(Me)
            End With

            If Not frm._bF9 Then
                If frm._bMaster OrElse frm._bTotal OrElse frm._bAcesso Then
                    If frm.UsuarioTextBox.Text <> String.Empty Then
                        Autoriza = True
                        Exit Function
                    End If
                End If
            End If

            ' Leaving with F9, or leaving with a blank user name, returns quietly. The refusal
            ' message appears only when a name was typed but _bAcesso is not set.
            If Not frm._bF9 AndAlso Not frm._bAcesso AndAlso Trim(frm.UsuarioTextBox.Text) <> String.Empty Then
                MessageBox.Show("Usuário Não Autorizado", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Autoriza", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Autoriza = False
        End Try

    End Function

    ''' <summary>
    ''' If the local connection fails the form closes at once, and the screen defaults are never
    ''' applied.
    ''' </summary>
    Private Sub FormFalta_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try

            If Not FuncoesClass.ConectarLocal(_oCmdIxrovel) Then
                MessageBox.Show(Me, "Não Foi Possível Conectar no Banco Local .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Me.Close()
                Exit Sub
            End If

            LimpaTela()

            If Not _bEncomenda Then
                FaltaRadioButton.Visible = False
                EncomendaRadioButton.Visible = False
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormFalta_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Looks up the typed product and returns True when _drProd holds a usable row. The result
    ''' starts as True, so a product found active returns True with no further steps. Every failure
    ''' clears _drProd and returns focus to the product box.
    ''' </summary>
    Private Function PesquisaProduto() As Boolean

        Dim bPsq As Boolean = False
        Dim oCmd As New Conexao.GenericCommand
        Dim server As New Conexao.Util.Server

        Try

            PesquisaProduto = True

            ' Cleared so that only what PsqProduto leaves in _drProd decides the outcome.
            _drProd = Nothing

            _oMsg = New FrmShowAlert
            _oMsg.lblMSG.Text = "Consultando a Base. . ."
            _oMsg.Show(Me)
            _oMsg.lblMSG.Refresh()
            _oMsg.Refresh()

            ' Searches by the trimmed text of the product box. The result is read from _drProd
            ' right after the call.
            AlmeVik.ProPublicas.PsqProduto(Trim(ProdutoTextBox.Text), String.Empty, True, _oSelecao, _drProd, _oCmdIxrovel, ProPublicas.sCodLoja, False, False, True, False, False, False, False, "", "P")

            If _drProd Is Nothing Then

                PesquisaProduto = False

                ' An empty NRO_IP means there is no remote base to try, so the user only sees the
                ' not-found message.
                If Trim(Publicas.drEmpresa("NRO_IP").ToString) = String.Empty Then
                    MessageBox.Show(Me, "Produto Não Localizado No Cadastro De Ativo/Excluído .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else

                    ' Sets bPsq from module 360 unless the user is not master and has module 369,
                    ' in which case bPsq stays False. For example, a master user with 360 gets
                    ' True, while a non-master user with 369 gets False and is asked to authorize
                    ' below.
                    If Not ((_drUsuario.Item("MASTER").ToString.ToUpper <> "S") AndAlso Conexao.Permissao.Autoriza_Modulo_Funcao(369, ProPublicas.sUser, ProPublicas.sCodLoja, _oCmdIxrovel.Connection, False, "", False)) Then
                        bPsq = Conexao.Permissao.Autoriza_Modulo_Funcao(360, ProPublicas.sUser, ProPublicas.sCodLoja, _oCmdIxrovel.Connection, False, "", False)
                    End If

                    ' Only FLG_FISCAL "B" offers the remote search. With any other value the
                    ' method returns False and shows no message on this path.
                    If Publicas.drEmpresa("FLG_FISCAL").ToString = "B" Then

                        ' No is the default button, so pressing Enter again does not start an
                        ' import.
                        If MessageBox.Show(Me, "Produto Não Localizado No Cadastro De Ativo/Excluído ." & vbCrLf & "Pesquisa Base RalraRo ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then

                            ' Without permission the user can request a manager login; declining
                            ' leaves bPsq False and nothing is imported.
                            If Not bPsq Then
                                If MessageBox.Show(Me, "Usuário Não Autorizado a Executar a Função ." & vbCrLf & "Autoriza?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                                    bPsq = Autoriza()
                                End If
                            End If

                            If bPsq Then
                                ' The import's result becomes this method's result. On success the
                                ' import has already reloaded _drProd.
                                PesquisaProduto = ProdutoBaseSeven()
                            End If

                        End If

                    End If

                End If

            Else

                ' For a product with status "E", declining reactivation leaves the result True,
                ' and the product is used as found.
                If _drProd("STATUS_PRODUTO").ToString.Trim = "E" Then

                    If MessageBox.Show(Me, "Produto Excluído . " & vbCrLf & "Ativa ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then

                        ' The local reactivation is always prepared on the shared command.
                        _oCmdIxrovel.CommandText = AlmeVik.StringConexao.AtivaProduto(_drProd("COD_PRODUTO"), ProPublicas.sCodLoja)

                        ' If the online connection cannot be opened, only the local reactivation
                        ' runs, and the result depends only on it.
                        If Not AlmeVik.ProPublicas.VerDadosInicial(Me, server, oCmd.Connection, False, False, ProPublicas.sCodLoja, False, False, False, Auxiliar.TipoConexao.Online, False) Then
                            MessageBox.Show(Me, "Não Foi Possível Conectar no Banco Online ." & vbCrLf & "Necessário Verificar Cadastro do Produto . ", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            PesquisaProduto = _oAdo.GenericExecSqlNonQuery(_oCmdIxrovel, False, False, True, True)
                        Else
                            oCmd.CommandText = AlmeVik.StringConexao.AtivaProduto(_drProd("COD_PRODUTO"), ProPublicas.sCodLoja)
                            ' AndAlso runs the online reactivation only when the local one
                            ' succeeded.
                            PesquisaProduto = _oAdo.GenericExecSqlNonQuery(_oCmdIxrovel, False, False, True, True) AndAlso _oAdo.GenericExecSqlNonQuery(oCmd, False, False, True, True)
                        End If

                    End If

                End If

            End If

            ' Clearing _drProd here stops the Enter handler from reading a row left by an earlier
            ' search.
            If Not PesquisaProduto Then
                ProdutoTextBox.Select()
                _drProd = Nothing
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro PesquisaProduto", MessageBoxButtons.OK, MessageBoxIcon.Error)
            PesquisaProduto = False
            _drProd = Nothing
        Finally
            ' Runs on every path, exceptions included, so the wait popup never stays open.
            Auxiliar.FechaShow(_oMsg)
        End Try

    End Function

    ''' <summary>
    ''' Imports a product from the remote SQL Server named in the company row. It writes the fiscal
    ''' operations, the basic product row and one stock row per store to the online base, then the
    ''' basic row and the current store's stock row to the local base. It then reloads _drProd. It
    ''' returns True only when both scripts succeed and the reload finds the product.
    ''' </summary>
    Private Function ProdutoBaseSeven() As Boolean

        Dim bOpen As Boolean = False
        Dim oCmd As New Conexao.GenericCommand
        Dim oCmdPrd As New Conexao.GenericCommand
        Dim frm As New Formbrowser
        Dim dtExist As New DataTable
        Dim dtLoja As New DataTable
        Dim dtPai As New DataTable
        Dim dtSel As New DataTable
        Dim server As New Conexao.Util.Server
        Dim sClass As New String(String.Empty)
        Dim sInOperacao As New String(String.Empty)
        Dim sInPrd As New String(String.Empty)
        Dim cofins As ClassEstrutura.TB_COFINS
        Dim mva As ClassEstrutura.TB_MVA
        Dim origem As ClassEstrutura.TB_ORIGEM
        Dim pis As ClassEstrutura.TB_PIS
        Dim regime As ClassEstrutura.TB_REGIME
        Dim situacao As ClassEstrutura.TB_SITUACAO
        Dim operacao As New ClassEstrutura.TB_OPERACAO_FISCAL

        Try

            ProdutoBaseSeven = False

            ' Host, user, password and database all come from the company row. The port is fixed
            ' at 1433 and 60 is passed as the connection setting that follows the database name.
            bOpen = _oAdo.GenericConnect(oCmd.Connection, Publicas.drEmpresa("NRO_IP").ToString, 1433, Publicas.drEmpresa("DSC_USUARIO").ToString, _
                                         Publicas.drEmpresa("PWD_BANCO").ToString, Publicas.drEmpresa("DSC_BANCO").ToString, 60, True)

            If Not bOpen Then
                MessageBox.Show(Me, "Não Foi Possível Acessa Base de Produtos RalraRo .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Function
            End If

            oCmd.CommandText = AlmeVik.StringConexao.PesquisaPrdSeven(Trim(ProdutoTextBox.Text), String.Empty)

            ' A failed read or an empty result falls to the "not found" message at the end.
            If _oAdo.GenericReadSql(dtPai, oCmd, "TB_PRODUTOS", Nothing, True) AndAlso dtPai.Rows.Count > 0 Then

                ' With several matches the user picks one in the browser form, and its _dtSel
                ' becomes the selection. Picking nothing leaves dtSel empty, so nothing is
                ' imported and no message is shown.
                If dtPai.Rows.Count > 1 Then

                    frm._sTipo = "D"
                    frm._sTitulo = "Produto Base RalraRo"
                    frm._objData = dtPai
                    frm.ShowDialog(Me)
                    dtSel = frm._dtSel

                ElseIf dtPai.Rows.Count = 1 Then
                    dtSel = dtPai
                End If

                ' Only the first selected row is imported.
                If dtSel.Rows.Count > 0 AndAlso MessageBox.Show(Me, "Cadastra Produto  ?" & vbCrLf & dtSel.Rows(0).Item("COD_PRODUTO") & " - " & dtSel.Rows(0).Item("DSC_PRODUTO"), "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then

                    ' oCmdPrd is new here, so its connection is normally closed. If it were open,
                    ' bOpen would keep its True value from the remote connection.
                    If oCmdPrd.Connection.state = ConnectionState.Closed Then
                        bOpen = AlmeVik.ProPublicas.VerDadosInicial(Me, server, oCmdPrd.Connection, False, False, ProPublicas.sCodLoja, False, False, False, Auxiliar.TipoConexao.Online, False)
                    End If

                    If bOpen Then

                        dtExist = New DataTable
                        ' Checks the online base for the code first, so an existing product is
                        ' only reported and never inserted twice.
                        oCmdPrd.CommandText = AlmeVik.StringConexao.SelectProduto(dtSel.Rows(0).Item("COD_PRODUTO"))

                        ' If this read fails, the import continues as if the product did not
                        ' exist.
                        If _oAdo.GenericReadSql(dtExist, oCmdPrd, "TB_PRODUTO_BASICO", Nothing, True) Then
                            If dtExist.Rows.Count > 0 Then
                                MessageBox.Show(Me, "Produto Já Cadastrado ." & vbCrLf & dtExist.Rows(0).Item("COD_PRODUTO") & " - " & dtExist.Rows(0).Item("DSC_PRODUTO"), "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                Exit Function
                            End If
                        End If

                        ' Regime and UF are required because DadosPrdSeven filters the remote
                        ' fiscal data by both.
                        If Publicas.drEmpresa("COD_REGIME").ToString.Trim = String.Empty OrElse Publicas.drEmpresa("UF").ToString.Trim = String.Empty Then
                            MessageBox.Show(Me, "Verifique Dados da Empresa Uf e\ou Regime .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            Exit Function
                        End If

                        dtPai = New DataTable
                        ' dtPai now holds one row per fiscal operation. The first row also
                        ' supplies the product's code and descriptions.
                        oCmd.CommandText = AlmeVik.StringConexao.DadosPrdSeven(dtSel.Rows(0).Item("COD_PRODUTO"), Publicas.drEmpresa("COD_REGIME").trim, Publicas.drEmpresa("UF").trim)

                        If _oAdo.GenericReadSql(dtPai, oCmd, "TB_PRODUTO", Nothing, True) AndAlso dtPai.Rows.Count > 0 Then

                            ' The CODIGO read here is combined with the remote DSC_CLASSIFICACAO
                            ' to find the classification code. The import goes on only if that
                            ' code is not blank.
                            oCmdPrd.CommandText = AlmeVik.StringConexao.CodClassfis

                            If _oAdo.GenericReadSql(dtExist, oCmdPrd, "TB_PRODUTO", Nothing, True) AndAlso dtExist.Rows.Count > 0 Then

                                sClass = dtExist.Rows(0).Item("CODIGO").TRIM

                                dtExist = New DataTable

                                oCmdPrd.CommandText = AlmeVik.StringConexao.SelectCodClassificacao(sClass, Trim(dtPai.Rows(0).Item("DSC_CLASSIFICACAO").ToString))

                                If _oAdo.GenericReadSql(dtExist, oCmdPrd, "TB_PRODUTO", Nothing, True) AndAlso dtExist.Rows.Count > 0 AndAlso Trim(dtExist.Rows(0).Item("CODIGO").ToString) <> String.Empty Then

                                    sClass = Trim(dtExist.Rows(0).Item("CODIGO").ToString)

                                    oCmdPrd.CommandText = String.Empty

                                    ' Builds one insert script per fiscal row. Each tax struct is
                                    ' new for each row and is filled only when its code column is
                                    ' not blank, so a blank code leaves that struct at its
                                    ' defaults.
                                    For i = 0 To dtPai.Rows.Count - 1

                                        With dtPai.Rows(i)

                                            operacao = New ClassEstrutura.TB_OPERACAO_FISCAL

                                            cofins = New ClassEstrutura.TB_COFINS
                                            If .Item("COD_COFINS").ToString.Trim <> String.Empty Then
                                                cofins.sCOD_COFINS = .Item("COD_COFINS").ToString.Trim
                                                cofins.sFLAG_COFINS = .Item("FLG_OPERACAO").ToString.Trim
                                                cofins.dPER_COFINS = .Item("PER_COFINS")
                                            End If

                                            mva = New ClassEstrutura.TB_MVA
                                            If .Item("COD_MVA").ToString.Trim <> String.Empty Then
                                                mva.sCOD_LOJA = ProPublicas.sCodLoja
                                                mva.sCOD_MVA = .Item("COD_MVA").ToString.Trim
                                                mva.sDSC_MVA = .Item("DSC_MVA").ToString.Trim
                                                mva.dPER_ESTADUAL = .Item("PER_ESTADUAL")
                                                mva.dPER_INTER_ESTADUAL = .Item("PER_INTER_ESTADUAL")
                                            End If

                                            origem = New ClassEstrutura.TB_ORIGEM
                                            If .Item("COD_ORIGEM").ToString.Trim <> String.Empty Then
                                                origem.sCOD_ORIGEM = .Item("COD_ORIGEM").ToString.Trim
                                                origem.sDSC_ORIGEM = .Item("DSC_ORIGEM").ToString.Trim
                                            End If

                                            pis = New ClassEstrutura.TB_PIS
                                            If .Item("COD_PIS").ToString.Trim <> String.Empty Then
                                                pis.sCOD_PIS = .Item("COD_PIS").ToString.Trim
                                                pis.sFLAG_PIS = .Item("FLG_OPERACAO").ToString.Trim
                                                pis.dPER_PIS = .Item("PER_PIS")
                                            End If

                                            regime = New ClassEstrutura.TB_REGIME
                                            If .Item("COD_REGIME").ToString.Trim <> String.Empty Then
                                                regime.sCOD_REGIME = .Item("COD_REGIME").ToString.Trim
                                                regime.sDSC_REGIME = .Item("DSC_REGIME").ToString.Trim
                                            End If

                                            situacao = New ClassEstrutura.TB_SITUACAO
                                            If .Item("COD_SITUACAO").ToString.Trim <> String.Empty Then
                                                situacao.sCOD_SITUACAO = .Item("COD_SITUACAO").ToString.Trim
                                                situacao.sDSC_SITUACAO = .Item("DSC_SITUACAO").ToString.Trim
                                            End If

                                            operacao.sCOD_CLASSIFICACAO = sClass
                                            operacao.sCOD_COFINS = cofins.sCOD_COFINS
                                            operacao.sCOD_LOJA = ProPublicas.sCodLoja
                                            operacao.sCOD_MVA = mva.sCOD_MVA
                                            operacao.sCOD_ORIGEM = origem.sCOD_ORIGEM
                                            operacao.sCOD_PIS = pis.sCOD_PIS
                                            operacao.sCOD_SITUACAO = situacao.sCOD_SITUACAO
                                            operacao.sCOD_TRIBUTACAO = .Item("COD_TRIBUTACAO").ToString.Trim

                                            ' FLG_OPERACAO "E" gives COMPRA with CGCPF "S" and
                                            ' type "B"; any other value gives VENDA with "N" and
                                            ' "V".
                                            If .Item("FLG_OPERACAO").ToString.Trim = "E" Then
                                                operacao.sDSC_OPERACAO = "COMPRA"
                                                operacao.sFLG_CGCPF = "S"
                                                operacao.sFLG_TIPO_OPERACAO = "B"
                                            Else
                                                operacao.sDSC_OPERACAO = "VENDA"
                                                operacao.sFLG_CGCPF = "N"
                                                operacao.sFLG_TIPO_OPERACAO = "V"
                                            End If

                                            operacao.sFLG_COFINS = .Item("FLG_OPERACAO").ToString.Trim
                                            operacao.sFLG_DEFAULT = "N"

                                            ' A row whose UF matches the company's UF is marked
                                            ' "D", and any other row "F".
                                            If Publicas.drEmpresa("UF").TRIM = .Item("UF").ToString.Trim Then
                                                operacao.sFLG_ESTADO = "D"
                                            Else
                                                operacao.sFLG_ESTADO = "F"
                                            End If

                                            operacao.sFLG_OPERACAO = .Item("FLG_OPERACAO").ToString.Trim
                                            operacao.sFLG_PIS = .Item("FLG_OPERACAO").ToString.Trim
                                            operacao.sFLG_PRINCIPAL = "N"
                                            operacao.dPER_SITUACAO = .Item("PER_SITUACAO")
                                            operacao.dPER_TRIBUTACAO = .Item("PER_TRIBUTACAO")
                                            operacao.dVLR_IPI = .Item("VLR_IPI")

                                            ' The structs and the loop index i go to
                                            ' InsertOperacaoFiscal, and the scripts pile up in
                                            ' sInOperacao for the online base.
                                            sInOperacao &= AlmeVik.StringConexao.InsertOperacaoFiscal(cofins, mva, origem, pis, regime, situacao, operacao, i)

                                        End With

                                    Next

                                    ' After the loop, operacao holds the last row. Its
                                    ' classification is the same sClass for every row, so the
                                    ' basic product gets that code with quotes removed.
                                    Dim prdBasico As New AlmeVik.ClassEstrutura.TB_PRODUTO_BASICO

                                    With prdBasico
                                        .sCOD_CLASSIFICACAO = operacao.sCOD_CLASSIFICACAO.ToString.Replace("'", "").Trim
                                        .sCOD_PRODUTO = dtPai.Rows(0).Item("COD_PRODUTO")
                                        .sDSC_PRODUTO = dtPai.Rows(0).Item("DSC_PRODUTO")
                                        .sDSC_TECNICO = dtPai.Rows(0).Item("DSC_TECNICO")
                                        .sCOD_UNIDADE = "UN"
                                        .sCOD_TIPO_PRODUTO = "N"
                                        .sFLAG_PROPRIO = "N"
                                        .sFLAG_ARREDONDAMENTO = "N"
                                        ' The local script starts with the basic row; the current
                                        ' store's stock row is added in the loop below.
                                        _oCmdIxrovel.CommandText = AlmeVik.StringConexao.InsertPrdBasico(prdBasico)
                                    End With

                                    ' The store list is read from the online base. If the read
                                    ' fails or returns no stores, no stock rows are written, but
                                    ' both scripts still run.
                                    oCmdPrd.CommandText = AlmeVik.StringConexao.SelectLojas

                                    If _oAdo.GenericReadSql(dtLoja, oCmdPrd, "TB_PRODUTO", Nothing, True) Then

                                        If dtLoja.Rows.Count > 0 Then

                                            For i = 0 To dtLoja.Rows.Count - 1

                                                Dim prdEstoque As New AlmeVik.ClassEstrutura.TB_PRODUTO_ESTOQUE

                                                With prdEstoque

                                                    .sCOD_PRODUTO = dtPai.Rows(0).Item("COD_PRODUTO")
                                                    .sCOD_LOJA = dtLoja.Rows(i).Item("COD_LOJA")
                                                    .sFLG_CONCILIACAO = "N"
                                                    .sFLAG_CONTROLE = "N"
                                                    .sFLAG_ETIQUETA = "N"
                                                    .sFLG_MARGEM = "N"
                                                    .sFLAG_KIT = "N"
                                                    .dQTA_EMBALAGEM = 1
                                                    .dPER_CONVERSOR = 1

                                                    ' Example: with stores 01 and 02 and current store
                                                    ' 02, the online script gets 01 with status "E" and
                                                    ' 02 with status "A", while the local script gets
                                                    ' only 02 with status "A".
                                                    If .sCOD_LOJA = ProPublicas.sCodLoja Then
                                                        .sSTATUS_PRODUTO = "A"
                                                        _oCmdIxrovel.CommandText &= AlmeVik.StringConexao.InsertPrdEstoque(prdEstoque)
                                                    Else
                                                        .sSTATUS_PRODUTO = "E"
                                                    End If

                                                    sInPrd &= AlmeVik.StringConexao.InsertPrdEstoque(prdEstoque)
                                                End With

                                            Next

                                        End If

                                    End If

                                    ' Online script order: fiscal operations, then the basic
                                    ' product, then every store's stock row.
                                    oCmdPrd.CommandText = sInOperacao

                                    oCmdPrd.CommandText &= AlmeVik.StringConexao.InsertPrdBasico(prdBasico)
                                    oCmdPrd.CommandText &= sInPrd

                                    ' The local script runs only after the online script succeeds.
                                    If _oAdo.GenericExecSqlNonQuery(oCmdPrd, False, False, True, True) AndAlso _oAdo.GenericExecSqlNonQuery(_oCmdIxrovel, False, False, True, True) Then

                                        Dim sProd As String = Trim(dtSel.Rows(0).Item("COD_PRODUTO"))

                                        ' A new local lookup fills _drProd, so the caller gets the
                                        ' same kind of row as a normal search.
                                        AlmeVik.ProPublicas.PsqProduto(sProd, String.Empty, True, _oSelecao, _drProd, _oCmdIxrovel, ProPublicas.sCodLoja, False, False, True, False, False, False, False, "", "P")

                                        MessageBox.Show(Me, "Produto Cadastro com Sucesso !", dtSel.Rows(0).Item("COD_PRODUTO") & " - " & dtSel.Rows(0).Item("DSC_PRODUTO"), MessageBoxButtons.OK, MessageBoxIcon.Information)
                                        ProdutoBaseSeven = _drProd IsNot Nothing
                                        Exit Function

                                    End If

                                End If

                            End If

                        End If

                    End If

                    ' Reached when any step inside failed without its own message. The earlier
                    ' exits for "already registered" and missing company data leave the method
                    ' before this point.
                    bOpen = False

                End If

                If Not bOpen Then
                    MessageBox.Show(Me, "Não Foi Possível Cadastrar Produto .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If

            Else
                MessageBox.Show(Me, "Produto Não Localizado .", "Base RalraRo", MessageBoxButtons.OK, MessageBoxIcon.Question)
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ProdutoBaseSeven", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Resets the screen to a new entry: quantity 1 formatted with iCasasQtd decimals, Falta
    ''' selected, and the F12 button and observation box disabled until a product is found.
    ''' </summary>
    Private Sub LimpaTela()

        Try

            ProdutoTextBox.Text = String.Empty
            QuantidadeTextBox.Text = Publicas.objAUX.FormatDec(1, ProPublicas.iCasasQtd, True)
            FaltaRadioButton.Checked = True
            EncomendaRadioButton.Checked = False
            ObsTextBox.Text = String.Empty
            F12Button.Enabled = False
            ObsTextBox.Enabled = False

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro LimpaTela", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Returns False and focuses the bad field when there is no confirmed product code or when the
    ''' quantity is blank or not above zero. Text that cannot convert to Double throws and also
    ''' returns False.
    ''' </summary>
    Private Function VerificaCampos() As Boolean

        Try

            VerificaCampos = True

            If Trim(_sCodProd) = String.Empty Then
                MessageBox.Show(Me, "Informe o Produto .", "Alerta", MessageBoxButtons.OK, MessageBoxIcon.Information)
                ProdutoTextBox.Focus()
                VerificaCampos = False
                Exit Function
            End If

            If Trim(QuantidadeTextBox.Text) = String.Empty OrElse CType(QuantidadeTextBox.Text, Double) <= 0 Then
                MessageBox.Show(Me, "Informe a Quantidade .", "Alerta", MessageBoxButtons.OK, MessageBoxIcon.Information)
                QuantidadeTextBox.Focus()
                VerificaCampos = False
            End If

        Catch ex As Exception
            VerificaCampos = False
            MessageBox.Show(Me, ex.Message, "Erro VerificaCampos", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Function

    Private Sub FormFalta_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try

            ' Key value 27 (Esc) and F9 both close the form; F12 saves.
            Select Case e.KeyValue

                Case 27, Keys.F9
                    F9Button_Click(sender, New EventArgs)

                Case Keys.F12
                    F12Button_Click(sender, New EventArgs)

            End Select

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormFalta_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub Enter_KeyDown(sender As Object, e As KeyEventArgs) Handles ProdutoTextBox.KeyDown, QuantidadeTextBox.KeyDown, EncomendaRadioButton.KeyDown, ObsTextBox.KeyDown
        Try

            If e.KeyCode = Keys.Enter Then

                ' The sender is told apart by its control name in upper case, so renaming a
                ' control breaks its branch.
                Select Case sender.name.ToString.ToUpper

                    Case "ENCOMENDARADIOBUTTON"

                        If ObsTextBox.Enabled Then
                            ObsTextBox.Select()
                        Else
                            F12Button.Select()
                        End If

                    Case "PRODUTOTEXTBOX"

                        ' Cleared before the search so that a failed search leaves no product code
                        ' for F12 to save.
                        _sCodProd = String.Empty

                        If PesquisaProduto() Then
                            _sCodProd = _drProd("COD_PRODUTO")
                            ' After a success the box shows the description instead of the code,
                            ' and pressing Enter again searches by that description text.
                            ProdutoTextBox.Text = _drProd("DSC_PRODUTO")
                            QuantidadeTextBox.Focus()
                            QuantidadeTextBox.SelectAll()
                            F12Button.Enabled = True
                        End If

                    Case "QUANTIDADETEXTBOX"

                        ' Blank text becomes 0 and any value over 100 becomes 100, so "250" ends
                        ' up as 100 formatted with iCasasQtd decimals. A 0 is later refused by
                        ' VerificaCampos.
                        If QuantidadeTextBox.Text.Trim = String.Empty Then
                            QuantidadeTextBox.Text = 0
                        ElseIf Convert.ToDecimal(QuantidadeTextBox.Text) > 100 Then
                            QuantidadeTextBox.Text = 100
                        End If

                        QuantidadeTextBox.Text = Publicas.objAUX.FormatDec(QuantidadeTextBox.Text, ProPublicas.iCasasQtd, True)

                        ' An order moves on to the observation box; a Falta is saved straight
                        ' away.
                        If EncomendaRadioButton.Checked Then
                            ObsTextBox.Select()
                        Else
                            F12Button_Click(sender, New EventArgs)
                        End If

                    Case "OBSTEXTBOX"
                        F12Button_Click(sender, New EventArgs)

                End Select

            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Enter_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub QuantidadeTextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles QuantidadeTextBox.KeyPress
        Try

            ' Each keystroke is filtered by FormatVal.Valor using iCasasQtd decimal places.
            FormatVal.Valor(e, sender, False, ProPublicas.iCasasQtd)

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro QuantidadeTextBox_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Applies the same limits as the Enter key, so leaving the box with Tab or the mouse gives the
    ''' same 0 to 100 value.
    ''' </summary>
    Private Sub QuantidadeTextBox_Validated(sender As Object, e As EventArgs) Handles QuantidadeTextBox.Validated
        Try

            If QuantidadeTextBox.Text.Trim = String.Empty Then
                QuantidadeTextBox.Text = 0
            ElseIf Convert.ToDecimal(QuantidadeTextBox.Text) > 100 Then
                QuantidadeTextBox.Text = 100
            End If

            QuantidadeTextBox.Text = Publicas.objAUX.FormatDec(QuantidadeTextBox.Text, ProPublicas.iCasasQtd, True)

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro QuantidadeTextBox_Validated", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
