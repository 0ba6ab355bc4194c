Imports System.IO
Imports Tests.P043
Imports Xunit

Namespace P060

    ''' <summary>Financeiro, Usuário and Mala Direta: the web portal, opened in the desktop's browser.</summary>
    Public Class PortalTests
        Inherits Programa

        Public Sub New(ByVal oFixture As P021Banco.StandIn)
            MyBase.New(oFixture, True)
        End Sub

        ''' <summary>
        ''' Each button hands Process.Start the portal's address from the settings (WEB URL and Empresa,
        ''' as FormSistema saves them) with its module. Mono 6.8 first runs the address as a program
        ''' named so in the working folder (and then skips xdg-open), so a script of that name notes it.
        ''' </summary>
        <Fact>
        Public Sub BotoesAbremOPortalDoModulo()
            Dim sLista As String = Arquivo("urls.txt")
            Dim aUrl As String() = {"F", "M", "U"}.Select(Function(m) "http://127.0.0.1/portal\Login.aspx?id_empresa= 77&id_MODULO=" & m).ToArray
            For Each sUrl As String In aUrl
                Dim sScript As String = Arquivo(sUrl.Replace("\", "/"))
                Directory.CreateDirectory(Path.GetDirectoryName(sScript))
                File.WriteAllText(sScript, "#!/bin/sh" & vbLf & "printf '%s\n' ""$0"" >> '" & sLista & "'" & vbLf)
            Next
            Using oChmod As Process = Process.Start("chmod", "-R 755 " & Arquivo("http:"))
                oChmod.WaitForExit()
            End Using
            Executa(EvteVik.LandeZaOn.GravaConfig("0001", "WEB", "URL", "5", "", "127.0.0.1/portal", Usuario) &
                    EvteVik.LandeZaOn.GravaConfig("0001", "WEB", "EMPRESA", "5", "", "77", Usuario))
            Try
                Abrir(Liberado(), Botao("FinanceiroButton"), Botao("UsuarioButton"), Botao("MalaButton"),
                      Function(oTopo) File.Exists(sLista) AndAlso File.ReadAllLines(sLista).Length = 3, Sair())
            Finally
                Executa("DELETE FROM TB_CONFIGURACAO WHERE DSC_SECAO = 'WEB'")
            End Try
            Assert.Equal(aUrl.Select(Function(u) Arquivo(u.Replace("\", "/"))), File.ReadAllLines(sLista).OrderBy(Function(s) s))
        End Sub

        ''' <summary>A portal address that already names the secure scheme is opened as it is, with no second scheme before it.</summary>
        <Fact>
        Public Sub EnderecoSeguroAbreSemOutroPrefixo()
            Dim sLista As String = Arquivo("urls.txt")
            Dim sScript As String = Arquivo("https://127.0.0.1/portal/Login.aspx?id_empresa= 77&id_MODULO=F")
            Directory.CreateDirectory(Path.GetDirectoryName(sScript))
            File.WriteAllText(sScript, "#!/bin/sh" & vbLf & "printf '%s\n' ""$0"" >> '" & sLista & "'" & vbLf)
            Using oChmod As Process = Process.Start("chmod", "-R 755 " & Arquivo("https:"))
                oChmod.WaitForExit()
            End Using
            Executa(EvteVik.LandeZaOn.GravaConfig("0001", "WEB", "URL", "5", "", "https://127.0.0.1/portal", Usuario) &
                    EvteVik.LandeZaOn.GravaConfig("0001", "WEB", "EMPRESA", "5", "", "77", Usuario))
            Try
                Abrir(Liberado(), Botao("FinanceiroButton"), Function(oTopo) File.Exists(sLista), Sair())
            Finally
                Executa("DELETE FROM TB_CONFIGURACAO WHERE DSC_SECAO = 'WEB'")
            End Try
            Assert.Equal({sScript}, File.ReadAllLines(sLista))
        End Sub

    End Class

End Namespace
