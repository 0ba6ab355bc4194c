' Exchanges fixed-width text files with an external pharmacy-benefit process. A request is built
' in memory, written to a temporary work file and copied into a configured send folder. The reply
' is then polled for in a response folder, copied back to the work file and parsed into shared
' state. Every step reads and writes shared fields: _strEnvio holds the outgoing request,
' _strRetorno the parsed reply, and _strConfirmacaoAutorizacao the result of a query that a later
' sale request reuses. Configuracao (directly or through IniciarClasse) must run before
' SolicitacaoEpharma and VerificaRetorno, because it sets the folders and file names they use.
Imports System.Text
Imports Auxiliares
Imports Almevik
Imports Almevik.ProPublicas
Imports System.Threading
Imports System.IO
Imports System.Windows.Forms

''' <summary>
''' Has only shared members, so the whole process shares one request, one reply, one set of paths
''' and one cancel flag; two transactions must not be run at the same time.
''' </summary>
Public Class Epharma

#Region " Enums "

    ''' <summary>
    ''' The value 88 is also compared as a literal in LerArquivoRetorno, where it selects the wider
    ''' balance field in a Saldo reply.
    ''' </summary>
    Public Enum Convenio
        BeneficioTeste = 88
    End Enum

    ''' <summary>
    ''' Codes go out as a two-digit, zero-padded field at offsets 4-5 of a request's first line and
    ''' come back at the same place in the reply. Venda and Reimpressao both equal 3, so every
    ''' Select Case in this class handles code 3 in its Venda branch.
    ''' </summary>
    Public Enum IdeFuncao
        Cancelamento = 21
        Conexao = 80
        Desconexao = 81
        Fechamento = 20
        FuncaoAdm = 10
        Inicializacao = 23
        TesteAtividade = 97
        Venda = 3
        CopiaReceita = 11
        Saldo = 70
        FarmaciaPopular = 5
        Consulta = 4
        Reimpressao = 3
        Autorizacao = 1
    End Enum

    Public Enum TipoTerminal
        CupomFiscal = 1
        Nfce = 2
        SAT = 3
    End Enum

    ''' <summary>
    ''' Record-type codes that TrazInfoInicializacao matches against the first two characters of
    ''' each line of the initialisation file.
    ''' </summary>
    Public Enum Inicializacao
        Convenio = 1
        Estado = 2
        Prescritor = 3
        Motivos = 5
    End Enum

    ''' <summary>
    ''' Written as a single digit through CInt in Autorizacao and FarmaciaPopular requests, right
    ''' before the registration code.
    ''' </summary>
    Public Enum CR
        CRM = 1
        CRO = 2
    End Enum

    ''' <summary>
    ''' Consulta and Venda requests send this as one character; Confirma stores PBM into sCONV_TIPO
    ''' as its number in text form.
    ''' </summary>
    Public Enum TipoConvenio
        PBM = 1
        Farmacia = 2
    End Enum

#End Region

#Region " Structs "

    ''' <summary>
    ''' Item fields for one product. The request builders pad them into fixed columns, and
    ''' LerArquivoRetorno fills them from query reply lines. Money is held in reais here and travels
    ''' in cents.
    ''' </summary>
    Public Structure MedicamentoE
        Public sPRD_TPR_COD As String 'sPRD_TPR_COD  =  7 Co/100/100
        Public dPRD_PLOJA As Decimal
        Public sDsPrd As String
        Public sPRD_EAN As String 'sPRD_EAN = 13 Co
        Public sPRD_MENPRC As String
        Public sPRD_MOT As String
        Public sPRD_CAT_COD As String
        Public dPRD_QTD As Decimal
        Public dPRD_QTD_REC As Decimal
        Public dPRD_PMC As Decimal
        Public dPRD_PFINAL As Decimal
        Public dPRD_DESC As Decimal
        Public dPRD_PAQUISI As Decimal
        Public dPRD_VREPASSE As Decimal
    End Structure

    ''' <summary>
    ''' Card data, used on its own for Saldo requests and nested inside SolicitacaoE for
    ''' authorisations. Trilha2 is left-filled with zeros to 37 characters and Trilha1 is
    ''' right-filled with spaces to 76.
    ''' </summary>
    Public Structure Saldo
        Public sNroCartao As String
        Public sTrilha2 As String
        Public sTrilha1 As String
        Public iCONV_CODIGO As Integer
    End Structure

    ''' <summary>
    ''' Authorisation request data. strItemPbm must be a list, possibly empty, because the request
    ''' builder reads its Count without a null check.
    ''' </summary>
    Public Structure SolicitacaoE
        Public sCodCR As String
        Public sCrUf As String
        Public sNroPedido As String
        Public sCodAtendente As String
        Public iCR As CR
        Public dateReceita As Date
        Public strSaldo As Saldo
        Public strItemPbm As List(Of ClassPBM.Medicamento)
    End Structure

    ''' <summary>
    ''' Used by the Consulta request and read again by the Venda request, which sends the same
    ''' authorisation number and convenio type to identify the sale.
    ''' </summary>
    Public Structure Consulta
        Public sNroAut As String
        Public iTipoConvenio As TipoConvenio
    End Structure

    ''' <summary>
    ''' In a FarmaciaPopular request the header takes this structure's own sIdeFuncao, not
    ''' GeralEnvio.sIdeFuncao, so both must be filled.
    ''' </summary>
    Public Structure FarmaciaPopular
        Public sNroAut As String
        Public sIdeFuncao As String
        Public sNroCpf As String
        Public sCodCR As String
        Public sCrUf As String
        Public sLoginVen As String
        Public sSenhaVen As String
        Public iCR As CR
        Public dateReceita As Date
        Public strItemPbm As List(Of ClassPBM.Medicamento)
    End Structure

    ''' <summary>
    ''' The prescription path is sent right-padded to 128 characters after a 12-digit, zero-filled
    ''' authorisation number.
    ''' </summary>
    Public Structure CopiaReceita
        Public sNroAut As String
        Public sPathReceita As String
    End Structure

    ''' <summary>
    ''' SolicitacaoEpharma reads only the nested structure that matches sIdeFuncao. sIdeFuncao holds
    ''' an IdeFuncao value as text; assigning IdeFuncao.Venda stores "3", and Select Case compares
    ''' it back against the enum.
    ''' </summary>
    Public Structure GeralEnvio
        Public sIdeFuncao As String
        Public sNroSeq As String
        Public sNOTA_TIPO As String
        Public sNUMFISCAL As String
        Public sCONV_TIPO As String
        Public sNFCE_CHAV As String
        Public strAutorizacao As SolicitacaoE
        Public strConsulta As Consulta
        Public strCopiaReceita As CopiaReceita
        Public strFarmaciaPopular As FarmaciaPopular
        Public strSaldo As Saldo
    End Structure

    ''' <summary>
    ''' Parsed reply. bTrnOk is set when the status field reads "OK" or "PE". dSaldo is in reais
    ''' after the cents are divided by 100. strItem is created only for Consulta replies.
    ''' </summary>
    Public Structure GeralRetorno
        Public sIdeFuncao As String
        Public sNroSeq As String
        Public sMsgRet As String
        Public sNSU As String
        Public sNUM_TRANS As String
        Public sREC_VEN As String
        Public bTrnOk As Boolean
        Public sCodAtendente As String
        Public sLOT_VALSAL As String
        Public sDATA_SALDO As String
        Public dLOT_SALDO As Decimal
        Public dSaldo As Decimal
        Public strItem As List(Of ClassPBM.Medicamento)
    End Structure

