' Checks the WSConvenio card through ClassPBM and clsWSConvenio against a service process started
' for each test. The constructor clears the section and then saves the URL, publication, operator
' and access settings for it. Venda, PreAutoriza and Recebimento build the pre-authorisation
' request, run it, and copy its result into the closing request, the same path the sale screen
' follows. Confirmada goes further and closes and confirms the sale, and Consulta reads a
' transaction back through the administration screen. The tests cover payment, confirmation,
' pending listing, cancellation, consultation, payments and group mapping, plus the service's
' refusals, which must reach the operator.
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports Almevik
Imports PBM
Imports Xunit

Namespace P069

    ''' <summary>
    ''' The WSConvenio card (PBM "B") as the point of sale drives it through ClassPBM, against the
    ''' service stand-in (stubs/WSConvenio), started on a free loopback port for each test with the
    ''' store's access "LOJA01:segredo"; the section "WSConvenio" points the program at it.
    ''' </summary>
    Public Class WSConvenioTests
        Implements IClassFixture(Of P021Banco.StandIn), IDisposable

        Private Const CARTAO As String = "6037000000000011"
        Private ReadOnly oLoja As P042.Loja
        Private ReadOnly oServico As Process

        Public Sub New(ByVal oFixture As P021Banco.StandIn)
            oLoja = New P042.Loja(oFixture)
            ' Sections left over from an earlier run are removed before the settings are written.
            ' Otherwise stale keys could sit beside the new ones.
            oLoja.Executa("DELETE FROM TB_CONFIGURACAO WHERE UPPER(DSC_SECAO) LIKE 'WSCONVENIO%'")

            Dim iPorta As Integer = P021Banco.StandIn.PortaLivre()
            oServico = P021Banco.StandIn.Iniciar("WSConvenio", iPorta & " LOJA01:segredo")

            ' As the settings screen (FormConfigPBM) saves them.
            Grava("URL", "http://127.0.0.1:" & iPorta & "/")
            Grava("Publicacao WS", "wsconvenio.asmx")
            Grava("Operador", "CAIXA 1")
            Grava("Codigo Acesso", "LOJA01")
            Grava("Senha Acesso", "segredo")
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Try
                oServico.Kill()
                oServico.WaitForExit(5000)
            Catch ex As InvalidOperationException
            End Try
            oLoja.Executa("DELETE FROM TB_CONFIGURACAO WHERE UPPER(DSC_SECAO) LIKE 'WSCONVENIO%' " &
                          "DELETE FROM TB_LINHA_PRODUTO WHERE COD_LINHA_PRODUTO = '91'")
            oLoja.Dispose()
        End Sub

        ''' <summary>
        ''' Writes one key under the "WSConvenio" section for the current store. A test can call it
        ''' mid-way to change a setting that the next operation reads.
        ''' </summary>
        Private Shared Sub Grava(ByVal sChave As String, ByVal sValor As String)
            ProPublicas.Configuracao(Nothing, "WSConvenio", sChave, sValor, ProPublicas.ConfiguracaoEnum.Geral, String.Empty, ProPublicas.sCodLoja, Auxiliares.Auxiliar.TipoConexao.SgdAuxiliar, "W")
        End Sub

        ''' <summary>A sale of a generic (group 1, 20 %) and of a product whose line has no group, on the card.</summary>
        Private Shared Function Venda(ByVal sCartao As String) As ClassPBM.Solicitacao
            ' The gross sale is 2 × 10 for the generic plus 15 for the second product, which is
            ' 35.
            Dim strPar As New ClassPBM.Solicitacao With {.sCodTerminal = "1", .sCodVendedorSistema = "ADMIN", .sCartao = sCartao,
                                                          .strItemPadrao = New List(Of ClassPBM.MedicamentoPadrao)}
            strPar.strItemPadrao.Add(New ClassPBM.MedicamentoPadrao With {.sCodEAN = "7891000000017", .sCodPrd = "7891000000017", .sDscPrd = "DIPIRONA 500MG", .iSequencial = 1,
                                     .dQtdSolicitada = 2, .dVlrPrcAtUnit = 10D, .dVlrPrdDscUnit = 10D, .sGrupo = "1", .sOrigemDesconto = "5"})
            strPar.strItemPadrao.Add(New ClassPBM.MedicamentoPadrao With {.sCodEAN = "7891000000024", .sCodPrd = "7891000000024", .sDscPrd = "SABONETE", .iSequencial = 2,
                                     .dQtdSolicitada = 1, .dVlrPrcAtUnit = 15D, .dVlrPrdDscUnit = 15D, .sGrupo = "0", .sOrigemDesconto = "5"})
            Return strPar
        End Function

        ''' <summary>The pre-authorisation as the sale screen runs it, accepted on the products screen with F12.</summary>
        Private Shared Function PreAutoriza(ByVal sCartao As String) As ClassPBM.ConfirmacaoAutorizacao
            Dim strAut As ClassPBM.ConfirmacaoAutorizacao = Nothing
            Dim sMsg As String = ""
            ' Success is asserted inside the run, so a refusal fails with the service's message.
            P043.Passos.Executar(Sub() Assert.True(New ClassPBM().PreAutorizacao(Nothing, ClassPBM.WSCONVENIO, Venda(sCartao), strAut, sMsg), strAut.sMsg),
                                 P043.Passos.Em(Of FormMValidarProdutos)(Sub(f) P043.Passos.Clica(f, "F12Button")))
            strAut.sCodPbm = ClassPBM.WSCONVENIO
            Return strAut
        End Function

        ''' <summary>What the closing and the confirmation receive from the sale screen (004 FormCheckOut).</summary>
        Private Shared Function Recebimento(ByVal strAut As ClassPBM.ConfirmacaoAutorizacao) As ClassPBM.Recebimento
            Dim strRec As New ClassPBM.Recebimento With {.sCodTerminal = "1", .sNroAutorizacao = strAut.sNroAutorizacao, .sNroCupom = "000123",
                                                          .strItemPadrao = strAut.strItemPadrao}
            strRec.strDadosPadrao.sCartao = strAut.sCartao
            strRec.strDadosPadrao.sCod_FormaPagto = strAut.strDadosPadrao.sCod_FormaPagto
            strRec.strDadosPadrao.dValorAutorizado = strAut.strDadosPadrao.dValorAutorizado
            strRec.strDadosPadrao.sSenha_Beneficiario = strAut.strDadosPadrao.sSenha_Beneficiario
            Return strRec
        End Function

        <Fact>
        Public Sub VendaPreAutorizadaFechadaEConfirmada()
            Dim strAut As ClassPBM.ConfirmacaoAutorizacao = PreAutoriza(CARTAO)

            ' The generic gets the group's 20 %; the product without a group stays out of the card.
            Assert.False(String.IsNullOrEmpty(strAut.sNroAutorizacao))
            Assert.Equal("B", strAut.strItemPadrao(0).sCOD_ADMINISTRADOR)
            Assert.Equal(4D, strAut.strItemPadrao(0).dDescontoValor)
            Assert.Equal(16D, strAut.strItemPadrao(0).dVlrPrdLiq)
            Assert.Equal("", strAut.strItemPadrao(1).sCOD_ADMINISTRADOR)
            Assert.StartsWith("2 - ", strAut.strItemPadrao(1).sStatus)
            Assert.Equal(16D, strAut.dVlrPbm)

            ' Payment: the card's company offers one form; F12 takes it.
            strAut.dValorVenda = 31D
            P043.Passos.Executar(Sub() Assert.True(ClassPBM.IniciarPagamento(Nothing, strAut), strAut.sMsg),
                Function(f)
                    If Not TypeOf f Is FormMValidarFormasPagto Then Return False
                    Dim dgv = P043.Passos.Controle(Of DataGridView)(f, "dgvFormaPagto")
                    If dgv.Rows.Count = 0 Then Return False
                    dgv.CurrentCell = dgv.Rows(0).Cells(0)
                    P043.Passos.Clica(f, "F12Button")
                    Return True
                End Function)
            Assert.Equal("1", strAut.strDadosPadrao.sCod_FormaPagto)
            Assert.Equal(16D, strAut.strDadosPadrao.dValorAutorizado)

            ' Closing: the authoriser's receipt comes back for printing.
            Dim strRec As ClassPBM.Recebimento = Recebimento(strAut)
            Dim strConf As ClassPBM.ConfirmacaoRecebimento = Nothing
            P043.Passos.Executar(Sub() Assert.True(New ClassPBM().ConfirmaRecebimento(Nothing, ClassPBM.WSCONVENIO, strRec, strConf), strConf.sMsg))
            Assert.Contains("TRANSACAO: " & strAut.sNroAutorizacao, strConf.sComprovante)
            ' The receipt prints the amount with a dot, unlike the comma on the administration
            ' screens.
            Assert.Contains("VALOR: 16.00", strConf.sComprovante)

            ' Confirmation once the receipt printed; the service then holds it confirmed.
            strAut.bImprimiuCpv = True
            P043.Passos.Executar(Sub() Assert.True(ClassPBM.EncerrarTransacao(Nothing, strRec, strAut)))
            Using oAguarde As New FormAguarde
                ' A second confirmation sent straight to the service is refused with code 15. This
                ' shows the confirmation made through EncerrarTransacao reached the service.
                Assert.False(clsWSConvenio.WS_ConfirmarTransacao(strRec, strAut, oAguarde))
                Assert.Equal("15 - Transação [" & strAut.sNroAutorizacao & "] Já Confirmada", strAut.sMsg)
            End Using
        End Sub

        <Fact>
        Public Sub RecusasDoServicoChegamAoOperador()
            ' FormAguarde is the wait window passed to each direct clsWSConvenio call. Using
            ' disposes it at the end.
            Using oAguarde As New FormAguarde
                ' A blocked card opens no transaction and shows no products.
                Dim strAut As New ClassPBM.ConfirmacaoAutorizacao
                Assert.False(clsWSConvenio.PreAutorizacao(Nothing, Venda("6037000000000037"), strAut, oAguarde))
                Assert.Equal("4 - Cartão Bloqueado Para Venda", strAut.sMsg)

                ' A transaction the service does not hold is neither closed nor confirmed.
                strAut.sNroAutorizacao = "999999"
                strAut.sCartao = CARTAO
                ' The number "999999" was set just above, so the closing request carries a
                ' transaction the service never opened.
                Dim strRec As ClassPBM.Recebimento = Recebimento(strAut)
                Dim strConf As New ClassPBM.ConfirmacaoRecebimento
                Assert.False(clsWSConvenio.FecharVenda(Nothing, strRec, strConf, oAguarde))
                Assert.Equal("5 - Transação [999999] Não Encontrada", strConf.sMsg)
                Assert.False(clsWSConvenio.WS_ConfirmarTransacao(strRec, strAut, oAguarde))
                Assert.Equal("5 - Transação [999999] Não Encontrada", strAut.sMsg)

                ' The access password comes from the settings at every operation.
                Grava("Senha Acesso", "outra")
                Assert.False(clsWSConvenio.PreAutorizacao(Nothing, Venda(CARTAO), strAut, oAguarde))
                Assert.Equal("9 - Credenciado Não Autorizado", strAut.sMsg)
            End Using
        End Sub

        <Fact>
        Public Sub TransacaoNaoConfirmadaFicaPendenteAteSerCancelada()
            Dim strAut As ClassPBM.ConfirmacaoAutorizacao = PreAutoriza(CARTAO)
            Dim sTransacao As String = strAut.sNroAutorizacao

            ' A transaction neither confirmed nor cancelled is listed as pending.
            Dim lsListadas As New List(Of String)
            ' Each call clears the list, opens the pending-transactions screen, collects the first
            ' cell of every row and closes the screen with F9. This makes the before and after
            ' lists comparable.
            Dim Pendentes = Sub()
                                lsListadas.Clear()
                                Dim strRet As New ClassPBM.ConfirmacaoAutorizacao
                                P043.Passos.Executar(Sub() ClassPBM.Executar_ADM(Nothing, ClassPBM.WSCONVENIO, "Transações Pendentes", "T", New ClassPBM.Solicitacao, strRet),
                                    Function(f)
                                        If Not TypeOf f Is FormMObterTransacoesPendentes Then Return False
                                        For Each oLinha As DataGridViewRow In P043.Passos.Controle(Of DataGridView)(f, "dgvGrupos").Rows
                                            lsListadas.Add(CStr(oLinha.Cells(0).Value))
                                        Next
                                        P043.Passos.Clica(f, "F9Button")
                                        Return True
                                    End Function)
                            End Sub
            Pendentes()
            Assert.Contains(sTransacao, lsListadas)

            ' The sale is reversed: the operator sees the cancellation's message.
            Dim sMensagem As String = Nothing
            Dim strEst As ClassPBM.ConfirmacaoEstorno = Nothing
            P043.Passos.Executar(Sub() Assert.True(New ClassPBM().EstornoPbm(Nothing, ClassPBM.WSCONVENIO, New ClassPBM.Estorno With {.sNroAutorizacao = sTransacao, .sCodTerminal = "1"}, strEst)),
                                 P043.Passos.Em(Of FormMsg)(Sub(f)
                                                                sMensagem = f.rtMensagem.Text
                                                                ' The close is posted with BeginInvoke, so it runs
                                                                ' on the form's message loop after this step
                                                                ' returns.
                                                                f.BeginInvoke(New Action(AddressOf f.Close))
                                                            End Sub))
            Assert.Equal("Transação [" & sTransacao & "], Cancelada com Sucesso", sMensagem)
            Assert.Equal(sTransacao, strEst.sNroAutorizacao)

            Pendentes()
            Assert.DoesNotContain(sTransacao, lsListadas)

            ' Only once, and a cancelled transaction is not confirmed.
            Using oAguarde As New FormAguarde
                Dim strRet As New ClassPBM.ConfirmacaoAutorizacao
                ' Cancelling again is refused with code 16. Confirming the cancelled transaction
                ' is refused with code 15 and a different text.
                Assert.False(clsWSConvenio.ADM_CancelamentoTOTAL("Y", New ClassPBM.Solicitacao With {.sNroAutorizacao = sTransacao}, strRet, oAguarde))
                Assert.Equal("16 - Transação [" & sTransacao & "] Já Cancelada", strRet.sMsg)
                Assert.False(clsWSConvenio.WS_ConfirmarTransacao(Recebimento(strAut), strAut, oAguarde))
                Assert.Equal("15 - Transação [" & sTransacao & "] Cancelada", strAut.sMsg)
            End Using
        End Sub

        <Fact>
        Public Sub SemCartaoOBeneficiarioEEscolhidoNaEmpresa()
            Dim strAut As ClassPBM.ConfirmacaoAutorizacao = Nothing
            Dim sMsg As String = ""
            ' An empty card makes the pre-authorisation ask for a company and beneficiary first.
            ' The card then comes from that choice.
            Dim strPar As ClassPBM.Solicitacao = Venda("")
            P043.Passos.Executar(Sub() Assert.True(New ClassPBM().PreAutorizacao(Nothing, ClassPBM.WSCONVENIO, strPar, strAut, sMsg), strAut.sMsg),
                Function(f)
                    If Not TypeOf f Is FormMListarEmpresas Then Return False
                    Dim cbEmpresas = P043.Passos.Controle(Of ComboBox)(f, "ComboBoxEmpresas")
                    ' The step returns False until the company list has at least three entries,
                    ' which means the list has loaded.
                    If cbEmpresas.Items.Count < 3 Then Return False
                    Assert.Equal("10 - METALURGICA ALFA LTDA", cbEmpresas.Items(1))
                    cbEmpresas.SelectedIndex = 1
                    ' The name is typed in lower case. The card screen still lists the match in
                    ' upper case.
                    P043.Passos.Controle(Of TextBox)(f, "TextBoxBeneficiario").Text = "maria"
                    P043.Passos.Clica(f, "F12Button")
                    Return True
                End Function,
                Function(f)
                    If Not TypeOf f Is FormMConsultarCartoes Then Return False
                    Assert.Equal({"MARIA DA SILVA"}, P043.Passos.Controle(Of ComboBox)(f, "ComboBoxConveniado").Items.Cast(Of String))
                    P043.Passos.Clica(f, "F12Button")
                    Return True
                End Function,
                P043.Passos.Em(Of FormMValidarProdutos)(Sub(f) P043.Passos.Clica(f, "F12Button")))
            Assert.Equal(CARTAO, strAut.sCartao)
            ' The agreement code is the number in front of the chosen company entry "10 - …".
            Assert.Equal("10", strAut.strDadosPadrao.sCOD_CONVENIO)
        End Sub

        ''' <summary>A sale closed and confirmed straight on the service, as after its receipt printed.</summary>
        Private Shared Function Confirmada() As ClassPBM.ConfirmacaoAutorizacao
            Dim strAut As ClassPBM.ConfirmacaoAutorizacao = PreAutoriza(CARTAO)
            strAut.strDadosPadrao.sCod_FormaPagto = "1"
            strAut.strDadosPadrao.dValorAutorizado = 16D
            Dim strRec As ClassPBM.Recebimento = Recebimento(strAut)
            Using oAguarde As New FormAguarde
                Assert.True(clsWSConvenio.FecharVenda(Nothing, strRec, New ClassPBM.ConfirmacaoRecebimento, oAguarde))
                Assert.True(clsWSConvenio.WS_ConfirmarTransacao(strRec, strAut, oAguarde))
            End Using
            Return strAut
        End Function

        ''' <summary>Number, value and state of the transaction's first instalment, as the administration's consultation shows them.</summary>
        Private Shared Function Consulta(ByVal sTransacao As String) As List(Of String)
            Dim lsCelulas As New List(Of String)
            Dim strRet As New ClassPBM.ConfirmacaoAutorizacao
            P043.Passos.Executar(Sub() ClassPBM.Executar_ADM(Nothing, ClassPBM.WSCONVENIO, "Consultar Transação", "T", New ClassPBM.Solicitacao With {.sNroAutorizacao = sTransacao}, strRet),
                Function(f)
                    If Not TypeOf f Is FormMObterTransacoesPendentes Then Return False
                    ' Only the first row is read, which is the transaction's first instalment.
                    Dim oLinha As DataGridViewRow = P043.Passos.Controle(Of DataGridView)(f, "dgvGrupos").Rows(0)
                    lsCelulas.AddRange({CStr(oLinha.Cells("AUTORIZACAO_NUM").Value), CStr(oLinha.Cells("VALOR").Value), CStr(oLinha.Cells("HISTORICO").Value)})
                    P043.Passos.Clica(f, "F9Button")
                    Return True
                End Function)
            Return lsCelulas
        End Function

        <Fact>
        Public Sub TransacaoConfirmadaEConsultadaEPaga()
            Dim strAut As ClassPBM.ConfirmacaoAutorizacao = Confirmada()
            Dim strRet As New ClassPBM.ConfirmacaoAutorizacao

            ' The transaction's instalment, in hundredths on the service and shown with a comma.
            Assert.Equal({strAut.sNroAutorizacao, "16,00", "CONFIRMADA"}, Consulta(strAut.sNroAutorizacao))

            ' The day's payment, and on a double-click the authorisations it pays.
            Dim lsCelulas As New List(Of String)
            P043.Passos.Executar(Sub() ClassPBM.Executar_ADM(Nothing, ClassPBM.WSCONVENIO, "Pagamentos Realizados", "T", New ClassPBM.Solicitacao, strRet),
                Function(f)
                    If Not TypeOf f Is FormMObterTransacoesPendentes Then Return False
                    Dim dgv = P043.Passos.Controle(Of DataGridView)(f, "dgvGrupos")
                    lsCelulas.Add(CStr(dgv.Rows(0).Cells("VALOR_TOTAL").Value))
                    ' The grid's private double-click handler is called through reflection. It is
                    ' posted with BeginInvoke so this step returns before the handler opens the
                    ' list of authorisations.
                    Dim oDuplo = f.GetType().GetMethod("dgvGrupos_CellMouseDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                    ' The arguments are column 0 and row 0, a left button and two clicks.
                    f.BeginInvoke(New Action(Sub() oDuplo.Invoke(f, {dgv, New DataGridViewCellMouseEventArgs(0, 0, 0, 0, New MouseEventArgs(MouseButtons.Left, 2, 0, 0, 0))})))
                    Return True
                End Function,
                Function(f)
                    If Not TypeOf f Is FormGrid001 Then Return False
                    Dim dgv = P043.Passos.Controle(Of DataGridView)(f, "dgvGrupos")
                    lsCelulas.AddRange({CStr(dgv.Rows(0).Cells("AUTOR_NUM").Value), CStr(dgv.Rows(0).Cells("VALOR").Value)})
                    ' A double-click on an authorisation shows its number in the title.
                    f.GetType().GetMethod("dgvGrupos_CellMouseDoubleClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f, {dgv, New DataGridViewCellMouseEventArgs(1, 0, 0, 0, New MouseEventArgs(MouseButtons.Left, 2, 0, 0, 0))})
                    lsCelulas.Add(f.Text)
                    P043.Passos.Clica(f, "F9Button")
                    Return True
                End Function,
                Function(f)
                    ' Once the list closes, the payments screen is waiting again. It is closed
                    ' only when it is visible.
                    If Not TypeOf f Is FormMObterTransacoesPendentes OrElse Not f.Visible Then Return False
                    P043.Passos.Clica(f, "F9Button")
                    Return True
                End Function)
            Assert.Equal({"16,00", strAut.sNroAutorizacao, "16,00", "Autoriz: " & strAut.sNroAutorizacao}, lsCelulas)
        End Sub

        <Fact>
        Public Sub CancelamentoParcialAbateOsProdutosDaTransacao()
            Dim strAut As ClassPBM.ConfirmacaoAutorizacao = Confirmada()
            Dim strRet As New ClassPBM.ConfirmacaoAutorizacao
            Dim sMensagem As String = Nothing
            P043.Passos.Executar(Sub() ClassPBM.Executar_ADM(Nothing, ClassPBM.WSCONVENIO, "Cancelamento PARCIAL", "T", New ClassPBM.Solicitacao, strRet),
                Function(f)
                    If Not TypeOf f Is FormCancelarTransacao Then Return False
                    P043.Passos.Controle(Of TextBox)(f, "TextBoxAutorizacao").Text = strAut.sNroAutorizacao
                    P043.Passos.Controle(Of TextBox)(f, "TextBoxMotivo").Text = "DEVOLUCAO"
                    P043.Passos.Clica(f, "F12Button")
                    Return True
                End Function,
                Function(f)
                    ' One of the two units of the generic, at the net price the card paid.
                    If Not TypeOf f Is FormPbmCancelamento OrElse CType(f, FormPbmCancelamento)._dtItens Is Nothing Then Return False
                    ' One of the two units of the generic is cancelled at its net price of 8.
                    CType(f, FormPbmCancelamento)._dtItens.Rows.Add("7891000000017 DIPIRONA", 0, "7891000000017", "DIPIRONA 500MG", "UN", 8D, 1, 10D, 0D)
                    P043.Passos.Clica(f, "F12Button")
                    Return True
                End Function,
                P043.Passos.Responde("Confirma Produtos ?", "Yes"),
                P043.Passos.Em(Of FormMsg)(Sub(f)
                                               sMensagem = f.rtMensagem.Text
                                               f.BeginInvoke(New Action(AddressOf f.Close))
                                           End Sub))
            Assert.Equal("Transação [" & strAut.sNroAutorizacao & "], Cancelada com Sucesso", sMensagem)
            ' The transaction stays confirmed, and its value drops from 16 by one unit's 8, which
            ' leaves "8,00".
            Assert.Equal({strAut.sNroAutorizacao, "8,00", "CONFIRMADA"}, Consulta(strAut.sNroAutorizacao))
        End Sub

        <Fact>
        Public Sub GrupoDoServicoRelacionadoALinhaDaLoja()
            ' The line is deleted before being inserted so a rerun does not collide with an
            ' earlier row. Dispose removes it again.
            oLoja.Executa("DELETE FROM TB_LINHA_PRODUTO WHERE COD_LINHA_PRODUTO = '91' " &
                          "INSERT INTO TB_LINHA_PRODUTO (COD_LINHA_PRODUTO, DSC_LINHA_PRODUTO) VALUES ('91', 'GENERICOS DA LOJA')")
            Dim lsGrupos As New List(Of String)
            Dim strRet As New ClassPBM.ConfirmacaoAutorizacao
            P043.Passos.Executar(Sub() ClassPBM.Executar_ADM(Nothing, ClassPBM.WSCONVENIO, "Grupos de Produtos", "M", New ClassPBM.Solicitacao, strRet),
                Function(f)
                    If Not TypeOf f Is FormMObterGruposProd Then Return False
                    Dim dgv = P043.Passos.Controle(Of DataGridView)(f, "dgvGrupos")
                    Dim oLinha As DataGridViewRow = dgv.Rows.Cast(Of DataGridViewRow).FirstOrDefault(Function(r) CStr(r.Cells("COD_LINHA_PRODUTO").Value) = "91")
                    If oLinha Is Nothing Then Return False
                    ' The group names are read from the combo column's data source, in the order
                    ' the service returned them.
                    lsGrupos.AddRange(CType(CType(dgv.Columns("cmbGrupoProduto"), DataGridViewComboBoxColumn).DataSource, M_OBTER_GRUPOS_PROD_RET.GRUPO()).Select(Function(g) g.DESCRICAO))
                    oLinha.Cells("cmbGrupoProduto").Value = "1"
                    P043.Passos.Clica(f, "F12Button")
                    Return True
                End Function,
                Function(f)
                    ' After F12 saves, the step waits for F9 to be enabled before closing the
                    ' screen.
                    If Not TypeOf f Is FormMObterGruposProd OrElse Not P043.Passos.Controle(Of Button)(f, "F9Button").Enabled Then Return False
                    P043.Passos.Clica(f, "F9Button")
                    Return True
                End Function)
            Assert.Equal({"GENERICOS", "REFERENCIA", "PERFUMARIA"}, lsGrupos)
            Assert.True(strRet.bTrnOk)

            ' The sale sends the group related to the product's line.
            Assert.Equal("1", ClassPBM.RetornarGrupoLinha("WSConvenio", Nothing, "91"))
        End Sub

    End Class

End Namespace
