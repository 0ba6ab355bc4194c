Imports System.IO
Imports Almevik
Imports ClassNota
Imports Xunit

Namespace P008

    ''' <summary>
    ''' The NF-e service stand-in (stubs/Invoicy) on a free loopback port, for the store of CNPJ
    ''' 11222333000181 with the key CHAVE01, its certificate trusted as Mono's TLS layer reads it, and
    ''' the InvoicyWS settings as the settings screen saves them. One stand-in serves a test class.
    ''' </summary>
    Public Class Servico
        Implements IDisposable

        Public Const CNPJ As String = "11222333000181"
        Public ReadOnly Url As String
        Private ReadOnly oProcesso As Process
        Private ReadOnly sPasta As String = Path.Combine(Path.GetTempPath(), "invoicy_" & Guid.NewGuid.ToString("N"))
        Private ReadOnly oCertificado As Object

        Public Sub New()
            Dim iPorta As Integer = P021Banco.StandIn.PortaLivre()
            Directory.CreateDirectory(sPasta)
            oProcesso = P021Banco.StandIn.Iniciar("Invoicy", iPorta & " """ & sPasta & """ PARCEIRO01 " & CNPJ & ":CHAVE01")
            Dim oAsm As Reflection.Assembly = Reflection.Assembly.Load("Mono.Security, Version=4.0.0.0, Culture=neutral, PublicKeyToken=0738eb9f132ed756")
            Dim aCertificado As Byte() = New System.Security.Cryptography.X509Certificates.X509Certificate2(Path.Combine(sPasta, "invoicy.pem")).RawData
            oCertificado = Activator.CreateInstance(oAsm.GetType("Mono.Security.X509.X509Certificate"), New Object() {aCertificado})
            Raizes().Import(oCertificado)
            Url = "https://127.0.0.1:" & iPorta & "/"
        End Sub

        Private Function Raizes() As Object
            Dim oLojas As Object = oCertificado.GetType().Assembly.GetType("Mono.Security.X509.X509StoreManager").GetProperty("NewCurrentUser").GetValue(Nothing)
            Return oLojas.TrustedRoot
        End Function

        ''' <summary>The InvoicyWS settings of the store, as FormConfigNFe saves them; the client rereads them at its next call.</summary>
        Public Sub Configura(ByVal sChaveEmpresa As String)
            Dim strCfg As New clsInvoicy.WS.WSCfg
            clsInvoicy.WS.DefaultDadosWS(strCfg)
            strCfg.sURL = Url : strCfg.sEmpPK = "PARCEIRO01" : strCfg.sEmpCA = sChaveEmpresa : strCfg.sTpAmb = "2" : strCfg.sPathXMLPDF = "NFE"
            clsInvoicy.WS.BuscarDadosWS(Nothing, strCfg, clsInvoicy.WS._sSecaoCfg, Auxiliares.Auxiliar.TipoConexao.Local, "W")
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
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
