Imports System.Configuration
Imports System.Diagnostics
Imports System.IO
Imports System.Xml.Linq
Imports Almevik
Imports Tests.P021Banco
Imports Tests.P074
Imports Xunit

Namespace P053

    ''' <summary>
    ''' The Calrelia stand-in (stubs/Calrelia) with a product list of its own, started once for the tests
    ''' on the port that the test program's configuration (tests/vb/App.config) gives the endpoint
    ''' Calrelia.ConsultaProdutosSoap, as the program's own configuration points it at the service.
    ''' </summary>
    Public NotInheritable Class ServicoCalrelia
        Implements IDisposable

        Public Const Porta As Integer = 18795
        Public Const Ean As String = "7891234567895"
        Public Const Ncm As String = "33051000"
        Private ReadOnly sPasta As String = Path.Combine(Path.GetTempPath(), "calrelia_" & Guid.NewGuid.ToString("N"))
        Private ReadOnly oProcesso As Process

        Public Sub New()
            Directory.CreateDirectory(sPasta)
            Dim sDados As String = Path.Combine(sPasta, "calrelia.xml")
            Call New XElement("Calrelia", New XElement("Cliente", New XAttribute("CNPJ", "11222333000181")),
                              New XElement("Produto", New XAttribute("EAN", Ean), New XAttribute("NCM", Ncm), New XAttribute("CEST", "2003700"),
                                           New XAttribute("CST", "000"), New XAttribute("simbPDV", "T"), New XAttribute("pICMSPDV", "18.00"),
                                           New XAttribute("CFOPVenda", "5102"), New XAttribute("pIPI", "0"),
                                           New XAttribute("CSTPISCOFINSEntrada", "50"), New XAttribute("CSTPISCOFINSSaida", "01"))).Save(sDados)
            oProcesso = StandIn.Iniciar("Calrelia", Porta & " """ & sDados & """")
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Try
                oProcesso.Kill()
                oProcesso.WaitForExit(5000)
            Catch ex As InvalidOperationException
            End Try
            Directory.Delete(sPasta, True)
        End Sub

    End Class

    ''' <summary>
    ''' A product's tax data fetched from the Calrelia stand-in when its EAN is typed in the register of
    ''' a store whose fiscal source is the web service (FLG_FISCAL "I").
    ''' </summary>
    Public Class CalreliaTests
        Implements IClassFixture(Of StandIn), IClassFixture(Of ServicoCalrelia), IDisposable

        Private Const Ean As String = ServicoCalrelia.Ean
        Private Const Ncm As String = ServicoCalrelia.Ncm
        Private ReadOnly oBanco As StandIn
        Private ReadOnly sLoja As String = "C" & Guid.NewGuid.ToString("N").Substring(0, 6).ToUpper
        Private Shared ReadOnly oSistema As Reflection.FieldInfo = GetType(ConfigurationManager).GetField("configSystem", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static)
        Private ReadOnly oSistemaAnterior As Object = oSistema?.GetValue(Nothing)

        ''' <summary>
        ''' Once a JSON serializer has read its settings (earlier tests of 005, 057 and 069 use one), Mono
        ''' reads the configuration through System.Web's system, which leaves out the test program's file:
        ''' the client one is put back while the lookup runs, as a program that has used none holds it.
        ''' </summary>
        Public Sub New(ByVal oFixture As StandIn, ByVal oServico As ServicoCalrelia)
            oBanco = oFixture
            If oSistemaAnterior IsNot Nothing AndAlso oSistemaAnterior.GetType.Name <> "ClientConfigurationSystem" Then
                oSistema.SetValue(Nothing, Activator.CreateInstance(GetType(ConfigurationManager).Assembly.GetType("System.Configuration.ClientConfigurationSystem"), True))
            End If
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            oSistema?.SetValue(Nothing, oSistemaAnterior)
        End Sub

        ''' <summary>
        ''' Opens the register of a store with that CNPJ, whose fiscal source is the web service, types the
        ''' EAN with Enter, plays aResposta on what the lookup leaves on top, and closes the register.
        ''' Gives the NCM the screen shows and the classification's sale operations.
        ''' </summary>
        Private Function Consultar(ByVal sCnpj As String, ByVal ParamArray aResposta() As Roteiro.Passo) As (Ncm As String, Operacoes As DataTable)
            Dim sNcmTela As String = Nothing
            Using oPrograma As New Programa(oBanco, sLoja)
                ProPublicas.bMultiloja = False
                ProPublicas.sUser = "00001"
                oPrograma.Executar(Auxiliares.Script.Alimenta_Tabelas(False), "@CODLOJA", sLoja)
                oPrograma.Executar("INSERT INTO TB_EMPRESAS (COD_LOJA, DSC_LOJA, DSC_FANTASIA, UF, NRO_CNPJ, COD_REGIME, FLG_FISCAL, FLG_CODIGO_PRODUTO, " &
                                   "DTA_FATURAMENTO, IDE_CASAS_QUANTIDADE, IDE_CASAS_VALOR, COD_RAMO) " &
                                   "VALUES (@LOJA, 'LOJA TESTE', 'LOJA TESTE', 'SP', @CNPJ, '3', 'I', 'N', GETDATE(), 2, 2, 'F')", "@LOJA", sLoja, "@CNPJ", sCnpj)
                If oPrograma.Executar("SELECT 1 FROM TB_CLASSIFICACAO WHERE DSC_CLASSIFICACAO = @NCM", "@NCM", Ncm).Rows.Count = 0 Then
                    oPrograma.Executar("INSERT INTO TB_CLASSIFICACAO (COD_CLASSIFICACAO, DSC_CLASSIFICACAO, DTA_ULT_ALTERACAO) VALUES (@COD, @NCM, GETDATE())",
                                       "@COD", CStr(oPrograma.Executar(StringConexao.CodClassfis()).Rows(0)("Codigo")), "@NCM", Ncm)
                End If
                Dim sClasse As String = CStr(oPrograma.Executar("SELECT COD_CLASSIFICACAO FROM TB_CLASSIFICACAO WHERE DSC_CLASSIFICACAO = @NCM", "@NCM", Ncm).Rows(0)(0))
                Auxiliares.Publicas.drEmpresa = oPrograma.Executar(StringConexao.Empresas(sLoja)).Rows(0)
                Dim oForm As New FormPro001.FormPro001 With {._bAdmin = True, ._bTotal = False, ._bAtivacao = True}
                Roteiro.Durante(Function() oForm.ShowDialog(),
                                New Roteiro.Passo() {
                                Roteiro.Na(Of Sel001.FrmSel001)(Sub(f) Roteiro.Tecla(f, Keys.F12)),
                                Roteiro.Na(Of Formsl001)(Sub(f) Roteiro.Tecla(f, Keys.F9)),
                                Roteiro.Aviso("Cadastrar Novo Produto ?", "Yes"),
                                Roteiro.Aviso("Manter Dados do Produto Visualizado ?", "No"),
                                Roteiro.Aviso("Código de Produto em Branco."),
                                Roteiro.Na(Of FormPro001.FormPro001)(Sub(f)
                                                                         Roteiro.Controle(Of Control)(f, "CodigoTextBox").Text = Ean
                                                                         Roteiro.Tecla(Roteiro.Controle(Of Control)(f, "CodigoTextBox"), Keys.Enter)
                                                                     End Sub)}.Concat(aResposta).Concat({
                                Roteiro.Na(Of FormPro001.FormPro001)(Sub(f)
                                                                         sNcmTela = Roteiro.Controle(Of Control)(f, "ClassificacaoTextBox").Text
                                                                         f.Close()
                                                                     End Sub),
                                Roteiro.Aviso("Permitir Desconto na Venda ?", "No")}).ToArray)
                Return (sNcmTela, oPrograma.Executar("SELECT COD_TRIBUTACAO, PER_TRIBUTACAO, COD_SITUACAO, COD_PIS, COD_COFINS FROM TB_OPERACAO_FISCAL " &
                                                     "WHERE COD_CLASSIFICACAO = @COD AND COD_LOJA = @LOJA AND FLG_TIPO_OPERACAO = 'V'", "@COD", sClasse, "@LOJA", sLoja))
            End Using
        End Function

        ''' <summary>
        ''' Typing the EAN and Enter asks the service: the NCM's classification gets the answer's sale
        ''' operation (taxed 18%, CST 000) and its PIS/COFINS codes, and the screen shows the NCM.
        ''' </summary>
        <Fact>
        Public Sub EanDigitadoTrazDadosFiscais()
            Dim oRet = Consultar("11222333000181")
            Assert.Equal(Ncm, oRet.Ncm)
            Assert.Equal(1, oRet.Operacoes.Rows.Count)
            Assert.Equal("T", oRet.Operacoes.Rows(0)("COD_TRIBUTACAO").ToString.Trim)
            Assert.Equal(18D, CDec(oRet.Operacoes.Rows(0)("PER_TRIBUTACAO")))
            Assert.Equal("000", oRet.Operacoes.Rows(0)("COD_SITUACAO").ToString.Trim)
            Assert.Equal("01", oRet.Operacoes.Rows(0)("COD_PIS").ToString.Trim)
        End Sub

        ''' <summary>A store whose CNPJ the service does not serve is shown its refusal, and nothing is registered.</summary>
        <Fact>
        Public Sub CnpjNaoAtendidoMostraRecusa()
            Dim oRet = Consultar("99888777000166", Roteiro.Aviso("CNPJ não cadastrado: 99888777000166"))
            Assert.Equal(String.Empty, oRet.Ncm)
            Assert.Equal(0, oRet.Operacoes.Rows.Count)
        End Sub

    End Class

End Namespace
