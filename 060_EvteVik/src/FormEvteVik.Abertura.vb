' Runs the startup checks when the form is first shown: it connects, verifies the password,
' optionally pulls pending fiscal product data on the fiscal machine, and applies pending price
' updates in batches. It then sets up labels, the fiscal menu hint, a QR code image and the lists.
' The form-level alert window _oMsg is reused across these steps and closed in the Finally block,
' which also re-enables the buttons and restores focus. GravaDados asks for a contract number,
' fetches its connection details and writes them, transformed and quoted, into Dados.cfg. Indexar
' offers index rebuilds first on the online base and then on the local server base.
Imports System.Text

Partial Public Class FormEvteVik
    Inherits System.Windows.Forms.Form

#Region "Variables"
#End Region

#Region "Methods"
    ''' <summary>
    ''' Runs on each Shown event. An early Return after a failed connection or password check still
    ''' passes through Finally, so the buttons are enabled and focus is restored even then.
    ''' </summary>
    Private Sub FormTorlaFen_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Dim bTemPendencia As Boolean
        Dim bFisc As Boolean
        Dim bAba As Boolean
        Dim sOldData As String = New String(String.Empty)
        Dim sUserLibera As String = New String(String.Empty)
        Dim sDataCfg As String = New String(String.Empty)
        Dim sSenhaLibera As String = New String(String.Empty)
        Dim oComm As New Conexao.GenericCommand
        Dim oGen As New Conexao.ADOSeven.GenericSql
        Dim oDta As New DataTable
        Dim oAux As New Auxiliares.Data
        Dim sSqlAux As New StringBuilder

        Try
            bTemPendencia = False
            bAba = False

            ' DoEvents lets the form finish painting before the blocking connection and query work
            ' starts.
            My.Application.DoEvents()
            ' If Conectar fails, the whole startup sequence ends here and no later step, such as
            ' the price update, runs.
            If Not Conectar(True, False, True, False, False, False) Then Return

            ' oComm reuses the shared generic connection that Conectar opened, so every query
            ' below runs on it.
            oComm.Connection = Conexao.GenericCommand.GenericConnection

            ' Reads the stored "Remoto/Data" value (mode "R") into sDataCfg. Later writes put the
            ' DToS form of DTA_FATURAMENTO there, recording the billing date already handled for
            ' pending products.
            Call Almevik.ProPublicas.Configuracao(Me, "Remoto", "Data", sDataCfg, Almevik.ProPublicas.ConfiguracaoEnum.String, String.Empty, Almevik.ProPublicas.sCodLoja, Auxiliares.Auxiliar.TipoConexao.Online, "R")

            ' bFisc is True only when DSC_MAQUINA names this computer, compared
            ' case-insensitively. An empty DSC_MAQUINA means no machine runs the fiscal check.
            If Auxiliares.Publicas.drEmpresa("DSC_MAQUINA").ToString <> String.Empty Then
                bFisc = (Auxiliares.Publicas.drEmpresa("DSC_MAQUINA").ToString.ToUpper = My.Computer.Name.ToUpper)
            Else
                bFisc = False
            End If

            ' _oMsg is a form-level field so that Finally can close whichever alert is open when
            ' an exception or Return occurs.
            _oMsg = New Auxiliares.FrmShowAlert
            _oMsg.lblMSG.Text = "Verificando Senha."
            _oMsg.Show(Me)
            _oMsg.lblMSG.Refresh()
            _oMsg.Refresh()

            ' A False result from VerificaSenha stops startup here, and Finally closes the alert.
            If Not Almevik.ProPublicas.VerificaSenha(Me, _bBloqueado) Then Return

            ' The pending fiscal check runs only on the fiscal machine, and only when FLG_FISCAL
            ' is not null and not "B".
            If bFisc Then
                If Auxiliares.Publicas.drEmpresa("FLG_FISCAL") IsNot DBNull.Value Then
                    If Auxiliares.Publicas.drEmpresa("FLG_FISCAL").ToString <> "B" Then
                        _oMsg.lblMSG.Text = "Verificando Comunicação Pendente."
                        _oMsg.lblMSG.Refresh()
                        _oMsg.Refresh()
                        ' The count query runs when no date is stored, or when the stored date
                        ' differs from the current DTA_FATURAMENTO. If a date is stored but
                        ' DTA_FATURAMENTO is null, the check is skipped. Once a date is written
                        ' back, the check runs again only after the billing date changes.
                        If sDataCfg = String.Empty OrElse (sDataCfg <> String.Empty AndAlso Auxiliares.Publicas.drEmpresa("DTA_FATURAMENTO") IsNot DBNull.Value AndAlso sDataCfg <> oAux.DToS(Auxiliares.Publicas.drEmpresa("DTA_FATURAMENTO"))) Then
                            oComm.CommandText = LandeZaOn.ProdutoRemotoCount(Almevik.ProPublicas.sCodLoja)
                            If oGen.GenericReadSql(oDta, oComm, "Pendente", Nothing, True) Then
                                If oDta.Rows.Count > 0 Then
                                    ' QTD is read as an Object and compared numerically through
                                    ' late binding. Zero pending products leaves the date
                                    ' unchanged, so the query repeats on the next start.
                                    If oDta.Rows(0)("QTD") > 0 Then
                                        Auxiliares.Auxiliar.FechaShow(_oMsg)

                                        ' More than 100 pending products asks the user first,
                                        ' while 1 to 100 are sent without asking. For example, QTD
                                        ' 150 shows the prompt and QTD 40 sets bTemPendencia
                                        ' directly.
                                        If oDta.Rows(0)("QTD") > 100 Then
                                            bTemPendencia = MessageBox.Show(Me, "Existem Produtos com Dados Fiscais Pendentes, Efetua Comunicação de Atualização?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = Windows.Forms.DialogResult.Yes

                                            ' Declining still records the current billing date
                                            ' with "W", so the question does not come back until
                                            ' DTA_FATURAMENTO changes.
                                            If Not bTemPendencia Then
                                                sDataCfg = oAux.DToS(Auxiliares.Publicas.drEmpresa("DTA_FATURAMENTO"))
                                                Call Almevik.ProPublicas.Configuracao(Me, "Remoto", "Data", sDataCfg, Almevik.ProPublicas.ConfiguracaoEnum.String, String.Empty, Almevik.ProPublicas.sCodLoja, Auxiliares.Auxiliar.TipoConexao.Online, "W")
                                            End If
                                        Else
                                            bTemPendencia = True
                                        End If

                                        If bTemPendencia Then
                                            ' After the remote communication, the billing date is
                                            ' saved so the same date does not trigger the check
                                            ' again.
                                            ClassRemota.PesquisaRemota(ClassRemota.Tipo_Comunica.ProdutoPendente, Me)

                                            sDataCfg = oAux.DToS(Auxiliares.Publicas.drEmpresa("DTA_FATURAMENTO"))

                                            Call Almevik.ProPublicas.Configuracao(Me, "Remoto", "Data", sDataCfg, Almevik.ProPublicas.ConfiguracaoEnum.String, String.Empty, Almevik.ProPublicas.sCodLoja, Auxiliares.Auxiliar.TipoConexao.Online, "W")
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If

            ' Closes the fiscal-check alert whether or not that branch ran. Finally calls
            ' FechaShow again later.
            Auxiliares.Auxiliar.FechaShow(_oMsg)

            ' Uses a fresh DataTable so the count rows are not mixed with the price rows.
            oDta = New DataTable
            ' SelectPreco is filtered by store code and billing date. Each row returned is a
            ' product whose price update still has to be applied.
            oComm.CommandText = LandeZaOn.SelectPreco(Almevik.ProPublicas.sCodLoja, oAux.DToS(Auxiliares.Publicas.drEmpresa("DTA_FATURAMENTO")))
            If oGen.GenericReadSql(oDta, oComm, "Preco", Nothing, True) Then
                If oDta.Rows.Count > 0 Then
                    _oMsg = New Auxiliares.FrmShowAlert
                    _oMsg.Show(Me)
                    _oMsg.lblMSG.Text = "Verificando Atualização de Preço Pendente."
                    _oMsg.lblMSG.Refresh()
                    _oMsg.Refresh()
                    ' Builds the price and promotion SQL for each product into sSqlAux and sends
                    ' it in batches instead of one command per product.
                    For i As Integer = 0 To oDta.Rows.Count - 1
                        Dim oRow As DataRow = oDta.Rows(i)

                        _oMsg.lblMSG.Text = "Verificando Produto " & oRow("COD_PRODUTO").ToString
                        _oMsg.lblMSG.Refresh()
                        _oMsg.Refresh()

                        sSqlAux.Append(LandeZaOn.UpdatePreco(oRow("VLR_COMPRA"), oRow("VLR_VENDA"), oRow("QTD_EMBALAGEM"), oRow("PER_MARGEM"), Almevik.ProPublicas.sCodLoja, oRow("COD_PRODUTO"), oAux.DToS(oRow("DTA_VALIDADE"))))
                        sSqlAux.Append(Almevik.ProPublicas.AtualizaPromocao(oRow("COD_PRODUTO"), Almevik.ProPublicas.sCodLoja, Conexao.GenericCommand.GenericConnection, 0))
                        ' A flush happens at i = 100, 200 and so on, so the first batch holds 101
                        ' products (indices 0 to 100) and later ones 100. For example, 250 rows
                        ' flush at 100 and 200, and the last 49 are sent after the loop.
                        If i > 0 AndAlso i Mod 100 = 0 Then
                            _oMsg.lblMSG.Text = "Gravando Produto."
                            _oMsg.lblMSG.Refresh()
                            _oMsg.Refresh()

                            oComm.CommandText = sSqlAux.ToString
                            ' The builder is cleared only when execution succeeds. On failure the
                            ' text is kept and sent again together with the next batch.
                            If oGen.GenericExecSqlNonQuery(oComm, True, False, True, True) Then sSqlAux.Clear()
                        End If

                        oRow = Nothing
                    Next

                    ' Sends whatever is left after the last flush. Nothing is sent when the last
                    ' batch already emptied the builder.
                    If sSqlAux.ToString <> String.Empty Then
                        _oMsg.lblMSG.Text = "Gravando Produto."
                        _oMsg.lblMSG.Refresh()
                        _oMsg.Refresh()

                        oComm.CommandText = sSqlAux.ToString
                        If oGen.GenericExecSqlNonQuery(oComm, True, False, True, True) Then sSqlAux.Clear()
                    End If
                End If
            End If

            VersaoLabel.Text = "VERSÃO 2.0 - 01/04/24"
            ContratoLabel.Text = "Contrato: " & Almevik.ProPublicas.sCodLoja

            Call verificacolor()

            ' A first command-line argument other than "E" enables the fiscal menu hint. With no
            ' arguments, bAba stays False.
            If My.Application.CommandLineArgs.Count > 0 Then
                If My.Application.CommandLineArgs(0).ToString <> "E" Then bAba = True
            End If
            ' Needs drEmpresa loaded and _bPaf set. AtendimentoButton is then shown only when the
            ' ATENDIMENTO module is permitted.
            If Auxiliares.Publicas.drEmpresa IsNot Nothing AndAlso Almevik.ProPublicas._bPaf Then
                If bAba Then
                    Me.Text &= " (ALT + F - MENU FISCAL)"
                    If Not GeraPaf.Permite.Modulo("ATENDIMENTO") Then
                        AtendimentoButton.Visible = False
                    Else
                        AtendimentoButton.Visible = True
                    End If
                End If
            End If

            If Almevik.ProPublicas._bPaf Then GeraPaf.ClassFuncoes.Executar(Me, "REQUISITOXI_1")

            ' Errors while building the QR code are caught and ignored, so a missing image does
            ' not skip ListaST and APIs.
            Try
                Dim oPosition As clsBarrasQrCode.BarrasQrCode.PositionImage = (New clsBarrasQrCode.BarrasQrCode).QrCodePadrao(clsBarrasQrCode.clsQrCodeSistema.enumModulos.EVTEVIK)
                ' The PictureBox takes its size, location and bitmap from the returned
                ' PositionImage and is added directly to the form's controls.
                If oPosition IsNot Nothing AndAlso oPosition.BitMap IsNot Nothing Then
                    Dim oPic As New PictureBox
                    oPic.BackColor = Color.White
                    oPic.Height = oPosition.Height
                    oPic.Image = oPosition.BitMap
                    oPic.Location = oPosition.Location
                    oPic.Name = "QrCodeSistema"
                    oPic.Width = oPosition.Width
                    oPic.SizeMode = PictureBoxSizeMode.CenterImage

                    Me.Controls.Add(oPic)
                End If
            Catch ex As Exception

            End Try

            ' These run only if no earlier step threw. An exception jumps straight to the error
            ' message box.
            ListaST()
            APIs()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormTorlafen_Show", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Call Me.HabilitaBotoes(True)
            Auxiliares.Auxiliar.FechaShow(_oMsg)

            ' When oInitialObject is set, it gets focus and is recorded as _oControlUltimoPrior,
            ' the control last active on the form.
            If Not oInitialObject Is Nothing Then
                oInitialObject.Focus()
                oInitialObject.Select()
                _oControlUltimoPrior = Me.ActiveControl
            End If
        End Try
    End Sub

#Region "Modifcação 16/04/2022"
    ''' <summary>
    ''' Returns "S" for SairButton, "L" for the listed main menu buttons, and "R" for any other
    ''' control, including Nothing.
    ''' </summary>
    Private Function GetSideButton_T(ByVal oControl As Control) As String
        Dim sSide As String = "R"

        If oControl Is SairButton Then
            sSide = "S"
        ElseIf oControl Is CheckoutButton OrElse oControl Is AtendimentoButton OrElse oControl Is OperacaoButton OrElse oControl Is ConsultaButton OrElse
               oControl Is PontoButton OrElse oControl Is ExpedicaoButton OrElse oControl Is ProdutoButton OrElse oControl Is ComprasButton OrElse
               oControl Is EstoqueButton OrElse oControl Is ClienteButton OrElse oControl Is GerenciaButton OrElse oControl Is CadastroButton OrElse
               oControl Is ConfiguracaoButton OrElse oControl Is FiscalButton Then
            sSide = "L"
        End If

        Return sSide
    End Function
#End Region

    ''' <summary>
    ''' Returns True when connection details for a typed contract were fetched and written, or when
    ''' the user chose F9 in the contract dialog and went through the online data form. An empty
    ''' contract without F9 shows a warning and returns False.
    ''' </summary>
    Private Function GravaDados() As Boolean
        Dim bRetorno As Boolean
        Dim oCnx As Almevik.ProPublicas.Banco = New Almevik.ProPublicas.Banco
        ' The path is built from the current working directory, not the executable's folder, so a
        ' changed CurDir changes which Dados.cfg is written.
        Dim sArquivo As String = CurDir() & "\Dados.cfg"
        Dim oContratoWeb As New FormContratoWeb
        Dim oForm As New OnDados.FormOnline

        Try
            bRetorno = False

            oContratoWeb.ShowDialog()

            If Trim(oContratoWeb.ContratoTextBox.Text) = String.Empty Then
                If Not oContratoWeb.bF9 Then
                    MessageBox.Show("Informe Número de Contrato !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    oForm.ShowDialog()

                    bRetorno = True
                End If
            Else
                ' ConectarWeb fills oCnx for the trimmed contract number, and its result becomes
                ' this function's return value.
                bRetorno = Almevik.ProPublicas.ConectarWeb(Trim(oContratoWeb.ContratoTextBox.Text), oCnx)
                If bRetorno Then
                    'Criptografar Dados
                    If oCnx.sIp <> String.Empty Then oCnx.sIp = Auxiliares.Publicas.objAUX.Cript(oCnx.sIp, "X"c)
                    ' Empty fields skip both the Cript pass and the quoting pass, so they stay
                    ' empty and later cause their key to be deleted.
                    If oCnx.sBanco <> String.Empty Then oCnx.sBanco = Auxiliares.Publicas.objAUX.Cript(oCnx.sBanco, "X"c)
                    If oCnx.sPorta <> String.Empty Then oCnx.sPorta = Auxiliares.Publicas.objAUX.Cript(oCnx.sPorta, "X"c)
                    If oCnx.sUsuario <> String.Empty Then oCnx.sUsuario = Auxiliares.Publicas.objAUX.Cript(oCnx.sUsuario, "X"c)
                    If oCnx.sSenha <> String.Empty Then oCnx.sSenha = Auxiliares.Publicas.objAUX.Cript(oCnx.sSenha, "X"c)
                    If oCnx.sUserMaster <> String.Empty Then oCnx.sUserMaster = Auxiliares.Publicas.objAUX.Cript(oCnx.sUserMaster, "X"c)
                    If oCnx.sSenhaMaster <> String.Empty Then oCnx.sSenhaMaster = Auxiliares.Publicas.objAUX.Cript(oCnx.sSenhaMaster, "X"c)

                    ' Quoting runs after Cript, so each stored value is the Cript output wrapped
                    ' by QuotedStr.
                    If oCnx.sIp <> String.Empty Then oCnx.sIp = Auxiliares.Publicas.objSTR.QuotedStr(oCnx.sIp, False)
                    If oCnx.sPorta <> String.Empty Then oCnx.sPorta = Auxiliares.Publicas.objSTR.QuotedStr(oCnx.sPorta, False)
                    If oCnx.sBanco <> String.Empty Then oCnx.sBanco = Auxiliares.Publicas.objSTR.QuotedStr(oCnx.sBanco, False)
                    If oCnx.sUsuario <> String.Empty Then oCnx.sUsuario = Auxiliares.Publicas.objSTR.QuotedStr(oCnx.sUsuario, False)
                    If oCnx.sSenha <> String.Empty Then oCnx.sSenha = Auxiliares.Publicas.objSTR.QuotedStr(oCnx.sSenha, False)
                    If oCnx.sUserMaster <> String.Empty Then oCnx.sUserMaster = Auxiliares.Publicas.objSTR.QuotedStr(oCnx.sUserMaster, False)
                    If oCnx.sSenhaMaster <> String.Empty Then oCnx.sSenhaMaster = Auxiliares.Publicas.objSTR.QuotedStr(oCnx.sSenhaMaster, False)

                    ' Each key in the [Online] section is written with "W" when it has a value and
                    ' removed with oldDelChave when it does not, so values from an earlier
                    ' contract do not remain. sUsuario is stored under the key "User".
                    If oCnx.sIp <> String.Empty Then
                        Auxiliares.Publicas.objINI.VarIni("Online", "IP", oCnx.sIp, sArquivo, "W")
                    Else
                        Auxiliares.Publicas.objINI.oldDelChave("Online", "IP", sArquivo)
                    End If
                    If oCnx.sPorta <> String.Empty Then
                        Auxiliares.Publicas.objINI.VarIni("Online", "Porta", oCnx.sPorta, sArquivo, "W")
                    Else
                        Auxiliares.Publicas.objINI.oldDelChave("Online", "Porta", sArquivo)
                    End If
                    If oCnx.sSenha <> String.Empty Then
                        Auxiliares.Publicas.objINI.VarIni("Online", "Senha", oCnx.sSenha, sArquivo, "W")
                    Else
                        Auxiliares.Publicas.objINI.oldDelChave("Online", "Senha", sArquivo)
                    End If
                    If oCnx.sUsuario <> String.Empty Then
                        Auxiliares.Publicas.objINI.VarIni("Online", "User", oCnx.sUsuario, sArquivo, "W")
                    Else
                        Auxiliares.Publicas.objINI.oldDelChave("Online", "User", sArquivo)
                    End If
                    If oCnx.sBanco <> String.Empty Then
                        Auxiliares.Publicas.objINI.VarIni("Online", "Banco", oCnx.sBanco, sArquivo, "W")
                    Else
                        Auxiliares.Publicas.objINI.oldDelChave("Online", "Banco", sArquivo)
                    End If
                    If oCnx.sUserMaster <> String.Empty Then
                        Auxiliares.Publicas.objINI.VarIni("Online", "UserMaster", oCnx.sUserMaster, sArquivo, "W")
                    Else
                        Auxiliares.Publicas.objINI.oldDelChave("Online", "UserMaster", sArquivo)
                    End If
                    If oCnx.sSenhaMaster <> String.Empty Then
                        Auxiliares.Publicas.objINI.VarIni("Online", "SenhaMaster", oCnx.sSenhaMaster, sArquivo, "W")
                    Else
                        Auxiliares.Publicas.objINI.oldDelChave("Online", "SenhaMaster", sArquivo)
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro GravaDados", MessageBoxButtons.OK, MessageBoxIcon.Error)
            bRetorno = False
        Finally
            ' Both dialogs are disposed here, although oForm is shown only on the F9 path.
            oContratoWeb.Dispose()
            oForm.Dispose()
        End Try

        Return bRetorno
    End Function

    ''' <summary>
    ''' Sets Enabled only on Buttons placed directly in Me.Controls, so buttons inside panels or
    ''' group boxes are not reached. bHab is converted to Boolean on assignment. Any error is
    ''' rethrown with an "Erro HabilitaBotoes" prefix.
    ''' </summary>
    Private Sub HabilitaBotoes(ByVal bHab As Object)
        Dim oCtrl As Control

        Try
            For Each oCtrl In Me.Controls
                If TypeOf (oCtrl) Is Button Then
                    DirectCast(oCtrl, Button).Enabled = bHab
                End If
            Next
        Catch ex As Exception
            Throw New Exception("Erro HabilitaBotoes" & vbNewLine & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The online pass needs a master login that was not closed with F9. The local pass runs only
    ''' after that login succeeded and VerBancos returned False.
    ''' </summary>
    Private Sub Indexar()
        Dim oComm As New Conexao.GenericCommand
        Dim oGen As New Conexao.ADOSeven.GenericSql
        Dim oDt As DataTable
        Dim oServer As Conexao.Util.Server = New Conexao.Util.Server
        Dim sBD As String
        Dim bPrimeiro As Boolean = False
        Dim oMsg As Auxiliares.FrmShowAlert = Nothing
        Dim oLog As New Auxiliares.LogSistema
        Dim bMostra As Boolean

        Try
#Region "Online"
            ' VerDadosInicial fills oServer and the connection for the Online type. If it fails,
            ' bPrimeiro stays False and the server section is skipped as well.
            If Almevik.ProPublicas.VerDadosInicial(Me, oServer, oComm.Connection, False, False, Almevik.ProPublicas.sCodLoja, True, True, False, Auxiliares.Auxiliar.TipoConexao.Online, False) Then
                _oLogin = New Conexao.FormLogSql
                _oLogin._sCodLoja = Almevik.ProPublicas.sCodLoja
                _oLogin._oConexao = oComm.Connection
                _oLogin.ShowDialog(Me)

                If Not _oLogin._bF9 AndAlso _oLogin._bMaster Then
                    bPrimeiro = True
                    ' VerBancos sets both the label text and whether the local pass runs. When it
                    ' is True, the online pass is called "Base de Dados" and no local indexing is
                    ' offered.
                    bMostra = Almevik.ProPublicas.VerBancos()
                    sBD = If(bMostra = True, "Base de Dados", "Base Online")

                    ' The default button is No, so pressing Enter skips indexing.
                    If MessageBox.Show(Me, "Deseja Indexar " & sBD & " ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                        Auxiliares.Auxiliar.IniciaShow(oMsg, "Indexando " & sBD, Me, 0, True)
                        Try
                            oComm.CommandText = LandeZaOn.SelectTabelasBD()
                            oDt = New DataTable
                            ' Reads the table list. Each row's name column drives one
                            ' IndexIndividual command in the loop below.
                            oGen.GenericReadSql(oDt, oComm, "tb_systables", Nothing, True)
                            If oDt IsNot Nothing AndAlso oDt.Rows.Count > 0 Then
                                For i As Integer = 0 To oDt.Rows.Count - 1
                                    ' Progress shows the position, such as "(3/40)", and the table
                                    ' name with "TB_" removed and underscores turned into spaces,
                                    ' so TB_ITEM_VENDA appears as "ITEM VENDA".
                                    Auxiliares.Auxiliar.IniciaShow(oMsg, "Indexando (1) " & sBD & " (" & (i + 1).ToString & "/" & oDt.Rows.Count.ToString & ")" & vbNewLine & "Tabela " & oDt.Rows(i)("name").ToString.Replace("TB_", "").Replace("_", " "), Me, 0, True)

                                    oComm.CommandText = LandeZaOn.IndexIndividual(oServer.sBD, oDt.Rows(i)("name").ToString)
                                    ' The return value is not checked, so the loop moves on to the
                                    ' next table whatever the result.
                                    oGen.GenericExecSqlNonQuery(oComm, True, False, False, True)
                                Next
                                Try
                                    Auxiliares.Auxiliar.IniciaShow(oMsg, "Indexando (2)", Me, 0, True)

                                    ' The second pass has its own Try, so a failure there is only
                                    ' logged and does not reach the user as an error box.
                                    oComm.CommandText = Almevik.StringConexao.IndexTabela()
                                    oGen.GenericExecSqlNonQuery(oComm, True, False, False, True)
                                Catch ex As Exception
                                    oLog.LogSimples("Indexando (2): " & ex.ToString)
                                End Try
                            Else
                                MessageBox.Show(Me, "Não foi Possível ler Tabelas da Base !", "Anteção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            End If
                        Catch ex As Exception
                            MessageBox.Show(Me, ex.Message, "Erro Indexar (" & sBD & ")", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        End Try
                    End If
                End If
            End If
#End Region

#Region "Servidor"
            ' oServer is reset before VerDadosInicial fills it again for the Servidor connection
            ' type.
            oServer = Nothing
            If bPrimeiro AndAlso Not bMostra Then
                If Almevik.ProPublicas.VerDadosInicial(Me, oServer, oComm.Connection, False, False, Almevik.ProPublicas.sCodLoja, True, True, False, Auxiliares.Auxiliar.TipoConexao.Servidor, False) Then
                    ' Closes the online progress window before asking about the local base.
                    Auxiliares.Auxiliar.FechaShowAndNull(oMsg)

                    If MessageBox.Show(Me, "Deseja Indexar Banco Local ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                        Auxiliares.Auxiliar.IniciaShow(oMsg, "Indexando Banco Local", Me, 0, True)
                        Try
                            ' Index indexes the whole local database in one command, unlike the
                            ' per-table loop used for the online base.
                            oComm.CommandText = LandeZaOn.Index(oServer.sBD)
                            oGen.GenericExecSqlNonQuery(oComm, True, False, False, True)

                            Try
                                Auxiliares.Auxiliar.IniciaShow(oMsg, "Indexando Banco Local (2)", Me, 0, True)

                                oComm.CommandText = Almevik.StringConexao.IndexTabela()
                                oGen.GenericExecSqlNonQuery(oComm, True, False, False, True)
                            Catch exL2 As Exception
                                oLog.LogSimples("Indexando (L2): " & exL2.ToString)
                            End Try
                        Catch ex As Exception
                            MessageBox.Show(Me, ex.Message, "Erro Indexar (Banco Local)", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        End Try
                    End If
                End If
            End If
#End Region
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Indexar", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Closes whichever progress window remains and sets oMsg to Nothing.
            Auxiliares.Auxiliar.FechaShowAndNull(oMsg)
        End Try
    End Sub
#End Region

End Class
