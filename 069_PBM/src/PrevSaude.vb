' Declares the PrevSaude request and reply structures and the shared state that every other part
' of this class reads and writes. All fields are Shared, so one exchange runs at a time. _strEnvio
' holds what is sent and _strRetorno holds what came back. The path and file-name fields set by
' Configuracao locate the exchanged files.
#Region "Imports"

Imports System

Imports Auxiliares.Publicas
Imports Auxiliares.Auxiliar.ManipulaAuxiliar
Imports Auxiliares.Auxiliar.ManipulaPadrao

Imports Conexao.Auxiliar

Imports PBM.wsFPopular
#End Region

Partial Public Class PrevSaude

#Region "Estruturas"

    ''' <summary>
    ''' The numeric value is written into each request header as two zero-padded digits, so Venda
    ''' goes out as "03" and Consulta as "04". The string field sIdeFuncao holds the number as text
    ''' and is compared back against these members.
    ''' </summary>
    Enum IdeFuncao
        Consulta = 4
        Venda = 3
        Reimpressao = 99
        Confirmacao = 13
    End Enum


    Structure GeralEnvio
        Dim sIdeFuncao As String
        Dim sNroSeq As String
        Dim sNOTA_TIPO As String
        Dim sNUMFISCAL As String
        Dim sNFCE_CHAV As String
        Dim strAutorizacao As SolicitacaoE
        Dim strConsulta As Consulta
    End Structure


    Structure GeralRetorno
        Dim sIdeFuncao As String
        Dim sNroSeq As String
        Dim sMsgRet As String
        Dim sNSU_HOST As String
        Dim sNSU_TRANS As String
        Dim sREC_VEN As String
        Dim bTrnOk As Boolean
        Dim sCodAtendente As String

        ''' <summary>
        ''' Filled from the item lines of a Consulta reply. A sale request writes its item lines
        ''' from this list, reached through _strConfirmacaoAutorizacao.
        ''' </summary>
        Dim strItem As List(Of ClassPBM.Medicamento)
    End Structure


    Structure SolicitacaoE
        Dim sCodCR As String
        Dim sCrUf As String
        Dim sNroPedido As String
        Dim sCodAtendente As String
        Dim dateReceita As Date
        Dim strItemPbm As List(Of ClassPBM.Medicamento)
    End Structure


    Structure MedicamentoE
        Dim dPRD_PLOJA As Decimal
        Dim sDsPrd As String
        Dim sCOD_EAN As String
        Dim sFLAG_LPM As String
        Dim sPRD_MOT As String
        Dim sPRD_CAT_COD As String
        Dim dQTDE As Decimal
        Dim dPMC As Decimal
        Dim dPRECO_VENDA As Decimal
        Dim dPRECO_PBM As Decimal
        Dim dVALOR_REEMB As Decimal
    End Structure


    Structure Consulta
        Dim sNroAut As String
    End Structure

#End Region

#Region "Variaveis"

    Public Shared _oData As New Auxiliares.Data

    Public Shared _bSair As Boolean = False

    Public Shared _strEnvio As GeralEnvio
    Public Shared _strRetorno As GeralRetorno

    Public Shared _strConfirmacaoAutorizacao As ClassPBM.ConfirmacaoAutorizacao

    Public Shared _sCodTerminal As String = New String(String.Empty)

    Public Shared _sPathEnvio As String = String.Empty
    Public Shared _sPathResposta As String = String.Empty
    Public Shared _sPathRespostaWRK As String = String.Empty

    Public Shared _sNomeArquivo As String = String.Empty
    Public Shared _sNomeArquivoWRK As String = String.Empty

    ''' <summary>
    ''' Seconds to wait for a reply file before asking the user; Configuracao replaces it with the
    ''' terminal setting.
    ''' </summary>
    Public Shared _iTimeOut As Integer = 60

#End Region

End Class
