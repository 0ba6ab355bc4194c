Imports System.Globalization
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading
Imports Boleto
Imports Xunit

Namespace P034

    ''' <summary>Starts the bank-slip service stand-in (stubs/BoletoApi) on a free loopback port.</summary>
    Public Class Servico
        Implements IDisposable

        Public ReadOnly sEndereco As String
        Private ReadOnly oProcesso As Process

        Public Sub New()
            Dim iPorta As Integer = P021Banco.StandIn.PortaLivre()
            oProcesso = P021Banco.StandIn.Iniciar("BoletoApi", CStr(iPorta))
            sEndereco = "http://127.0.0.1:" & iPorta
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Try
                oProcesso.Kill()
                oProcesso.WaitForExit(5000)
            Catch ex As InvalidOperationException
            End Try
        End Sub

    End Class

    ''' <summary>
    ''' The slip as 004 FormCheckOut.VerificaBoleto asks for it: the store's settings give the service's
    ''' address and account token, the store and customer rows the slip's data, unformatted as stored.
    ''' The PDF is not opened (bVisualiza False): no viewer runs here.
    ''' </summary>
    Public Class ClassCloudTests
        Implements IClassFixture(Of Servico), IDisposable

        Private ReadOnly oServico As Servico
        Private ReadOnly sPasta As String = Path.Combine(Path.GetTempPath(), "boleto_" & Guid.NewGuid.ToString("N"))
        Private Shared iNumero As Integer = Environment.TickCount And &HFFFFF

        Public Sub New(ByVal oServico As Servico)
            Me.oServico = oServico
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            If Directory.Exists(sPasta) Then Directory.Delete(sPasta, True)
        End Sub

        Private Function Site() As ClassCloud.Site
            Return New ClassCloud.Site With {.sUrl = oServico.sEndereco & "/api/v1/boletos", .sTokenConta = "conta-teste"}
        End Function

        Private Shared Function Novo(ByVal sBanco As String) As ClassCloud.Boleto
            Dim oBoleto As New ClassCloud.Boleto
            iNumero += 1
            With oBoleto
                .strConta = New ClassCloud.Conta With {.sBanco = sBanco, .sAgencia = "1234", .sNumero = "56789", .sCarteira = "09"}
                .strBenificiario.sNome = "FARMACIA MODELO"
                .strBenificiario.scprf = "12345678000190"
                .strBenificiario.strEndereco = New ClassCloud.Endereco With {.scep = "01310100", .suf = "SP", .slocalidade = "São Paulo", .sbairro = "Bela Vista", .slogradouro = "Av. Paulista", .snumero = "1000", .scomplemento = ""}
                .strPagador.sNome = "JOÃO DA SILVA"
                .strPagador.scprf = "12345678901"
                .strPagador.strEndereco = New ClassCloud.Endereco With {.scep = "30130010", .suf = "MG", .slocalidade = "Belo Horizonte", .sbairro = "Centro", .slogradouro = "Rua A", .snumero = "10", .scomplemento = "AP 2"}
                .sEmissao = "20250102"
                .sVencimento = "20250110"
                .sDocumento = CStr(iNumero)
                .sNumero = CStr(iNumero)
                .iSequencial = iNumero
                .sTitulo = "FAT"
                .dvalor = 1234.5D
            End With
            Return oBoleto
        End Function

        Private Shared Function Texto(ByVal sArquivo As String) As String
            Return Encoding.GetEncoding("ISO-8859-1").GetString(File.ReadAllBytes(sArquivo))
        End Function

        ' Job: the slip of a sale on credit. Documents, postcodes and dates go out formatted, the amount with a
        ' point in the Brazilian culture too; the reply's token and PDF come back.
        <Fact>
        Public Sub GeraBoleto_SendsSlip_SavesPdfAndToken()
            Dim oCultura As CultureInfo = Thread.CurrentThread.CurrentCulture
            Thread.CurrentThread.CurrentCulture = New CultureInfo("pt-BR")
            Try
                Dim oBoleto As ClassCloud.Boleto = Novo("237")
                Dim oDados As New ClassCloud.DadosBoleto
                Dim sPath As String = Path.Combine(sPasta, "BOLETO", "9_" & oBoleto.sDocumento & ".PDF")

                Assert.True(ClassCloud.GeraBoleto(oBoleto, oDados, Site(), sPath, False))

                Assert.Matches("^[0-9a-f]{32}$", oDados.sTokenBol)
                Dim sPdf As String = Texto(sPath)
                Assert.StartsWith("%PDF", sPdf)
                Assert.Contains("(Boleto " & oDados.sTokenBol & ")", sPdf)
                For Each sCampo As String In {"boleto.conta.banco: 237", "boleto.conta.carteira: 09", "boleto.beneficiario.cprf: 12.345.678/0001-90",
                        "boleto.beneficiario.endereco.cep: 01310-100", "boleto.pagador.cprf: 123.456.789-01", "boleto.pagador.endereco.cep: 30130-010",
                        "boleto.pagador.nome: JOÃO DA SILVA", "boleto.emissao: 2025-01-02", "boleto.vencimento: 2025-01-10",
                        "boleto.sequencial: " & oBoleto.iSequencial, "boleto.valor: 1234.50"}
                    Assert.Contains("(" & sCampo & ")", sPdf)
                Next
                Assert.Equal("123.456.789-01", oBoleto.strPagador.scprf)
                Assert.Equal("2025-01-10", oBoleto.sVencimento)
            Finally
                Thread.CurrentThread.CurrentCulture = oCultura
            End Try
        End Sub

        ' A bank code that is no number is the service's account token: no bank account or beneficiary goes
        ' out. No sequential number sends the field empty, and a folder for path gets BOLETO\<document>.pdf.
        <Fact>
        Public Sub GeraBoleto_AccountToken_NoBeneficiary_FileUnderFolder()
            Dim oBoleto As ClassCloud.Boleto = Novo("tk-conta-01")
            oBoleto.iSequencial = 0
            Dim oDados As New ClassCloud.DadosBoleto
            Directory.CreateDirectory(sPasta)
            Dim sPath As String = sPasta & "\"

            Assert.True(ClassCloud.GeraBoleto(oBoleto, oDados, Site(), sPath, False))

            Assert.EndsWith("BOLETO\" & oBoleto.sDocumento & ".pdf", sPath)
            Dim sPdf As String = Texto(sPath)
            Assert.Contains("(boleto.conta.token: tk-conta-01)", sPdf)
            Assert.Contains("(boleto.sequencial: )", sPdf)
            Assert.DoesNotContain("boleto.conta.banco", sPdf)
            Assert.DoesNotContain("boleto.beneficiario", sPdf)
        End Sub

        ' A number the account already used is refused: the service's message comes back and the slip is
        ' flagged as existing.
        <Fact>
        Public Sub GeraBoleto_RepeatedNumber_FlagsExisting()
            Dim oBoleto As ClassCloud.Boleto = Novo("237")
            Dim oDados As New ClassCloud.DadosBoleto
            Assert.True(ClassCloud.GeraBoleto(oBoleto, oDados, Site(), Path.Combine(sPasta, "a.pdf"), False))

            Dim oDados2 As New ClassCloud.DadosBoleto
            Assert.False(ClassCloud.GeraBoleto(oBoleto, oDados2, Site(), Path.Combine(sPasta, "b.pdf"), False))
            Assert.True(oDados2.bExiste)
            Assert.StartsWith("Conflito de dados, já existe um boleto com o mesmo número", oBoleto.sErro)
            Assert.False(File.Exists(Path.Combine(sPasta, "b.pdf")))
        End Sub

        ' A document of another length than CPF or CNPJ goes out as given; the service's refusal is read into
        ' sErro, and it is no duplicate.
        <Fact>
        Public Sub GeraBoleto_RefusedData_ReadsMessage()
            Dim oBoleto As ClassCloud.Boleto = Novo("237")
            oBoleto.strPagador.scprf = "1234567890"
            Dim oDados As New ClassCloud.DadosBoleto
            Assert.False(ClassCloud.GeraBoleto(oBoleto, oDados, Site(), Path.Combine(sPasta, "c.pdf"), False))
            Assert.False(oDados.bExiste)
            Assert.Equal("CPF/CNPJ inválido em boleto.pagador.cprf: 1234567890.", oBoleto.sErro)
        End Sub

        ' An HTML answer (here: a wrong address) is kept as BoletoErro.html in the working folder.
        <Fact>
        Public Sub GeraBoleto_HtmlAnswer_SavedAsPage()
            Dim oBoleto As ClassCloud.Boleto = Novo("237")
            Dim oDados As New ClassCloud.DadosBoleto
            Dim oSite As ClassCloud.Site = Site()
            oSite.sUrl = oServico.sEndereco & "/api/v1/boleto"
            Assert.False(ClassCloud.GeraBoleto(oBoleto, oDados, oSite, Path.Combine(sPasta, "d.pdf"), False))
            Assert.Equal(CurDir() & "\BoletoErro.html", oBoleto.sHtml)
            Assert.Contains("<html>", File.ReadAllText(oBoleto.sHtml))
            File.Delete(oBoleto.sHtml)
        End Sub

        ' A date too short for yyyyMMdd stops the call with an error named after it.
        <Fact>
        Public Sub GeraBoleto_ShortDate_Throws()
            Dim oBoleto As ClassCloud.Boleto = Novo("237")
            oBoleto.sVencimento = "2025011"
            Dim ex As Exception = Assert.Throws(Of Exception)(Function() ClassCloud.GeraBoleto(oBoleto, New ClassCloud.DadosBoleto, Site(), Path.Combine(sPasta, "e.pdf"), False))
            Assert.StartsWith("GeraBoleto", ex.Message)
        End Sub

    End Class

End Namespace
