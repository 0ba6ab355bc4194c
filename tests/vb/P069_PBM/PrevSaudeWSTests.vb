' Runs the PrevSaude web service program end to end against a local service process started once
' per test class. PrevSaudeWS writes a one-plan JSON file, starts the process on a free loopback
' port and exposes its address and credentials. Each PrevSaudeWSTests instance writes those
' settings before its test and removes them afterwards. The tests drive the screens through step
' functions, one per expected form, and read the outcome from the ConfirmacaoAutorizacao and
' ConfirmacaoRecebimento objects that ClassPBM fills.
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports PBM
Imports Xunit

Namespace P069

    ''' <summary>
    ''' Starts the PrevSaude web service stand-in (stubs/PrevSaudeWS) on a free loopback port, with one
    ''' plan of its own: beneficiary MARIA (card 900123, CPF 52998224725, born 25/12/1980), one product
    ''' covered at 30% off up to 2 units, payroll discount accepted.
    ''' </summary>
    Public Class PrevSaudeWS
        Implements IDisposable

        Public Const Usuario As String = "loja01", Senha As String = "segredo", Token As String = "tk-01"
        Public Const Coberto As String = "7891000000011", ForaDoPlano As String = "7891000000028"
        Public ReadOnly sEndereco As String
        ''' <summary>
        ''' A new GUID in the name keeps each fixture's folder apart from any other run sharing the
        ''' temp directory.
        ''' </summary>
        Private ReadOnly sPasta As String = Path.Combine(Path.GetTempPath(), "prevsaudews_" & Guid.NewGuid.ToString("N"))
        Private ReadOnly oProcesso As Process

        Public Sub New()
            ' The port is picked before the process starts, so the same number goes both into its
            ' arguments and into sEndereco.
            Dim iPorta As Integer = P021Banco.StandIn.PortaLivre()
            Directory.CreateDirectory(sPasta)
            Dim sPlanos As String = Path.Combine(sPasta, "planos.json")
            ' The plan has code 10 and one covered product, Coberto, at 30% off with at most 2
            ' units; ForaDoPlano is left out of the file, which is what makes the service refuse
            ' it.
            File.WriteAllText(sPlanos, "{""planos"":[{""codigo"":10,""nome"":""PLANO EMPRESA"",""carteirinha"":"""",""comunicado"":""Apresentar carteirinha"",""descontoFolha"":true," &
                              """beneficiarios"":[{""nome"":""MARIA DA SILVA"",""cartao"":""900123"",""cpf"":""52998224725"",""nascimento"":""19801225""}]," &
                              """produtos"":[{""ean"":" & Coberto & ",""descricao"":""DIPIRONA 500MG"",""desconto"":30,""qtdeMaxima"":2,""receita"":false}]}]}")
            ' Arguments are separated by spaces, in the order port, user, password, token and
            ' plans file; the file path is quoted because the temp folder may contain spaces.
            oProcesso = P021Banco.StandIn.Iniciar("PrevSaudeWS", iPorta & " " & Usuario & " " & Senha & " " & Token & " """ & sPlanos & """")
            sEndereco = "http://127.0.0.1:" & iPorta & "/"
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Try
                ' Kill throws InvalidOperationException when the process has already exited, which
                ' is swallowed so cleanup still goes on to the folder.
                oProcesso.Kill()
                ' Waits at most five seconds so the plans file is no longer held open when the
                ' folder is deleted.
                oProcesso.WaitForExit(5000)
            Catch ex As InvalidOperationException
            End Try
            Try
                ' Recursive delete; an IOException from a file still locked is ignored and leaves
                ' the folder behind.
                Directory.Delete(sPasta, True)
            Catch ex As IOException
            End Try
        End Sub

    End Class

    ''' <summary>
    ''' The PrevSaude web service program (PBM "D") as the point of sale runs it through ClassPBM and
    ''' FormAguarde: plan and beneficiary on the plan screen, the authorised items accepted with F12,
    ''' the sale closed and confirmed; and the administrative functions as 001 FormAdm calls them.
    ''' </summary>
    Public Class PrevSaudeWSTests
        Implements IClassFixture(Of P021Banco.StandIn), IClassFixture(Of PrevSaudeWS), IDisposable

        Private ReadOnly oLoja As P042.Loja
        Private ReadOnly oServico As PrevSaudeWS

        ''' <summary>
        ''' xUnit builds a new instance for each test, so the settings are rewritten with the right
        ''' token before every test, even after one that changed them.
        ''' </summary>
        Public Sub New(ByVal oFixture As P021Banco.StandIn, ByVal oPrevSaude As PrevSaudeWS)
            oLoja = New P042.Loja(oFixture)
            oServico = oPrevSaude
            Configurar(oServico.sEndereco, PrevSaudeWS.Token)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            ' Deletes only the section that clsPrevSaudeWS reads its settings from, so a changed
            ' token cannot carry over to the next test.
            oLoja.Executa("DELETE FROM TB_CONFIGURACAO WHERE DSC_SECAO = @S", "@S", clsPrevSaudeWS._sSecaoCfg)
            oLoja.Dispose()
        End Sub

        ''' <summary>The settings as the configuration screen (FormConfigPBM) writes them.</summary>
        Private Shared Sub Configurar(ByVal sURL As String, ByVal sToken As String)
            ' The URL ends in "/" as built in PrevSaudeWS; the user and password always match the
            ' service, and only the token varies between tests.
            Dim oDados As New clsPrevSaudeWS.WC.WSCfg With {.sURL = sURL, .sUsuario = PrevSaudeWS.Usuario, .sSenha = PrevSaudeWS.Senha, .sToken = sToken}
            clsPrevSaudeWS.BuscarDadosWC(Nothing, oDados, clsPrevSaudeWS._sSecaoCfg, Auxiliares.Auxiliar.TipoConexao.SgdAuxiliar, "W")
        End Sub

        ''' <summary>A sale's items as ClassPBM.PreencheProdutos takes them from the grid: product, quantity, price.</summary>
        Private Shared Function Pedido(ParamArray aItens() As Object) As ClassPBM.Solicitacao
            ' aItens is read as flat triples of product, quantity and unit price, so its length
            ' must be a multiple of three. For example, Pedido(Coberto, 3, 10D, ForaDoPlano, 1,
            ' 5D) gives two items with sequence 1 and 2 (0 \ 3 + 1 and 3 \ 3 + 1).
            Dim oPedido As New ClassPBM.Solicitacao With {.sCodTerminal = "1", .strItemPadrao = New List(Of ClassPBM.MedicamentoPadrao)}
            For i As Integer = 0 To aItens.Length - 1 Step 3
                ' The EAN is set equal to the product code, and the discounted unit price equals
                ' the list price, so any discount seen later comes from the plan.
                oPedido.strItemPadrao.Add(New ClassPBM.MedicamentoPadrao With {.sCodPrd = CStr(aItens(i)), .sCodEAN = CStr(aItens(i)), .sDscPrd = "PRODUTO " & i,
                    .iSequencial = i \ 3 + 1, .dQtdSolicitada = CDec(aItens(i + 1)), .dVlrPrcAtUnit = CDec(aItens(i + 2)), .dVlrPrdDscUnit = CDec(aItens(i + 2))})
            Next
            Return oPedido
        End Function

        ''' <summary>The plan screen: the plan (F12), then the beneficiary's identification, birth date and payroll choice (F12).</summary>
        Private Shared Function PlanoEBeneficiario(ByVal sIdentificacao As String, ByVal bFolha As Boolean) As Func(Of Form, Boolean)()
            ' Each step returns False without touching the form until its form is up in the
            ' expected stage, told apart by which control is enabled, and returns True once it has
            ' acted.
            Return {
                Function(f)
                    If Not TypeOf f Is FormPSBuscarClienteExibir OrElse Not P043.Passos.Controle(Of ComboBox)(f, "ComboBoxPlanos").Enabled Then Return False
                    ' The text joins the plan's code and name from the JSON file, 10 and PLANO
                    ' EMPRESA.
                    Assert.Equal("10-PLANO EMPRESA", P043.Passos.Controle(Of ComboBox)(f, "ComboBoxPlanos").Text)
                    P043.Passos.Clica(f, "F12Button")
                    Return True
                End Function,
                Function(f)
                    If Not TypeOf f Is FormPSBuscarClienteExibir OrElse Not P043.Passos.Controle(Of TextBox)(f, "TextBoxIdentificacao").Enabled Then Return False
                    P043.Passos.Controle(Of TextBox)(f, "TextBoxIdentificacao").Text = sIdentificacao
                    ' The birth date must match the beneficiary's date in the plans file,
                    ' otherwise identification fails even with a known card or CPF.
                    P043.Passos.Controle(Of MaskedTextBox)(f, "MaskedTextBoxDtNascto").Text = "25/12/1980"
                    ' The radio button chosen sets whether the sale is charged to the payroll; the
                    ' plan accepts payroll discount.
                    P043.Passos.Controle(Of RadioButton)(f, If(bFolha, "RadioButtonDscFolhaSim", "RadioButtonDscFolhaNao")).Checked = True
                    P043.Passos.Clica(f, "F12Button")
                    Return True
                End Function}
        End Function

        Private Shared Function Autorizar(ByVal oPedido As ClassPBM.Solicitacao, ByVal aPassos As Func(Of Form, Boolean)()) As ClassPBM.ConfirmacaoAutorizacao
            Dim oRetorno As New ClassPBM.ConfirmacaoAutorizacao
            ' PreAutorizacao runs on the PrevSaude web service route and fills oRetorno, which is
            ' returned even when the authorisation fails so tests can check bTrnOk and the
            ' message.
            P043.Passos.Executar(Sub() Call New ClassPBM().PreAutorizacao(Nothing, ClassPBM.PREVSAUDEWS, oPedido, oRetorno, ""), aPassos)
            Return oRetorno
        End Function

        Private Shared Function Mensagem(ByVal lsLida As List(Of String)) As Func(Of Form, Boolean)
            ' Records the message box text into the caller's list and closes it with OK; lsLida
            ' lets a test compare every message in the order shown.
            Return P043.Passos.Em(Of FormMsg)(Sub(f)
                                                   lsLida.Add(f.rtMensagem.Text)
                                                   f.DialogResult = DialogResult.OK
                                               End Sub)
        End Function

        ''' <summary>A beneficiary by CPF, 2 units authorised at the plan's price, charged to the payroll; the sale closed and confirmed.</summary>
        <Fact>
        Public Sub VendaAutorizadaFechadaEConfirmada()
            ' The authorisation screen step comes after both plan screen steps, and F12 there
            ' accepts the authorised items.
            Dim oAut = Autorizar(Pedido(PrevSaudeWS.Coberto, 2, 10D),
                                 PlanoEBeneficiario("52998224725", True).Concat({
                                 P043.Passos.Em(Of FormPSAutorizarVendaExibir)(Sub(f) P043.Passos.Clica(f, "F12Button"))}).ToArray)
            Assert.True(oAut.bTrnOk, oAut.sMsg)
            Assert.Equal("MARIA DA SILVA", oAut.sBeneficiario)
            Dim oItem = oAut.strItemPadrao.Single
            Assert.Equal({"0", ClassPBM.PREVSAUDEWS, PrevSaudeWS.Coberto}, {oItem.sStatus, oItem.sCOD_ADMINISTRADOR, oItem.sCodEAN})
            ' 2 units at 10 give 20; 30% off is a 6 discount, leaving 14 net, which is also the
            ' value charged to the plan.
            Assert.Equal({2D, 14D, 6D, 30D, 14D}, {oItem.dQtdAutorizada, oItem.dVlrPrdLiq, oItem.dDescontoValor, oItem.dDescontoPercentual, oAut.dVlrPbm})

            ' The closing reuses the authorised items and data unchanged, so the service matches
            ' the sale to the authorisation number.
            Dim oVenda As New ClassPBM.Recebimento With {.sCodTerminal = "1", .sNroAutorizacao = oAut.sNroAutorizacao, .sNroCupom = "000123",
                                                         .strItemPadrao = oAut.strItemPadrao, .strDadosPadrao = oAut.strDadosPadrao}
            Dim oFechada As New ClassPBM.ConfirmacaoRecebimento
            P043.Passos.Executar(Sub() Call New ClassPBM().ConfirmaRecebimento(Nothing, ClassPBM.PREVSAUDEWS, oVenda, oFechada))
            Assert.True(oFechada.bTrnOk, oFechada.sMsg)
            Assert.Contains("AUTORIZACAO: " & oAut.sNroAutorizacao, oFechada.sComprovante)
        End Sub

        ''' <summary>Settings with a token the service does not know: no plan is listed and the service's refusal is shown.</summary>
        <Fact>
        Public Sub CredenciaisRecusadasMostramARecusa()
            ' Replaces the token written by the constructor; Dispose clears it so later tests
            ' start from the right settings.
            Configurar(oServico.sEndereco, "outro")
            Dim lsMsg As New List(Of String)
            ' Only one step is given, the message box, because the refusal stops the flow before
            ' the plan screen is answered.
            Dim oAut = Autorizar(Pedido(PrevSaudeWS.Coberto, 1, 10D), {Mensagem(lsMsg)})
            Assert.False(oAut.bTrnOk)
            Assert.Equal("(401) Usuário, senha ou token inválidos.", lsMsg.Single)
        End Sub

        ''' <summary>
        ''' An item outside the plan comes back refused with the service's reason and keeps the
        ''' operator from accepting (F12 off): leaving marks the authorisation to be undone. A quantity
        ''' over the plan's limit is authorised only up to it.
        ''' </summary>
        <Fact>
        Public Sub ItemRecusadoImpedeAceitarAVenda()
            Dim bF12 As Boolean = True
            Dim lsMsg As New List(Of String)
            ' Coberto is asked for 3 units while the plan allows at most 2; ForaDoPlano is not in
            ' the plan at all.
            Dim oAut = Autorizar(Pedido(PrevSaudeWS.Coberto, 3, 10D, PrevSaudeWS.ForaDoPlano, 1, 5D),
                                 PlanoEBeneficiario("900123", False).Concat({
                                 P043.Passos.Em(Of FormPSAutorizarVendaExibir)(Sub(f)
                                                                                   ' F12's state is captured before leaving with F9,
                                                                                   ' since a refused item must keep the operator from
                                                                                   ' accepting.
                                                                                   bF12 = P043.Passos.Controle(Of Button)(f, "F12Button").Enabled
                                                                                   P043.Passos.Clica(f, "F9Button")
                                                                               End Sub), Mensagem(lsMsg)}).ToArray)
            Assert.False(bF12)
            Assert.False(oAut.bTrnOk)
            ' Leaving after a partly authorised request sets bDesfazer so the service's
            ' authorisation is undone.
            Assert.True(oAut.bDesfazer)
            Assert.Equal("-2 - Abandonado Pelo Usuário", lsMsg.Single)
            Dim oCoberto = oAut.strItemPadrao.Single(Function(o) o.sCodEAN = PrevSaudeWS.Coberto)
            Dim oFora = oAut.strItemPadrao.Single(Function(o) o.sCodEAN = PrevSaudeWS.ForaDoPlano)
            ' The covered item is authorised at 2, the plan's limit, not the 3 asked for.
            Assert.Equal({"0", "2"}, {oCoberto.sStatus, CStr(oCoberto.dQtdAutorizada)})
            ' The refused item carries no administrator code, so Nothing is turned into an empty
            ' string before comparing.
            Assert.Equal({"NEGADO", "Produto não coberto pelo plano.", ""}, {oFora.sStatus, oFora.sMensagem01, If(oFora.sCOD_ADMINISTRADOR, "")})
        End Sub

        ''' <summary>
        ''' What the plan screen shows when the service refuses, the screen staying open for another
        ''' try: a beneficiary it does not hold (its code and reason), or items none of which it
        ''' authorises (each one's reason).
        ''' </summary>
        <Fact>
        Public Sub AutorizacaoRecusadaDizOMotivo()
            Dim lsMsg As New List(Of String)
            ' Answers the plan screen's second try with a known card once F12 is enabled again
            ' after the first refusal.
            Dim OutraTentativa = Function(f As Form) As Boolean
                                     If Not TypeOf f Is FormPSBuscarClienteExibir OrElse Not P043.Passos.Controle(Of Button)(f, "F12Button").Enabled Then Return False
                                     P043.Passos.Controle(Of TextBox)(f, "TextBoxIdentificacao").Text = "900123"
                                     P043.Passos.Clica(f, "F12Button")
                                     Return True
                                 End Function
            ' Leaves through F9 whenever the plan screen shows it enabled; it is listed twice, one
            ' press for each stage the screen may be in.
            Dim Sair = Function(f As Form) As Boolean
                           If Not TypeOf f Is FormPSBuscarClienteExibir OrElse Not P043.Passos.Controle(Of Button)(f, "F9Button").Enabled Then Return False
                           P043.Passos.Clica(f, "F9Button")
                           Return True
                       End Function
            ' The steps follow the screen's path: unknown CPF refused, message; retry with card
            ' 900123, whose only item is outside the plan, so a second message; leave; then the
            ' abandon message.
            Dim oAut = Autorizar(Pedido(PrevSaudeWS.ForaDoPlano, 1, 5D),
                                 PlanoEBeneficiario("11111111111", False).Concat({Mensagem(lsMsg), OutraTentativa, Mensagem(lsMsg), Sair, Sair, Mensagem(lsMsg)}).ToArray)
            Assert.False(oAut.bTrnOk)
            ' The second message lists each refused EAN padded to 14 characters, followed by the
            ' service's reason.
            Assert.Equal({"BENEFICIARIO - Beneficiário 11111111111 não encontrado no plano 10.",
                          "Nenhum produto autorizado." & vbCrLf & "Produtos Não Autorizados" & vbCrLf & PrevSaudeWS.ForaDoPlano.PadRight(14) & " Produto não coberto pelo plano.",
                          "-2 - Abandonado Pelo Usuário"}, lsMsg)
        End Sub

        ''' <summary>
        ''' A sale is closed once; its items come back through the administrative function as 001
        ''' FormAdm runs it, never more than were sold, and not from an authorisation without a sale;
        ''' the authorisation is shown with its items and the service's message.
        ''' </summary>
        <Fact>
        Public Sub VendaFechadaUmaVezEDevolvidaNoQueFoiVendido()
            Dim oAut As ClassPBM.ConfirmacaoAutorizacao = Nothing
            Dim oSemVenda As ClassPBM.ConfirmacaoAutorizacao = Nothing
            Using oAguarde As New FormAguarde
                Dim oPedido = Pedido(PrevSaudeWS.Coberto, 2, 10D)
                ' The plan code and card are set by hand because WC_ValidarProdutos is called
                ' directly, without the plan screen that would fill them.
                oPedido.strDadosPadrao.sCOD_CONVENIO = "10"
                oPedido.sCartao = "900123"
                Assert.True(clsPrevSaudeWS.WC_ValidarProdutos(oPedido, oAut, oAguarde), oAut.sMsg)
                ' A second authorisation of the same request is kept but never closed, so it has
                ' no sale when a return is asked for later.
                Assert.True(clsPrevSaudeWS.WC_ValidarProdutos(oPedido, oSemVenda, oAguarde), oSemVenda.sMsg)
                Dim oVenda As New ClassPBM.Recebimento With {.sCodTerminal = "1", .sNroAutorizacao = oAut.sNroAutorizacao, .sChaveAcesso = "35240412345678000195650010000001231000001234",
                                                             .strItemPadrao = oAut.strItemPadrao, .strDadosPadrao = oAut.strDadosPadrao}
                Dim oFechada As New ClassPBM.ConfirmacaoRecebimento
                Assert.True(clsPrevSaudeWS.FecharVenda(Nothing, oVenda, oFechada, oAguarde), oFechada.sMsg)
                ' Closing the same authorisation again is refused, and the reason replaces the
                ' message in oFechada.
                Assert.False(clsPrevSaudeWS.FecharVenda(Nothing, oVenda, oFechada, oAguarde))
                Assert.Equal("VENDA - Autorização " & oAut.sNroAutorizacao & " já foi fechada.", oFechada.sMsg)
            End Using

            Dim lsMsg As New List(Of String)
            Dim Devolver = Function(sAutorizacao As String, dQtd As Decimal) As Boolean
                               ' A return names only the product and quantity; the price is zero.
                               Dim oPedido = Pedido(PrevSaudeWS.Coberto, dQtd, 0D)
                               oPedido.sNroAutorizacao = sAutorizacao
                               Dim oRetorno As New ClassPBM.ConfirmacaoAutorizacao
                               P043.Passos.Executar(Sub() ClassPBM.Executar_ADM(Nothing, ClassPBM.PREVSAUDEWS, "Devolução de Itens da Venda", "T", oPedido, oRetorno), Mensagem(lsMsg))
                               Return oRetorno.bTrnOk
                           End Function
            Assert.True(Devolver(oAut.sNroAutorizacao, 1))
            ' After 1 of the 2 units sold is returned, only 1 remains, so returning 2 is refused
            ' with that count.
            Assert.False(Devolver(oAut.sNroAutorizacao, 2))
            Assert.False(Devolver(oSemVenda.sNroAutorizacao, 1))
            Assert.Equal({"Devolução de 1 unidade(s) da autorização " & oAut.sNroAutorizacao & " registrada.",
                          "QUANTIDADE - Devolução de " & PrevSaudeWS.Coberto & " maior que a quantidade vendida e não devolvida (1).",
                          "VENDA - Autorização " & oSemVenda.sNroAutorizacao & " não tem venda."}, lsMsg)

            Dim lsLinha As New List(Of String)
            Dim oConsulta As New ClassPBM.ConfirmacaoAutorizacao
            P043.Passos.Executar(Sub() ClassPBM.Executar_ADM(Nothing, ClassPBM.PREVSAUDEWS, "Consultar Autorização", "T", New ClassPBM.Solicitacao With {.sNroAutorizacao = oAut.sNroAutorizacao}, oConsulta),
                                 P043.Passos.Em(Of FormPSMGridGenerica)(Sub(f)
                                                                            Dim oGrid = P043.Passos.Controle(Of DataGridView)(f, "dgvGrupos")
                                                                            ' The first six cells of the first row, in column
                                                                            ' order, are read as text, then the message column
                                                                            ' by name.
                                                                            lsLinha.AddRange(oGrid.Rows(0).Cells.Cast(Of DataGridViewCell).Take(6).Select(Function(c) CStr(c.Value)))
                                                                            lsLinha.Add(CStr(oGrid.Rows(0).Cells("mensagem").Value))
                                                                            P043.Passos.Clica(f, "F9Button")
                                                                        End Sub))
            Assert.True(oConsulta.bTrnOk, oConsulta.sMsg)
            ' Quantities appear as "2,00", the two quantities shown in the grid, text formatted
            ' with a comma decimal separator.
            Assert.Equal({oAut.sNroAutorizacao, "MARIA DA SILVA", PrevSaudeWS.Coberto, "DIPIRONA 500MG", "2,00", "2,00", "Autorização " & oAut.sNroAutorizacao & " CONFIRMADA"}, lsLinha)
        End Sub

    End Class

End Namespace
