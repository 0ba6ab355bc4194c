''' <summary>
''' The WSConvenio benefit program (PBM "B"): its settings, the administrative functions the
''' screens list, and the message and product helpers its screens share. The service client
''' itself (the wsconvenio SOAP operations and their message types) is not in this build: each
''' operation answers that the service is not available, and its caller's own message path shows it.
''' </summary>
Public Class clsWSConvenio

    Public Shared _strWSCfg As WSCfg
    Public Shared _sBalconista As String = "ADMIN"
    Public Shared _sCODACESSO As String = ""
    Public Shared _sOperador As String = ""
    Public Shared _sSENHA As String = ""
    Public Shared _sTerminal As String = ""
    Public Shared _oData As New Auxiliares.Data

    Private Const MSG_SEM_SERVICO As String = "WSConvenio: Serviço Não Disponível Nesta Versão"

    ''' <summary>
    ''' The administrative functions: the screens show the descriptions and hand the member's name to
    ''' FormAguarde, which reads it under either spelling.
    ''' </summary>
    Public Enum enumWSConvenio_ADM
        <ComponentModel.Description("Cancelamento TOTAL")> Cancelamento_TOTAL
        <ComponentModel.Description("Cancelamento PARCIAL")> Cancelamento_PARCIAL
        <ComponentModel.Description("Consultar Transação")> Consultar_Transacao
        <ComponentModel.Description("Transações Pendentes")> Transacoes_Pendentes
        <ComponentModel.Description("Pagamentos Realizados")> Pagamentos_Realizados
        <ComponentModel.Description("Grupos de Produtos")> Grupos_de_Produtos
        CancelamentoTOTAL = Cancelamento_TOTAL
        CancelamentoPARCIAL = Cancelamento_PARCIAL
        ConsultarTransacao = Consultar_Transacao
        ObterTransacoesPendentes = Transacoes_Pendentes
        ObterPagamentos = Pagamentos_Realizados
        ObterGruposProd = Grupos_de_Produtos
    End Enum

    Public Structure GeralRetorno
        Public sPONTOSTRANS As String
        Public sMSGFID As String
    End Structure

    Public Structure WSCfg
        Public sURL As String
        Public sURLToken As String
        Public sCadCartoes As String
    End Structure

    Public Shared Sub DisplayMsgPBM(ByVal wTela As IWin32Window, ByVal sMsg1 As String, ByVal sMsg2 As String)
        clsElloMais.DisplayMsgPBM(wTela, sMsg1, sMsg2)
    End Sub

    ''' <summary>The product fields the program's prescriber and validation steps set by name; other names are ignored.</summary>
    Public Shared Sub UpdateMedicamentoString(ByRef oMedicamento As ClassPBM.MedicamentoPadrao, ByVal sCampo As String, ByVal sConteudo As String)
        Select Case sCampo.Trim.ToUpper
            Case "TIPOPRESCRITOR" : oMedicamento.strReceita.sTIPOPRESCRITOR = sConteudo
            Case "UFPRESCRITOR" : oMedicamento.strReceita.sUFPRESCRITOR = sConteudo
            Case "STATUSPROD" : oMedicamento.sStatus = sConteudo
        End Select
    End Sub

    ''' <summary>The MD5 of the text as 32 hexadecimal digits.</summary>
    Public Shared Function GetMD5(ByVal sTexto As String) As String
        Using oMD5 As Security.Cryptography.MD5 = Security.Cryptography.MD5.Create()
            Return String.Concat(oMD5.ComputeHash(Text.Encoding.UTF8.GetBytes(sTexto)).Select(Function(b) b.ToString("X2")))
        End Using
    End Function

    Private Shared Function SemServico(ByRef strRetorno As Object) As Boolean
        strRetorno.bTrnOk = False
        strRetorno.sMsg = MSG_SEM_SERVICO
        Return False
    End Function

    Public Shared Function WS_ConfirmarTransacao(ByVal strPar As Object, ByRef strRetorno As Object, ByVal oAguarde As FormAguarde) As Boolean
        Return SemServico(strRetorno)
    End Function

    Public Shared Function FecharVenda(ByVal wTela As IWin32Window, ByVal strPar As ClassPBM.Recebimento, ByRef strRetorno As Object, ByVal oAguarde As FormAguarde) As Boolean
        Return SemServico(strRetorno)
    End Function

    Public Shared Function IniciarPagamento(ByVal wTela As IWin32Window, ByRef strRetorno As Object, ByVal oAguarde As FormAguarde) As Boolean
        Return SemServico(strRetorno)
    End Function

    Public Shared Function PreAutorizacao(ByVal wTela As IWin32Window, ByVal strPar As ClassPBM.Solicitacao, ByRef strRetorno As Object, ByVal oAguarde As FormAguarde) As Boolean
        Return SemServico(strRetorno)
    End Function

    Public Shared Function ADM_CancelamentoTOTAL(ByVal sQuemChama As String, ByVal strPar As ClassPBM.Solicitacao, ByRef strRetorno As Object, ByVal oAguarde As FormAguarde) As Boolean
        Return SemServico(strRetorno)
    End Function

    Public Shared Function ADM_CancelamentoPARCIAL(ByVal sQuemChama As String, ByVal strPar As ClassPBM.Solicitacao, ByRef strRetorno As Object, ByVal oAguarde As FormAguarde) As Boolean
        Return SemServico(strRetorno)
    End Function

    Public Shared Function ADM_ObterTransacoesPendentes(ByVal sQuemChama As String, ByVal strPar As ClassPBM.Solicitacao, ByRef strRetorno As Object, ByVal oAguarde As FormAguarde) As Boolean
        Return SemServico(strRetorno)
    End Function

    Public Shared Function ADM_ConsultarTransacao(ByVal sQuemChama As String, ByVal strPar As ClassPBM.Solicitacao, ByRef strRetorno As Object, ByVal oAguarde As FormAguarde) As Boolean
        Return SemServico(strRetorno)
    End Function

    Public Shared Function ADM_ObterPagamentos(ByVal sQuemChama As String, ByVal strPar As ClassPBM.Solicitacao, ByRef strRetorno As Object, ByVal oAguarde As FormAguarde) As Boolean
        Return SemServico(strRetorno)
    End Function

    Public Shared Function ADM_ObterGruposProd(ByVal sQuemChama As String, ByVal strPar As ClassPBM.Solicitacao, ByRef strRetorno As Object, ByVal oAguarde As FormAguarde) As Boolean
        Return SemServico(strRetorno)
    End Function

    Public Shared Function XMLAutorizacoesPagto(ByVal oAguarde As FormAguarde, ByVal sId As String, ByRef sMsgErro As String) As M_OBTER_AUTORIZACOES_PAGTO_RET.clsAUTORIZACOES_PAGTO
        sMsgErro = MSG_SEM_SERVICO
        Return Nothing
    End Function

    Public Shared Function XMLConsultarCartoes(ByVal oAguarde As FormAguarde, ByVal sBeneficiario As String, ByVal sEmpresa As String, ByRef sMsgErro As String) As M_CONSULTAR_CARTOES_RET.clsCONSULTAR_CARTOES
        sMsgErro = MSG_SEM_SERVICO
        Return Nothing
    End Function

End Class
