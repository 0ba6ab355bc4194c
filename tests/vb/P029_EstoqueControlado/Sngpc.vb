' Runs a local SNGPC service process while a test class uses it and points the Estoque_Controlado
' service URL setting at that process. The constructor starts the process on a free port with the
' login as arguments, saves the current URL and writes the loopback one. Dispose puts the saved
' URL back before killing the process.
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports Xunit

Namespace P029

    ''' <summary>
    ''' Starts the SNGPC service stand-in (stubs/Sngpc) on a free loopback port with one pharmacist's
    ''' login, and points the part's service setting at it while it runs.
    ''' </summary>
    Public Class Sngpc
        Implements IDisposable

        Public Const Email As String = "farma@loja.com.br"
        Public Const Senha As String = "segredo"
        Private ReadOnly oProcesso As Process
        Private ReadOnly oConfig As System.Configuration.ApplicationSettingsBase
        Private ReadOnly sEndereco As String

        Public Sub New()
            Dim iPorta As Integer = P021Banco.StandIn.PortaLivre()
            oProcesso = P021Banco.StandIn.Iniciar("Sngpc", iPorta & " " & Email & ":" & Senha)
            ' The settings class lives in the Estoque_Controlado assembly's My namespace, so its
            ' shared Default instance is reached by reflection and then read and written by
            ' setting name.
            oConfig = CType(GetType(Estoque_Controlado.Gerar_XML).Assembly.GetType("Estoque_Controlado.My.MySettings").GetProperty("Default").GetValue(Nothing), System.Configuration.ApplicationSettingsBase)
            sEndereco = CStr(oConfig("Estoque_Controlado_wsSNGPC_sngpc"))
            oConfig("Estoque_Controlado_wsSNGPC_sngpc") = "http://127.0.0.1:" & iPorta & "/sngpc.asmx"
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            oConfig("Estoque_Controlado_wsSNGPC_sngpc") = sEndereco
            Try
                oProcesso.Kill()
                oProcesso.WaitForExit(5000)
            Catch ex As InvalidOperationException
            End Try
        End Sub

    End Class

End Namespace
