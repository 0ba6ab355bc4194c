' Reads this terminal's PrevSaude settings and prepares the file names and folders that the
' request and reply exchange uses. The working folder is always the user's temp folder. The send
' and reply folders come from the terminal settings and are created when absent. An empty setting
' for either folder is logged and thrown, and every failure leaves with its message prefixed by
' "Configuracao -".
Imports System.IO

Imports Auxiliares.Publicas

Partial Public Class PrevSaude

#Region "Configuracao"

    Public Shared Sub Configuracao(sTerminal As String)

        Dim sTimeOut = String.Empty
        Dim sMensagem As String

        Try

            _sPathRespostaWRK = Path.GetTempPath()

            ' The terminal code is left-padded with zeros to three characters, so terminal "7"
            ' gives "TRM.007" and the working name "TRM.007_TRB".
            _sNomeArquivo = "TRM." & objSTR.PadL(sTerminal, 3, "0")
            _sNomeArquivoWRK = _sNomeArquivo & "_TRB"

            sTimeOut = _iTimeOut.ToString

            Almevik.ProPublicas.Configuracao(Nothing, "PREVSAUDE", "TIMEOUT", sTimeOut, Almevik.ProPublicas.ConfiguracaoEnum.Terminal, sTerminal)

            ' The current timeout is offered as the default text. If the stored value is not a
            ' whole number, TryParse sets the timeout to 0, and the next line turns that into 60.
            Integer.TryParse(sTimeOut, _iTimeOut)

            ' Zero or negative seconds would end the reply wait at once, so they fall back to 60.
            If _iTimeOut <= 0 Then _iTimeOut = 60


            ' RECUPERA PASTA DE ENVIO
            Almevik.ProPublicas.Configuracao(Nothing, "PREVSAUDE", "ENVIO", _sPathEnvio, Almevik.ProPublicas.ConfiguracaoEnum.Terminal, sTerminal)

            If _sPathEnvio = String.Empty Then
                sMensagem = "**Diretório Envio PREVSAUDE Não Configurado !**"
                ClassPBM.CriaLog(sMensagem, "K", sTerminal, "S")
                Throw New Exception(sMensagem)
            End If

            objAUX.AjeitaPath(_sPathEnvio, "\")
            If Not Directory.Exists(_sPathEnvio) Then
                Directory.CreateDirectory(_sPathEnvio)
            End If

            ' RECUPERA PASTA DE RESPOSTA
            Almevik.ProPublicas.Configuracao(Nothing, "PREVSAUDE", "RESPOSTA", _sPathResposta, Almevik.ProPublicas.ConfiguracaoEnum.Terminal, sTerminal)

            If _sPathResposta = String.Empty Then
                sMensagem = "**Diretório Resposta PREVSAUDE Não Configurado !**"
                ClassPBM.CriaLog(sMensagem, "K", sTerminal, "S")
                Throw New Exception(sMensagem)
            End If

            objAUX.AjeitaPath(_sPathResposta, "\")
            If Not Directory.Exists(_sPathResposta) Then
                Directory.CreateDirectory(_sPathResposta)
            End If

        Catch ex As Exception
            Throw New Exception("Configuracao - " & vbNewLine & ex.Message)

        Finally

        End Try

    End Sub

#End Region

End Class
