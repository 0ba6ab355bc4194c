Imports System.IO
Imports System.Xml.Linq
Imports Xunit

Namespace P060

    ''' <summary>
    ''' The program's own configuration (EvteVik.exe.config) gives the Calrelia client that the product register and
    ''' Produto → Dados Fiscais Comunicação create its endpoint: stubs/Calrelia at its default address.
    ''' </summary>
    Public Class CalreliaConfiguracaoTests

        ''' <summary>
        ''' The client, made as the program makes it under the program's configuration (its address moved from the
        ''' stand-in's default port to a free one), asks the stand-in and gets the product's tax data back.
        ''' </summary>
        <Fact>
        Public Sub ConfiguracaoDoProgramaAlcancaOCalrelia()
            Dim sPasta As String = Path.Combine(Path.GetTempPath(), "calrelia_" & Guid.NewGuid.ToString("N"))
            Directory.CreateDirectory(sPasta)
            Dim sDados As String = Path.Combine(sPasta, "calrelia.xml")
            Call New XElement("Calrelia", New XElement("Cliente", New XAttribute("CNPJ", "11222333000181")),
                              New XElement("Produto", New XAttribute("EAN", "7891234567895"), New XAttribute("NCM", "33051000"))).Save(sDados)
            Dim iPorta As Integer = P021Banco.StandIn.PortaLivre()
            Dim oServico As Process = P021Banco.StandIn.Iniciar("Calrelia", iPorta & " """ & sDados & """")
            Try
                Dim sConfig As String = Path.Combine(sPasta, "EvteVik.exe.config")
                File.WriteAllText(sConfig, File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "EvteVik.exe.config")).Replace("127.0.0.1:8795/", "127.0.0.1:" & iPorta & "/"))
                Dim oPrograma As AppDomain = AppDomain.CreateDomain("EvteVik", Nothing, New AppDomainSetup With {.ApplicationBase = AppDomain.CurrentDomain.BaseDirectory, .ConfigurationFile = sConfig})
                Try
                    oPrograma.SetData("Envio", "<EnvioDados><Cabecalho><CNPJ>11222333000181</CNPJ></Cabecalho><Produto><ID>1</ID><EAN>7891234567895</EAN></Produto></EnvioDados>")
                    oPrograma.DoCallBack(AddressOf Consultar)
                    Assert.Contains("<NCM>33051000</NCM>", CStr(oPrograma.GetData("Retorno")))
                Finally
                    AppDomain.Unload(oPrograma)
                End Try
            Finally
                oServico.Kill()
                oServico.WaitForExit(5000)
                Directory.Delete(sPasta, True)
            End Try
        End Sub

        ''' <summary>In the program's domain: the lookup as FormPro001 and ClassFiscal make it.</summary>
        Private Shared Sub Consultar()
            Dim oCliente As New FormPro001.Calrelia.ConsultaProdutosSoapClient
            AppDomain.CurrentDomain.SetData("Retorno", oCliente.MetodoConsultaProdutoXML(CStr(AppDomain.CurrentDomain.GetData("Envio"))))
        End Sub

    End Class

End Namespace