#End Region


#Region " Propriedades e Constantes"

    ''' <summary>
    ''' Date helper used for log timestamps, for the request's prescription date and to validate the
    ''' balance date.
    ''' </summary>
    Public Shared _oData As New Data

    ''' <summary>
    ''' Checked by VerificaRetorno on each polling pass to stop waiting early; VerificaRetorno
    ''' clears it again if the user chooses to keep waiting.
    ''' </summary>
    Public Shared _bSair As Boolean = False

    ''' <summary>
    ''' Must be filled by the caller (function code plus the matching nested structure) before
    ''' SolicitacaoEpharma runs. LerArquivoRetorno also reads it to match the reply's sequence and
    ''' pick a parser.
    ''' </summary>
    Public Shared _strEnvio As GeralEnvio

    ''' <summary>
    ''' Reset by IniciarClasse and by VerificaRetorno between deposit replies, then filled field by
    ''' field in LerArquivoRetorno.
    ''' </summary>
    Public Shared _strRetorno As GeralRetorno

    ''' <summary>
    ''' Built from a Consulta reply, then read by the Venda request for its terminal and items.
    ''' Confirma rebuilds it after a successful sale.
    ''' </summary>
    Public Shared _strConfirmacaoAutorizacao As ClassPBM.ConfirmacaoAutorizacao

    ''' <summary>
    ''' Status accepted as success together with "OK", and written into the trailer line of an
    ''' authorisation request.
    ''' </summary>
    Public Const Pergunta = "PE"

    ''' <summary>
    ''' Confirma sets this from the receipt before the dialog opens, and IniciarClasse passes it to
    ''' Configuracao. It therefore decides the file names and the log terminal for the whole
    ''' exchange.
    ''' </summary>
    Public Shared _sCodTerminal As New String(String.Empty)

    ''' <summary>
    ''' VerificaRetorno and GeraArquivo join these with file names either by direct concatenation or
    ''' with Path.Combine. Configuracao passes "\" to AjeitaPath on both before any use.
    ''' </summary>
    Public Shared _sPathEnvio As String = String.Empty
    Public Shared _sPathResposta As String = String.Empty

    ''' <summary>
    ''' The system temporary folder. GetTempPath returns it with a trailing separator, which is why
    ''' LerArquivoRetorno and VerificaRetorno can append file names to it directly.
    ''' </summary>
    Public Shared _sPathRespostaWRK As String = String.Empty
    ''' <summary>
    ''' Built in Configuracao from the terminal code: terminal "123" gives "TRM.123", "TRM.123_DEP"
    ''' for the deposit reply and "TRM.123_TRB" for the local work file.
    ''' </summary>
    Public Shared _sNomeArquivo As String = String.Empty
    Public Shared _sNomeArquivoDEP As String = String.Empty
    Public Shared _sNomeArquivoWRK As String = String.Empty

    ''' <summary>
    ''' Empty until ArquivoInicializacao runs; TrazInfoInicializacao calls it on demand when the
    ''' path is still empty.
    ''' </summary>
    Public Shared _sFileInicializacao As String = String.Empty

    ''' <summary>
    ''' Seconds VerificaRetorno waits before asking the user whether to keep waiting. It stays at 60
    ''' when the configured value is missing, not a number or not positive.
    ''' </summary>
    Public Shared _iTimeOut As Integer = 60

