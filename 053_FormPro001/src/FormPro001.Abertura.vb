' Opens and drives a product registration form. Load checks two module permissions, sets the code
' field's length limit from Online.ini and shows the TUSS field by company branch. Shown then
' takes one of two routes: in normal mode a store dialog, a selection dialog and a search dialog
' pick the product; in reception mode (_bRecepcao) the fields are filled from _strRecepcao, from
' _drPesquisa or from a status-"A" search. Every query reuses _oComando, and each step closes
' _oMsg before opening a new alert so only one is visible. The store lists left in _frmLoja by
' Shown are what Inicial later copies products to.
Imports System.Data.SqlClient
Imports ZenreRa
Imports Conexao.ADOSeven
Imports System.Runtime.CompilerServices
Imports Almevik.ProPublicas
Imports Conexao
Imports Conexao.Util
Imports Almevik
Imports Auxiliares
Imports Auxiliares.Publicas


Partial Public Class FormPro001
    Inherits System.Windows.Forms.Form


    Dim _bPreenche As Boolean

    ''' <summary>
    ''' When True, HabProd forces both of its flags to False, so every product field is locked and
    ''' only F3 and Lote stay usable.
    ''' </summary>
    Public _bAtivacao As Boolean

    Private Sub FormPro001_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

        ' Default handed to the MaxCampo/CodProd lookup in Online.ini under the current directory;
        ' whatever value it holds after the call becomes the code field's limit.
        Dim sConf As String = "13"
        Try

            ' Outside reception mode the form starts fully transparent so it stays hidden while
            ' the dialogs in Shown run; Opacity is raised once a product is chosen or an error is
            ' shown.
            bShow = False
            If _bRecepcao = False Then
                Me.Opacity = 0
            End If

            ' Every command in the form runs through _oComando on this shared connection, so
            ' CommandText and Parameters are overwritten by each method.
            _oComando.Connection = GenericCommand.GenericConnection

            ' _bLinha later decides whether LinhaComboBox can be enabled; _bPreco decides in
            ' HabProd whether the price fields can ever be enabled.
            _bLinha = Permissao.Autoriza_Modulo_Funcao(614, ProPublicas.sUser, sCodLoja, _oComando.Connection, False, "", False)
            _bPreco = Permissao.Autoriza_Modulo_Funcao(623, ProPublicas.sUser, sCodLoja, _oComando.Connection, False, "", False)

            _bPreenche = False

            ' Closes any alert left open before creating a new one; the Finally block closes this
            ' one again when Load ends.
            Auxiliar.FechaShow(_oMsg)
            _oMsg = New Auxiliares.FrmShowAlert
            _oMsg.lblMSG.Text = " Verificando Configurações"
            _oMsg.Show(Me)
            _oMsg.lblMSG.Refresh()
            _oMsg.Refresh()

            objINI.VarInis("MaxCampo", "CodProd", sConf, CurDir() & "\Online.ini", "RW")
            ' Val returns 0 for non-numeric text, and a TextBox MaxLength of 0 removes the length
            ' limit instead of blocking input.
            If Microsoft.VisualBasic.Val(sConf) <> CodigoTextBox.MaxLength Then
                CodigoTextBox.MaxLength = Microsoft.VisualBasic.Val(sConf)
            End If


            ' The comparison ignores case, so "m" and "M" both show the TUSS label and box; every
            ' other value hides them.
            If drEmpresa("COD_RAMO").ToString.ToUpper = "M" Then
                TussLabel.Visible = True
                TussTextBox.Visible = True
            Else
                TussLabel.Visible = False
                TussTextBox.Visible = False
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormPro001_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' The form is made visible before closing so the error does not belong to an invisible
            ' window.
            If Me.Opacity = 0 Then
                Me.Opacity = 100
            End If
            Sair(False, Nothing)
        Finally
            Auxiliar.FechaShow(_oMsg)

        End Try
    End Sub

    Private Sub FormPro001_Shown(sender As System.Object, e As System.EventArgs) Handles Me.Shown
        Dim bLerTabela As Boolean = False
        Dim dtLoja As New DataTable

        Dim sValor As String = String.Empty.ToCharArray

        Try

            Application.DoEvents() : Me.Refresh()

            ' "N" is the fallback, and _bTecnica becomes True only when the stored value is "S" in
            ' any case; it is passed on to the search dialog.
            sValor = "N"
            Configuracao(Me, "GERAL", "Descricao Tecnica", sValor, ConfiguracaoEnum.String, String.Empty, sCodLoja, Auxiliar.TipoConexao.Local, "R")
            _bTecnica = sValor.ToUpper = "S"

            ' Multistore, normal mode: the form is hidden while the store dialog is modal.
            If bMultiloja AndAlso _bRecepcao = False Then

                _frmLoja = New FormLoja



                Me.Visible = False

                _frmLoja.Focus()
                _frmLoja.ShowDialog(Me)

                ' Leaving the store dialog loads the table and runs the F9 action, then returns;
                ' Finally still runs, but bLerTabela is False, so LerTabela is not called a second
                ' time.
                If _frmLoja.bSair Then
                    LerTabela()
                    F9Button_Click(sender, New System.EventArgs)
                    bLerTabela = False
                    Return
                Else


                    Me.Visible = True

                    ' Keeps the starting store before sCodLoja is replaced; a code in sCodMult
                    ' takes priority over the entry at _iLoja in arrCodLojas.
                    _sCodAux = sCodLoja

                    If Not _frmLoja.sCodMult = String.Empty Then
                        sCodLoja = _frmLoja.sCodMult
                    Else
                        sCodLoja = Trim(_frmLoja.arrCodLojas(_iLoja))
                    End If


                End If
            End If


            ' Combos are filled and the form is cleared before any product is loaded into it.
            fillcombo()

            LimpaForm(False)

            If _bRecepcao = False Then

                _objSel.sTipo = "P"
                ' The alert is closed first so it does not sit over the modal selection dialog.
                Auxiliar.FechaShow(_oMsg)
                _objSel.ShowDialog(Me)
                If _objSel.Sair = False Then

                    Me.Opacity = 100
                    Application.DoEvents() : Me.Refresh()

                    _oSele = _objSel.oSelecionado

                    ' The search dialog receives the selection made above, option "P" and the
                    ' technical-description flag.
                    _frmSl001.oSelecao = _oSele
                    _frmSl001.cOpcao = "P"c
                    _frmSl001._bTecnica = _bTecnica
                    _frmSl001.ShowDialog(Me)

                    Auxiliar.FechaShow(_oMsg)
                    _oMsg = New Auxiliares.FrmShowAlert
                    _oMsg.lblMSG.Text = "Carregando Informações ..."
                    _oMsg.Show(Me) : _oMsg.lblMSG.Refresh()
                    ' Blocks the UI thread for 500 ms while the alert is shown.
                    Threading.Thread.Sleep(500)


                    ' When the search dialog was left, Primeiro is called, and the code field is
                    ' locked only if a row ends up in _drPesquisa.
                    If _frmSl001.bSair Then
                        Application.DoEvents()
                        Primeiro()

                        bLerTabela = True

                        If _drPesquisa IsNot Nothing Then
                            CodigoTextBox.Enabled = False
                        End If
                    Else
                        Application.DoEvents()

                        ' A returned table means a product was picked: its row is kept in
                        ' _drPesquisa and shown. bLerTabela is set as well, so LerTabela runs here
                        ' and again in Finally.
                        If _frmSl001.objtable IsNot Nothing Then

                            bLerTabela = True

                            _drPesquisa = _frmSl001.drPesquisa
                            preenche(_drPesquisa, Nothing)
                            LerTabela()
                            CodigoTextBox.Enabled = False
                        End If
                    End If
                Else
                    ' Cancelling the selection dialog ends the same way as leaving the store
                    ' dialog.
                    LerTabela()
                    F9Button_Click(sender, New System.EventArgs)
                    bLerTabela = False
                End If
            Else

                If bMultiloja Then

                    _frmLoja = New FormLoja
                    ' Reception mode: the store passed in _sCodLoja is offered as the preselected
                    ' store.
                    _frmLoja.arrSelect.Add(_sCodLoja)

                    _frmLoja.ShowDialog(Me)

                    If Not _frmLoja.bSair Then

                        If Not _frmLoja.sCodMult = String.Empty Then
                            sCodLoja = _frmLoja.sCodMult
                        Else
                            sCodLoja = Trim(_frmLoja.arrCodLojas(_iLoja))
                        End If

                    Else
                        ' When the dialog is left and no store was passed in, the local store and
                        ' the company's DSC_LOJA are used. Both are added to the dialog's lists so
                        ' Inicial sees exactly that one store.
                        If _sCodLoja = String.Empty Then

                            'Loja Local
                            _sCodLoja = sCodLoja
                            _sDscLoja = drEmpresa("DSC_LOJA").ToString

                        End If

                        _frmLoja.arrCodLojas.Add(_sCodLoja)
                        _frmLoja.arrDscLojas.Add(_sDscLoja)

                    End If

                End If

                Auxiliar.FechaShow(_oMsg)

                _oMsg = New Auxiliares.FrmShowAlert
                _oMsg.lblMSG.Text = "Carregando Informações ..."
                _oMsg.Show(Me) : _oMsg.lblMSG.Refresh()

                ' Three reception cases in order: insert a new product from _strRecepcao, show the
                ' row already in _drPesquisa, or search among status "A" products; anything else
                ' is treated as a load error and the form closes.
                If _bInserir Then

                    _bFiscal = False

                    HabButton(False)

                    SituacaoLabel.Text = "ATIVO"

                    ' With no product code supplied, AdicionarCodigo supplies one.
                    If _strRecepcao.sCodPrd = Nothing OrElse _strRecepcao.sCodPrd = String.Empty Then
                        CodigoTextBox.Text = AdicionarCodigo()
                    Else
                        CodigoTextBox.Text = _strRecepcao.sCodPrd
                    End If

                    ' _bCadAlt is True only when lsAlt exists and has at least one item.
                    _bCadAlt = (_strRecepcao.lsAlt IsNot Nothing AndAlso _strRecepcao.lsAlt.Count > 0)
                    DescricaoTextBox.Text = _strRecepcao.sDscPrd
                    ' The technical description starts as a copy of the plain description.
                    TecnicaTextBox.Text = _strRecepcao.sDscPrd
                    ' Purchase and sale prices use iCasasVlr decimals, packaging uses 0 and margin
                    ' uses 4.
                    PrecocompraTextBox.Text = objAUX.FormatDec(_strRecepcao.dCompra, iCasasVlr, True)
                    EmbalagemTextBox.Text = objAUX.FormatDec(_strRecepcao.dEmbalagem, 0, True)
                    PrecoVendaTextBox.Text = objAUX.FormatDec(_strRecepcao.dVenda, iCasasVlr, False)
                    MargemTextBox.Text = objAUX.FormatDec(_strRecepcao.dMargem, 4, True)

                    CodigoTextBox.Enabled = True
                    CodigoTextBox.Select()
                ElseIf _drPesquisa IsNot Nothing Then
                    Preenche(_drPesquisa, Nothing)

                ElseIf _bCadRecep Then

                    _oSele.sStatus = "A"

                    _frmSl001.oSelecao = _oSele
                    _frmSl001.cOpcao = "P"c
                    _frmSl001._bTecnica = _bTecnica
                    _frmSl001.ShowDialog(Me)

                    Auxiliar.FechaShow(_oMsg)
                    _oMsg = New Auxiliares.FrmShowAlert
                    _oMsg.lblMSG.Text = "Carregando Informações ..."
                    _oMsg.Show(Me) : _oMsg.lblMSG.Refresh()
                    Threading.Thread.Sleep(500)


                    If _frmSl001.bSair Then
                        Application.DoEvents()
                        Primeiro()

                        bLerTabela = True

                        If _drPesquisa IsNot Nothing Then
                            CodigoTextBox.Enabled = False
                        End If
                    Else
                        Application.DoEvents()

                        If _frmSl001.objtable IsNot Nothing Then

                            bLerTabela = True

                            _drPesquisa = _frmSl001.drPesquisa
                            preenche(_drPesquisa, Nothing)
                            LerTabela()
                            CodigoTextBox.Enabled = False
                        End If
                    End If

                Else
                    MessageBox.Show(Me, "Erro ao Carregar Informações do Produto .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Sair(False, Nothing)
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormPro001_Show", MessageBoxButtons.OK, MessageBoxIcon.Error)
            If Me.Opacity = 0 Then
                Me.Opacity = 100
            End If
            Sair(False, Nothing)
        Finally

            ' Runs on every exit, including after an exception, whenever a product path had
            ' already set the flag.
            If bLerTabela Then
                LerTabela()
                DescricaoTextBox.Focus()
            End If


            Auxiliar.FechaShow(_oMsg)
            Application.DoEvents()

        End Try
    End Sub

    Private Function GravaDemanda() As Boolean
        Dim sLoja As String = String.Empty.ToCharArray

        Dim sCodProduto As String = String.Empty.ToCharArray
        Dim iQtdeCAnt As Decimal

        Try

            GravaDemanda = False

            sCodProduto = Trim(CodigoTextBox.Text)

            ' The current date is formatted once and used as the date of the occurrence log entry.
            _sData = _oData.DToST(PegaData(), False)

            ' The stored value is read into iQtdeCAnt before asking, so it can be restored on
            ' refusal or shown as the old value in the log.
            PegaDemandaCAnt(sCodProduto, iQtdeCAnt)

            ' The default button is No, so pressing Enter leaves the demand unchanged.
            If MessageBox.Show(Me, "Confirma Alteração da Demanda Calculada ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then

                _oComando.CommandText = CommandProduto.UpdateDemandaC()

                With _oComando.Parameters
                    .Clear()
                    .AddWithValue("@CODLOJA", sCodLoja)
                    .AddWithValue("@CODPRODUTO", sCodProduto)
                    ' Convert.ToDecimal throws on non-numeric text; the Catch shows the error and
                    ' the method returns False.
                    .AddWithValue("@QTADEMANDACALCULADA", Convert.ToDecimal(DcalculadaTextBox.Text))
                End With

                If _oAdo.GenericExecSqlNonQuery(_oComando, True, False, True, True) = False Then
                    MessageBox.Show(Me, "Demanda Calculada Não Alterada.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Else

                    GravaDemanda = True

                    If sLoja = String.Empty Then
                        sLoja = sCodLoja
                    End If

                    ' The log entry records the old and new values, both formatted with iCasasQtd
                    ' decimals, against this store and product code.
                    Registra_Ocor("Alterada Demanda Calculada de " & objAUX.FormatDec(iQtdeCAnt, iCasasQtd, True) & " Para " & objAUX.FormatDec(DcalculadaTextBox.Text, iCasasQtd, True), _sData, sLoja, "P", Trim(CodigoTextBox.Text), ProPublicas.sUser, Nothing)

                End If
            Else
                ' On refusal the box gets the stored value back and the method returns False.
                DcalculadaTextBox.Text = objAUX.FormatDec(iQtdeCAnt, iCasasQtd, True)
            End If


        Catch ex As Exception
            GravaDemanda = False
            MessageBox.Show(Me, ex.Message, "Erro GravaDemanda", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try

    End Function

    Private Function GravaInv(sNroInv As String, sCodLoja As String) As Boolean
        Try

            GravaInv = False

            ' The statement text is built from the user, the inventory number, the company's
            ' DTA_FATURAMENTO, the store and the trimmed product code.
            _oComando.CommandText = CommandProduto.InvForcado(ProPublicas.sUser,
                                                           sNroInv,
                                                           _oData.DToS(drEmpresa("DTA_FATURAMENTO")),
                                                           sCodLoja,
                                                           CodigoTextBox.Text.Trim)

            ' Returns the execution result, so False means the statement did not run successfully.
            Return _oAdo.GenericExecSqlNonQuery(_oComando, True, False, True, True)

        Catch ex As Exception
            ' Errors are rethrown with the method name prefixed, so the caller has to handle them.
            Throw New Exception("GravaInv" & vbCrLf & ex.Message)
        End Try
    End Function

    Private Sub HabProd(bHab As Boolean, bLojas As Boolean)

        Try

            ' Activation mode overrides both arguments, and only Lote stays enabled among these
            ' buttons.
            If _bAtivacao Then
                bLojas = False
                bHab = False

                CancelarButton.Enabled = False
                F6Button.Enabled = False
                F7Button.Enabled = False
                F11Button.Enabled = False
                F8Button.Enabled = False
                LoteButton.Enabled = True
            Else
                CancelarButton.Enabled = True
                F6Button.Enabled = True
                F7Button.Enabled = True
                F11Button.Enabled = True
                F8Button.Enabled = True
                LoteButton.Enabled = True
            End If

            F3Button.Enabled = True

            ' bLojas governs the descriptive fields; bHab governs stock, demand, discount and
            ' validity fields.
            ArredCheckBox.Enabled = bLojas
            Atributo1ComboBox.Enabled = bLojas
            Atributo2ComboBox.Enabled = bLojas
            ClassificacaoTextBox.Enabled = bLojas
            ComplComboBox.Enabled = bLojas
            LarguraComboBox.Enabled = bLojas
            AlturaComboBox.Enabled = bLojas
            ComprimentoComboBox.Enabled = bLojas
            ComplTextBox.Enabled = bLojas
            LarguraTextBox.Enabled = bLojas
            AlturaTextBox.Enabled = bLojas
            ComprimentoTextBox.Enabled = bLojas
            ControleCheckBox.Enabled = bLojas
            DcalculadaTextBox.Enabled = bHab
            DescontoTextBox.Enabled = bHab
            DescricaoTextBox.Enabled = bLojas
            ProprioCheckBox.Enabled = bLojas
            DinformadaTextBox.Enabled = bHab
            EnderecoComboBox.Enabled = bHab
            EtiquetaComboBox.Enabled = bHab
            FabricanteTextBox.Enabled = bLojas
            GrupoComboBox.Enabled = bLojas
            KitCheckBox.Enabled = bLojas

            ' Even when bLojas is True, Linha is enabled only with the _bLinha permission.
            If bLojas Then
                LinhaComboBox.Enabled = _bLinha
            Else
                LinhaComboBox.Enabled = False
            End If

            MaximoTextBox.Enabled = bHab
            MaxSimNaoLabel.Enabled = bHab
            MinimoTextBox.Enabled = bHab
            ProprioCheckBox.Enabled = bLojas
            TecnicaTextBox.Enabled = bLojas
            TipoComboBox.Enabled = bLojas
            UnidadeComboBox.Enabled = bLojas
            ValorDescontoTextBox.Enabled = bHab
            ValidoTEditData.Enabled = bHab

            ' Without the _bPreco permission the price fields stay disabled whatever bHab is.
            If _bPreco Then
                EmbalagemTextBox.Enabled = bHab
                PrecocompraTextBox.Enabled = bHab
                PrecoVendaTextBox.Enabled = bHab
                EntradaTextBox.Enabled = bHab
                MargemTextBox.Enabled = bHab
            Else
                EmbalagemTextBox.Enabled = False
                PrecocompraTextBox.Enabled = False
                PrecoVendaTextBox.Enabled = False
                EntradaTextBox.Enabled = False
                MargemTextBox.Enabled = False
            End If

            F4Button.Enabled = bLojas
            F5Button.Enabled = bLojas
            ' This replaces the F6 state set above, so F6 ends up following bLojas, even in
            ' activation mode.
            F6Button.Enabled = bLojas
            ReducaoCheckBox.Enabled = bLojas
            ' ReducaoButton is only ever disabled here, when the box is checked and bLojas is
            ' False; otherwise its state is left as it was.
            If ReducaoCheckBox.Checked AndAlso bLojas = False Then
                ReducaoButton.Enabled = bLojas
            End If

            ' When the company flag is "S", the code field is locked after any earlier enabling.
            If drEmpresa("FLG_CODIGO_PRODUTO").ToString = "S" Then
                CodigoTextBox.Enabled = False
            End If

            MargemCheckBox.Enabled = bHab

            FCPButton.Enabled = bHab

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro HabProd", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try

    End Sub

    Private Sub HabButton(bAtiva As Boolean)

        Try

            AtivaButton.Enabled = bAtiva
            CancelarButton.Enabled = bAtiva
            ExcluirButton.Enabled = bAtiva
            F3Button.Enabled = bAtiva
            F4Button.Enabled = bAtiva
            F5Button.Enabled = bAtiva
            F6Button.Enabled = bAtiva
            F8Button.Enabled = bAtiva
            F7Button.Enabled = bAtiva
            F11Button.Enabled = bAtiva
            LoteButton.Enabled = bAtiva

            ' While inserting, Linha is enabled regardless of _bLinha, and stock is editable only
            ' outside reception mode.
            If _bInserir Then
                If _bRecepcao = False Then EstoqueTextBox.Enabled = True
                LinhaComboBox.Enabled = True
            Else
                EstoqueTextBox.Enabled = False
                LinhaComboBox.Enabled = _bLinha
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro HabButton", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub Inicial()
        Try

            VerificaAlteracao(Nothing)

            ' The default button is No because confirming deletes the selected stores' products
            ' before registering them again.
            If MessageBox.Show(Me, "Confirma Realizar Cadastro Inicial? " & vbCrLf &
                               "Essa Função Primeiro Apaga os Produto da Loja(s) Selecionada(s), " & vbCrLf &
                               "Em Seguida Cadastra os Produtos Igual ao Multiloja. ", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then

                _sData = _oData.DToST(PegaData(), False)


                ' The statement is built once and reused for every target store; only its
                ' parameters change in the loop.
                _oComando.CommandText = StringConexao.Inicial(False, False)

                _frmInfo = New Almevik.FormInfo

                ' The confirmation lists the stores from _frmLoja, so this needs the store dialog
                ' to have been created in Shown; otherwise the error is caught below and shown.
                _frmInfo.arrDscLojas = _frmLoja.arrDscLojas

                _frmInfo.sMsg = " Cadastro Inicial Para as Seguinte(s) Loja(s) "

                _frmInfo.ShowDialog(Me)

                If _frmInfo.bResult Then

                    Auxiliar.FechaShow(_oMsg)
                    _oMsg = New Auxiliares.FrmShowAlert
                    _oMsg.lblMSG.Text = " Aguarde..."
                    _oMsg.Show(Me)
                    _oMsg.Refresh()
                    _oMsg.lblMSG.Refresh()
                    Application.DoEvents()

                    ' Each store in the dialog list except the current one is a target; the
                    ' current store is the source.
                    For i As Integer = 0 To _frmLoja.arrCodLojas.Count - 1
                        If Not Trim(sCodLoja) = Trim(_frmLoja.arrCodLojas(i)) Then

                            With _oComando.Parameters
                                .Clear()
                                .AddWithValue("@CODLOJA", sCodLoja)
                                .AddWithValue("@CODLOJANOVA", Trim(_frmLoja.arrCodLojas(i)))
                                .AddWithValue("@DATA", _sData)

                            End With

                            ' Only successful runs are logged, with the SQL text appended; failed
                            ' stores are skipped without a message.
                            If _oAdo.GenericExecSqlNonQuery(_oComando, True, False, True, True) Then


                                Registra_Ocor("Cadastro Inicial " & Trim(_frmLoja.arrCodLojas(i)) & " Usuário " & ProPublicas.sUser & vbCrLf & _oComando.CommandText, _sData, sCodLoja, "P", Trim(CodigoTextBox.Text), ProPublicas.sUser, Nothing)

                            End If

                        End If
                    Next

                End If
            End If


        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Inicial", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
