' Checks the UltraCard and Omega card programmes end to end through ClassPBM against a service
' process. Each test gets its own service and log file. The constructor starts the service on a
' free loopback port and saves both sections' connection settings pointing at it. PreAutoriza runs
' the pre-authorisation through the customer screen, and callers add steps for later screens. The
' tests then check the results in the returned structures, in the operator's messages and in the
' lines the service wrote to its log. Dispose stops the service and removes the log and both
' sections, so no test sees another's settings.
Imports System.IO
Imports PBM
Imports Xunit

Namespace P069

    ''' <summary>
    ''' UltraCard (PBM "U") and Omega (PBM "O") as the point of sale drives them through ClassPBM,
    ''' against the service stand-in (stubs/UltraCard), started on a free loopback port for each test
    ''' with the store's code "900:SENHA_TESTE"; the sections "UltraCard" and "Omega" point the program at it.
    ''' </summary>
    Public Class UltraCardTests
        Implements IClassFixture(Of P021Banco.StandIn), IDisposable

        ''' <summary>
        ''' This card number is typed into the customer screen. It must come back on the
        ''' authorisation and on the printed receipt.
        ''' </summary>
        Private Const CARTAO As String = "6300000000000017"
        Private ReadOnly oLoja As P042.Loja
        Private ReadOnly oServico As Process
        ''' <summary>
        ''' A new GUID per test instance gives each test its own log file, so one test's log cannot
        ''' satisfy another test's Contains checks.
        ''' </summary>
        Private ReadOnly sRegistro As String = Path.Combine(Path.GetTempPath(), "ultracard_" & Guid.NewGuid.ToString("N") & ".txt")

        Public Sub New(ByVal oFixture As P021Banco.StandIn)
            oLoja = New P042.Loja(oFixture)
            Dim iPorta As Integer = P021Banco.StandIn.PortaLivre()
            ' The service receives, in order, the port, the store's code and password, and the log
            ' path. The path is quoted because the temp folder can contain spaces.
            oServico = P021Banco.StandIn.Iniciar("UltraCard", iPorta & " 900:SENHA_TESTE """ & sRegistro & """")

            ' As the settings screen (FormConfigPBM) saves them.
            For Each sSecao As String In {"UltraCard", "Omega"}
                ' The administrator name is the section in upper case. This is why the log shows
                ' nomeAdministradora=ULTRACARD.
                Dim oDados As New clsUltraCard.WS.WSCfg01 With {.sURL = "http://127.0.0.1:" & iPorta & "/", .sNomeAdministradora = sSecao.ToUpper,
                                                                 .sCodigoEstabelecimento = "900", .sSenhaEstabelecimento = "SENHA_TESTE"}
                clsUltraCard.BuscarDadosWS(Nothing, oDados, sSecao, Auxiliares.Auxiliar.TipoConexao.SgdAuxiliar, "W")
            Next
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Try
                ' Kill throws InvalidOperationException when the process has already exited. The
                ' exception is swallowed so the log and the settings are still cleaned up.
                oServico.Kill()
                oServico.WaitForExit(5000)
            Catch ex As InvalidOperationException
            End Try
            File.Delete(sRegistro)
            oLoja.Executa("DELETE FROM TB_CONFIGURACAO WHERE UPPER(DSC_SECAO) IN ('ULTRACARD', 'OMEGA')")
            oLoja.Dispose()
        End Sub

        ''' <summary>The pre-authorisation of a generic (group 1, 20 %) on the card typed in, accepted on the products screen.</summary>
        Private Shared Function PreAutoriza(ByVal sPbm As String, ByVal sCartao As String, ByVal ParamArray aPassos() As Func(Of Form, Boolean)) As ClassPBM.ConfirmacaoAutorizacao
            ' One item: 2 units at 10, group 1.
            Dim strPar As New ClassPBM.Solicitacao With {.sCodTerminal = "1", .sCodVendedorSistema = "ADMIN", .strItemPadrao = New List(Of ClassPBM.MedicamentoPadrao)}
            strPar.strItemPadrao.Add(New ClassPBM.MedicamentoPadrao With {.sCodEAN = "7891000000017", .sCodPrd = "7891000000017", .sDscPrd = "DIPIRONA 500MG", .iSequencial = 1,
                                     .dQtdSolicitada = 2, .dVlrPrcAtUnit = 10D, .dVlrPrdDscUnit = 10D, .sGrupo = "1", .sOrigemDesconto = "5"})
            Dim strAut As ClassPBM.ConfirmacaoAutorizacao = Nothing
            ' This first step types the card into the only TextBox of the customer screen and
            ' presses F12. Single fails if that screen ever has more than one TextBox.
            Dim lsPassos As New List(Of Func(Of Form, Boolean)) From {
                P043.Passos.Em(Of FormConsultarCliente)(Sub(f)
                                                            f.Controls.OfType(Of TextBox).Single.Text = sCartao
                                                            P043.Passos.Tecla(f, Keys.F12)
                                                        End Sub)}
            ' The caller's steps come after the card step, to match screens that open later.
            lsPassos.AddRange(aPassos)
            ' The return value is not checked. The result is read from strAut, which
            ' PreAutorizacao fills through its parameter.
            P043.Passos.Executar(Sub() Call New ClassPBM().PreAutorizacao(Nothing, sPbm, strPar, strAut, ""), lsPassos.ToArray)
            ' The PBM code is set on the result so the later closing call, which receives only
            ' this structure, knows its programme.
            strAut.sCodPbm = sPbm
            Return strAut
        End Function

        <Fact>
        Public Sub VendaAutorizadaFechadaConfirmadaECancelada()
            Dim strAut = PreAutoriza(ClassPBM.ULTRACARD, CARTAO, P043.Passos.Em(Of FormExibirProdutos)(Sub(f) P043.Passos.Clica(f, "F12Button")))
            Assert.True(strAut.bTrnOk, strAut.sMsg)
            Dim oItem = strAut.strItemPadrao.Single
            Assert.Equal({"U", "0"}, {oItem.sCOD_ADMINISTRADOR, oItem.sStatus})
            ' The group gives 20 % off the unit price of 10, so 8 per unit, and 2 units give a net
            ' of 16.
            Assert.Equal({20D, 16D}, {oItem.dDescontoPercentual, oItem.dVlrPrdLiq})
            Assert.Equal(CARTAO, strAut.sCartao)

            Dim strRec As New ClassPBM.Recebimento With {.sCodTerminal = "1", .sNroAutorizacao = strAut.sNroAutorizacao, .sNroCupom = "000123", .strItemPadrao = strAut.strItemPadrao}
            strRec.strDadosPadrao.sCartao = strAut.sCartao
            strRec.strDadosPadrao.dValorAutorizado = 16D
            Dim strConf As ClassPBM.ConfirmacaoRecebimento = Nothing
            P043.Passos.Executar(Sub() Assert.True(New ClassPBM().ConfirmaRecebimento(Nothing, ClassPBM.ULTRACARD, strRec, strConf), strConf.sMsg))
            Assert.Contains("CARTAO " & CARTAO, strConf.sComprovante)

            ' The confirmation returns a new number, which replaces the pre-authorisation's. The
            ' closing and the cancellation are both logged with this new number.
            strAut.sNroAutorizacao = strConf.sNroAutorizacao
            ' Marks the receipt as printed. This is why the log shows impressoComSucesso=true.
            strAut.bImprimiuCpv = True
            P043.Passos.Executar(Sub() Assert.True(ClassPBM.EncerrarTransacao(Nothing, strRec, strAut)))

            ' Cancelled from the Adm's "Cancelamento TOTAL"; the operator is told so.
            Dim sMensagem As String = Nothing
            Dim strCanc As New ClassPBM.ConfirmacaoAutorizacao
            P043.Passos.Executar(Sub() ClassPBM.Executar_ADM(Nothing, ClassPBM.ULTRACARD, "Cancelamento TOTAL", "Y", New ClassPBM.Solicitacao With {.sNroAutorizacao = strConf.sNroAutorizacao, .sCodTerminal = "1"}, strCanc),
                                 P043.Passos.Em(Of FormMsg)(Sub(f)
                                                                sMensagem = f.rtMensagem.Text
                                                                f.DialogResult = DialogResult.OK
                                                            End Sub))
            Assert.Equal("Transação [" & strConf.sNroAutorizacao & "], Cancelada com Sucesso", sMensagem)

            ' This local variable hides the field of the same name, so Me.sRegistro is needed to
            ' reach the file path.
            Dim sRegistro As String = File.ReadAllText(Me.sRegistro)
            Assert.Contains("ULTRACARD executarSolicitarAutorizacao codigo=900", sRegistro)
            Assert.Contains("nsuPreAutorizacao=" & strRec.sNroAutorizacao & " numeroCupomFiscal=123 numeroParcelas=0 valorTotalVenda=16 -> nsuAutorizacao=" & strConf.sNroAutorizacao, sRegistro)
            Assert.Contains("executarEncerrarTransacao codigo=900 nomeAdministradora=ULTRACARD impressoComSucesso=true nsuAutorizacao=" & strConf.sNroAutorizacao, sRegistro)
            Assert.Contains("executarCancelarTransacao codigo=900 nomeAdministradora=ULTRACARD motivo= nsuAutorizacao=" & strConf.sNroAutorizacao & " -> sucesso=true", sRegistro)
        End Sub

        <Fact>
        Public Sub OmegaRecusaCartaoQueNaoConhece()
            Dim lsMsg As New List(Of String)
            Dim Mensagem = P043.Passos.Em(Of FormMsg)(Sub(f)
                                                           lsMsg.Add(f.rtMensagem.Text)
                                                           f.DialogResult = DialogResult.OK
                                                       End Sub)
            ' The message step appears twice, once for each message box. The first reports the
            ' unknown card. The second follows the F9 on the customer screen, which abandons the
            ' operation.
            Dim strAut = PreAutoriza(ClassPBM.OMEGA, "6300000000000099", Mensagem,
                                     P043.Passos.Em(Of FormConsultarCliente)(Sub(f) P043.Passos.Tecla(f, Keys.F9)), Mensagem)
            Assert.Contains("Cartão 6300000000000099 Não Cadastrado", lsMsg(0))
            Assert.Equal("-2 - Abandonado Pelo Usuário", lsMsg(1))
            Assert.False(strAut.bTrnOk)
            Assert.Contains("RECUSA ValidacaoException: Cartão 6300000000000099 Não Cadastrado", File.ReadAllText(sRegistro))
        End Sub

    End Class

End Namespace