#End Region

    '------------------------------------------------------------------------------------------------------------
    ' SUB DEFINE O CAMINHO DO ARQUIVO DE INICIALIZAÇÃO PBM DO EPHARMA
    '------------------------------------------------------------------------------------------------------------
    Public Shared Sub ArquivoInicializacao()
        Dim _sPathWork As String = String.Empty
        Try
            ' Reads PATH from section GERAL of debug.ini in the current directory into _sPathWork.
            ' When the key is blank, the current directory is used instead.
            objINI.VarIni("GERAL", "PATH", _sPathWork, CurDir() & "\debug.ini", "R")
            _sPathWork = _sPathWork.Trim
            If String.IsNullOrEmpty(_sPathWork) Then _sPathWork = CurDir()
            _sFileInicializacao = System.IO.Path.Combine(_sPathWork, "PBM_Inicializacao.E")
        Catch ex As Exception
            ' Rethrows with the original stack, so any failure to read the ini reaches
            ' Configuracao, which adds its own prefix.
            Throw
        End Try
    End Sub

    '------------------------------------------------------------------------------------------------------------
    ' SUB CARREGA AS PASTAS DE TRABALHO DO EPHARMA
    '------------------------------------------------------------------------------------------------------------
    Public Shared Sub Configuracao(ByVal sTerminal As String)
        Dim sMsg As String = String.Empty
        Try
            ' Stored first, so the work file location is known even if a later step throws.
            _sPathRespostaWRK = System.IO.Path.GetTempPath

            _sNomeArquivo = "TRM." & objSTR.PadL(sTerminal, 3, "0")
            _sNomeArquivoDEP = _sNomeArquivo & "_DEP"
            _sNomeArquivoWRK = _sNomeArquivo & "_TRB"

            ' The current timeout goes in as sMsg and the configured text comes back in the same
            ' variable.
            sMsg = _iTimeOut.ToString
            ProPublicas.Configuracao(Nothing, "EPHARMA", "TIMEOUT", sMsg,
                        ConfiguracaoEnum.Terminal, sTerminal, ProPublicas.sCodLoja, Nothing, "RW")
            ' TryParse sets _iTimeOut to 0 when the text is not a number, so the next line
            ' restores 60 in that case as well as for negative values.
            Int32.TryParse(sMsg, _iTimeOut)
            If _iTimeOut <= 0 Then _iTimeOut = 60

            'Envio
            ProPublicas.Configuracao(Nothing, "EPHARMA", "ENVIO", _sPathEnvio,
                        ConfiguracaoEnum.Terminal, sTerminal, ProPublicas.sCodLoja, Nothing, "RW")
            ' A missing send folder is logged and aborts configuration; nothing can be delivered
            ' without it.
            If _sPathEnvio = String.Empty Then
                sMsg = "**Diretório Envio EPHARMA Não Configurado !**"
                ClassPBM.CriaLog(sMsg, "K", sTerminal, "E")
                Throw New Exception(sMsg)
            End If
            objAUX.AjeitaPath(_sPathEnvio, "\")
            ' Creates the folder when it does not exist, so the later copy into it does not fail
            ' on a missing directory.
            If Not Directory.Exists(_sPathEnvio) Then Directory.CreateDirectory(_sPathEnvio)

            'Resposta
            ProPublicas.Configuracao(Nothing, "EPHARMA", "RESPOSTA", _sPathResposta,
                        ConfiguracaoEnum.Terminal, sTerminal, ProPublicas.sCodLoja, Nothing, "RW")
            If _sPathResposta = String.Empty Then
                sMsg = "**Diretório Resposta EPHARMA Não Configurado !**"
                ClassPBM.CriaLog(sMsg, "K", sTerminal, "E")
                Throw New Exception(sMsg)
            End If
            objAUX.AjeitaPath(_sPathResposta, "\")
            If Not Directory.Exists(_sPathResposta) Then Directory.CreateDirectory(_sPathResposta)

            'Arquivo Inicializacao PBM - Epharma
            ArquivoInicializacao()
        Catch ex As Exception
            ' Every inner failure comes back as a plain Exception whose message is prefixed with
            ' this routine's name.
            Throw New Exception("Configuracao - " & vbNewLine & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Confirms a sale. It fills the shared request as a Venda from the receipt, shows FormEpharma
    ''' modally, and after the dialog closes decides the outcome only from _strRetorno. On success
    ''' it copies the reply into both the shared confirmation and the caller's
    ''' strConfirmacaoRecebimento and returns True. Any exception is rethrown with a prefix.
    ''' </summary>
    Public Shared Function Confirma(ByVal oMe As Windows.Forms.Form, ByRef strRecebimento As ClassPBM.Recebimento, ByRef strConfirmacaoRecebimento As ClassPBM.ConfirmacaoRecebimento) As Boolean
        Dim bRetorno As Boolean = False
        Dim oFrm As FormEpharma = Nothing
        Try

            With _strEnvio
                .sIdeFuncao = Epharma.IdeFuncao.Venda
                ' Set before the dialog opens, because configuration, file names and logs all take
                ' the terminal from this shared field.
                _sCodTerminal = strRecebimento.sCodTerminal

                .sNUMFISCAL = strRecebimento.sNroCupom
                .sCONV_TIPO = TipoConvenio.PBM
                ' Whether this key is blank decides, in SolicitacaoEpharma, if the terminal code
                ' or zeros go into the sale header.
                .sNFCE_CHAV = strRecebimento.sChaveAcesso.Trim
                .sNOTA_TIPO = strRecebimento.strEPharma.sNOTA_TIPO

                oFrm = New FormEpharma
                oFrm._bNAguardaOk = True
                oFrm.ShowDialog(oMe)

                If _strRetorno.bTrnOk Then
                    ' Assigning Nothing to a structure resets every field to its default. The
                    ' confirmation built earlier by the query is discarded here and rebuilt from
                    ' the sale reply.
                    _strConfirmacaoAutorizacao = Nothing
                    With _strConfirmacaoAutorizacao
                        .strEPharma = _strRetorno
                        .bTrnOk = _strRetorno.bTrnOk
                        .sMsg = _strRetorno.sMsgRet

                        'ConfirmacaoRecebimento
                        strConfirmacaoRecebimento.bTrnOk = _strRetorno.bTrnOk
                        strConfirmacaoRecebimento.sMsg = _strRetorno.sMsgRet
                        strConfirmacaoRecebimento.sCodTerminal = _sCodTerminal
                        strConfirmacaoRecebimento.sComprovante = _strRetorno.sREC_VEN
                        strConfirmacaoRecebimento.sNroAutorizacao = strRecebimento.sNroAutorizacao
                        strConfirmacaoRecebimento.sNroCupom = strRecebimento.sNroCupom

                    End With
                    bRetorno = True
                End If
            End With

        Catch ex As Exception
            Throw New Exception("Confirma - " & vbNewLine & ex.Message)
        End Try
        If Not oFrm Is Nothing Then oFrm.Dispose()
        Return bRetorno
    End Function

    '------------------------------------------------------------------------------------------------------------
    ' FUNCTION INICIALIZA PROPRIEDADES
    '------------------------------------------------------------------------------------------------------------
    Public Shared Function IniciarClasse() As Boolean
        ' Prepares a new exchange: it clears the cancel flag and the previous reply, then reloads
        ' the configuration for _sCodTerminal. It returns False and leaves the error text in
        ' _strRetorno.sMsgRet instead of throwing.
        Dim bRetorno As Boolean = False
        Try
            _bSair = False

            ' Resets the whole reply, including strItem to Nothing, before the two fields are set
            ' explicitly.
            _strRetorno = Nothing
            _strRetorno.bTrnOk = False
            _strRetorno.sMsgRet = String.Empty

            Configuracao(_sCodTerminal)

            bRetorno = True
        Catch ex As Exception
            _strRetorno.sMsgRet = "IniciarClasse - " & ex.Message
        End Try
        Return bRetorno
    End Function

    '------------------------------------------------------------------------------------------------------------
    ' FUNCTION GERA ARQUIVO DE ENVIO
    '------------------------------------------------------------------------------------------------------------
    Public Shared Function GeraArquivo(ByVal sConteudo As String) As Boolean
        ' Writes the request text to the work file in the temporary folder, copies it into the
        ' send folder under the terminal file name, then deletes the work file. It returns what
        ' ClassPBM.CopyFile returns, and logs the request in every case.
        Dim sw As System.IO.StreamWriter = Nothing
        Dim sFullFile As New String(String.Empty)
        Dim sLogGrava As New String(String.Empty)
        Dim bRetorno As Boolean = False
        Try
            sFullFile = System.IO.Path.Combine(_sPathRespostaWRK, _sNomeArquivoWRK)
            ' Encoding.Default is the system ANSI code page; replies are read back as ISO-8859-1.
            sw = New StreamWriter(New FileStream(sFullFile, FileMode.OpenOrCreate), System.Text.Encoding.Default)
            sw.Write(sConteudo)
            sw.Close()

            ' Any code not listed below, such as Autorizacao (1), leaves just this line break in
            ' place of a label in the log.
            sLogGrava = vbNewLine

            Select Case _strEnvio.sIdeFuncao
                Case IdeFuncao.Cancelamento
                    sLogGrava = "**CANCELAMENTO**"
                Case IdeFuncao.Conexao
                    sLogGrava = "**CONEXAO**"
                Case IdeFuncao.Consulta
                    sLogGrava = "**CONSULTA**"
                Case IdeFuncao.CopiaReceita
                    sLogGrava = "**COPIA RECEITA**"
                Case IdeFuncao.Desconexao
                    sLogGrava = "**DESCONEXAO**"
                Case IdeFuncao.FarmaciaPopular
                    sLogGrava = "**FARMACIA POPULAR**"
                Case IdeFuncao.Fechamento
                    sLogGrava = "**FECHAMENTO**"
                Case IdeFuncao.FuncaoAdm
                    sLogGrava = "**FUNCAO ADMINISTRATIVA**"
                Case IdeFuncao.Inicializacao
                    sLogGrava = "**INICIALIZACAO**"
                Case IdeFuncao.Saldo
                    sLogGrava = "**SALDO**"
                Case IdeFuncao.TesteAtividade
                    sLogGrava = "**TESTE ATIVIDADE**"
                Case IdeFuncao.Venda
                    sLogGrava = "**VENDA**"
            End Select

            sLogGrava &= vbNewLine
            sLogGrava &= ">AC-ENVIOU (" & _oData.DToC(Date.Now) & " - " & _oData.DToHS(Date.Now) & ") " & _
                                            _sPathEnvio & _sNomeArquivo & vbNewLine
            sLogGrava &= sConteudo & vbNewLine

            ' The request reaches the send folder only through this copy; the file written above
            ' exists only in the temporary folder.
            bRetorno = ClassPBM.CopyFile(sFullFile, System.IO.Path.Combine(_sPathEnvio, _sNomeArquivo))

            System.IO.File.Delete(sFullFile)

        Catch ex As Exception
            Throw New Exception("GeraArquivo - " & vbNewLine & ex.Message)
        Finally
            ' Logged from Finally, so a failed send still records the label and content built so
            ' far.
            ClassPBM.CriaLog(sLogGrava, "K", _sCodTerminal, "E")

            If Not sw Is Nothing Then sw.Close()
        End Try
        Return bRetorno
    End Function

    '------------------------------------------------------------------------------------------------------------
    ' SUB LÊ ARQUIVO DE RETORNO
    '------------------------------------------------------------------------------------------------------------
    Public Shared Sub LerArquivoRetorno()
        ' Parses the reply held in the work file. The first line carries the sequence (offsets
        ' 0-3), the function code (4-5) and a status (6-7), followed by function-specific fields.
        ' Later lines are read only when the status was a success: initialisation records, query
        ' items or the sale receipt. On any exception bTrnOk is forced to False, and the full
        ' reply text is always logged.
        Dim sr As StreamReader = Nothing
        Dim sw As StreamWriter = Nothing
        Dim sLinha As New String(String.Empty)
        Dim sLogGrava As New String(String.Empty)
        Dim sInicializacao As New String(String.Empty)
        Dim sFullPath As New String(String.Empty)
        Dim iLinha As Integer = 0
        Dim iTamSaldo As Integer = 0
        Try

            sFullPath = _sPathRespostaWRK & _sNomeArquivoWRK

            ' Read as ISO-8859-1 so that accented characters in messages and names are decoded
            ' with a fixed single-byte code page.
            sr = New StreamReader(sFullPath, Encoding.GetEncoding("ISO-8859-1"))

            While Not sr.EndOfStream

                sLinha = sr.ReadLine()
                sLogGrava = String.Concat(sLogGrava, sLinha, vbNewLine)

                With _strRetorno
                    If iLinha = 0 Then
                        .sNroSeq = sLinha.Substring(0, 4)
                        .sIdeFuncao = sLinha.Substring(4, 2)
                        ' A reply whose sequence differs from the one just sent is not for this
                        ' request, so parsing stops there.
                        If .sNroSeq <> _strEnvio.sNroSeq Then
                            .sMsgRet = "Informação de Envio Difere do Retorno."
                            sLogGrava = String.Concat(sLogGrava, .sMsgRet, vbNewLine)
                            Exit While
                        Else
                            ' Any status other than "OK" or "PE" leaves bTrnOk False, so every
                            ' later line is skipped by the checks below.
                            If sLinha.Substring(6, 2).ToUpper = "OK" OrElse
                               sLinha.Substring(6, 2).ToUpper = Epharma.Pergunta Then
                                .bTrnOk = True
                            Else
                                .bTrnOk = False
                                If sLinha.Substring(6, 2).ToUpper = "ER" Then
                                    ' PadRight(250) keeps Substring from throwing on a short line;
                                    ' the error text is the 40 characters from offset 8.
                                    .sMsgRet = sLinha.PadRight(250).Substring(8, 40).Trim
                                    Exit While
                                End If
                            End If
                        End If
                        If .bTrnOk Then
                            Select Case _strEnvio.sIdeFuncao
                                Case IdeFuncao.FuncaoAdm, IdeFuncao.Fechamento, IdeFuncao.Inicializacao
                                    ' The old initialisation file is deleted so the records
                                    ' gathered from this reply start a new file rather than being
                                    ' appended to stale ones.
                                    If File.Exists(_sFileInicializacao) Then File.Delete(_sFileInicializacao)
                                Case IdeFuncao.Saldo
                                    ' The balance is 7 digits at offset 48, or 9 digits for
                                    ' convenio 88 when the line is longer than 61 characters. For
                                    ' example "0012345" parses to 12345 and becomes 123.45.
                                    iTamSaldo = 7
                                    If _strEnvio.strSaldo.iCONV_CODIGO = 88 Then
                                        If sLinha.Length > 61 Then iTamSaldo = 9
                                    End If
                                    Decimal.TryParse(sLinha.Substring(48, iTamSaldo), .dSaldo)
                                    .dSaldo = Decimal.Divide(.dSaldo, 100)
                                    .sDATA_SALDO = sLinha.Substring(48 + iTamSaldo, 6)
                                    ' The six characters after the balance are reordered from
                                    ' positions AABBCC into "CC/BB/AA".
                                    .sDATA_SALDO = String.Concat(.sDATA_SALDO.Substring(4, 2), _
                                                                 "/", _
                                                                 .sDATA_SALDO.Substring(2, 2), _
                                                                 "/", _
                                                                 .sDATA_SALDO.Substring(0, 2)
                                                                 )
                                    If Not _oData.ValidaData(.sDATA_SALDO) Then
                                        .sDATA_SALDO = String.Empty
                                    End If
                                    .sMsgRet = "SALDO: R$ " & objAUX.FormatDec(.dSaldo, iCasasVlr, True) & vbNewLine & _
                                               .sDATA_SALDO

                                Case IdeFuncao.Consulta
                                    'CONSULTAR COPIA
                                    .strItem = New List(Of ClassPBM.Medicamento)
                                    .sNSU = sLinha.Substring(48, 12).Trim
                                Case IdeFuncao.Venda
                                    ' Transaction number is 7 characters at offset 48 and the NSU
                                    ' is 12 characters at offset 55.
                                    .sNUM_TRANS = sLinha.Substring(48, 7).Trim
                                    .sNSU = sLinha.Substring(55, 12).Trim
                            End Select
                        End If
                    Else
                        If .bTrnOk Then
                            Select Case _strEnvio.sIdeFuncao
                                Case IdeFuncao.Inicializacao
                                    ' Every line after a successful initialisation header is kept
                                    ' in order and written to the initialisation file once the
                                    ' loop ends.
                                    sInicializacao = String.Concat(sInicializacao, sLinha, vbNewLine)
                                Case Epharma.IdeFuncao.Consulta
                                    ' Rebuilt on every item line. The structure copy shares the
                                    ' same strItem list as _strRetorno, so items added later also
                                    ' appear in .strEPharma.strItem for the Venda request.
                                    _strConfirmacaoAutorizacao = Nothing
                                    With _strConfirmacaoAutorizacao
                                        .strEPharma = _strRetorno
                                        .bTrnOk = _strRetorno.bTrnOk
                                        .sMsg = _strRetorno.sMsgRet
                                        .sNroAutorizacao = _strEnvio.strConsulta.sNroAut.Trim
                                        .sCodTerminal = _sCodTerminal
                                        .strEPharma.sNSU = _strRetorno.sNSU

                                        Dim oMedicamentoE As ClassPBM.Medicamento = Nothing
                                        oMedicamentoE = New ClassPBM.Medicamento
                                        oMedicamentoE.sCodPrd = sLinha.Substring(0, 13)
                                        ' A non-numeric quantity makes Convert throw, which ends
                                        ' parsing through the Catch with bTrnOk False.
                                        oMedicamentoE.dQtdAutorizada = Convert.ToInt32(sLinha.Substring(13, 2))
                                        ' Items with a zero authorised quantity are skipped. The
                                        ' rest are read as cents in 7-digit fields at offsets 15,
                                        ' 22, 29, 36 and 43; for example "0001250" becomes 12.50.
                                        If Decimal.Compare(oMedicamentoE.dQtdAutorizada, 0) > 0 Then

                                            oMedicamentoE.strItemEpharma.sPRD_EAN = oMedicamentoE.sCodPrd
                                            oMedicamentoE.strItemEpharma.dPRD_QTD = Convert.ToDecimal(sLinha.Substring(13, 2))
                                            oMedicamentoE.strItemEpharma.dPRD_PMC = Decimal.Divide(Convert.ToDecimal(sLinha.Substring(15, 7)), 100)
                                            oMedicamentoE.strItemEpharma.dPRD_PFINAL = Decimal.Divide(Convert.ToDecimal(sLinha.Substring(22, 7)), 100)
                                            oMedicamentoE.strItemEpharma.dPRD_DESC = Decimal.Divide(Convert.ToDecimal(sLinha.Substring(29, 7)), 100)
                                            oMedicamentoE.strItemEpharma.dPRD_PAQUISI = Decimal.Divide(Convert.ToDecimal(sLinha.Substring(36, 7)), 100)
                                            oMedicamentoE.strItemEpharma.dPRD_VREPASSE = Decimal.Divide(Convert.ToDecimal(sLinha.Substring(43, 7)), 100)
                                            oMedicamentoE.strItemEpharma.sPRD_MENPRC = sLinha.Substring(50, 1).Trim
                                            oMedicamentoE.strItemEpharma.sPRD_MOT = sLinha.Substring(51, 2).Trim
                                            oMedicamentoE.strItemEpharma.sPRD_CAT_COD = sLinha.Substring(53, 8).Trim

                                            _strRetorno.strItem.Add(oMedicamentoE)
                                        End If
                                    End With
                                Case IdeFuncao.Venda
                                    If iLinha = 1 Then
                                        ' Only the second line is kept as the receipt, with "@"
                                        ' marking each line break.
                                        .sREC_VEN = sLinha.Replace("@", vbNewLine)
                                    End If
                            End Select
                        End If
                    End If

                    iLinha += 1

                End With

            End While

            sr.Close()

            ' The reply is consumed: the work file is removed, so a new reply must be copied in
            ' before this runs again.
            File.Delete(sFullPath)

            If Not String.IsNullOrEmpty(sInicializacao) Then
                ' Appends when the file already exists; after a successful initialisation the file
                ' was deleted above, so this starts it anew.
                sw = New StreamWriter(_sFileInicializacao, File.Exists(_sFileInicializacao))
                sw.Write(sInicializacao)
                sw.Close()
            End If

        Catch ex As Exception

            ' Marks the reply as failed before rethrowing, so callers that read _strRetorno after
            ' catching do not see a success.
            _strRetorno.bTrnOk = False
            Throw New Exception("LerArquivoRetorno - " & vbNewLine & ex.Message)

        Finally

            If Not sr Is Nothing Then sr.Close()
            If Not sw Is Nothing Then sw.Close()

            ClassPBM.CriaLog(sLogGrava, "K", _sCodTerminal, "E")

        End Try
    End Sub

    ''' <summary>
    ''' Deletes every file this terminal could leave behind: both reply names in the send and
    ''' response folders, plus the work file. File.Delete does nothing for a file that does not
    ''' exist, and any other error is ignored.
    ''' </summary>
    Public Shared Sub LimpaPastas()
        Try
            System.IO.File.Delete(System.IO.Path.Combine(_sPathEnvio, _sNomeArquivo))
            System.IO.File.Delete(System.IO.Path.Combine(_sPathResposta, _sNomeArquivo))

            System.IO.File.Delete(System.IO.Path.Combine(_sPathEnvio, _sNomeArquivoDEP))
            System.IO.File.Delete(System.IO.Path.Combine(_sPathResposta, _sNomeArquivoDEP))

            System.IO.File.Delete(System.IO.Path.Combine(_sPathRespostaWRK, _sNomeArquivoWRK))
        Catch ex As Exception
            'Não tratar
        End Try
    End Sub

    '------------------------------------------------------------------------------------------------------------
    ' FUNCTION GERA ARQUIVO COM AS INFORMAÇÕES PARA ENVIO PARA O EPHARMA
    '------------------------------------------------------------------------------------------------------------
    Public Shared Function SolicitacaoEpharma() As Boolean
        ' Builds the request text for _strEnvio.sIdeFuncao as fixed-width fields and hands it to
        ' GeraArquivo. Numbers are left-filled with zeros and text is right-filled with spaces.
        ' Multi-line requests end each line with vbNewLine. An unknown code sends an empty
        ' request.
        Dim bRetorno As Boolean = False
        Dim sDEBMONT_TIPO As New String(String.Empty)
        Dim sData As New String(String.Empty)
        Dim sGrava As New String(String.Empty)
        Dim sVersao As New String(String.Empty)
        Try

            'REMOVER COPIA ANTES DE TUDO
            LimpaPastas()

            sVersao = "V7"
            ' "V7" is the default; the version read back here decides the Venda header layout
            ' below.
            objINI.VarInis("PBM_E", "Versao", sVersao, System.IO.Path.Combine(CurDir(), "sspbmg.ini"), "RW")

            ' LerArquivoRetorno compares the reply's first four characters with this value to
            ' accept the reply.
            _strEnvio.sNroSeq = ClassPBM.PegaNroSequencial("E")
            With _strEnvio
                Select Case .sIdeFuncao
                    Case Epharma.IdeFuncao.Autorizacao
                        With .strAutorizacao
                            sDEBMONT_TIPO = _oData.DToS(.dateReceita)
                            ' Six characters are taken from offsets 2, 4 and 6 of DToS's result to
                            ' form the prescription date field.
                            sData = sDEBMONT_TIPO.Substring(2, 2) & sDEBMONT_TIPO.Substring(4, 2) & sDEBMONT_TIPO.Substring(6, 2)

                            ' Header widths: sequence 4, function 2, card 19, convenio 12, date 6,
                            ' registration type 1, registration code 9, the state as given, track
                            ' 2 37, track 1 76, order 30, attendant 10.
                            sGrava = objSTR.PadL(_strEnvio.sNroSeq, 4, "0") & _
                                                objSTR.PadL(_strEnvio.sIdeFuncao, 2, "0") & _
                                                objSTR.PadR(.strSaldo.sNroCartao, 19, " ") & _
                                                objSTR.PadL(.strSaldo.iCONV_CODIGO, 12, "0") & _
                                                sData & _
                                                CInt(.iCR) & _
                                                objSTR.PadL(.sCodCR, 9, " ") & _
                                                .sCrUf & _
                                                objSTR.PadL(.strSaldo.sTrilha2, 37, "0") & _
                                                objSTR.PadR(.strSaldo.sTrilha1, 76, " ") & _
                                                objSTR.PadR(.sNroPedido, 30, " ") & _
                                                objSTR.PadR(.sCodAtendente, 10, " ") & _
                                                vbNewLine

                            ' Each item line holds EAN 13, table code 7, category 8, quantity 2,
                            ' maximum price 7 and store price 7.
                            If .strItemPbm.Count > 0 Then
                                For idx As Integer = 0 To .strItemPbm.Count - 1
                                    With .strItemPbm(idx).strItemEpharma

                                        ' Prices are formatted to two decimals before separators
                                        ' are stripped, so a price of 12.5 goes out as 0001250.
                                        sGrava = String.Concat(sGrava, objSTR.PadR(.sPRD_EAN.Trim, 13, " "), _
                                                                  objSTR.PadL(.sPRD_TPR_COD.Trim, 7, "0"), _
                                                                  objSTR.PadL(.sPRD_CAT_COD.Trim, 8, "0"), _
                                                                  objSTR.PadL(.dPRD_QTD, 2, "0"), _
                                                                  objSTR.PadL(objAUX.FormatDec(.dPRD_PMC, 2, True).Replace(",", "").Replace(".", ""), 7, "0"), _
                                                                  objSTR.PadL(objAUX.FormatDec(.dPRD_PLOJA, 2, True).Replace(",", "").Replace(".", ""), 7, "0"), _
                                                                  vbNewLine
                                             )


                                    End With
                                Next
                            End If

                            ' The trailer repeats sequence and function, adds "PE" and track 1
                            ' right-padded to 24 characters, with no line break after it.
                            sGrava = String.Concat(sGrava, objSTR.PadL(_strEnvio.sNroSeq, 4, "0"), _
                                                           objSTR.PadL(_strEnvio.sIdeFuncao, 2, "0"), _
                                                           Epharma.Pergunta, _
                                                           objSTR.PadR(.strSaldo.sTrilha1, 24, " ")
                                                           )
                        End With
                    Case Epharma.IdeFuncao.CopiaReceita
                        With .strCopiaReceita
                            ' Sequence, function, authorisation number (12, zero-filled) and
                            ' prescription path (128).
                            sGrava = objSTR.PadL(_strEnvio.sNroSeq, 4, "0") & _
                                     objSTR.PadL(_strEnvio.sIdeFuncao, 2, "0") & _
                                     objSTR.PadL(.sNroAut, 12, "0") & _
                                     objSTR.PadR(.sPathReceita, 128, " ")

                        End With
                    Case Epharma.IdeFuncao.Consulta
                        With .strConsulta
                            ' Sequence, function, authorisation number (12) and convenio type (1).
                            sGrava = objSTR.PadL(_strEnvio.sNroSeq, 4, "0") & _
                                     objSTR.PadL(_strEnvio.sIdeFuncao, 2, "0") & _
                                     objSTR.PadL(.sNroAut, 12, "0") & _
                                     objSTR.PadR(.iTipoConvenio, 1, " ")
                        End With
                    Case Epharma.IdeFuncao.Fechamento
                        ' A fixed 10 sits between sequence and function code; sequence 42 with
                        ' code 20 gives "00421020".
                        sGrava = objSTR.PadL(.sNroSeq, 4, "0") & 10 & objSTR.PadL(.sIdeFuncao, 2, "0")

                    Case Epharma.IdeFuncao.Inicializacao
                        sGrava = objSTR.PadL(.sNroSeq, 4, "0") & 10 & objSTR.PadL(.sIdeFuncao, 2, "0")

                    Case Epharma.IdeFuncao.FarmaciaPopular
                        With .strFarmaciaPopular
                            sDEBMONT_TIPO = _oData.DToS(.dateReceita)
                            sData = sDEBMONT_TIPO.Substring(2, 2) & sDEBMONT_TIPO.Substring(4, 2) & sDEBMONT_TIPO.Substring(6, 2)

                            ' Header uses the CPF left-filled with spaces to 19, and seller login
                            ' and password padded to 15 each.
                            sGrava = objSTR.PadL(_strEnvio.sNroSeq, 4, "0") & _
                                                objSTR.PadL(.sIdeFuncao, 2, "0") & _
                                                objSTR.PadL(.sNroCpf, 19, " ") & _
                                                sData & _
                                                CInt(.iCR) & _
                                                objSTR.PadL(.sCodCR, 9, " ") & _
                                                .sCrUf & _
                                                objSTR.PadR(.sLoginVen, 15, " ") & _
                                                objSTR.PadR(.sSenhaVen, 15, " ") & _
                                                vbNewLine

                            If .strItemPbm.Count > 0 Then
                                For idx As Integer = 0 To .strItemPbm.Count - 1
                                    With .strItemPbm(idx).strItemEpharma

                                        sGrava = String.Concat(sGrava, objSTR.PadR(.sPRD_EAN.Trim, 13, " "), _
                                                                       objSTR.PadL(.sPRD_TPR_COD.Trim, 7, "0"), _
                                                                       objSTR.PadL(.dPRD_QTD_REC.ToString.Replace(",", "").Replace(".", ""), 8, "0"), _
                                                                       objSTR.PadL(.dPRD_QTD.ToString.Replace(",", "").Replace(".", ""), 2, "0"), _
                                                                       objSTR.PadL(objAUX.FormatDec(.dPRD_PMC, 2, True).Replace(",", "").Replace(".", ""), 7, "0"), _
                                                                       objSTR.PadL(objAUX.FormatDec(.dPRD_PLOJA, 2, True).Replace(",", "").Replace(".", ""), 7, "0"), _
                                                                       vbNewLine
                                                     )

                                    End With
                                Next
                            End If

                        End With
                    Case Epharma.IdeFuncao.Saldo
                        With .strSaldo
                            ' Same card fields as the authorisation header, without date,
                            ' registration or item lines.
                            sGrava = objSTR.PadL(_strEnvio.sNroSeq, 4, "0") & _
                                     objSTR.PadL(_strEnvio.sIdeFuncao, 2, "0") & _
                                     objSTR.PadR(.sNroCartao, 19, " ") & _
                                     objSTR.PadL(.iCONV_CODIGO, 12, "0") & _
                                     objSTR.PadL(.sTrilha2, 37, "0") & _
                                     objSTR.PadR(.sTrilha1, 76, " ")

                        End With
                    Case Epharma.IdeFuncao.TesteAtividade
                        ' The function code is written twice; sequence 1 gives "00019797".
                        sGrava = objSTR.PadL(.sNroSeq, 4, "0") & objSTR.PadL(.sIdeFuncao, 2, "0") & objSTR.PadL(.sIdeFuncao, 2, "0")

                    Case Epharma.IdeFuncao.Venda
                        ' Relies on the confirmation built from an earlier Consulta reply: its
                        ' items are what this sale sends.
                        With _strConfirmacaoAutorizacao
                            ' Falls back to the current terminal when the confirmation has none.
                            .sCodTerminal = If(String.IsNullOrEmpty(.sCodTerminal), _sCodTerminal, .sCodTerminal)

                            sGrava = objSTR.PadL(_strEnvio.sNroSeq, 4, "0") & _
                                     objSTR.PadL(_strEnvio.sIdeFuncao, 2, "0")

                            ' The number after the first character of the version is compared;
                            ' "V7" gives 7 and selects the layout with note type and NFC-e key.
                            If objAUX.IXROVELStrToInt(sVersao.Substring(1)) >= 7 Then
                                sGrava = String.Concat(sGrava,
                                                       objSTR.PadL(If(String.IsNullOrEmpty(_strEnvio.sNFCE_CHAV.Trim),
                                                                       .sCodTerminal, String.Empty), 4, "0"),
                                                       objSTR.PadL(_strEnvio.sNUMFISCAL, 6, "0"),
                                                       objSTR.PadL(_strEnvio.strConsulta.sNroAut, 12, "0"),
                                                       CInt(_strEnvio.strConsulta.iTipoConvenio),
                                                       _strEnvio.sNOTA_TIPO,
                                                       objSTR.PadR(_strEnvio.sNFCE_CHAV.Trim, 44, " ")
                                                      )
                            Else
                                ' In the older layout, a missing fiscal number is taken from
                                ' six characters of the NFC-e key starting at position 28.
                                If String.IsNullOrEmpty(_strEnvio.sNUMFISCAL) AndAlso Not String.IsNullOrEmpty(_strEnvio.sNFCE_CHAV.Trim) Then
                                    _strEnvio.sNUMFISCAL = _strEnvio.sNFCE_CHAV.Substring(28, 6)
                                End If
                                sGrava = String.Concat(sGrava,
                                                       objSTR.PadL(.sCodTerminal, 4, "0"),
                                                       objSTR.PadL(_strEnvio.sNUMFISCAL, 6, "0"),
                                                       objSTR.PadL(_strEnvio.strConsulta.sNroAut, 12, "0"),
                                                       CInt(_strEnvio.strConsulta.iTipoConvenio)
                                                      )
                            End If

                            sGrava = String.Concat(sGrava, vbNewLine)

                            ' Each sale item: EAN 13, quantity 2, store price in cents 7, convenio
                            ' type 1, category 8, seven zeros and description 40.
                            If .strEPharma.strItem.Count > 0 Then
                                For idx As Integer = 0 To .strEPharma.strItem.Count - 1
                                    With .strEPharma.strItem(idx).strItemEpharma

                                        sGrava = String.Concat(sGrava, objSTR.PadR(.sPRD_EAN.Trim, 13, " "), _
                                                                       objSTR.PadL(.dPRD_QTD, 2, "0"), _
                                                                       objSTR.PadL(objAUX.FormatDec(.dPRD_PLOJA, 2, True).Replace(",", "").Replace(".", ""), 7, "0"), _
                                                                       objSTR.PadR(_strEnvio.strConsulta.iTipoConvenio, 1, " "), _
                                                                       objSTR.PadL(.sPRD_CAT_COD.Trim, 8, "0"), _
                                                                       objSTR.PadL("0", 7, "0"), _
                                                                       objSTR.PadR(.sDsPrd, 40, " "), _
                                                                       vbNewLine
                                                     )

                                    End With
                                Next
                            End If

                        End With
                End Select
            End With

            bRetorno = GeraArquivo(sGrava)


        Catch ex As Exception
            Throw New Exception("SolicitacaoEpharma - " & vbNewLine & ex.Message)
        End Try
        Return bRetorno
    End Function

    ''' <summary>
    ''' Loads into oDT every record of one type from the initialisation file. Each record has a
    ''' two-digit type, a 12-digit code stored as an integer and a 30-character name. It returns
    ''' False with a user message when the file does not exist.
    ''' </summary>
    Public Shared Function TrazInfoInicializacao(ByVal eInic As Inicializacao, ByRef oDT As DataTable, ByRef sMsg As String) As Boolean
        Dim Registro As String = New String(String.Empty)
        Dim sCodigo As String = New String(String.Empty)
        Dim sr As System.IO.StreamReader = Nothing
        Dim bRetorno As Boolean = False
        Try
            oDT = New DataTable

            ' The path is resolved on first use, so this can run before Configuracao.
            If String.IsNullOrEmpty(_sFileInicializacao) Then ArquivoInicializacao()

            If File.Exists(_sFileInicializacao) Then
                oDT.Columns.Add("CODIGO")
                oDT.Columns.Add("NOME")
                sr = New StreamReader(_sFileInicializacao, Encoding.GetEncoding("ISO-8859-1"))
                While Not sr.EndOfStream
                    Registro = sr.ReadLine
                    ' Lines whose first two characters are not an integer are skipped.
                    sCodigo = Registro.Substring(0, 2)
                    If sCodigo <> String.Empty AndAlso objAUX.TestNumeroInt(sCodigo) Then
                        ' Records of one type are read as a block: for Estado (2) the lines
                        ' starting "02" are loaded, and reading stops at the first line of another
                        ' type once rows exist.
                        If Convert.ToInt32(sCodigo) = eInic Then
                            oDT.Rows.Add(Convert.ToInt32(Registro.Substring(2, 12)), Registro.Substring(14, 30))
                        ElseIf oDT.Rows.Count > 0 Then
                            Exit While
                        End If
                    End If
                End While
                bRetorno = True
            Else
                sMsg = "Arquivo de Inicialização Não Localizado !" & _
                       vbNewLine & _
                       "Por Favor Efetue a Inicialização e Tente Novamente."
            End If

        Catch ex As Exception
            Throw New Exception("TrazInfoInicializacao - " & vbCr & ex.Message)
        Finally
            If Not sr Is Nothing Then sr.Close()
        End Try
        Return bRetorno
    End Function

    '------------------------------------------------------------------------------------------------------------
    ' SUB ATUALIZA MEDICAMENTO
    '------------------------------------------------------------------------------------------------------------
    Public Shared Sub UpdateMedicamentoDecimal(ByRef oMedicamentoE As ClassPBM.Medicamento, ByVal sCampo As String, ByVal dConteudo As Decimal)
        ' Only "PRD_PLOJA" is recognised, without regard to case or surrounding spaces; any other
        ' field name changes nothing.
        Select Case sCampo.Trim.ToUpper
            Case "PRD_PLOJA"
                oMedicamentoE.strItemEpharma.dPRD_PLOJA = dConteudo
        End Select
    End Sub
    Public Shared Sub UpdateMedicamentoString(ByRef oMedicamentoE As ClassPBM.Medicamento, ByVal sCampo As String, ByVal sConteudo As String)
        ' Only "DSPRD" is recognised, without regard to case or surrounding spaces; it sets the
        ' description sent in sale items.
        Select Case sCampo.Trim.ToUpper
            Case "DSPRD"
                oMedicamentoE.strItemEpharma.sDsPrd = sConteudo
        End Select
    End Sub

    '------------------------------------------------------------------------------------------------------------
    ' FUNCTION VERIFICA O RETORNO
    '------------------------------------------------------------------------------------------------------------
    Public Shared Function VerificaRetorno(ByRef _Me As Form) As Boolean
        ' Waits for the reply by polling every 100 ms while pumping window messages. A deposit
        ' reply (_DEP) is parsed and then waiting resumes with a fresh reply and timer; the final
        ' reply is parsed and ends the loop. On timeout or cancel, the user decides whether to
        ' keep waiting or abort with a message in _strRetorno.
        Dim bRetorno As Boolean = False
        Dim bArqOK As Boolean = False
        Dim bArqDeposito As Boolean = False
        Dim sGrava As String = String.Empty
        Dim sEncode As String = String.Empty
        Dim dStartTime As New DateTime
        Try

            dStartTime = Date.Now
            'Espera
            While True
                Thread.Sleep(100)
                Application.DoEvents()
                ' The deposit file is checked first and takes priority when both names are
                ' present.
                bArqDeposito = File.Exists(_sPathResposta & _sNomeArquivoDEP)
                If bArqDeposito OrElse File.Exists(_sPathResposta & _sNomeArquivo) Then
                    If bArqDeposito Then
                        sEncode = _sNomeArquivoDEP
                    Else
                        sEncode = _sNomeArquivo
                    End If
                    sEncode = System.IO.Path.Combine(_sPathResposta, sEncode)
                    ' The work file is what LerArquivoRetorno reads; the loop only moves on when
                    ' this copy succeeds.
                    bArqOK = ClassPBM.CopyFile(sEncode, _sPathRespostaWRK & _sNomeArquivoWRK)
                    'Para Limpar Pasta PBM Resposta
                    ClassPBM.CopyFile(sEncode, _sPathRespostaWRK & System.IO.Path.GetFileNameWithoutExtension(_sNomeArquivo) & ".TXT")
                End If

                If bArqOK = True Then

                    sGrava = "<E-ENVIOU (" & _oData.DToC(Date.Now) & " - " & _oData.DToHS(Date.Now) & ") " & sEncode
                    ClassPBM.CriaLog(sGrava, "K", _sCodTerminal, "E")
                    sGrava = String.Empty

                    ' The source is removed so the same reply is not picked up again on the next
                    ' pass.
                    File.Delete(sEncode)
                    LerArquivoRetorno()

                    ' After a deposit reply the timer restarts and waiting continues for the final
                    ' one.
                    If bArqDeposito AndAlso bArqOK Then
                        _strRetorno = Nothing
                        _strRetorno.bTrnOk = False
                        _strRetorno.sMsgRet = String.Empty
                        dStartTime = Date.Now
                        bArqOK = False
                    Else
                        Exit While
                    End If

                Else

                    ' DateDiff counts whole second boundaries crossed since dStartTime.
                    If _bSair OrElse DateDiff(DateInterval.Second, dStartTime, Date.Now) >= _iTimeOut Then

                        If MessageBox.Show(_Me, _
                                           "Não Foi Possível Localizar Arquivo de Retorno Epharma." & _
                                           vbNewLine & _
                                           "Tenta Novamente ?", _
                                           "Atenção", _
                                           MessageBoxButtons.YesNo, _
                                           MessageBoxIcon.Question) = DialogResult.No Then

                            If _bSair Then
                                _strRetorno.sMsgRet = "PROCEDIMENTO CANCELADO PELO USUARIO"
                            Else
                                _strRetorno.sMsgRet = "PROCEDIMENTO ABORTADO POR TIMEOUT"
                            End If
                            sGrava = String.Concat(sGrava, _
                                                "**", _
                                                _strRetorno.sMsgRet, _
                                                "**", _
                                                vbCr & vbLf _
                                                )

                            ' Clears the folders so a late reply is not read as the answer to the
                            ' next request.
                            LimpaPastas()
                            Exit While
                        Else
                            ' A cancel answered with Yes only clears the flag; the timer is not
                            ' restarted, so an already elapsed timeout asks again on the next
                            ' pass.
                            If _bSair Then
                                _bSair = False
                            Else
                                dStartTime = Date.Now
                            End If
                        End If

                    End If

                End If
            End While

        Catch ex As Exception
            Throw New Exception("VerificaRetorno - " & vbNewLine & ex.Message)
        Finally
            ' sGrava is empty here unless the wait was aborted, so this log normally records an
            ' empty entry.
            ClassPBM.CriaLog(sGrava, "K", Epharma._sCodTerminal, "E")
        End Try
        Return bRetorno
    End Function

End Class
