Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports Almevik
Imports PBM
Imports Xunit

Namespace P069

    ''' <summary>
    ''' The Farmácia Popular authorisation as the items screen (FormPbmItens) builds it: quantities
    ''' per box from the product's detail, the station's DNA before any call to the authoriser, and
    ''' the item codes of the answer; then the authoriser's answer applied to the sale and the
    ''' checkout's confirmations and reversal, against the authoriser stand-in.
    ''' </summary>
    Public Class FarmaciaPopularTests
        Implements IClassFixture(Of P021Banco.StandIn), IClassFixture(Of Autorizador), IDisposable

        Private Const Gotas As String = "7896000000011"
        Private Const Comprimido As String = "7896000000028"
        Private ReadOnly oLoja As P042.Loja

        Public Sub New(ByVal oFixture As P021Banco.StandIn, ByVal oAutorizador As Autorizador)
            oLoja = New P042.Loja(oFixture)
            oLoja.Executa("DELETE FROM TB_PRODUTO_RELACIONA WHERE COD_PRODUTO IN (@G, @C) " &
                          "INSERT INTO TB_PRODUTO_RELACIONA (COD_PRODUTO, FLAG_DETALHE, QTA_DETALHE) VALUES (@G, 'G', 20) " &
                          "DELETE FROM TB_CONFIGURACAO WHERE DSC_SECAO = 'Farmacia Popular'",
                          "@G", Gotas, "@C", Comprimido)
            ' As the settings screens save them: the authoriser's address, the store's login and
            ' seller 7's login.
            Dim sValor As String = oAutorizador.Url
            ProPublicas.Configuracao(Nothing, "Farmacia Popular", "URL", sValor, ProPublicas.ConfiguracaoEnum.Usuario, String.Empty, ProPublicas.sCodLoja, Auxiliares.Auxiliar.TipoConexao.ADM, "W")
            For Each aChave As String() In {({"Usuario Farmacia", "farmacia01"}), ({"Senha Farmacia", "segredo"})}
                ProPublicas.Configuracao(Nothing, "Farmacia Popular", aChave(0), aChave(1), ProPublicas.ConfiguracaoEnum.Local, "", ProPublicas.sCodLoja, , "W")
            Next
            For Each aChave As String() In {({"Usuario FP 7", "vendedor7"}), ({"Senha FP 7", "senha7"})}
                ProPublicas.Configuracao(Nothing, "Farmacia Popular", aChave(0), aChave(1), ProPublicas.ConfiguracaoEnum.Vendedor, "", ProPublicas.sCodLoja, , "W")
            Next
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            oLoja.Executa("DELETE FROM TB_CONFIGURACAO WHERE DSC_SECAO = 'Farmacia Popular'")
            oLoja.Dispose()
        End Sub

        ''' <summary>Drops are asked for by the drop count of the bottle; a product with no detail counts one per box.</summary>
        <Fact>
        Public Sub QuantidadePorCaixaVemDoDetalheDoProduto()
            Dim dQtd As Decimal = 0
            Dim bGotas As Boolean = False
            ClassPBM.VerificaQtdCaixa(Gotas, dQtd, bGotas)
            Assert.Equal(20D, dQtd)
            Assert.True(bGotas)

            ClassPBM.VerificaQtdCaixa(Comprimido, dQtd, bGotas)
            Assert.Equal(1D, dQtd)
            Assert.False(bGotas)
        End Sub

        Private Shared Function Pedido(ByVal sCpf As String) As ClassPBM.Solicitacao
            Dim oPedido As New ClassPBM.Solicitacao With {.sCodTerminal = "1", .strItem = New List(Of ClassPBM.Medicamento)}
            With oPedido.strPopular
                .sFCodigoFar = "1" : .sFCnpj = "12345678000195" : .sFCpf = sCpf : .sFCrm = "123456" : .sFUFCrm = "SP"
                .sFDtEmis = "20240428" : .sFLoginFar = "farmacia" : .sFSenhaFar = "senha" : .sFLoginVen = "vendedor" : .sFSenhaVen = "senha"
            End With
            Dim oItem As New ClassPBM.Medicamento With {.sCodPrd = Comprimido, .dVlrPrecoVendaLiq = 10D}
            oItem.strItemPopular.dFqtPrescrita = 1 : oItem.strItemPopular.dFqtSolicitada = 30
            oPedido.strItem.Add(oItem)
            Return oPedido
        End Function

        ''' <summary>
        ''' Without the station's DNA library nothing is sent: the authorisation fails with the
        ''' library's own message, logged with the request's identifiers; a request without the
        ''' patient's CPF is refused before the library is looked for.
        ''' </summary>
        <Fact>
        Public Sub AutorizacaoExigeDadosEDnaDaEstacao()
            Dim oRetorno As New ClassPBM.ConfirmacaoAutorizacao
            Dim ex As Exception = Assert.ThrowsAny(Of Exception)(Function() FPopular.PreAutorizacao(Pedido("12345678909"), oRetorno))
            Assert.Contains("DLL Não Instalada (gbasmsb_library.dll)", ex.Message)
            Assert.False(oRetorno.bTrnOk)
            Dim sLog As String = File.ReadAllText(Directory.GetFiles(Path.Combine(oLoja.Pasta, "LOGPBM"), "F_*").Single)
            Assert.Contains("[CPF=12345678909]", sLog)

            ex = Assert.ThrowsAny(Of Exception)(Function() FPopular.PreAutorizacao(Pedido(""), oRetorno))
            Assert.Contains("Campo CPF esta Vazio", ex.Message)
        End Sub

        ''' <summary>Only code 00 authorises an item, also when the service adds its text after a dash.</summary>
        <Fact>
        Public Sub SoCodigo00AutorizaOItem()
            Assert.True(FPopular.RetornoOkProduto("00 - Autorizado"))
            Assert.False(FPopular.RetornoOkProduto("01 - Autorizado Parcialmente"))
            Assert.False(FPopular.RetornoOkProduto(""))
        End Sub

        ''' <summary>
        ''' The station library installed in the working folder, where the program looks for it, and
        ''' the kernel32 stand-in beside the test run's copy of 005, where Mono looks for it.
        ''' </summary>
        Private Sub InstalaEstacao()
            Dim sCopia As String = Path.Combine(Path.GetDirectoryName(GetType(Auxiliares.cppInterop).Assembly.Location), "libkernel32.so")
            If Not File.Exists(sCopia) Then File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "libkernel32.so"), sCopia)
            File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "gbasmsb_library.dll"), Path.Combine(oLoja.Pasta, "gbasmsb_library.dll"))
        End Sub

        ''' <summary>The request FormPbmItens.NsuFarmaciaPopular builds from marked rows (product, packs, row total), seller 7.</summary>
        Private Shared Function Receita(ByVal sCpf As String, ByVal ParamArray aItens() As Object) As ClassPBM.Solicitacao
            Dim oPedido As New ClassPBM.Solicitacao With {.sCodTerminal = String.Empty, .sCodVendedorSistema = "7", .strItem = New List(Of ClassPBM.Medicamento)}
            With oPedido.strPopular
                .sFCnpj = "12345678000195" : .sFCpf = sCpf : .sFCrm = "123456" : .sFUFCrm = "SP"
                .sFDtEmis = "20240428 10:15:00" : .sFCodigoFar = New Date(2024, 4, 29, 9, 30, 0).ToString("yyMMddHHmmss")
            End With
            For i As Integer = 0 To aItens.Length - 1 Step 3
                Dim oItem As New ClassPBM.Medicamento With {.sCodPrd = CStr(aItens(i)), .dVlrPrecoVendaLiq = CDec(aItens(i + 2)) / CDec(aItens(i + 1))}
                oItem.strItemPopular.dFqtPrescrita = CDec(aItens(i + 1))
                oItem.strItemPopular.dFqtSolicitada = CDec(aItens(i + 1))
                oPedido.strItem.Add(oItem)
            Next
            Return oPedido
        End Function

        Private Shared Function Autoriza(ByVal oPedido As ClassPBM.Solicitacao, ByRef oRetorno As ClassPBM.ConfirmacaoAutorizacao) As Boolean
            Dim sMsg As String = ""
            Return New ClassPBM().PreAutorizacao(Nothing, "F", oPedido, oRetorno, sMsg)
        End Function

        ''' <summary>Phase 2 as the checkout (004 FormCheckOut) sends it after the coupon.</summary>
        Private Shared Function Confirma(ByVal sNroAutorizacao As String, ByVal sCodigoFar As String, ByVal sCupom As String, ByRef oRetorno As ClassPBM.ConfirmacaoAutorizacao) As Boolean
            Dim oAut As New ClassPBM.Autorizacao With {.sNroAutorizacao = sNroAutorizacao, .sNroCupom = sCupom, .sCodTerminal = "01", .sCodVendedorSistema = "7"}
            oAut.strPopular.sFCodigoFar = sCodigoFar
            Return New ClassPBM().ConfirmaPreAutorizacao(Nothing, "F", oAut, oRetorno)
        End Function

        ''' <summary>Phase 3, with the items phase 2 returned, as the checkout sends it.</summary>
        Private Shared Function Recebe(ByVal sNroAutorizacao As String, ByVal sCupom As String, ByVal oItens As List(Of ClassPBM.Medicamento), ByRef oRetorno As ClassPBM.ConfirmacaoRecebimento) As Boolean
            Dim oRec As New ClassPBM.Recebimento With {.sNroAutorizacao = sNroAutorizacao, .sNroCupom = sCupom, .strItem = oItens, .sCodTerminal = "01", .sCodVendedorSistema = "7"}
            Return New ClassPBM().ConfirmaRecebimento(Nothing, "F", oRec, oRetorno)
        End Function

        Private Shared Function Estorna(ByVal sNroAutorizacao As String, ByVal sCodPrd As String, ByVal dQtd As Decimal, ByRef oRetorno As ClassPBM.ConfirmacaoEstorno) As Boolean
            Dim oItem As New ClassPBM.Medicamento With {.sCodPrd = sCodPrd}
            oItem.strItemPopular.dFqtDevolvida = dQtd
            Dim oEst As New ClassPBM.Estorno With {.sNroAutorizacao = sNroAutorizacao, .sCodVendedorSistema = "7", .strItem = New List(Of ClassPBM.Medicamento) From {oItem}}
            oEst.strPopular.sFCnpj = "12345678000195"
            Return New ClassPBM().EstornoPbm(Nothing, "F", oEst, oRetorno)
        End Function

        ''' <summary>
        ''' The sale's authorisation: the request signed by the station library reaches the
        ''' authoriser, whose answer gives the items screen what it applies to the rows (item code,
        ''' authorised quantity, the Ministry's share) and the number kept for the sale; after the
        ''' coupon the checkout confirms it and receives the linked receipt.
        ''' </summary>
        <Fact>
        Public Sub AutorizacaoAplicadaAVendaEConfirmadaAposOCupom()
            InstalaEstacao()
            Dim oRetorno As New ClassPBM.ConfirmacaoAutorizacao
            Dim oPedido As ClassPBM.Solicitacao = Receita("12345678909", Comprimido, 2D, 25D)
            Assert.True(Autoriza(oPedido, oRetorno), oRetorno.sMsg)
            Assert.Equal("00S", oRetorno.strPopular.sFCodigoRet)
            Assert.NotEqual("", oRetorno.sNroAutorizacao)
            Dim oItem As ClassPBM.Medicamento = oRetorno.strItem.Single
            Assert.Equal(Comprimido, oItem.sCodPrd)
            Assert.True(FPopular.RetornoOkProduto(oItem.strItemPopular.sFinAutorizacaoMedicamento))
            Assert.Equal(2D, oItem.dQtdAutorizada)
            Assert.Equal(12.5D, oItem.strItemPopular.dFvlPrecoSubsidiado)

            Dim oConf As New ClassPBM.ConfirmacaoAutorizacao
            Assert.True(Confirma(oRetorno.sNroAutorizacao, oPedido.strPopular.sFCodigoFar, "4711", oConf), oConf.sMsg)
            Assert.Equal("00A", oConf.strPopular.sFCodigoRet)
            Dim oRec As New ClassPBM.ConfirmacaoRecebimento
            Assert.True(Recebe(oRetorno.sNroAutorizacao, "4711", oConf.strItem, oRec), oRec.sMsg)
            Assert.Equal("00R", oRec.strPopular.sFCodigoRet)
            Assert.Contains("AUTORIZACAO " & oRetorno.sNroAutorizacao & vbNewLine & "CUPOM 4711", oRec.sComprovante)
        End Sub

        ''' <summary>
        ''' The authoriser's refusals reach the sale: a CPF whose check digits fail refuses the
        ''' whole request with no number; an item priced under R$ 1,00 is refused on its own while
        ''' the rest of the prescription is authorised.
        ''' </summary>
        <Fact>
        Public Sub RecusasDoAutorizadorChegamAVenda()
            InstalaEstacao()
            Dim oRetorno As New ClassPBM.ConfirmacaoAutorizacao
            Assert.False(Autoriza(Receita("12345678900", Comprimido, 1D, 10D), oRetorno))
            Assert.Equal("17S", oRetorno.strPopular.sFCodigoRet)
            Assert.Contains("CPF", oRetorno.sMsg)
            Assert.Equal("", oRetorno.sNroAutorizacao)

            Assert.True(Autoriza(Receita("12345678909", Comprimido, 1D, 10D, Gotas, 1D, 0.5D), oRetorno))
            Assert.Equal("01S", oRetorno.strPopular.sFCodigoRet)
            Assert.True(FPopular.RetornoOkProduto(oRetorno.strItem.Single(Function(x) x.sCodPrd = Comprimido).strItemPopular.sFinAutorizacaoMedicamento))
            Dim oRecusado As ClassPBM.Medicamento = oRetorno.strItem.Single(Function(x) x.sCodPrd = Gotas)
            Assert.Equal("30SM", oRecusado.strItemPopular.sFinAutorizacaoMedicamento)
            Assert.False(FPopular.RetornoOkProduto(oRecusado.strItemPopular.sFinAutorizacaoMedicamento))
        End Sub

        ''' <summary>
        ''' Each phase runs once and in order: a receipt before the confirmation is refused, the
        ''' confirmation needs the request's own code, a second confirmation is refused, and the
        ''' receipt must carry the coupon confirmed in phase 2.
        ''' </summary>
        <Fact>
        Public Sub FasesConfirmadasUmaVezEmOrdem()
            InstalaEstacao()
            Dim oRetorno As New ClassPBM.ConfirmacaoAutorizacao
            Dim oPedido As ClassPBM.Solicitacao = Receita("12345678909", Comprimido, 1D, 10D)
            Assert.True(Autoriza(oPedido, oRetorno))
            Dim sNro As String = oRetorno.sNroAutorizacao
            Dim oRec As New ClassPBM.ConfirmacaoRecebimento
            Assert.False(Recebe(sNro, "100", oRetorno.strItem, oRec))
            Assert.Equal("17R", oRec.strPopular.sFCodigoRet)

            Dim oConf As New ClassPBM.ConfirmacaoAutorizacao
            Assert.False(Confirma(sNro, "240101000000", "100", oConf))
            Assert.Equal("15A", oConf.strPopular.sFCodigoRet)
            Assert.True(Confirma(sNro, oPedido.strPopular.sFCodigoFar, "100", oConf))
            Assert.False(Confirma(sNro, oPedido.strPopular.sFCodigoFar, "100", oConf))
            Assert.Equal("42A", oConf.strPopular.sFCodigoRet)

            Assert.False(Recebe(sNro, "101", oRetorno.strItem, oRec))
            Assert.Equal("18R", oRec.strPopular.sFCodigoRet)
            Assert.True(Recebe(sNro, "100", oRetorno.strItem, oRec))
            Assert.False(Recebe(sNro, "100", oRetorno.strItem, oRec))
            Assert.Equal("23R", oRec.strPopular.sFCodigoRet)
        End Sub

        ''' <summary>
        ''' A reversal needs a confirmed authorisation and returns each authorised quantity once:
        ''' the same return sent again reverses nothing.
        ''' </summary>
        <Fact>
        Public Sub EstornoDevolveOAutorizadoUmaVez()
            InstalaEstacao()
            Dim oRetorno As New ClassPBM.ConfirmacaoAutorizacao
            Dim oPedido As ClassPBM.Solicitacao = Receita("12345678909", Comprimido, 2D, 20D)
            Assert.True(Autoriza(oPedido, oRetorno))
            Dim oEst As New ClassPBM.ConfirmacaoEstorno
            Assert.False(Estorna(oRetorno.sNroAutorizacao, Comprimido, 2D, oEst))
            Assert.Equal("29E", oEst.strPopular.sFCodigoRet)

            Assert.True(Confirma(oRetorno.sNroAutorizacao, oPedido.strPopular.sFCodigoFar, "200", New ClassPBM.ConfirmacaoAutorizacao))
            Assert.True(Estorna(oRetorno.sNroAutorizacao, Comprimido, 2D, oEst), oEst.sMsg)
            Assert.Equal("00E", oEst.strPopular.sFCodigoRet)
            Assert.NotEqual("", oEst.sNroAutorizacao)
            Assert.Equal(2D, oEst.strItem.Single.strItemPopular.dFqtEstornada)

            Assert.False(Estorna(oRetorno.sNroAutorizacao, Comprimido, 2D, oEst))
            Assert.Equal("02E", oEst.strPopular.sFCodigoRet)
            Assert.Equal("02EM", oEst.strItem.Single.strItemPopular.sFinAutorizacaoEstorno)
        End Sub

    End Class

    ''' <summary>
    ''' The authoriser stand-in (stubs/FarmaciaPopular) on a free loopback port for a test class, its
    ''' certificate trusted in Mono's user store while it runs and removed afterwards, and the
    ''' program's shared client made again so it reads the address from the settings.
    ''' </summary>
    Public Class Autorizador
        Implements IDisposable

        Public ReadOnly Url As String
        Private ReadOnly oProcesso As Process
        Private ReadOnly sPasta As String = Path.Combine(Path.GetTempPath(), "fpopular_" & Guid.NewGuid.ToString("N"))
        Private ReadOnly oCertificado As Object

        Public Sub New()
            Dim iPorta As Integer = P021Banco.StandIn.PortaLivre()
            Directory.CreateDirectory(sPasta)
            oProcesso = P021Banco.StandIn.Iniciar("FarmaciaPopular", iPorta & " """ & sPasta & """ farmacia01:segredo")
            ' Mono's TLS layer checks a server's chain against the user store in new-certs, which
            ' Mono's own store classes fill.
            Dim oAsm As Reflection.Assembly = Reflection.Assembly.Load("Mono.Security, Version=4.0.0.0, Culture=neutral, PublicKeyToken=0738eb9f132ed756")
            Dim aCertificado As Byte() = New System.Security.Cryptography.X509Certificates.X509Certificate2(Path.Combine(sPasta, "farmaciapopular.pem")).RawData
            oCertificado = Activator.CreateInstance(oAsm.GetType("Mono.Security.X509.X509Certificate"), New Object() {aCertificado})
            Raizes().Import(oCertificado)
            Url = "https://127.0.0.1:" & iPorta & "/farmaciapopular-autorizador/services/ServicoSolicitacaoWS?wsdl"
            FPopular.WSFP.fpPopular = Nothing
        End Sub

        Private Function Raizes() As Object
            Dim oLojas As Object = oCertificado.GetType().Assembly.GetType("Mono.Security.X509.X509StoreManager").GetProperty("NewCurrentUser").GetValue(Nothing)
            Return oLojas.TrustedRoot
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            FPopular.WSFP.fpPopular = Nothing
            Raizes().Remove(oCertificado)
            ' Only its own certificate: the store's folder may hold another test run's, side by side.
            Try
                oProcesso.Kill()
                oProcesso.WaitForExit(5000)
            Catch ex As InvalidOperationException
            End Try
            Directory.Delete(sPasta, True)
        End Sub

    End Class

End Namespace
