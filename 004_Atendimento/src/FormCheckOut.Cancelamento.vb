' Manages the checkout screen's seller change, the cancellation of a sale or quote, a
' payment-based sale summary, and the enabling of checkout controls. AlteraVendedor runs a logon
' dialog, sets _drVendedor and can start a new quote. Cancelamento reads the sale, builds a cancel
' command, runs the fiscal step that matches the register's device and only then writes the
' cancellation to the database. If that fails, it restores the quote status. Every read and write
' goes through the shared _oComandoLocal, so each step overwrites its CommandText and Parameters.
' The register row _drCaixa supplies the flags that choose devices and control states.
Imports ClassSAT.SAT
Imports Auxiliares
Imports Auxiliares.Publicas
Imports Auxiliares.Auxiliar
Imports Auxiliares.Extencoes
Imports ClassNota.Nota
Imports Conexao.ADOSeven
Imports Conexao.Funcoes
Imports Conexao.FuncoesGlobais
Imports ImpressoraFiscal
Imports Almevik
Imports Almevik.ClassEstrutura
Imports Almevik.ProPublicas
Imports ClassNota

Partial Public Class FormCheckOut
    Inherits System.Windows.Forms.Form

#Region "Verifica / Altera Vendedor"
    ''' <summary>
    ''' Opens the logon dialog for module 560 on the local connection. It also handles the F9
    ''' abandon request, and when bInicia is set and a seller is present it starts a quote and
    ''' resets the screen.
    ''' </summary>
    Private Sub AlteraVendedor(bInicia As Boolean)
        'Verifica Vendedor
        Dim FrmLogon As New Conexao.FormLogSql
        ' Kept so that a refused or blank logon can put the previous seller back in _drVendedor.
        Dim drAnterior As DataRow = _drVendedor

        Try
            FrmLogon._sCodLoja = sCodLoja
            FrmLogon._iModulo = 560
            FrmLogon._bCaixa = True
            FrmLogon._oConexao = _oComandoLocal.Connection
            FrmLogon.ShowDialog(Me)
            If Not FrmLogon._drUsuario Is Nothing Then
                ' When the dialog returned through F9, the returned user row is ignored and the
                ' seller is left unchanged.
                If Not FrmLogon._bF9 Then
                    _drVendedor = Nothing
                    ' The seller row is taken before the access check. When access is refused or the
                    ' typed user is blank, the previous seller, still shown in the code box, stays.
                    _drVendedor = FrmLogon._drUsuario
                    If FrmLogon._bAcesso AndAlso Not Trim(FrmLogon.UsuarioTextBox.Text) = String.Empty Then
                        VendedorTextBox.Text = Trim(FrmLogon.UsuarioTextBox.Text)
                        DscVendedorLabel.Text = _drVendedor.Item("DSC_USUARIO_SISTEMA").ToString
                    Else
                        MessageBox.Show(Me, "Usuário Não Autorizado", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        _drVendedor = drAnterior
                    End If
                End If
            End If

            ' The abandon question appears only while F9Button is disabled; with it enabled, an F9
            ' return falls through to the quote start below.
            If FrmLogon._bF9 Then
                If Not F9Button.Enabled Then
                    If MessageBox.Show(Me, "Confirma Abandono do Check-Out ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                        _bFecha = True
                        Sair()
                    Else
                        ' Answering No reopens the logon through a recursive call with the same
                        ' bInicia. Each further No nests one more call until a seller is chosen or
                        ' the checkout is abandoned.
                        _bCancelClose = True
                        AlteraVendedor(bInicia)
                    End If
                    ' Leaving here keeps the outer call from starting a second quote after the
                    ' nested call has already handled bInicia.
                    Exit Sub
                End If
            End If

            ' _drVendedor may still hold the previous seller after a refusal, so a quote can start
            ' with that seller. IniciaTelaCheck runs only if IniciaOrcamento returns True.
            If Not _drVendedor Is Nothing Then
                If bInicia Then
                    If IniciaOrcamento() Then
                        IniciaTelaCheck(True, True)
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro AlteraVendedor", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
#End Region

#Region "Cancelamentos"

    ''' <summary>
    ''' Returns True only when a cancellation was recorded. A sale that is found goes through the
    ''' device-specific cancel. A missing sale, when bOrcamento is set, cancels the quote by number
    ''' and date with sDscObs. Otherwise there is nothing to cancel and the result is True.
    ''' Exceptions are rethrown with the trail of steps reached.
    ''' </summary>
    Private Function Cancelamento(sNroVda As String, sDtVda As String, bOrcamento As Boolean, sDscObs As String) As Boolean
        Dim dtsRetorno As New DataTable
        Dim sDtHoraVda As New String(Chr(0), 0)
        Dim sCupomCanc As New String(Chr(0), 0)
        Dim sMsg As New String(Chr(0), 0)
        Dim sMsgErro As New String(Chr(0), 0)
        Dim sNota As New String(Chr(0), 0)
        Dim sChaveCan As New String(Chr(0), 0)
        Try

            ' Starts as False; only the success branches below set it to True.
            Cancelamento = False

            sCupomCanc = _drCaixa.Item("COD_IMPRESSORA_FISCAL").ToString.ToUpper
            ' sMsgErro collects step names, each followed by CR LF. It is used only in the
            ' rethrown exception, to show how far the cancellation got.
            sMsgErro = "Seleciona Venda" & Chr(13) + Chr(10)
            _oComandoLocal.CommandText = ComandoClass.SelectVenda(sCodLoja, Not _bEcf, sNroVda, True)
            If _oAdo.GenericReadSql(dtsRetorno, _oComandoLocal, "TB_VENDAS") AndAlso dtsRetorno.Rows.Count > 0 Then
                sMsgErro &= "Venda Encontrada" & Chr(13) + Chr(10)
                ' A sale from another terminal only triggers a warning; the cancellation still
                ' goes ahead.
                If Not _drCaixa.Item("COD_TERMINAL").ToString.Trim = dtsRetorno.Rows(0).Item("COD_TERMINAL").ToString.Trim Then
                    MessageBox.Show(Me, "Venda Realizada no Terminal " & dtsRetorno.Rows(0).Item("COD_TERMINAL").ToString.Trim & ", Verifique .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If
                sMsgErro &= "Autorizado" & Chr(13) + Chr(10)
                ' A sale whose STS_ORCAMENTO is "C" is not processed again; FuncoesClass.Mensagem
                ' receives that status instead.
                If Not (Trim(dtsRetorno.Rows(0).Item("STS_ORCAMENTO")) = "C") Then
                    ' The sale number box and _sVenda change before any write. On failure, _sVenda
                    ' is reset from _strOrcamento further down, but the box is left disabled.
                    NroVendaTextBox.Enabled = False
                    _sVenda = "C"

                    sMsgErro &= "Confirmado Cancelamento" & Chr(13) + Chr(10)

                    ' The converted date-time both builds the command text and fills @DTAHRAVENDA,
                    ' so the two always agree.
                    sDtHoraVda = _oData.DToST(CDate(dtsRetorno.Rows(0).Item("DTA_HRA_VENDA")))
                    _oComandoLocal.CommandText = StringCancel(sNroVda, sDtHoraVda)
                    ' Clearing removes parameters left by earlier uses of the shared command
                    ' before the five cancel parameters are added.
                    With _oComandoLocal.Parameters
                        .Clear()
                        .AddWithValue("@CODLOJA", sCodLoja)
                        .AddWithValue("@NROVENDA", dtsRetorno.Rows(0).Item("NRO_VENDA"))
                        .AddWithValue("@DTAHRAVENDA", sDtHoraVda)
                        .AddWithValue("@NROORCAMENTO", dtsRetorno.Rows(0).Item("NRO_ORCAMENTO"))
                        .AddWithValue("@DTAORCAMENTO", _oData.DToST(CDate(dtsRetorno.Rows(0).Item("DTA_ORCAMENTO"))))
                    End With
                    ' An empty text from StringCancel skips every device step, leaves the result
                    ' False and leads to the generic error below.
                    If _oComandoLocal.CommandText <> String.Empty Then
                        ' The alert is modeless, and the explicit Refresh calls paint it before
                        ' the blocking work runs on the UI thread.
                        _oMsg = New FrmShowAlert()
                        _oMsg.lblMSG.Text = "Efetuando Cancelamento"
                        _oMsg.Show(Me)
                        _oMsg.lblMSG.Refresh()
                        _oMsg.Refresh()

                        sMsgErro &= "Efetuando Cancelamento" & Chr(13) + Chr(10)
                        If _bEcf Then
                            sMsgErro &= "Impressora Fiscal" & Chr(13) + Chr(10)
                            ' Only the last coupon can be cancelled. Both COO values are
                            ' left-padded with "0" to 6 characters before comparing, so a printer
                            ' "123" matches a stored "000123".
                            If Not objSTR.PadL(ImpressoraFiscal.Fiscal.COO(sCupomCanc, _drCaixa.Item("COD_TERMINAL").ToString), 6, "0") = objSTR.PadL(Trim(dtsRetorno.Rows(0).Item("COO").ToString), 6, "0") Then
                                MessageBox.Show(Me, "Venda Informada Não é o Último Cupom Emitido ." & Chr(13) + Chr(10) & "Cancelamento Não Permitido !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            Else
                                If _oAdo.GenericExecSqlNonQuery(_oComandoLocal, False, False, True, True) Then
                                    Cancelamento = True
                                Else
                                    MessageBox.Show(Me, "Não Foi Possível Gravar Cancelamento !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                End If
                            End If
                        Else
                            ' Without a fiscal printer, the device code chooses the path. A code
                            ' other than N, 0 or M matches no case, leaves the result False and
                            ' shows the generic error.
                            Select Case _drCaixa.Item("COD_IMPRESSORA_FISCAL").ToString.ToUpper
                                Case "N"
                                    sMsgErro &= "Nota" & Chr(13) + Chr(10)
                                    ' The database cancel command runs only after GravaNota
                                    ' succeeds with operation "C" and the sale's note identifiers.
                                    If GravaNota(sMsg, _oComandoLocal, String.Empty, "C", Nothing, 0D, Trim(dtsRetorno.Rows(0).Item("IDE_NOTA").ToString), Trim(dtsRetorno.Rows(0).Item("NRO_NOTA").ToString), Trim(dtsRetorno.Rows(0).Item("NRO_SERIE").ToString), Trim(dtsRetorno.Rows(0).Item("NRO_MODELO").ToString)) Then
                                        If _oAdo.GenericExecSqlNonQuery(_oComandoLocal, False, False, True, True) Then
                                            Cancelamento = True
                                        Else
                                            MessageBox.Show(Me, "Não Foi Possível Gravar Cancelamento !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                        End If
                                    Else
                                        MessageBox.Show(Me, "Não Foi Possível Gravar Nota !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                    End If

                                Case "0"
                                    ' Filled for both the SAT and the NFCe paths; sNRO_VENDA
                                    ' receives the quote number, NRO_ORCAMENTO, not NRO_VENDA.
                                    _strVenda = New ClassEstrutura.TB_VENDAS
                                    With _strVenda
                                        .sDTA_HRA_VENDA = _oData.DToST(CDate(dtsRetorno.Rows(0).Item("DTA_HRA_VENDA").ToString.Trim))
                                        .sNRO_VENDA = dtsRetorno.Rows(0).Item("NRO_ORCAMENTO").ToString.Trim
                                    End With

                                    ' Terminal type "S" takes the SAT path; any other value takes
                                    ' the NFCe path.
                                    If _drCaixa.Item("FLG_TIPO_TERMINAL").ToString.Trim.ToUpper = "S" Then
                                        sMsgErro &= "Sat" & Chr(13) + Chr(10)
                                        _strCfec = New ClassSAT.SAT.RetornoSat
                                        With _strCfec
                                            .sChAcesso = dtsRetorno.Rows(0).Item("KEY_ACESSO").ToString.Trim
                                            .sCdCnpjCpf = dtsRetorno.Rows(0).Item("NRO_CNPJ").ToString.Trim
                                            .sNrNum = dtsRetorno.Rows(0).Item("NRO_CONTROLE").ToString.Trim
                                        End With
                                        ' The database write follows only a successful GravaSat;
                                        ' any failure text comes back in sMsg and is shown.
                                        If GravaSat(sMsg, True, Nothing) Then
                                            If _oAdo.GenericExecSqlNonQuery(_oComandoLocal, False, False, True, True) Then
                                                Cancelamento = True
                                            Else
                                                MessageBox.Show(Me, "Não Foi Possível Gravar Cancelamento !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                            End If
                                        Else
                                            MessageBox.Show(Me, "Não Foi Possível Gravar SAT !" & Chr(13) + Chr(10) & sMsg, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                        End If
                                    Else
                                        sMsgErro &= "Nfce" & Chr(13) + Chr(10)
                                        _strNfce = New DadosNfcE
                                        With _strNfce
                                            .sChaveAcesso = dtsRetorno.Rows(0).Item("KEY_ACESSO").ToString.Trim
                                            .sNumNfce = dtsRetorno.Rows(0).Item("NRO_CONTROLE").ToString.Trim
                                            .sProtocolo = dtsRetorno.Rows(0).Item("NRO_PROTOCOLO").ToString.Trim
                                            .sNumModelo = dtsRetorno.Rows(0).Item("NRO_MODELO").ToString.Trim
                                            .sNumSerie = dtsRetorno.Rows(0).Item("NRO_SERIE").ToString.Trim
                                        End With
                                        ' As with SAT, the database write runs only after
                                        ' GravaNfce succeeds, and sMsg carries its failure text.
                                        If GravaNfce(sMsg, True, Nothing) Then
                                            If _oAdo.GenericExecSqlNonQuery(_oComandoLocal, False, False, True, True) Then
                                                Cancelamento = True
                                            Else
                                                MessageBox.Show(Me, "Não Foi Possível Gravar Cancelamento !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                            End If
                                        Else
                                            MessageBox.Show(Me, "Não Foi Possível Gravar NFCe !" & Chr(13) + Chr(10) & sMsg, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                        End If
                                    End If
                                Case "M"
                                    sMsgErro &= "Homol" & Chr(13) + Chr(10)
                                    ' This path has no fiscal document step; the result is just
                                    ' the outcome of the database command.
                                    Cancelamento = _oAdo.GenericExecSqlNonQuery(_oComandoLocal, False, False, True, True)
                                    If Cancelamento = False Then
                                        MessageBox.Show(Me, "Não Foi Possível Gravar Cancelamento !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                    End If
                            End Select
                        End If
                        FechaShow(_oMsg)
                    End If
                    ' This generic message, with sMsg appended, appears even after a branch has
                    ' already shown its specific message.
                    If _oComandoLocal.CommandText = String.Empty OrElse Not Cancelamento Then
                        MessageBox.Show(Me, "Erro ao Cancelar Venda " & sNroVda & " ." & Chr(13) + Chr(10) & sMsg, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End If

                    If Not Cancelamento Then
                        sMsgErro &= "Volta Orcamento" & Chr(13) + Chr(10)
                        ' Puts the quote status back for _strOrcamento and _sComanda, and _sVenda
                        ' follows the restored status.
                        FuncoesClass.VoltaStsOrcamento(_strOrcamento, True, _sComanda)
                        _sVenda = _strOrcamento.sSTS_ORCAMENTO
                    End If

                Else
                    FuncoesClass.Mensagem(Trim(dtsRetorno.Rows(0).Item("STS_ORCAMENTO")), sNroVda, True)
                End If
            ElseIf bOrcamento Then
                ' A new table is used so that the failed sale lookup leaves nothing behind. If the
                ' quote is not found either, the result stays False and no message is shown.
                dtsRetorno = New DataTable
                _oComandoLocal.CommandText = ComandoClass.SelectOrc(sNroVda, sDtVda, sCodLoja)
                If _oAdo.GenericReadSql(dtsRetorno, _oComandoLocal, "ORCAMENTO") AndAlso dtsRetorno.Rows.Count > 0 Then
                    _oComandoLocal.CommandText = ComandoClass.CancelaOrc(sNroVda, sDtVda, sCodLoja, sDscObs)
                    Cancelamento = _oAdo.GenericExecSqlNonQuery(_oComandoLocal, True, False, True, True)
                End If
            Else
                ' Neither a sale nor a quote request, so there is nothing to cancel and the caller
                ' sees success.
                Cancelamento = True
            End If
        Catch ex As Exception
            ' Once the first step name is added, sMsgErro is never empty. The plain message
            ' appears only for failures before that, such as reading _drCaixa.
            If Not sMsgErro = String.Empty Then
                Throw New Exception("Erro Cancelamento" & Chr(13) + Chr(10) & sMsgErro & Chr(13) + Chr(10) & ex.Message)
            Else
                Throw New Exception("Erro Cancelamento" & Chr(13) + Chr(10) & ex.Message)
            End If
        Finally
            ' Closes the alert on every exit, including exceptions raised mid-cancellation.
            FechaShow(_oMsg)
        End Try
    End Function

    ''' <summary>
    ''' Builds oVendas from a sale row and its payments. oVendas is cleared first and stays Nothing
    ''' when no payment is found or any error occurs, because exceptions are swallowed.
    ''' </summary>
    Private Function AtualizarVendasClassCancelamento(ByVal drVenda As DataRow)
        Dim dtsPagamentos As DataTable
        oVendas = Nothing
        Try
            dtsPagamentos = New DataTable
            ' Payments are selected by store, the sale's date-time converted by DToST with False,
            ' and the sale number.
            _oComandoLocal.CommandText = ComandoClass.SelectPagamento(sCodLoja, objDATA.DToST(CDate(drVenda("DTA_HRA_VENDA").ToString.Trim), False), drVenda("NRO_VENDA").ToString.Trim)
            If _oAdo.GenericReadSql(dtsPagamentos, _oComandoLocal, "TB_PAGAMENTOS") AndAlso dtsPagamentos.Rows.Count > 0 Then
                oVendas = New Vendas
                oVendas.Totais = New VendaTotal
                ' Marked as a quote movement whose purpose is sale or quote, with the sale and
                ' quote keys copied from the row.
                oVendas.TipoVenda = VendaTipoMovimentacao.ORCAMENTO
                oVendas.FinalidadeVenda = VendaFinalidadeVenda.VENDA_OU_ORCAMENTO
                oVendas.CodLoja = sCodLoja
                oVendas.NroVenda = drVenda("NRO_VENDA").ToString.Trim
                oVendas.DtaHraVenda = objDATA.DToST(CDate(drVenda("DTA_HRA_VENDA").ToString.Trim), False)
                oVendas.NroOrcamento = drVenda("NRO_ORCAMENTO").ToString.Trim
                oVendas.DtaHraOrcamento = objDATA.DToST(CDate(drVenda("DTA_ORCAMENTO").ToString.Trim), False)

                ' Only the gross value is filled: the sum of VLR_PAGAMENTO over all rows, so
                ' payments of 30.00 and 20.50 give 50.50.
                For Each drPagto As DataRow In dtsPagamentos.Rows
                    With oVendas.Totais
                        .ValorVendaBruto += drPagto("VLR_PAGAMENTO")
                    End With
                Next
            End If
        Catch ex As Exception

        End Try
    End Function

#End Region

#Region "Encerra / Sair / Ativa Campos"
    ''' <summary>
    ''' Switches the function buttons and item entry together. Activating applies the F4, F8 and F7
    ''' rules from the register flags, deactivating forces the editable fields off, and _bF10 ends
    ''' equal to bAtiva.
    ''' </summary>
    Private Sub AtivaBotoes(bAtiva As Boolean)
        Try
            F2Button.Enabled = bAtiva
            F3Button.Enabled = bAtiva
            F4Button.Enabled = bAtiva
            F5Button.Enabled = bAtiva
            F6Button.Enabled = bAtiva
            F8Button.Enabled = bAtiva
            F10Button.Enabled = bAtiva
            F11Button.Enabled = bAtiva
            F12Button.Enabled = bAtiva
            ProdutoTextBox.Enabled = bAtiva
            FaltaButton.Enabled = bAtiva
            SubsDetalheButton.Enabled = bAtiva
            ' PbmButton ends enabled only when bAtiva is True and the terminal type is not "N".
            If Not _drCaixa.Item("FLG_TIPO_TERMINAL").ToString.Trim.ToUpper = "N" Then
                If bAtiva Then
                    PbmButton.Enabled = True
                Else
                    PbmButton.Enabled = False
                End If
            Else
                PbmButton.Enabled = False
            End If
            IdentificaCPFButton.Enabled = bAtiva
            If bAtiva Then
                ' F4 is highlighted and quantity can be typed only when _bHabF4 is set and the
                ' register allows quantity entry ("S").
                If _bHabF4 AndAlso _drCaixa.Item("FLG_DIGITA_QUANTIDADE").ToString = "S" Then
                    F4Button.ForeColor = Color.MediumBlue
                    F4Button.FlatStyle = FlatStyle.Popup
                    QtdTextBox.Enabled = True
                Else
                    F4Button.ForeColor = Color.Black
                    F4Button.FlatStyle = FlatStyle.Standard
                    QtdTextBox.Enabled = False
                End If

                ' F8's highlight and the discount percentage box both follow _bF8.
                If _bF8 Then
                    F8Button.ForeColor = Color.MediumBlue
                    F8Button.FlatStyle = FlatStyle.Popup
                Else
                    F8Button.ForeColor = Color.Black
                    F8Button.FlatStyle = FlatStyle.Standard
                End If
                ' Enabled only when the register's FLG_ALTERA_VENDEDOR is "S".
                F7Button.Enabled = _drCaixa.Item("FLG_ALTERA_VENDEDOR").ToString = "S"
                PerDescTextBox.Enabled = _bF8
            Else
                F7Button.Enabled = False
                QtdTextBox.Enabled = False
                PerDescTextBox.Enabled = False
                ' ValorTextBox is disabled here but is not re-enabled on activation.
                ValorTextBox.Enabled = False
            End If
            _bF10 = bAtiva
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro AtivaBotoes", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Keeps the sale number box opposite to the product and subtotal fields: while items are
    ''' entered the number box is off, and while a number is typed the item fields are off.
    ''' </summary>
    Private Sub AtivaCampos(bAtiva As Boolean)
        Try
            NroVendaTextBox.Enabled = Not bAtiva
            ProdutoTextBox.Enabled = bAtiva
            VlrSubTotalLabel.Enabled = bAtiva
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro AtivaCampos", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
#End Region

End Class
