''' <summary>
''' The PrevSaude web service program (PBM "D"): its settings (section PREVSAUDEWS: URL, user,
''' password, token) and the functions FormAguarde hands it. The REST client itself is not in this
''' build: each operation answers that the service is not available, and its caller's own message
''' path shows it.
''' </summary>
Public Class clsPrevSaudeWS

    Public Shared _sSecaoCfg As String = "PREVSAUDEWS"

    Private Const MSG_SEM_SERVICO As String = "PrevSaude WS: Serviço Não Disponível Nesta Versão"

    Public Enum enumPrevSaudeWS_ADM
        <ComponentModel.Description("Devolução de Itens da Venda")> Devolucao_Itens_Venda
        <ComponentModel.Description("Consultar Autorização")> ConsultarAutorizacao
    End Enum

    Public Class WC
        Public Structure WSCfg
            Public sURL As String
            Public sUsuario As String
            Public sSenha As String
            Public sToken As String
        End Structure
    End Class

    Public Shared Sub DisplayMsgPBM(ByVal wTela As IWin32Window, ByVal sMsg1 As String, ByVal sMsg2 As String)
        clsElloMais.DisplayMsgPBM(wTela, sMsg1, sMsg2)
    End Sub

    ''' <summary>The settings as the configuration screen starts them for a new store.</summary>
    Public Shared Sub DefaultDadosWC(ByRef oDados As WC.WSCfg)
        oDados.sURL = ""
        oDados.sUsuario = ""
        oDados.sSenha = ""
        oDados.sToken = ""
    End Sub

    ''' <summary>Reads ("R") or writes ("W") the service settings of the section.</summary>
    Public Shared Sub BuscarDadosWC(ByVal wTela As IWin32Window, ByRef oDados As WC.WSCfg, ByVal sSecao As String, ByVal tpConexao As Auxiliares.Auxiliar.TipoConexao, ByVal sModo As String)
        Almevik.ProPublicas.Configuracao(wTela, sSecao, "URL", oDados.sURL, Almevik.ProPublicas.ConfiguracaoEnum.Geral, String.Empty, Almevik.ProPublicas.sCodLoja, tpConexao, sModo)
        Almevik.ProPublicas.Configuracao(wTela, sSecao, "Usuario", oDados.sUsuario, Almevik.ProPublicas.ConfiguracaoEnum.Geral, String.Empty, Almevik.ProPublicas.sCodLoja, tpConexao, sModo)
        Almevik.ProPublicas.Configuracao(wTela, sSecao, "Senha", oDados.sSenha, Almevik.ProPublicas.ConfiguracaoEnum.Geral, String.Empty, Almevik.ProPublicas.sCodLoja, tpConexao, sModo)
        Almevik.ProPublicas.Configuracao(wTela, sSecao, "Token", oDados.sToken, Almevik.ProPublicas.ConfiguracaoEnum.Geral, String.Empty, Almevik.ProPublicas.sCodLoja, tpConexao, sModo)
    End Sub

    Private Shared Function SemServico(ByRef strRetorno As Object) As Boolean
        strRetorno.bTrnOk = False
        strRetorno.sMsg = MSG_SEM_SERVICO
        Return False
    End Function

    Public Shared Function PreAutorizacao(ByVal wTela As IWin32Window, ByVal strPar As ClassPBM.Solicitacao, ByRef strRetorno As Object, ByVal oAguarde As FormAguarde) As Boolean
        Return SemServico(strRetorno)
    End Function

    Public Shared Function FecharVenda(ByVal wTela As IWin32Window, ByVal strPar As ClassPBM.Recebimento, ByRef strRetorno As Object, ByVal oAguarde As FormAguarde) As Boolean
        Return SemServico(strRetorno)
    End Function

    Public Shared Function ADM_Devolucao_Itens_Venda(ByVal sQuemChama As String, ByVal strPar As ClassPBM.Solicitacao, ByRef strRetorno As Object, ByVal oAguarde As FormAguarde) As Boolean
        Return SemServico(strRetorno)
    End Function

    Public Shared Function ADM_ConsultarAutorizacao(ByVal sQuemChama As String, ByVal strPar As ClassPBM.Solicitacao, ByRef strRetorno As Object, ByVal oAguarde As FormAguarde) As Boolean
        Return SemServico(strRetorno)
    End Function

    Public Shared Function WC_ValidarProdutos(ByVal strPar As ClassPBM.Solicitacao, ByRef strRetorno As ClassPBM.ConfirmacaoAutorizacao, ByVal oAguarde As FormAguarde) As Boolean
        strRetorno.bTrnOk = False
        strRetorno.sMsg = MSG_SEM_SERVICO
        Return False
    End Function

End Class
