Imports System.Net
Imports System.Net.Sockets
Imports Almevik
Imports Xunit

Namespace P003

    ''' <summary>
    ''' The activation request (Pegasenha) asks the licence web service for new days; when the
    ''' service cannot be reached no key comes back and the request fails.
    ''' </summary>
    Public Class LicencaTests
        Implements IDisposable

        Private ReadOnly oConfig As System.Configuration.ApplicationSettingsBase
        Private ReadOnly sEndereco As String
        Private ReadOnly oFechada As Socket = P021Banco.StandIn.PortaFechada()

        Public Sub New()
            ' The service address is the part's setting; here it points at a closed port of this machine.
            oConfig = CType(GetType(ProPublicas).Assembly.GetType("Almevik.My.MySettings").GetProperty("Default").GetValue(Nothing), System.Configuration.ApplicationSettingsBase)
            sEndereco = CStr(oConfig("Senha"))
            Dim iPorta As Integer = CType(oFechada.LocalEndPoint, IPEndPoint).Port
            oConfig("Senha") = "http://127.0.0.1:" & iPorta & "/ws/WSV/service.asmx"
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            oConfig("Senha") = sEndereco
            oFechada.Close()
        End Sub

        <Fact>
        Public Sub AtivacaoSemServicoNaoDaDias()
            Dim dt As New DataTable
            For Each sColuna As String In {"COD_LOJA", "DSC_BAIRRO", "NRO_CEP", "DSC_MUNICIPIO", "NRO_CNPJ", "DSC_ENDERECO", "UF", "DSC_FANTASIA",
                                           "DSC_INSCRICAO_ESTADUAL", "DSC_RAZAO_SOCIAL", "NRO_TELEFONE"}
                dt.Columns.Add(sColuna)
            Next
            Dim drLoja As DataRow = dt.Rows.Add("0001")
            Dim iUsuarios As Integer = 9
            Dim iDias As Integer = 9
            Dim ex = Assert.ThrowsAny(Of Exception)(Function() ProPublicas.Pegasenha(drLoja, iUsuarios, iDias))
            Assert.StartsWith("Pegasenha", ex.Message)
            Assert.Equal(0, iDias)
            Assert.Equal(0, iUsuarios)
        End Sub

    End Class

End Namespace
