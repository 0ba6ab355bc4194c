' Manages the product menu screen. Each button first checks the user's right to a numbered
' function through Permissao.Autoriza_Modulo_Funcao, then opens the matching product, price,
' promotion, history or fiscal screen; the admin and total flags set by the caller are passed on
' to those screens. The data-communication button picks a remote sync, a report or a spreadsheet
' import. The import is done by Conversor, which reads the DadosFiscais sheet row by row. For each
' row it registers PIS, COFINS, CFOP and fiscal operations right away, and it sends one batched
' SQL script that creates or updates the manufacturer and the product. The shared command
' _oComando gets its connection in the Load handler, so Conversor depends on Load having run
' first.
Imports Conexao
Imports Conexao.ADOSeven
Imports Conexao.Util
Imports System.Data.OleDb
Imports Auxiliares
Imports Almevik
Imports System.ServiceModel

Imports System.IO

Public Class FormProduto
    ''' <summary>
    ''' Shared SQL executor, used by the communication count, the tax register helpers,
    ''' VerificaClassificacao and the batched product script.
    ''' </summary>
    Dim _oAdo As New GenericSql()
    ''' <summary>
    ''' Date helper; its DToS turns the company billing date into the string that Registra_Ocor
    ''' takes.
    ''' </summary>
    Dim _oData As New Auxiliares.Data
    ''' <summary>
    ''' Progress window shown during the spreadsheet import; Conversor replaces it with a new
    ''' instance on each run and closes it in its Finally block.
    ''' </summary>
    Dim _oMsg As New FrmShowAlert
    ''' <summary>
    ''' Command shared by Conversor and the Cadastra helpers. Its connection is set in
    ''' FormProduto_Load, and each helper overwrites CommandText before running.
    ''' </summary>
    Dim _oComando As New GenericCommand
    ''' <summary>
    ''' Set by the caller before the form is shown. It is passed to the fiscal and product screens,
    ''' decides whether operations are deleted on a full sync, and gates the Ctrl+C action.
    ''' </summary>
    Public _bAdmin As Boolean
    ''' <summary>
    ''' Set by the caller and only passed on to the fiscal and product screens.
    ''' </summary>
    Public _bTotal As Boolean

    Private Sub AutomaticoButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles AutomaticoButtonRedim.Click
        Try
            ' A denied user only sees a message; any exception from the permission check or from
            ' opening the screen is shown with this handler's name in the title.
            If Permissao.Autoriza_Modulo_Funcao(411, ProPublicas.sUser, ProPublicas.sCodLoja, GenericCommand.GenericConnection, False, "", False) Then
                Dim oForm As New FormPre002.Inicio
                oForm.AbrirTela()
            Else
                MessageBox.Show("Usuário Não Autorizado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
        Catch Ex As Exception
            MessageBox.Show(Ex.Message, "Erro AutomaticoButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Private Sub DadosButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DadosButtonRedim.Click
        Try
            If Permissao.Autoriza_Modulo_Funcao(401, ProPublicas.sUser, ProPublicas.sCodLoja, GenericCommand.GenericConnection, False, "", False) Then
                ' The fiscal data screen is modal and gets both caller flags.
                Dim oForm As New FormTab001.FormFiscal001
                oForm._bAdmin = _bAdmin
                oForm._bTotal = _bTotal
                oForm.ShowDialog(Me)
            Else
                MessageBox.Show("Usuário Não Autorizado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
        Catch Ex As Exception
            MessageBox.Show(Ex.Message, "Erro DadosButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Private Sub DadosComuButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles DadosComuButtonRedim.Click
        ' Handles the data-communication menu: pending or full remote sync, a report with three
        ' modes, or the spreadsheet import through Conversor.
        Dim vResposta As DialogResult = New DialogResult
        Dim vRespostaDefault As DialogResult = New DialogResult
        Dim oSel As New SMessages
        Dim frm As Sel001.FrmSel001 = New Sel001.FrmSel001
        ' sSql holds no SQL here; it carries an error message from the Cadastro selection, and an
        ' empty value means the communication form may be shown.
        Dim sSql As String = New String(String.Empty)
        Dim sBotoes As String = New String(String.Empty)
        Dim sLegendas As String = New String(String.Empty)
        Dim oAlert As New FrmShowAlert
        Dim oFormComu As New FormComunica
        Dim oFormLoj As New FormLoja
        Dim oComando As New GenericCommand
        Dim dtRet As New DataTable

        Try
            If Permissao.Autoriza_Modulo_Funcao(401, ProPublicas.sUser, ProPublicas.sCodLoja, GenericCommand.GenericConnection, False, "", False) Then
                oComando.Connection = GenericCommand.GenericConnection
                ' Counts the products still pending remote transfer for the current store; the
                ' result comes back with a QTD column.
                oComando.CommandText = LandeZaOn.ProdutoRemotoCount(ProPublicas.sCodLoja)

                ' The Pendente choice is offered only when the read succeeds, returns a row and
                ' its QTD is above zero. For example, QTD 3 gives five buttons with OK as the
                ' default, while QTD 0 gives four buttons with Yes (Total) as the default.
                If _oAdo.GenericReadSql(
                    dtRet, oComando, "Pendente", Nothing, True) AndAlso
                    dtRet.Rows.Count > 0 AndAlso
                   dtRet.Rows(0)("QTD") > 0 Then

                    ' Buttons and captions pair by position in these semicolon lists: OK=Pendente,
                    ' Yes=Total, No=Relatório, Abort=XLS, Cancel=Cancelar.
                    sBotoes = "OK;Yes;No;Abort;Cancel;"
                    sLegendas = "Pendente;Total;Relatório;XLS;Cancelar;"
                    vRespostaDefault = Windows.Forms.DialogResult.OK
                Else
                    sBotoes = "Yes;No;Abort;Cancel;"
                    sLegendas = "Total;Relatório;XLS;Cancelar;"
                    vRespostaDefault = Windows.Forms.DialogResult.Yes
                End If
                vResposta = oSel.SvMsgBox("Atenção", "Comunicação de Dados:", MessageBoxIcon.Information, sBotoes, sLegendas, Me, vRespostaDefault, System.Drawing.ContentAlignment.MiddleCenter)
                ' The DialogResult is compared with MsgBoxResult members, which share the same
                ' numbers for OK, Cancel, Abort, Yes and No, so each Case matches its button.
                Select Case vResposta
                    Case MsgBoxResult.No
                        ' Report submenu, paired by position: No=Pendentes ("P"),
                        ' Abort=Atualizados ("C"), Yes=Cadastro ("T"), Cancel leaves.
                        sBotoes = "No;Abort;Yes;Cancel;"
                        sLegendas = "Pendentes;Atualizados;Cadastro;Cancelar;"
                        vRespostaDefault = Windows.Forms.DialogResult.Yes

                        vResposta = oSel.SvMsgBox("Atenção", "Comunicação de Dados:", MessageBoxIcon.Information, sBotoes, sLegendas, Me, vRespostaDefault, System.Drawing.ContentAlignment.MiddleCenter)
                        Select Case vResposta
                            Case MsgBoxResult.Abort
                                oFormComu._sTipo = "C"
                            Case MsgBoxResult.Cancel
                                Exit Sub
                            Case MsgBoxResult.No
                                oFormComu._sTipo = "P"
                            Case MsgBoxResult.Yes
                                oFormComu._sTipo = "T"
                                ' Cadastro mode first opens a selection form of type "P1". Its
                                ' result decides whether the communication form gets every
                                ' product, the chosen rows, or no call at all.
                                frm.sTipo = "P1"
                                frm.ShowDialog(Me)


                                ' The alert is shown only after the selection dialog closes. It is
                                ' closed below and again in Finally, so the early Exit Sub still
                                ' removes it.
                                oAlert = New FrmShowAlert
                                oAlert.lblMSG.Text = "Verificando Seleção..."
                                oAlert.lblMSG.Refresh()
                                oAlert.Show()
                                oAlert.Refresh()

                                If Not frm.Sair Then
                                    If frm.bTodos Then
                                        oFormComu._bTodos = True
                                    ElseIf frm.dtSel.Rows.Count > 0 Then
                                        oFormComu._dtSel = frm.dtSel
                                    Else
                                        ' A selection with no rows and no "all" flag leaves a
                                        ' message in sSql, which skips the communication form and
                                        ' is shown below.
                                        sSql = "Não Existe Dados Para Essa Seleção."
                                    End If
                                Else
                                    Exit Sub
                                End If
                        End Select

                        ' For the Pendentes and Atualizados choices sSql stays empty, so the
                        ' communication form opens with only its type set.
                        If sSql = String.Empty Then
                            oFormComu.ShowDialog(Me)
                        End If

                        Call Auxiliar.FechaShow(oAlert)

                        If sSql <> String.Empty Then
                            MessageBox.Show(Me, sSql, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        End If

                    Case MsgBoxResult.Yes
                        ' Full sync: logs the start with the company billing date. Admins also get
                        ' their "V" operations deleted. Then the remote product data is deleted
                        ' and active products are fetched again.
                        Call Registra_Ocor(
                            "Inicializou Comunicao Dados Fiscais!",
                            _oData.DToS(Publicas.drEmpresa("DTA_FATURAMENTO")),
                            ProPublicas.sCodLoja, "9", ProPublicas.sCodLoja,
                                                          ProPublicas.sUser, Nothing)

                        If _bAdmin Then
                            Call ProPublicas.DeletaOperacao(Me,
                            GenericCommand.GenericConnection, "V")
                        End If

                        Call ClassRemota.DeletaProdutoRemoto(Me)
                        Call ClassRemota.PesquisaRemota(
                            ClassRemota.Tipo_Comunica.ProdutoAtivo, Me)

                    Case MsgBoxResult.Abort
                        ' Spreadsheet import; any error it throws is caught below and shown with
                        ' this handler's name.
                        Call Conversor()
                    Case MsgBoxResult.OK
                        ' Pending sync pulls only the products counted as pending above.
                        Call ClassRemota.PesquisaRemota(
                            ClassRemota.Tipo_Comunica.ProdutoPendente, Me)

                End Select
            Else
                MessageBox.Show("Usuário Não Autorizado !", "Atenção",
                     MessageBoxButtons.OK, MessageBoxIcon.Information)

            End If

        Catch Ex As Exception
            MessageBox.Show(Ex.Message, "Erro DadosComuButton_Click",
                            MessageBoxButtons.OK, MessageBoxIcon.Error)

        Finally
            ' Closes the alert on every path, including after errors or an early exit.
            Call Auxiliar.FechaShow(oAlert)
        End Try
    End Sub
    Private Sub HistoricoButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles HistoricoButtonRedim.Click
        Try
            If Permissao.Autoriza_Modulo_Funcao(402, ProPublicas.sUser, ProPublicas.sCodLoja, GenericCommand.GenericConnection, False, "", False) Then
                Dim oForm As New FormHist001.FormHist001
                ' The history screen's monthly flag is set from a Yes/No question whose default
                ' button is No.
                oForm._bMensal = (MessageBox.Show(Me, "Histórico de Produto Mensal ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes)
                oForm.ShowDialog()
            Else
                MessageBox.Show("Usuário Não Autorizado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
        Catch Ex As Exception
            MessageBox.Show(Ex.Message, "Erro HistoricoButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Private Sub PadraoButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PadraoButtonRedim.Click
        Try
            If Permissao.Autoriza_Modulo_Funcao(404, ProPublicas.sUser, ProPublicas.sCodLoja, GenericCommand.GenericConnection, False, "", False) Then
                Dim oForm As New Padrao_Selecao.FormPped01
                oForm.ShowDialog(Me)
            Else
                MessageBox.Show("Usuário Não Autorizado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
        Catch Ex As Exception
            MessageBox.Show(Ex.Message, "Erro PadraoButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub
    ''' <summary>
    ''' Product screen access: function 410 grants it directly, and function 409 is tried only when
    ''' 410 is denied.
    ''' </summary>
    Private Sub ProdutoButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ProdutoButtonRedim.Click
        Dim bRetorno As Boolean
        Dim bPessoa As Boolean
        Try
            bRetorno = Permissao.Autoriza_Modulo_Funcao(410, ProPublicas.sUser, ProPublicas.sCodLoja, GenericCommand.GenericConnection, False, "", False)

            If Not bRetorno Then
                bRetorno = Permissao.Autoriza_Modulo_Funcao(409, ProPublicas.sUser, ProPublicas.sCodLoja, GenericCommand.GenericConnection, False, "", False)
                ' bPessoa becomes True only when access came from the fallback check. The screen
                ' gets this as _bAtivacao, so a 410 user opens it with _bAtivacao False.
                bPessoa = bRetorno
            End If

            If bRetorno Then
                Dim oForm As New FormPro001.FormPro001
                ' ClassSevAux.Tela is called with True before the modal dialog and with False
                ' after it returns.
                ClassSevAux.Tela(True, Me)
                oForm._bAdmin = _bAdmin
                oForm._bTotal = _bTotal
                oForm._bAtivacao = bPessoa
                oForm.ShowDialog()
                ClassSevAux.Tela(False, Me)
            Else
                MessageBox.Show("Usuário Não Autorizado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
        Catch Ex As Exception
            MessageBox.Show(Ex.Message, "Erro ProdutoButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Private Sub PrecoButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PrecoButtonRedim.Click
        Try
            If Permissao.Autoriza_Modulo_Funcao(412, ProPublicas.sUser, ProPublicas.sCodLoja, GenericCommand.GenericConnection, False, "", False) Then
                Dim oform As New FormPre001.FormPre001

                ' Same Tela True/False wrapping as the product screen, around the modal price
                ' screen.
                ClassSevAux.Tela(True, Me)
                oform.ShowDialog()
                ClassSevAux.Tela(False, Me)
            Else
                MessageBox.Show("Usuário Não Autorizado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
        Catch Ex As Exception
            MessageBox.Show(Ex.Message, "Erro PrecoButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Private Sub PromocaoButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PromocaoButtonRedim.Click
        Try
            If Permissao.Autoriza_Modulo_Funcao(407, ProPublicas.sUser, ProPublicas.sCodLoja, GenericCommand.GenericConnection, False, "", False) Then
                Dim oForm As New FormPrm001.FormPrm001

                ' Promotion screen, wrapped in the same Tela calls.
                ClassSevAux.Tela(True, Me)

                oForm.ShowDialog()

                ClassSevAux.Tela(False, Me)
            Else
                MessageBox.Show("Usuário Não Autorizado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Exit Sub
            End If
        Catch Ex As Exception
            MessageBox.Show(Ex.Message, "Erro PromocaoButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Private Sub F9Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles F9Button.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' Puts the CFOP insert text from LandeZaOn on the caller's command and runs it. The command is
    ''' passed ByRef and left holding this text; errors are rethrown with the method name in front.
    ''' </summary>
    Private Function CadastraCFOP(ByVal sCFOP As String, ByVal sFlgCFop As String, _
                                  ByVal sFlgOperacao As String, ByRef oComando As GenericCommand) As Boolean
        Try
            oComando.CommandText = LandeZaOn.CadastraCFOP(sCFOP, sFlgCFop, sFlgOperacao)
            Return _oAdo.GenericExecSqlNonQuery(oComando, True, False, True, True)
        Catch Ex As Exception
            Throw New Exception("Erro CadastraCFOP -" & vbCrLf & Ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Registers a COFINS code with its direction flag ("S" or "E" in Conversor) and its rate,
    ''' using the caller's command.
    ''' </summary>
    Private Function CadastraCofins(ByVal sCodCofins As String, ByVal sFlgCofins As String, _
                                    ByVal dPer As Decimal, ByRef oComando As GenericCommand) As Boolean
        Try
            oComando.CommandText = LandeZaOn.CadastraCofins(sCodCofins, sFlgCofins, dPer)
            Return _oAdo.GenericExecSqlNonQuery(oComando, True, False, True, True)
        Catch Ex As Exception
            Throw New Exception("CadastraCofins -" & vbCrLf & Ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Registers a PIS code with its direction flag and rate, using the caller's command.
    ''' </summary>
    Private Function CadastraPis(ByVal sCodPis As String, ByVal sFlgPis As String, _
                                 ByVal dPer As Decimal, ByRef oComando As GenericCommand) As Boolean
        Try
            oComando.CommandText = LandeZaOn.Pis(sCodPis, sFlgPis, dPer)
            Return _oAdo.GenericExecSqlNonQuery(oComando, True, False, True, True)
        Catch Ex As Exception
            Throw New Exception("CadastraPis -" & vbCrLf & Ex.Message)
        End Try

    End Function
    ''' <summary>
    ''' Creates or adjusts one fiscal operation. It returns True only when an insert or update ran
    ''' and reported success; an existing operation with the same tax code and rate returns False
    ''' without writing.
    ''' </summary>
    Private Function CadastraOperacao(ByVal sCOD_CLASSIFICACAO As String, _
                                ByVal sCOD_CFOP As String, _
                                ByVal sCOD_TRIBUTACAO As String, _
                                ByVal sCOD_SITUACAO As String, _
                                ByVal sFLG_TIPO_OPERACAO As String, _
                                ByVal sFLG_OPERACAO As String, _
                                ByVal sCOD_ORIGEM As String, _
                                ByVal dPER_TRIBUTACAO As Decimal, _
                                ByVal dPER_SITUACAO As Decimal, _
                                ByVal sFLG_CGCPF As String, _
                                ByVal sFLG_PRINCIPAL As String, _
                                ByVal sFLG_ESTADO As String, _
                                ByVal dVLR_IPI As Decimal, _
                                ByVal sDSC_OPERACAO As String, _
                                ByVal sFLG_DEFAULT As String, _
                                ByVal sCOD_PIS As String, _
                                ByVal sFLG_PIS As String, _
                                ByVal sCOD_COFINS As String, _
                                ByVal sFLG_COFINS As String, _
                                ByVal sCOD_LOJA As String, _
                                ByVal sCOD_PRODUTO As String, _
                                ByVal oConexao As Object) As Boolean
        ' Uses its own command and executor on the given connection, so the caller's shared
        ' command is left untouched.
        Dim oComando As New GenericCommand
        Dim oInteres As New ADOSeven.GenericSql
        Dim oDadosInteres As New DataTable
        Dim bExiste As Boolean = False

        Try
            CadastraOperacao = False
            oComando.Connection = oConexao
            ' An operation is identified by classification, operation type, operation flag,
            ' CGC/CPF flag, state flag and store; only these six values are in the lookup.
            oComando.CommandText = LandeZaOn.Operacaofiscal(
                sCOD_CLASSIFICACAO, sFLG_TIPO_OPERACAO, sFLG_OPERACAO,
                    sFLG_CGCPF, sFLG_ESTADO, sCOD_LOJA)
            If oInteres.GenericReadSql(oDadosInteres, oComando, "Operacao", Nothing, True) AndAlso
                oDadosInteres.Rows.Count > 0 Then
                bExiste = True
            End If
            ' No matching row: inserts the full operation with all its tax, PIS and COFINS fields.
            If Not bExiste Then
                oComando.CommandText = LandeZaOn.InserirOperacao(sCOD_CLASSIFICACAO,
                                                       sCOD_CFOP, sCOD_TRIBUTACAO,
                                                       sCOD_SITUACAO,
                                                       sFLG_TIPO_OPERACAO,
                                                       sFLG_OPERACAO,
                                                       sCOD_ORIGEM,
                                                       dPER_TRIBUTACAO,
                                                       dPER_SITUACAO,
                                                       sFLG_CGCPF,
                                                       sFLG_PRINCIPAL,
                                                       sFLG_ESTADO,
                                                       dVLR_IPI,
                                                       sDSC_OPERACAO,
                                                       sFLG_DEFAULT,
                                                       sCOD_PIS,
                                                       sFLG_PIS,
                                                       sCOD_COFINS,
                                                       sFLG_COFINS,
                                                       sCOD_LOJA)
                CadastraOperacao = oInteres.GenericExecSqlNonQuery(
                    oComando, True, False, True, True)
            Else
                ' Only the first matching row is checked. If its tax code or tax rate differs from
                ' the values passed in, InserirDadosOperacao runs with the product code and CFOP
                ' added; other differences alone cause no write.
                If (oDadosInteres.Rows(0)("COD_TRIBUTACAO") <>
                    sCOD_TRIBUTACAO) OrElse (oDadosInteres.Rows(0)("PER_TRIBUTACAO") <> dPER_TRIBUTACAO) Then
                    oComando.CommandText = LandeZaOn.InserirDadosOperacao(sCOD_CLASSIFICACAO, sCOD_TRIBUTACAO, sCOD_SITUACAO, sFLG_TIPO_OPERACAO, sFLG_OPERACAO, dPER_TRIBUTACAO, sFLG_CGCPF, sFLG_ESTADO, sCOD_LOJA, sCOD_PRODUTO, sCOD_CFOP)
                    CadastraOperacao = oInteres.GenericExecSqlNonQuery(oComando, True, False, True, True)
                End If
            End If
        Catch Ex As Exception
            Throw New Exception("CadastraOperacao" & vbCrLf & Ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Sets up the standard button layout and focuses the product button. It also binds the shared
    ''' command to the global connection, which Conversor and its helpers depend on.
    ''' </summary>
    Private Sub FormProduto_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ClassSevAux.IniciarTelaPadrao(Me, ClassSevAux._lstButtons)
        ClassSevAux.Tela(False, Me)
        ProdutoButtonRedim.Select()
        VersaoLabel.Text = String.Empty
        VersaoLabel.Text = "VERSÃO 2.0 01/04/2024"

        _oComando.Connection = GenericCommand.GenericConnection
        ' Asks for the system QR code image for the Produto module. A picture box is added only
        ' when an image object and its bitmap both exist, placed and sized as that image object
        ' gives.
        Dim oQrCode As clsBarrasQrCode.BarrasQrCode.PositionImage = New clsBarrasQrCode.BarrasQrCode().QrCodePadrao(clsBarrasQrCode.clsQrCodeSistema.enumModulos.Produto)
        If (Not oQrCode Is Nothing AndAlso Not oQrCode.BitMap Is Nothing) Then
            Dim pbxQrcode As New PictureBox()

            pbxQrcode.BackColor = System.Drawing.Color.White
            pbxQrcode.Height = oQrCode.Height
            pbxQrcode.Image = oQrCode.BitMap
            pbxQrcode.Location = oQrCode.Location
            pbxQrcode.Name = "QrCodeSistema"
            pbxQrcode.Width = oQrCode.Width
            pbxQrcode.SizeMode = PictureBoxSizeMode.CenterImage
            ' Anchoring bottom-left keeps the QR code at that corner when the form is resized.
            pbxQrcode.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left

            Me.Controls.Add(pbxQrcode)
        End If
    End Sub


    Private Sub FormProduto_Resize(sender As Object, e As EventArgs) Handles MyBase.Resize
        ' Lays out the registered buttons again from the left edge of Label5Redim, with 10 and 10
        ' as the spacing values.
        ClassSevAux.FormResize(ClassSevAux._lstButtons, Label5Redim.Left, 10, 10)
    End Sub

    ''' <summary>
    ''' Imports fiscal product data from a chosen spreadsheet. For each data row it registers PIS
    ''' and COFINS codes, the CFOP and the sale and purchase operations at once. Then it runs one
    ''' SQL batch that upserts the manufacturer and the product. The code of the last product saved
    ''' is kept in LOG.INI so that an interrupted import resumes there.
    ''' </summary>
    Private Sub Conversor()

        Dim sCFOP As String
        Dim dPerIcms As Decimal
        Dim sSit As String
        Dim ConnExcel As New System.Data.OleDb.OleDbConnection
        Dim DtAdapter As OleDbDataAdapter
        Dim DtTable As New System.Data.DataTable
        Dim sCodClas As String = New String(String.Empty)
        Dim sDescricao As String = New String(String.Empty)
        Dim sTecnica As String = New String(String.Empty)
        Dim sCondInsert As String = New String(String.Empty)
        Dim sArquivo As String = New String(String.Empty)
        Dim lstProdutos As New List(Of DadosProd)
        Dim sbError As New System.Text.StringBuilder

        Try

            ' The dialog starts on DadosFiscais.xls in the current directory and accepts only an
            ' existing file.
            OpenFileDialog1.FileName = CurDir() & "\DadosFiscais.xls"
            OpenFileDialog1.DefaultExt = ".xls"
            OpenFileDialog1.Multiselect = False
            OpenFileDialog1.Title = "Dados Fiscais"
            OpenFileDialog1.CheckFileExists = True
            OpenFileDialog1.CheckPathExists = True

            Dim vResposta As System.Windows.Forms.DialogResult = OpenFileDialog1.ShowDialog(Me)
            sArquivo = OpenFileDialog1.FileName

            ' Cancel ends the import before anything is read or shown.
            If vResposta = Windows.Forms.DialogResult.Cancel Then
                Exit Sub
            End If

            If sArquivo = String.Empty Then
                MessageBox.Show(Me, "Selecione Um Arquivo Válido!",
                    "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If

            'Iniciar BarraProgresso 
            _oMsg = New FrmShowAlert
            _oMsg.lblMSG.Text = "Abrindo Arquivo."
            _oMsg.Show(Me)
            _oMsg.Refresh()

            ' The sheet DadosFiscais is read through ExcelDataReader, as the ACE OLE DB provider isn't on
            ' Mono: its first row names the columns.
            Using oLeitor = ExcelDataReader.ExcelReaderFactory.CreateReader(IO.File.OpenRead(sArquivo))
                Do
                    ' Only a sheet named DadosFiscais, in any letter case, is loaded, and only
                    ' when it has at least a header row. Every value is kept as read into columns
                    ' named by the header.
                    If oLeitor.Name.ToUpper = "DADOSFISCAIS" AndAlso oLeitor.Read() Then
                        For c As Integer = 0 To oLeitor.FieldCount - 1 : DtTable.Columns.Add("" & oLeitor.GetValue(c)) : Next
                        While oLeitor.Read() : DtTable.Rows.Add(Enumerable.Range(0, DtTable.Columns.Count).Select(Function(c) oLeitor.GetValue(c)).ToArray()) : End While
                    End If
                Loop While oLeitor.NextResult()
            End Using

            ' An empty or missing sheet skips the loop and leaves the resume key in LOG.INI
            ' unchanged.
            If DtTable.Rows.Count > 0 Then
                sCondInsert = String.Empty
                Dim sUltimo As String = String.Empty
                ' Loads the resume key, the last product code that was saved, from the
                ' ULTIMO/PRODUTO entry of LOG.INI.
                Publicas.objINI.VarInis("ULTIMO", "PRODUTO", sUltimo, CurDir() & "\LOG.INI", "R")

                ' Only rows from index 9 to Count-10 are processed. With 50 data rows, for
                ' example, indexes 9 to 40 are imported and the first nine and last nine rows are
                ' skipped.
                For I As Integer = 9 To DtTable.Rows.Count - 10
                    _oMsg.lblMSG.Text = "Linha " & I
                    _oMsg.lblMSG.Refresh()
                    _oMsg.Refresh()

                    ' With a resume key set, rows are skipped until one whose first column equals
                    ' it. That row is processed again, and every later row follows because the key
                    ' is cleared. A key that never matches skips the whole sheet.
                    If sUltimo = String.Empty OrElse sUltimo = DtTable.Rows(I).Item(0).ToString Then
                        sUltimo = String.Empty
                        _oComando.CommandText = String.Empty
                    With DtTable.Rows(I)
                        ' A manufacturer name in column 3 adds a block that looks the manufacturer
                        ' up by trade name, with quotes removed. If it is missing, a new one is
                        ' created with the smallest free numeric code, counting from 1. For
                        ' example, codes '1' and '2' taken gives '3'. Either way @CODFAB ends up
                        ' holding the code that the product statements below use.
                        If .Item(3).ToString.Trim <> String.Empty Then
                                sCondInsert = sCondInsert & " IF NOT EXISTS (SELECT  COD_FABRICANTE  FROM TB_FABRICANTE  WHERE  DSC_FANTASIA = '" & Publicas.objSTR.PadR(.Item(3).ToString.Trim.Replace("'", ""), 50, " ").Trim & "') " & vbCrLf & _
                             " BEGIN " & vbCrLf & _
                             "        SELECT @COUNT = 1, @CODFAB = '1' " & vbCrLf & _
                             "        WHILE @CODFAB <> '' " & vbCrLf & _
                             "        BEGIN " & vbCrLf & _
                             "           SELECT @CODFAB = (SELECT TOP 1 COD_FABRICANTE FROM TB_FABRICANTE WHERE COD_FABRICANTE = CONVERT(VARCHAR,@COUNT)) " & vbCrLf & _
                             "	            IF @CODFAB <> '' " & vbCrLf & _
                             "	            BEGIN " & vbCrLf & _
                             "		            SELECT @COUNT = @COUNT + 1  " & vbCrLf & _
                             "              END " & vbCrLf & _
                             "              IF @COUNT > 9999999 " & vbCrLf & _
                             "              BEGIN " & vbCrLf & _
                             "                 BREAK " & vbCrLf & _
                             "              END " & vbCrLf & _
                             "        END " & vbCrLf & _
                             "        SELECT @CODFAB =CONVERT(VARCHAR,@COUNT) " & vbCrLf & _
                             " " & vbCrLf & _
                             "        INSERT INTO TB_FABRICANTE ( " & vbCrLf & _
                             "               COD_FABRICANTE, " & vbCrLf & _
                             "               DSC_FANTASIA, " & vbCrLf & _
                             "               COD_TIPO_FABRICANTE, " & vbCrLf & _
                             "               STATUS_FABRICANTE) " & vbCrLf & _
                             "               VALUES( " & vbCrLf & _
                             "               @CODFAB, " & vbCrLf & _
                             "               '" & Publicas.objSTR.PadR(.Item(3).ToString.Trim.Replace("'", ""), 50, " ").Trim & "', " & vbCrLf & _
                                     "               'A', 'A') " & vbCrLf & _
                             " END " & vbCrLf & _
                             " ELSE " & vbCrLf & _
                             " BEGIN " & vbCrLf & _
                             "     SELECT @CODFAB =(SELECT  TOP 1 COD_FABRICANTE  FROM TB_FABRICANTE  WHERE  DSC_FANTASIA = '" & Publicas.objSTR.PadR(.Item(3).ToString.Trim.Replace("'", ""), 50, " ").Trim & "') " & vbCrLf & _
                             " END " & vbCrLf
                    End If

                        ' The classification must exist before the product script runs, because
                        ' the script looks COD_CLASSIFICACAO up by its description from column 4.
                        If .Item(4).ToString <> String.Empty Then
                             VerificaClassificacao(.Item(4), _oComando.Connection)
                        End If

                        ' The product block is built only for rows with a code in column 0. A row
                        ' without one can still send its manufacturer block and run its tax
                        ' registrations.
                        If .Item(0).ToString.Trim <> String.Empty Then
                            ' Both texts come from column 2 with quotes removed, go through PadR
                            ' with widths 30 and 100, and are then trimmed, uppercased and passed
                            ' through TiraAcento.
                            sDescricao = Publicas.objSTR.PadR(.Item(2).ToString.Trim.Replace("'", ""), 30, " ").Trim.ToUpper
                            sDescricao = Publicas.objAUX.TiraAcento(sDescricao)
                            sTecnica = Publicas.objSTR.PadR(.Item(2).ToString.Trim.Replace("'", ""), 100, " ").Trim.ToUpper
                            sTecnica = Publicas.objAUX.TiraAcento(sTecnica)
                            ' A product code not yet present is inserted. When no manufacturer
                            ' block ran, @CODFAB is still the NULL it gets from DECLARE, so the
                            ' product is saved without a manufacturer.
                            sCondInsert = sCondInsert & " IF NOT EXISTS(SELECT COD_PRODUTO FROM TB_PRODUTO_BASICO WHERE COD_PRODUTO = '" & .Item(0).ToString.Trim.Replace("'", "''") & "')  BEGIN" & vbCrLf & _
                                           "        INSERT INTO TB_PRODUTO_BASICO ( " & vbCrLf & _
                                           "                    COD_CLASSIFICACAO, " & vbCrLf & _
                                           "                    COD_PRODUTO, " & vbCrLf & _
                                           "                    DSC_PRODUTO, " & vbCrLf & _
                                           "                    DSC_TECNICO, " & vbCrLf & _
                                           "                    COD_FABRICANTE, " & vbCrLf & _
                                           "                    DTA_ULT_ALTERACAO) " & vbCrLf & _
                                           "                       VALUES( " & vbCrLf & _
                                           "                   (SELECT TOP 1 COD_CLASSIFICACAO FROM TB_CLASSIFICACAO WHERE DSC_CLASSIFICACAO = '" & .Item(4).ToString.Replace("'", "''") & "')," & vbCrLf & _
                                           "                   '" & .Item(0).ToString.Trim.Replace("'", "''") & "', " & vbCrLf & _
                                           "                   '" & sDescricao & "', " & vbCrLf & _
                                           "                   '" & sTecnica & "', " & vbCrLf & _
                                           "                   @CODFAB, " & vbCrLf & _
                                           "                   GETDATE()) " & vbCrLf

                            ' A stock row with fixed starting values (pack 1, prices 0.01, margin
                            ' 1) is added for the company store, and only when the product is new
                            ' and the company has a store code.
                            If Publicas.drEmpresa("COD_LOJA").ToString() <> String.Empty Then
                                sCondInsert = sCondInsert &
                                     "          INSERT INTO TB_PRODUTO_ESTOQUE( " & vbCrLf &
                                     "                COD_PRODUTO, " & vbCrLf &
                                     "                QTA_EMBALAGEM, " & vbCrLf &
                                     "                VALOR_COMPRA, " & vbCrLf &
                                     "                VALOR_VENDA, " & vbCrLf &
                                     "                PER_MARGEM, " & vbCrLf &
                                     "                VALOR_PMU, " & vbCrLf &
                                     "                COD_LOJA, " & vbCrLf &
                                     "                DTA_ULT_ALTERACAO) " & vbCrLf &
                                     "                VALUES( " & vbCrLf &
                                     "                '" & .Item(0).ToString.Trim.Replace("'", "''") & "', " & vbCrLf &
                                     "                1, " & vbCrLf &
                                     "                0.01, " & vbCrLf &
                                     "                0.01, " & vbCrLf &
                                     "                1, " & vbCrLf &
                                     "                0.01, " & vbCrLf &
                                     "                '" & Publicas.drEmpresa("COD_LOJA").ToString & "', " & vbCrLf &
                                     "                GETDATE()) " & vbCrLf
                            End If
                                ' An existing product keeps its code; its manufacturer,
                                ' classification and change date are updated.
                                sCondInsert = sCondInsert & " END " & vbCrLf & _
                         "  ELSE " & vbCrLf & _
                         " BEGIN " & vbCrLf & _
                         "   UPDATE TB_PRODUTO_BASICO SET " & vbCrLf & _
                         "        COD_FABRICANTE = @CODFAB, " & vbCrLf & _
                         "        COD_CLASSIFICACAO = (SELECT TOP 1 COD_CLASSIFICACAO FROM TB_CLASSIFICACAO WHERE DSC_CLASSIFICACAO = '" & .Item(4).ToString.Replace("'", "''") & "')," & vbCrLf & _
                         "        DTA_ULT_ALTERACAO = GETDATE() " & vbCrLf
                            ' The enclosing test already requires a product code, so the
                            ' descriptions of existing products are always overwritten here.
                            If .Item(0).ToString.Trim <> String.Empty Then
                                sCondInsert = sCondInsert & "     , DSC_PRODUTO ='" & sDescricao & "'  " & vbCrLf & "     , DSC_TECNICO ='" & sTecnica & "'  " & vbCrLf
                            End If
                            sCondInsert = sCondInsert & "  WHERE " & vbCrLf & _
                         "        COD_PRODUTO ='" & .Item(0).ToString.Trim.Replace("'", "''") & "' " & vbCrLf & _
                         " END" & vbCrLf
                    End If

                        ' PIS and COFINS codes and rates are registered with "S" from columns 8/9
                        ' and 12/14 and with "E" from columns 16/17 and 18/19. They run at once on
                        ' the shared command, before the product batch is built into it, and their
                        ' results are not checked.
                        If .Item(8).ToString <> String.Empty Then
                            CadastraPis(.Item(8).ToString, "S", .Item(9), _oComando)
                        End If
                        If .Item(12).ToString <> String.Empty Then
                            CadastraCofins(.Item(12).ToString, "S", .Item(14), _oComando)
                        End If
                        If .Item(16).ToString <> String.Empty Then
                            CadastraPis(.Item(16).ToString, "E", .Item(17), _oComando)
                        End If
                        If .Item(18).ToString <> String.Empty Then
                            CadastraCofins(.Item(18).ToString, "E", .Item(19), _oComando)
                        End If

                        ' Column 5 chooses the CFOP and the situation letter; only "TRIBUTADO"
                        ' reads a rate from column 6. Any other text, an empty cell included,
                        ' gives situation "N" with rate 0.
                        If .Item(5).ToString.ToUpper = "SUBSTITUIÇÃO" Then
                            sCFOP = "5405"
                            dPerIcms = 0
                            sSit = "F"
                        ElseIf .Item(5).ToString.ToUpper = "TRIBUTADO" Then
                            sCFOP = "5102"
                            If .Item(6).ToString = String.Empty Then
                                dPerIcms = 0
                            Else
                                dPerIcms = .Item(6)
                            End If
                            sSit = "T"
                        ElseIf .Item(5).ToString.ToUpper = "ISENTO" Then
                            sCFOP = "5102"
                            sSit = "I"
                            dPerIcms = 0
                        Else
                            sCFOP = "5102"
                            sSit = "N"
                            dPerIcms = 0
                        End If

                        ' The chosen CFOP is registered for every processed row, with flags "V"
                        ' and "S".
                        CadastraCFOP(sCFOP, "V", "S", _oComando)

                        ' The sSit test always passes, since every branch above sets it.
                        ' Operations are created only when classification (column 4) and situation
                        ' (column 7) are both filled.
                        If .Item(4).ToString <> String.Empty AndAlso _
                            .Item(7).ToString <> String.Empty AndAlso sSit <> String.Empty Then

                            ' One sale operation ("V"/"S", principal "S", PIS and COFINS from the
                            ' outgoing columns) and one purchase operation ("B"/"E", principal
                            ' "N", incoming columns) are registered for the company store.
                            CadastraOperacao(.Item(4).ToString, sCFOP, sSit, .Item(7).ToString, "V", "S", "0", dPerIcms,
                                0, "N", "S", "D", 0, "VENDA", "S", .Item(8).ToString, "S",
                                .Item(12).ToString, "S", Publicas.drEmpresa("COD_LOJA").ToString, .Item(0).ToString, _oComando.Connection)

                            CadastraOperacao(.Item(4).ToString, sCFOP, sSit, .Item(7).ToString, "B", "E", "0", dPerIcms,
                                0, "N", "N", "D", 0, "COMPRA", "S", .Item(16).ToString, "E",
                               .Item(18).ToString, "E", Publicas.drEmpresa("COD_LOJA").ToString, .Item(0).ToString, _oComando.Connection)
                        End If

                        If sCondInsert <> String.Empty Then
                            ' The variable declarations go before the row's script so that @CODFAB
                            ' and @COUNT are in scope for the manufacturer and product blocks.
                            ' Each row runs as its own batch.
                            _oComando.CommandText = " DECLARE @COUNT AS BIGINT, " & _
                                                " @CODFAB AS VARCHAR(15), " & _
                                                " @CODATR VARCHAR(5), " & _
                                                " @CODATR2 VARCHAR(5), " & _
                                                " @CODLIN VARCHAR(2), " & _
                                                " @CODDET VARCHAR(14), " & _
                                                " @CODCAMPO VARCHAR(2) " & _
                                                vbCrLf & sCondInsert
                            Try
                                ' After a successful batch the row's code is written to LOG.INI as
                                ' the resume point. A failure only adds the code to sbError and
                                ' the loop goes on. Either way sCondInsert is emptied so that no
                                ' statements carry over to the next row.
                                _oAdo.GenericExecSqlNonQuery(_oComando, True, False, True, True)

                                sUltimo = .Item(0).ToString.Trim
                                Publicas.objINI.VarInis("ULTIMO", "PRODUTO", sUltimo, CurDir() & "\LOG.INI", "W")
                                sUltimo = String.Empty
                            Catch ex As Exception
                                sbError.AppendLine(.Item(0).ToString.Trim & ", ")
                            End Try
                            sCondInsert = String.Empty

                        End If
                    End With
                    End If
                Next
                ' Reaching the end clears the resume key, so the next import starts from the first
                ' row. An exception thrown earlier leaves the last saved code in place for a
                ' resume.
                sUltimo = String.Empty
                Publicas.objINI.VarInis("ULTIMO", "PRODUTO", sUltimo, CurDir() & "\LOG.INI", "W")
            End If

            ' Product codes whose batch failed are written one per line, each followed by a comma,
            ' to a text file at the drive root; FileMode.Create replaces any earlier content.
            If sbError.ToString <> String.Empty Then

                If IO.File.Exists("C:\LEREXCEL.TXT") Then
                    IO.File.Delete("C:\LEREXCEL.TXT")
                End If

                Dim SW As New StreamWriter(New FileStream("C:\LERXML.TXT", FileMode.Create))
                SW.WriteLine(sbError)
                SW.Close()
            End If

        Catch ex As System.Threading.ThreadAbortException

        Catch Ex As Exception
            Throw New Exception("Erro Conversor" & vbCrLf & Ex.Message)
        Finally
            ' The OLE DB connection is closed only when it is not already closed; the progress
            ' window is always removed.
            If ConnExcel.State <> ConnectionState.Closed Then
                ConnExcel.Close()
            End If
            Call Auxiliar.FechaShow(_oMsg)
        End Try

    End Sub
    ''' <summary>
    ''' Makes sure that a classification with the given description exists for the current store.
    ''' When the lookup fails or finds nothing, it takes a code from CodClassfis and inserts an NCM
    ''' entry with that code and description.
    ''' </summary>
    Private Sub VerificaClassificacao(ByVal sDscClas As String, ByVal oConexao As Object)
        Dim dtClas As New DataTable
        Dim oComando As New GenericCommand

        Try
            oComando.Connection = oConexao
            oComando.CommandText = StringConexao.Classificacao(String.Empty, sDscClas, String.Empty, ProPublicas.sCodLoja)
            ' An empty query from StringConexao.Classificacao skips all checks and inserts.
            If oComando.CommandText <> String.Empty Then
                If Not _oAdo.GenericReadSql(dtClas, oComando, "Classificacao", Nothing, True) OrElse
                    dtClas.Rows.Count = 0 Then
                    dtClas = New DataTable
                    oComando.CommandText = StringConexao.CodClassfis()
                    ' Nothing is inserted when no code is available, so the product's
                    ' classification subselect may then find no row.
                    If _oAdo.GenericReadSql(dtClas, oComando, "Classfis", Nothing, True) AndAlso
                        dtClas.Rows.Count > 0 Then
                        Dim sCodCFis As String = dtClas.Rows(0)("CODIGO").ToString

                        oComando.CommandText = LandeZaOn.InserirNcm(dtClas.Rows(0)("CODIGO").ToString, sDscClas)
                        If _oAdo.GenericExecSqlNonQuery(oComando, True, False, True, True) Then
                            dtClas = New DataTable
                        End If
                    End If
                End If
            End If
        Catch Ex As Exception
            Throw New Exception("VerificaClassificacao" & vbCrLf & Ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Names the positions of the spreadsheet columns that Conversor reads by index. Columns 1, 10,
    ''' 11, 13 and 15 are not mapped.
    ''' </summary>
    Enum Colunas As Integer
        codigo = 0
        descricao = 2
        fabricante = 3
        ncm = 4
        tributacao = 5
        pertributacao = 6
        situacao = 7
        pissaida = 8
        perpissaida = 9
        cofinssaida = 12
        percofinssaida = 14
        pisentrada = 16
        perpisentrada = 17
        cofinsentrada = 18
        percofinsentrada = 19
    End Enum
    ''' <summary>
    ''' Value type holding five string fields for one product.
    ''' </summary>
    Structure DadosProd
        Dim SDESCRICAO As String
        Dim SFABRICANTE As String
        Dim SATRIBUTO As String
        Dim SLINHA As String
        Dim SEAN As String
    End Structure

    ''' <summary>
    ''' Keyboard shortcuts: C opens products, M promotions, P prices and F9 closes the form. Each
    ''' reuses the button handler, so the same permission checks apply.
    ''' </summary>
    Private Sub FormProduto_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Try
            Select Case e.KeyCode

                Case System.Windows.Forms.Keys.C
                    ' Ctrl must be the only modifier held. Ctrl+Shift+C, for example, does not
                    ' match and opens the product screen instead of the curves action, which is
                    ' allowed only for admins.
                    If Control.ModifierKeys = Keys.Control Then
                        If _bAdmin Then
                            Call ProPublicas.Curvas(Me, "P")
                        Else
                            MessageBox.Show(Me, "Usuário Não Autorizado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        End If
                    Else
                        Call ProdutoButton_Click(sender, New System.EventArgs)
                    End If
                Case System.Windows.Forms.Keys.M
                    Call PromocaoButton_Click(sender, New System.EventArgs)
                Case System.Windows.Forms.Keys.P
                    Call PrecoButton_Click(sender, New System.EventArgs)
                Case System.Windows.Forms.Keys.F9
                    Call F9Button_Click(sender, New System.EventArgs)

            End Select
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro FormProduto_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
End Class
