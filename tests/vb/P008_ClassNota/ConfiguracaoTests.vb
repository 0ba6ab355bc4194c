Imports System.IO
Imports Auxiliares.Publicas
Imports ClassNota
Imports Xunit

Namespace P008

    ''' <summary>
    ''' The NF-e service's settings screen as 060 FormSistema opens it (clsInvoicy.Executar_Configuracao):
    ''' what is typed and saved with F12 is what the service's client reads back.
    ''' </summary>
    Public Class ConfiguracaoTests
        Implements IClassFixture(Of P021Banco.StandIn), IDisposable

        Private ReadOnly oLoja As P042.Loja
        Private ReadOnly sNotasIni As String = ClassPublicas._sININTFG

        Public Sub New(ByVal oFixture As P021Banco.StandIn)
            oLoja = New P042.Loja(oFixture)
            oLoja.Executa("DELETE FROM TB_CONFIGURACAO WHERE UPPER(DSC_SECAO) LIKE 'INVOICYWS%' OR DSC_SECAO = 'NFE'")
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            oLoja.Executa("DELETE FROM TB_CONFIGURACAO WHERE UPPER(DSC_SECAO) LIKE 'INVOICYWS%' OR DSC_SECAO = 'NFE'")
            oLoja.Dispose()
        End Sub

        <Fact>
        Public Sub ConfiguracaoGravadaERelida()
            Dim strEnvio As New ClassPublicas.strEnvio With {.sCodInt = "I", .sDscInt = clsInvoicy.WS._sSecaoCfg, .tpConexao = Auxiliares.Auxiliar.TipoConexao.Local}
            Dim strResposta As New ClassPublicas.strResposta
            P043.Passos.Executar(Sub() Assert.True(clsInvoicy.Executar_Configuracao(Nothing, "1", strEnvio, strResposta)),
                Function(f)
                    ' Visible while its Load still reads the settings (which would overwrite what is typed, and F9
                    ' then asks about changes): ready once it has kept what it shows.
                    If Not TypeOf f Is FormConfigNFe OrElse CStr(f.GetType.GetField("_sGuardaDados", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f)) = "" Then Return False
                    P043.Passos.Controle(Of TextBox)(f, "TextBox001").Text = "https://127.0.0.1:8795/"
                    P043.Passos.Controle(Of TextBox)(f, "TextBox002").Text = "PARCEIRO01"
                    P043.Passos.Controle(Of TextBox)(f, "TextBox003").Text = "CHAVE-EMPRESA"
                    P043.Passos.Controle(Of TextBox)(f, "TextBox004").Text = "2"
                    P043.Passos.Clica(f, "F12Button")
                    Return True
                End Function,
                Function(f)
                    ' F9 once the save is over: while F12 runs both keys are disabled, and F9 is ignored.
                    If Not TypeOf f Is FormConfigNFe OrElse Not P043.Passos.Controle(Of Button)(f, "F12Button").Enabled Then Return False
                    P043.Passos.Clica(f, "F9Button")
                    Return True
                End Function)

            Dim strCfg As New clsInvoicy.WS.WSCfg
            clsInvoicy.WS.BuscarDadosWS(Nothing, strCfg, clsInvoicy.WS._sSecaoCfg, Auxiliares.Auxiliar.TipoConexao.Local, "R")
            Assert.Equal("https://127.0.0.1:8795/", strCfg.sURL)
            Assert.Equal("PARCEIRO01", strCfg.sEmpPK)
            Assert.Equal("CHAVE-EMPRESA", strCfg.sEmpCA)
            Assert.Equal("2", strCfg.sTpAmb)
        End Sub

        ''' <summary>The stand-alone note screens' connection (ClassPublicas.Conectar) with no command made yet: it opens one.</summary>
        <Fact>
        Public Sub ConexaoSemComandoFeito()
            ClassPublicas._oComando = Nothing
            Assert.True(ClassPublicas.Conectar(Nothing))
            Assert.Equal(ConnectionState.Open, ClassPublicas._oComando.Connection.State)
        End Sub

        ''' <summary>The additional NF-e settings (060 FormSistema → Executar_ConfiguracaoAdicionais), kept per terminal.</summary>
        <Fact>
        Public Sub AdicionaisGravadosERelidos()
            Dim strEnvio As New ClassPublicas.strEnvio With {.sCodInt = "I", .sDscInt = clsInvoicy.WS._sSecaoCfg, .sCodTerminal = "001", .tpConexao = Auxiliares.Auxiliar.TipoConexao.Local}
            P043.Passos.Executar(Sub() Assert.True(clsInvoicy.Executar_ConfiguracaoAdicionais(Nothing, "0", strEnvio, New ClassPublicas.strResposta)),
                Function(f)
                    If Not TypeOf f Is FormConfigNFeAdicionais OrElse CStr(f.GetType.GetField("_sGuardaDados", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f)) = "" Then Return False
                    P043.Passos.Controle(Of TextBox)(f, "TextBoxTransportador").Text = "S"
                    P043.Passos.Controle(Of TextBox)(f, "TextBoxFaturamento").Text = "N"
                    P043.Passos.Controle(Of TextBox)(f, "TextBoxDataEmiEntSai").Text = "A"
                    ' The keys, as the user presses them: a button's PerformClick does nothing on Mono while the
                    ' screen can't take the focus, which left the edits unsaved and F9 asking about them.
                    P043.Passos.Tecla(f, Keys.F12)
                    Return True
                End Function,
                Function(f)
                    If Not TypeOf f Is FormConfigNFeAdicionais OrElse Not P043.Passos.Controle(Of Button)(f, "F12Button").Enabled Then Return False
                    P043.Passos.Tecla(f, Keys.F9)
                    Return True
                End Function)

            Dim stDadosAdic As New NotaParceiros.strCfgAdicionais
            ClassPublicas.BuscarCfgAdicionais(Nothing, stDadosAdic, "NFE", "001", Auxiliares.Auxiliar.TipoConexao.Local, "R")
            Assert.Equal("S", stDadosAdic.sTransportadora)
            Assert.Equal("N", stDadosAdic.sFaturamento)
            Assert.Equal("A", stDadosAdic.sDataEmiEntSai)
        End Sub

        ''' <summary>
        ''' The cBenef codes a note's items get (NotaParceiros: DefaultCfgAdicionais, then the terminal's
        ''' settings read and written with "RW", then GetcBenef per item) for a store in RS whose regime 3
        ''' comes from online.ini's CRT alone: CST 20 takes the state's default code, CST 00 none at all.
        ''' </summary>
        <Fact>
        Public Sub CBenefDaLojaNoRegimeNormal()
            oLoja.Executa("UPDATE TB_EMPRESAS SET UF = 'RS' WHERE COD_LOJA = '0001'")
            Almevik.ProPublicas.sCodLoja = String.Empty
            Assert.True(Almevik.ProPublicas.VerDadosInicial(Nothing, New Conexao.Util.Server, Conexao.GenericCommand.GenericConnection, False, False, Almevik.ProPublicas.sCodLoja, True))
            objINI.VarIni("NFe Emitente DSV", "CRT", "3", Path.Combine(oLoja.Pasta, "online.ini"), "W")
            ClassPublicas._sININTFG = Path.Combine(oLoja.Pasta, "NOTAS.INI")
            Try
                Dim strCfg As New NotaParceiros.strCfgAdicionais
                ClassPublicas.DefaultCfgAdicionais(strCfg)
                ClassPublicas.BuscarCfgAdicionais(Nothing, strCfg, "NFE", "001", Auxiliares.Auxiliar.TipoConexao.Local, "RW")
                Assert.Equal("052999", ClassPublicas.GetcBenef("20", strCfg))
                Assert.Null(ClassPublicas.GetcBenef("00", strCfg))
            Finally
                ClassPublicas._sININTFG = sNotasIni
                oLoja.Executa("DELETE FROM TB_CONFIGURACAO WHERE DSC_SECAO = 'NFE cBenef'")
            End Try
        End Sub

    End Class

End Namespace
