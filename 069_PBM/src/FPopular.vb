' Sends authorization confirmation, receipt confirmation and reversal requests to the pharmacy web
' service, using WSFP.fpPopular and the user object WSFP.oUSU. Each public function follows the
' same path. It defaults Nothing input strings to empty and logs a request summary through
' ClassPBM.CriaLog. It then builds a wsFPopular request DTO and starts the session with
' WSFP.IniciarWS, and it touches fpPopular and oUSU only after that call returns non-Nothing.
' Request and reply are logged as XML through Gerar, a local debug file can replace the reply, and
' the reply is copied into the ByRef ClassPBM result, null-filled and logged as a summary. The two
' private helpers wrap the confirmation calls in a two-attempt retry that returns an error string
' instead of throwing.
Imports System.IO

Partial Public Class FPopular

    ''' <summary>
    ''' Confirms an authorization and fills strRetorno from the reply. It returns True only when
    ''' RetornoOk accepts the returned code. When IniciarWS gives Nothing, no reply field is filled
    ''' and the result is False. Any exception is not rethrown: the Catch turns it into code -999
    ''' with the message in sMsg.
    ''' </summary>
    Public Shared Function ConfirmaPre(ByVal strPar As ClassPBM.Autorizacao, ByRef strRetorno As ClassPBM.ConfirmacaoAutorizacao) As Boolean

        ' NewAC receives the service reply. If both send attempts fail it stays this empty
        ' instance, but the non-empty error string then throws before NewAC is read.
        Dim NewAC As New wsFPopular.ConfirmacaoAutorizacaoDTO
        Dim ACConfirmacaoDTO As New wsFPopular.ConfirmacaoDTO
        Dim strItem As ClassPBM.Medicamento
        Dim bRet As Boolean
        Dim sRet As String = New String(String.Empty)
        Dim objDATA As New Auxiliares.Data
        Dim sTmp As String
        Dim sCodTerminal As String

        bRet = False

        ' Set before the Try body reads the terminal, so every CriaLog call, including the one in
        ' the Catch, has a non-Nothing terminal even when failure comes early.
        sCodTerminal = String.Empty

        Try
            sTmp = String.Empty

            ' Each input string that is trimmed below is defaulted to empty first. Trim on Nothing
            ' would throw, and the error would reach the Catch as a -999 instead of the request
            ' going out.
            If strPar.sNroAutorizacao Is Nothing Then
                strPar.sNroAutorizacao = String.Empty
            End If

            If strPar.sNroCupom Is Nothing Then
                strPar.sNroCupom = String.Empty
            End If

            If strPar.strPopular.sFLoginFar Is Nothing Then
                strPar.strPopular.sFLoginFar = String.Empty
            End If

            If strPar.strPopular.sFSenhaFar Is Nothing Then
                strPar.strPopular.sFSenhaFar = String.Empty
            End If

            If strPar.strPopular.sFLoginVen Is Nothing Then
                strPar.strPopular.sFLoginVen = String.Empty
            End If

            If strPar.strPopular.sFSenhaVen Is Nothing Then
                strPar.strPopular.sFSenhaVen = String.Empty
            End If

            If strPar.strPopular.sFCodigoFar Is Nothing Then
                strPar.strPopular.sFCodigoFar = String.Empty
            End If

            ' Request summary. Both password fields are padded to five characters and passed
            ' through Cript with 'X' before they are written, and the other fields are written
            ' trimmed. The time comes from Conexao.Util.PegaData, while the reply summary further
            ' down uses Date.Now.
            sRet = "*** ConfirmaPre ***" & vbNewLine &
                   ">AC-ENVIOU(" &
                   objDATA.DToC(Conexao.Util.PegaData) & " - " &
                   objDATA.DToHS(Conexao.Util.PegaData) & ")" & vbNewLine &
                   "LoginFarmacia =" & strPar.strPopular.sFLoginFar.Trim & vbNewLine &
                   "SenhaFarmacia =" & Auxiliares.Publicas.objAUX.Cript(Auxiliares.Publicas.objSTR.PadR(strPar.strPopular.sFSenhaFar.Trim, 5, " "c), "X"c) & vbNewLine &
                   "LoginVendedor =" & strPar.strPopular.sFLoginVen.Trim & vbNewLine &
                   "SenhaVendedor =" & Auxiliares.Publicas.objAUX.Cript(Auxiliares.Publicas.objSTR.PadR(strPar.strPopular.sFSenhaVen.Trim, 5, " "c), "X"c) & vbNewLine &
                   "CodigoFarmacia =" & strPar.strPopular.sFCodigoFar.Trim & vbNewLine &
                   "NroAutorizacao =" & strPar.sNroAutorizacao.Trim & vbNewLine &
                   "NroCupom =" & strPar.sNroCupom.Trim & vbNewLine

            ' The terminal code is used only for logging and for IniciarWS. When it is missing,
            ' the empty string stays in place.
            If Not strPar.sCodTerminal Is Nothing Then
                sCodTerminal = strPar.sCodTerminal
            End If

            ' Items are only logged here, and only when the list exists and has entries. The
            ' confirmation DTO carries no item list.
            If Not strPar.strItem Is Nothing AndAlso strPar.strItem.Count > 0 Then
                sRet &= LogMedicamentos(strPar.strItem)
            End If

            ClassPBM.CriaLog(sRet, "K"c, sCodTerminal, "F"c)

            ' Only the pharmacy code is trimmed. The authorization and receipt numbers go out
            ' exactly as received, after the empty-string defaults above.
            ACConfirmacaoDTO.coSolicitacaoFarmacia = strPar.strPopular.sFCodigoFar.Trim
            ACConfirmacaoDTO.nuAutorizacao = strPar.sNroAutorizacao
            ACConfirmacaoDTO.nuCupomFiscal = strPar.sNroCupom

            ' When IniciarWS returns Nothing the whole block is skipped. The function then returns
            ' False, and strRetorno only gets bTrnOk = False from the Finally.
            If WSFP.IniciarWS(strPar.strPopular.sFLoginFar, strPar.strPopular.sFSenhaFar, strPar.strPopular.sFLoginVen, strPar.strPopular.sFSenhaVen, sCodTerminal) IsNot Nothing Then

                ' Logs the outgoing DTO and WSFP.oUSU, serialized by Gerar, before the call, so
                ' the exact request is on record even if the service fails.
                sRet = ">> AC (XML) " & vbTab & Gerar(ACConfirmacaoDTO) & vbNewLine &
                   "            " & vbTab & Gerar(WSFP.oUSU)

                ClassPBM.CriaLog(sRet, "K"c, sCodTerminal, "F"c)

                ' A non-empty string means both attempts in ExConfAutorizacao failed. Throwing it
                ' hands the last service error message to the Catch, which reports -999.
                sRet = ExConfAutorizacao(sCodTerminal, NewAC, ACConfirmacaoDTO)
                If sRet <> "" Then Throw New Exception(sRet)

                sRet = "<< FP (XML) " & vbTab & Gerar(NewAC)

                ClassPBM.CriaLog(sRet, "K"c, sCodTerminal, "F"c)

                ' sTmp starts as N, so a missing INI entry keeps the real reply. When the value is
                ' S and fpdebug_02_CNF.xml exists (a relative path, so the current directory), the
                ' service reply is discarded. The file's XML is then parsed by GerarClasse into a
                ' fresh DTO, and that DTO appears only in the summary log below.
                sTmp = "N"
                Auxiliares.Publicas.objINI.VarInis("Debug", "Farmacia Popular", sTmp, Path.Combine(CurDir(), "online.ini"), "RW")
                If sTmp = "S" AndAlso File.Exists("fpdebug_02_CNF.xml") Then
                    sRet = File.ReadAllText("fpdebug_02_CNF.xml")

                    NewAC = New wsFPopular.ConfirmacaoAutorizacaoDTO

                    GerarClasse(sRet, NewAC)

                End If

                ' The success flag comes from RetornoOk applied to inAutorizacaoSolicitacao. The
                ' returned authorization number and person name are taken straight from the reply.
                strRetorno.strPopular.sFCodigoRet = NewAC.inAutorizacaoSolicitacao
                strRetorno.sMsg = NewAC.descMensagemErro
                strRetorno.sNroAutorizacao = NewAC.nuAutorizacao
                strRetorno.strPopular.sFNome = NewAC.noPessoa

                strRetorno.bTrnOk = RetornoOk(strRetorno.strPopular.sFCodigoRet)

                ' The result item list is rebuilt only when the reply has a medication array.
                ' Otherwise strRetorno.strItem keeps whatever the caller's structure already held.
                If Not NewAC.arrMedicamentoDTO Is Nothing Then

                    strRetorno.strItem = New List(Of ClassPBM.Medicamento)
                    strItem = New ClassPBM.Medicamento
                    ' For each reply medication, the barcode, authorized quantity, sale price,
                    ' prescribed and requested quantities, authorization flag and both subsidy
                    ' values are copied into strItem, which is then added to the result list.
                    For vItem As Integer = 0 To NewAC.arrMedicamentoDTO.Length - 1
                        With NewAC.arrMedicamentoDTO(vItem)
                            strItem.sCodPrd = .coCodigoBarra
                            strItem.dQtdAutorizada = .qtAutorizada
                            strItem.dVlrPrecoVendaLiq = .vlPrecoVenda
                            strItem.strItemPopular.sFinAutorizacaoMedicamento = .inAutorizacaoMedicamento
                            strItem.strItemPopular.dFqtPrescrita = .qtPrescrita
                            strItem.strItemPopular.dFqtSolicitada = .qtSolicitada
                            strItem.strItemPopular.dFvlPrecoSubsidiado = .vlPrecoSubsidiadoMS
                            strItem.strItemPopular.dFvlPrecoSubsidiadoPaciente = .vlPrecoSubsidiadoPaciente
                        End With
                        strRetorno.strItem.Add(strItem)
                    Next

                End If

                '------------------------------------------------------------------------------
                ' Sempre tem que ter valor para não dar exception no monta XML
                '------------------------------------------------------------------------------
                bRet = strRetorno.bTrnOk
                ' These defaults let the Trim calls in the summary below run safely. sFCodigoSol
                ' and sFStatus are never assigned from this reply, so they are logged as the
                ' caller's values, or as empty.
                If strRetorno.strPopular.sFCodigoRet Is Nothing Then strRetorno.strPopular.sFCodigoRet = String.Empty
                If strRetorno.sMsg Is Nothing Then strRetorno.sMsg = String.Empty
                If strRetorno.strPopular.sFCodigoSol Is Nothing Then strRetorno.strPopular.sFCodigoSol = String.Empty
                If strRetorno.sNroAutorizacao Is Nothing Then strRetorno.sNroAutorizacao = String.Empty
                If strRetorno.strPopular.sFNome Is Nothing Then strRetorno.strPopular.sFNome = String.Empty
                If strRetorno.strPopular.sFStatus Is Nothing Then strRetorno.strPopular.sFStatus = String.Empty

                ' The IIf on bTrnOk writes RETORNO =OK or RETORNO =NOK. bTrnOk holds the RetornoOk
                ' result at this point.
                sRet = vbNewLine &
                       "<FP-ENVIOU(" & objDATA.DToC(Date.Now) & " - " & objDATA.DToHS(Date.Now) & ")" & vbNewLine &
                       "CodigoRetorno =" & strRetorno.strPopular.sFCodigoRet.Trim & vbNewLine &
                       "Msg =" & strRetorno.sMsg.Trim & vbNewLine &
                       "CodigoSolicitacao =" & strRetorno.strPopular.sFCodigoSol.Trim & vbNewLine &
                       "NroAutorizacao =" & strRetorno.sNroAutorizacao.Trim & vbNewLine &
                       "Nome =" & strRetorno.strPopular.sFNome.Trim & vbNewLine &
                       "Status =" & strRetorno.strPopular.sFStatus.Trim & vbNewLine &
                       IIf(strRetorno.bTrnOk, "RETORNO =OK", "RETORNO =NOK") & vbNewLine

                If Not strRetorno.strItem Is Nothing AndAlso strRetorno.strItem.Count > 0 Then
                    sRet &= LogMedicamentos(strRetorno.strItem)
                End If

                ClassPBM.CriaLog(sRet, "K"c, sCodTerminal, "F"c)

            End If

        Catch ex As Exception
            ' Errors are reported through strRetorno: sStatus and the return code both become
            ' -999, and sMsg carries the method name plus the exception text, which for a failed
            ' send is the last service error.
            bRet = False
            strRetorno.sStatus = "-999"
            strRetorno.strPopular.sFCodigoRet = strRetorno.sStatus
            strRetorno.sMsg = "ConfirmaPre - " & vbNewLine & ex.Message
            sRet = "Exception: " & strRetorno.sMsg
            ClassPBM.CriaLog(sRet, "K"c, sCodTerminal, "F"c)
        Finally
            ' This runs on every path and overwrites bTrnOk with bRet. A skipped session or an
            ' exception therefore always leaves it False.
            strRetorno.bTrnOk = bRet
        End Try

        ConfirmaPre = bRet

    End Function

    ''' <summary>
    ''' Confirms receipt of the dispensed items. Unlike ConfirmaPre, it sends the item list and
    ''' returns the linked receipt text. It follows the same error contract: False when the session
    ''' does not start, and -999 with the message on any exception.
    ''' </summary>
    Public Shared Function ConfirmaRecebimento(ByVal strPar As ClassPBM.Recebimento, ByRef strRetorno As ClassPBM.ConfirmacaoRecebimento) As Boolean

        Dim CRet As New wsFPopular.ConfirmacaoRecebimentoDTO
        Dim CRec As New wsFPopular.RecebimentoDTO
        ' Collects the outgoing MedicamentoDTO objects, one per input item, in input order.
        Dim ListMed As New List(Of wsFPopular.MedicamentoDTO)
        Dim Med As wsFPopular.MedicamentoDTO
        Dim strItem As New ClassPBM.Medicamento
        Dim sRet As String = New String(String.Empty)
        Dim sTerminal As String = New String(String.Empty)
        Dim sTmp As String = New String(String.Empty)
        Dim objDATA As New Auxiliares.Data

        Dim bRet As Boolean = False

        Try
            ' Only the fields that are trimmed in the log are defaulted. The pharmacy code is
            ' neither logged nor sent by this function.
            If strPar.strPopular.sFLoginFar Is Nothing Then
                strPar.strPopular.sFLoginFar = String.Empty
            End If

            If strPar.strPopular.sFSenhaFar Is Nothing Then
                strPar.strPopular.sFSenhaFar = String.Empty
            End If

            If strPar.strPopular.sFLoginVen Is Nothing Then
                strPar.strPopular.sFLoginVen = String.Empty
            End If

            If strPar.strPopular.sFSenhaVen Is Nothing Then
                strPar.strPopular.sFSenhaVen = String.Empty
            End If

            If strPar.sNroAutorizacao Is Nothing Then
                strPar.sNroAutorizacao = String.Empty
            End If

            If strPar.sNroCupom Is Nothing Then
                strPar.sNroCupom = String.Empty
            End If

            sRet = "*** ConfirmaRecebimento***" & vbNewLine &
                   ">AC-ENVIOU(" &
                   objDATA.DToC(Conexao.Util.PegaData) & " - " &
                   objDATA.DToHS(Conexao.Util.PegaData) & ")" & vbNewLine &
                   "LoginFarmacia =" & strPar.strPopular.sFLoginFar.Trim & vbNewLine &
                   "SenhaFarmacia =" & Auxiliares.Publicas.objAUX.Cript(Auxiliares.Publicas.objSTR.PadR(strPar.strPopular.sFSenhaFar.Trim, 5, " "c), "X"c) & vbNewLine &
                   "LoginVendedor =" & strPar.strPopular.sFLoginVen.Trim & vbNewLine &
                   "SenhaVendedor =" & Auxiliares.Publicas.objAUX.Cript(Auxiliares.Publicas.objSTR.PadR(strPar.strPopular.sFSenhaVen.Trim, 5, " "c), "X"c) & vbNewLine &
                   "NroAutorizacao =" & strPar.sNroAutorizacao.Trim & vbNewLine &
                   "NroCupom =" & strPar.sNroCupom.Trim & vbNewLine

            If Not strPar.strItem Is Nothing AndAlso strPar.strItem.Count > 0 Then
                sRet &= LogMedicamentos(strPar.strItem)
            End If

            ' sTerminal was initialized empty, so a Nothing terminal code keeps the empty string
            ' for logging and IniciarWS.
            If Not strPar.sCodTerminal Is Nothing Then
                sTerminal = strPar.sCodTerminal
            End If

            ClassPBM.CriaLog(sRet, "K"c, sTerminal, "F"c)

            ' Each outgoing item carries the barcode, net sale price, authorized quantity and both
            ' subsidy values. With no items, ListMed stays empty and ToArray sends a zero-length
            ' array rather than Nothing.
            If Not strPar.strItem Is Nothing AndAlso strPar.strItem.Count > 0 Then
                For iMed As Integer = 0 To strPar.strItem.Count - 1
                    Med = New wsFPopular.MedicamentoDTO()
                    With strPar.strItem(iMed)
                        Med.coCodigoBarra = .sCodPrd
                        Med.vlPrecoVenda = .dVlrPrecoVendaLiq
                        Med.qtAutorizada = .dQtdAutorizada
                        Med.vlPrecoSubsidiadoPaciente = .strItemPopular.dFvlPrecoSubsidiadoPaciente
                        Med.vlPrecoSubsidiadoMS = .strItemPopular.dFvlPrecoSubsidiado
                    End With

                    ListMed.Add(Med)
                Next

            End If

            CRec.nuAutorizacao = strPar.sNroAutorizacao
            CRec.nuCupomFiscal = strPar.sNroCupom
            CRec.arrMedicamentoDTO = ListMed.ToArray()

            ' Same session gate as ConfirmaPre. When it fails, nothing is sent and the function
            ' returns False.
            If WSFP.IniciarWS(strPar.strPopular.sFLoginFar, strPar.strPopular.sFSenhaFar, strPar.strPopular.sFLoginVen, strPar.strPopular.sFSenhaVen, sTerminal) IsNot Nothing Then
                sRet = ">> AC (XML) " & vbTab & Gerar(CRec) & vbNewLine &
                   "            " & vbTab & Gerar(WSFP.oUSU)

                ClassPBM.CriaLog(sRet, "K"c, sTerminal, "F"c)

                ' A non-empty result means both attempts in ExConfRecebimento failed. The message
                ' is rethrown into the Catch.
                sRet = ExConfRecebimento(sTerminal, CRet, CRec)
                If sRet <> "" Then Throw New Exception(sRet)

                sRet = "<< FP (XML) " & vbTab & Gerar(CRet)

                ClassPBM.CriaLog(sRet, "K"c, sTerminal, "F"c)

                ' Debug override with fpdebug_03_CFR.xml. This works the same way as in
                ' ConfirmaPre: the INI value must be S and the file must exist relative to the
                ' current directory.
                sTmp = "N"
                Auxiliares.Publicas.objINI.VarInis("Debug", "Farmacia Popular", sTmp, Path.Combine(CurDir(), "online.ini"), "RW")
                If sTmp = "S" AndAlso File.Exists("fpdebug_03_CFR.xml") Then
                    sRet = File.ReadAllText("fpdebug_03_CFR.xml")

                    CRet = New wsFPopular.ConfirmacaoRecebimentoDTO

                    GerarClasse(sRet, CRet)

                End If

                ' statusRecebimento goes to sFStatus and cupomVinculado goes to sComprovante.
                ' Success again comes from RetornoOk applied to codigoRetorno.
                strRetorno.strPopular.sFCodigoRet = CRet.codigoRetorno
                strRetorno.sMsg = CRet.mensagemRetorno
                strRetorno.sNroAutorizacao = CRet.nuAutorizacao
                strRetorno.strPopular.sFStatus = CRet.statusRecebimento
                strRetorno.sComprovante = CRet.cupomVinculado
                strRetorno.bTrnOk = RetornoOk(strRetorno.strPopular.sFCodigoRet)

                ' Rebuilds the result items only when the reply has a medication array. Besides
                ' the quantities and prices, each item also gets the per-medication authorization
                ' flag.
                If Not CRet.arrMedicamentoDTO Is Nothing Then
                    strRetorno.strItem = New List(Of ClassPBM.Medicamento)
                    strItem = New ClassPBM.Medicamento
                    For vItem As Integer = 0 To CRet.arrMedicamentoDTO.Length - 1
                        With CRet.arrMedicamentoDTO(vItem)
                            strItem.sCodPrd = .coCodigoBarra
                            strItem.strItemPopular.sFinAutorizacaoMedicamento = .inAutorizacaoMedicamento
                            strItem.strItemPopular.dFqtPrescrita = .qtPrescrita
                            strItem.strItemPopular.dFqtSolicitada = .qtSolicitada
                            strItem.dQtdAutorizada = .qtAutorizada
                            strItem.dVlrPrecoVendaLiq = .vlPrecoVenda
                            strItem.strItemPopular.dFvlPrecoSubsidiado = .vlPrecoSubsidiadoMS
                            strItem.strItemPopular.dFvlPrecoSubsidiadoPaciente = .vlPrecoSubsidiadoPaciente
                        End With

                        strRetorno.strItem.Add(strItem)
                    Next
                End If

                ' The receipt text uses @ as its line separator. For example, "LINE1@LINE2"
                ' becomes two lines. The Nothing check comes first because Replace on Nothing
                ' would throw.
                If Not strRetorno.sComprovante Is Nothing Then
                    strRetorno.sComprovante = strRetorno.sComprovante.Replace("@", vbNewLine)
                End If

                '------------------------------------------------------------------------------
                ' Sempre tem que ter valor para não dar exception no monta XML
                '------------------------------------------------------------------------------
                bRet = strRetorno.bTrnOk
                ' sNroCupom is never read from the reply, so the summary shows the caller's value,
                ' or empty.
                If strRetorno.strPopular.sFCodigoRet Is Nothing Then strRetorno.strPopular.sFCodigoRet = String.Empty
                If strRetorno.sMsg Is Nothing Then strRetorno.sMsg = String.Empty
                If strRetorno.sNroAutorizacao Is Nothing Then strRetorno.sNroAutorizacao = String.Empty
                If strRetorno.sNroCupom Is Nothing Then strRetorno.sNroCupom = String.Empty
                If strRetorno.strPopular.sFStatus Is Nothing Then strRetorno.strPopular.sFStatus = String.Empty
                If strRetorno.sComprovante Is Nothing Then strRetorno.sComprovante = String.Empty

                sRet = vbNewLine &
                       "<FP-ENVIOU(" & objDATA.DToC(Date.Now) & " - " & objDATA.DToHS(Date.Now) & ")" & vbNewLine &
                       "CodigoRetorno =" & strRetorno.strPopular.sFCodigoRet.Trim & vbNewLine &
                       "Msg =" & strRetorno.sMsg.Trim & vbNewLine &
                       "NroAutorizacao =" & strRetorno.sNroAutorizacao.Trim & vbNewLine &
                       "NroCupom =" & strRetorno.sNroCupom.ToString.Trim & vbNewLine &
                       "Status =" & strRetorno.strPopular.sFStatus.Trim & vbNewLine &
                       "Comprovante =" & strRetorno.sComprovante.Trim & vbNewLine &
                       IIf(strRetorno.bTrnOk, "RETORNO =OK", "RETORNO =NOK") & vbNewLine

                If Not strRetorno.strItem Is Nothing AndAlso strRetorno.strItem.Count > 0 Then
                    sRet &= LogMedicamentos(strRetorno.strItem)
                End If

                ClassPBM.CriaLog(sRet, "K"c, sTerminal, "F"c)

            End If

        Catch ex As Exception
            ' Reports -999 exactly as in ConfirmaPre, with the method name prefixed to the
            ' message, and returns False.
            bRet = False
            strRetorno.sStatus = "-999"
            strRetorno.strPopular.sFCodigoRet = strRetorno.sStatus
            strRetorno.sMsg = "ConfirmaRecebimento - " & vbNewLine & ex.Message
            sRet = "Exception: " & strRetorno.sMsg
            ClassPBM.CriaLog(sRet, "K"c, sTerminal, "F"c)
        Finally
            strRetorno.bTrnOk = bRet
        End Try

        ConfirmaRecebimento = bRet

    End Function

    ''' <summary>
    ''' Reverses an authorization, either fully or per item. It makes a single service call with no
    ''' retry. Any exception is rethrown wrapped with an "Estorno - " prefix instead of being turned
    ''' into -999, so callers must catch it. bTrnOk is set only when the reply is processed.
    ''' </summary>
    Public Shared Function Estorno(ByVal strPar As ClassPBM.Estorno, ByRef strRetorno As ClassPBM.ConfirmacaoEstorno) As Boolean
        Dim ConfEst As New wsFPopular.ConfirmacaoEstornoDTO
        Dim Est As New wsFPopular.EstornoDTO
        Dim ListMed As New List(Of wsFPopular.MedicamentoDTO)
        Dim Med As wsFPopular.MedicamentoDTO
        Dim strItem As ClassPBM.Medicamento
        Dim sRet As String = New String(String.Empty)
        Dim sTerminal As String = New String(String.Empty)
        Dim sTmp As String = New String(String.Empty)
        Dim objDATA As New Auxiliares.Data

        Dim bRet As Boolean = False

        Try
            If strPar.strPopular.sFLoginFar Is Nothing Then
                strPar.strPopular.sFLoginFar = String.Empty
            End If

            If strPar.strPopular.sFSenhaFar Is Nothing Then
                strPar.strPopular.sFSenhaFar = String.Empty
            End If

            If strPar.strPopular.sFLoginVen Is Nothing Then
                strPar.strPopular.sFLoginVen = String.Empty
            End If

            If strPar.strPopular.sFSenhaVen Is Nothing Then
                strPar.strPopular.sFSenhaVen = String.Empty
            End If

            ' The CNPJ is defaulted because it is trimmed in the log and sent as nuCnpj.
            If strPar.strPopular.sFCnpj Is Nothing Then
                strPar.strPopular.sFCnpj = String.Empty
            End If

            If strPar.sNroCupom Is Nothing Then
                strPar.sNroCupom = String.Empty
            End If

            sRet = "*** Estorno***" & vbNewLine &
                   ">AC-ENVIOU(" &
                   objDATA.DToC(Conexao.Util.PegaData) & " - " &
                   objDATA.DToHS(Conexao.Util.PegaData) & ")" & vbNewLine &
                   "LoginFarmacia =" & strPar.strPopular.sFLoginFar.Trim & vbNewLine &
                   "SenhaFarmacia =" & Auxiliares.Publicas.objAUX.Cript(Auxiliares.Publicas.objSTR.PadR(strPar.strPopular.sFSenhaFar.Trim, 5, " "c), "X"c) & vbNewLine &
                   "LoginVendedor =" & strPar.strPopular.sFLoginVen.Trim & vbNewLine &
                   "SenhaVendedor =" & Auxiliares.Publicas.objAUX.Cript(Auxiliares.Publicas.objSTR.PadR(strPar.strPopular.sFSenhaVen.Trim, 5, " "c), "X"c) & vbNewLine &
                   "Cnpj =" & strPar.strPopular.sFCnpj.Trim & vbNewLine &
                   "NroCupom =" & strPar.sNroCupom.Trim & vbNewLine

            If Not strPar.strItem Is Nothing AndAlso strPar.strItem.Count > 0 Then
                sRet &= LogMedicamentos(strPar.strItem)
            End If

            If Not strPar.sCodTerminal Is Nothing Then
                sTerminal = strPar.sCodTerminal
            End If

            ClassPBM.CriaLog(sRet, "K"c, sTerminal, "F"c)

            ' Each outgoing item carries only a barcode and a returned quantity. The other item
            ' values are not sent for a reversal.
            If Not strPar.strItem Is Nothing AndAlso strPar.strItem.Count > 0 Then
                For iMed As Integer = 0 To strPar.strItem.Count - 1
                    Med = New wsFPopular.MedicamentoDTO()
                    With strPar.strItem(iMed)
                        Med.coCodigoBarra = .sCodPrd
                        Med.qtDevolvida = .strItemPopular.dFqtDevolvida

                        '------------------------------------------------------------------------------
                        ' No estorno parcial, o sistema pode montar o estorno com quantidade zero
                        '------------------------------------------------------------------------------
                        If Med.qtDevolvida = 0 Then
                            ' Example: an item with dFqtDevolvida 0 and dFqtSolicitada 3 is sent
                            ' with qtDevolvida 3. A zero quantity becomes the requested quantity
                            ' instead of the item being dropped.
                            Med.qtDevolvida = .strItemPopular.dFqtSolicitada
                        End If
                    End With
                    ListMed.Add(Med)
                Next
            End If

            ' The authorization number and CNPJ are sent as they are. The item array is empty, not
            ' Nothing, when no items were given.
            Est.nuAutorizacao = strPar.sNroAutorizacao
            Est.nuCnpj = strPar.strPopular.sFCnpj
            Est.arrMedicamentoDTO = ListMed.ToArray

            If WSFP.IniciarWS(strPar.strPopular.sFLoginFar, strPar.strPopular.sFSenhaFar, strPar.strPopular.sFLoginVen, strPar.strPopular.sFSenhaVen, sTerminal) IsNot Nothing Then
                sRet = ">> AC (XML) " & vbTab & Gerar(Est) & vbNewLine &
                        "            " & vbTab & Gerar(WSFP.oUSU)

                ClassPBM.CriaLog(sRet, "K"c, sTerminal, "F"c)

                ' A direct call with no retry and no error string. A service fault goes straight
                ' to the Catch and is rethrown to the caller.
                ConfEst = WSFP.fpPopular.executarEstorno(Est, WSFP.oUSU)

                sRet = "<< FP (XML) " & vbTab & Gerar(ConfEst)

                ClassPBM.CriaLog(sRet, "K"c, sTerminal, "F"c)

                ' Debug override with fpdebug_estorno.xml, using the same INI key and the same
                ' current-directory lookup as the confirmations.
                sTmp = "N"
                Auxiliares.Publicas.objINI.VarInis("Debug", "Farmacia Popular", sTmp, Path.Combine(CurDir(), "online.ini"), "RW")

                If sTmp = "S" AndAlso File.Exists("fpdebug_estorno.xml") Then
                    sRet = File.ReadAllText("fpdebug_estorno.xml")

                    ConfEst = New wsFPopular.ConfirmacaoEstornoDTO

                    GerarClasse(sRet, ConfEst)

                End If

                ' The reversal number nuEstorno is stored in sNroAutorizacao, so the result's
                ' authorization field holds the reversal number. Success comes from RetornoOk
                ' applied to inSituacaoEstorno.
                strRetorno.strPopular.sFCodigoRet = ConfEst.inSituacaoEstorno
                strRetorno.sMsg = ConfEst.descMensagemErro
                strRetorno.sNroAutorizacao = ConfEst.nuEstorno

                strRetorno.bTrnOk = RetornoOk(strRetorno.strPopular.sFCodigoRet)

                ' Only the barcode, reversed and returned quantities and the per-item reversal
                ' flag are copied. Prices and subsidies are left at their defaults.
                If Not ConfEst.arrMedicamentoDTO Is Nothing Then

                    strRetorno.strItem = New List(Of ClassPBM.Medicamento)
                    strItem = New ClassPBM.Medicamento
                    For vItem As Integer = 0 To ConfEst.arrMedicamentoDTO.Length - 1
                        With ConfEst.arrMedicamentoDTO(vItem)
                            strItem.sCodPrd = .coCodigoBarra
                            strItem.strItemPopular.dFqtEstornada = .qtEstornada
                            strItem.strItemPopular.dFqtDevolvida = .qtDevolvida
                            strItem.strItemPopular.sFinAutorizacaoEstorno = .inAutorizacaoEstorno
                        End With
                        strRetorno.strItem.Add(strItem)
                    Next

                End If

                '------------------------------------------------------------------------------
                ' Sempre tem que ter valor para não dar exception no monta XML
                '------------------------------------------------------------------------------
                bRet = strRetorno.bTrnOk
                ' These defaults keep the Trim calls in the summary from throwing. With them in
                ' place, the Convert.ToString calls below always receive a string.
                If strRetorno.strPopular.sFCodigoRet Is Nothing Then strRetorno.strPopular.sFCodigoRet = String.Empty
                If strRetorno.sMsg Is Nothing Then strRetorno.sMsg = String.Empty
                If strRetorno.sNroAutorizacao Is Nothing Then strRetorno.sNroAutorizacao = String.Empty

                sRet = vbNewLine &
                       "<FP-ENVIOU(" & objDATA.DToC(Date.Now) & " - " & objDATA.DToHS(Date.Now) & ")" & vbNewLine &
                       "CodigoRetorno =" & strRetorno.strPopular.sFCodigoRet.Trim & vbNewLine &
                       "Msg =" & Convert.ToString(strRetorno.sMsg).Trim & vbNewLine &
                       "NroAutorizacao =" & Convert.ToString(strRetorno.sNroAutorizacao).Trim & vbNewLine &
                       IIf(strRetorno.bTrnOk, "RETORNO =OK", "RETORNO =NOK") & vbNewLine

                If Not strRetorno.strItem Is Nothing AndAlso strRetorno.strItem.Count > 0 Then
                    sRet &= LogMedicamentos(strRetorno.strItem)
                End If

                ClassPBM.CriaLog(sRet, "K"c, sTerminal, "F"c)

            End If

        Catch ex As Exception
            ' The original exception type and stack are replaced by a plain Exception that carries
            ' only the prefixed message. No result fields are set on this path.
            Throw New Exception("Estorno - " & vbNewLine & ex.Message)
        End Try

        Estorno = bRet

    End Function

    ''' <summary>
    ''' Calls confirmarAutorizacao up to iMaxRetorno (2) times and logs each attempt as "Enviar i de
    ''' 2". On the first success it returns an empty string and oRET holds the reply. If both
    ''' attempts throw, it returns the second exception's message and leaves oRET as passed in.
    ''' </summary>
    Private Shared Function ExConfAutorizacao(ByVal sTerminal As String, ByRef oRET As wsFPopular.ConfirmacaoAutorizacaoDTO, oPAR As wsFPopular.ConfirmacaoDTO) As String
        Dim i As Integer = 0
        Dim iMaxRetorno As Integer = 2
        Dim sRet As String = ""

        For i = 1 To iMaxRetorno

            If i > 1 Then
                ' The one-second pause happens only before the second attempt. A full failure
                ' therefore costs two calls plus one second.
                Threading.Thread.Sleep(1000)
            End If

            Try
                ClassPBM.CriaLog("   Enviar " & i.ToString & " de " & iMaxRetorno.ToString, "K"c, sTerminal, "F"c)
                '# Chamada do web service
                oRET = WSFP.fpPopular.confirmarAutorizacao(oPAR, WSFP.oUSU)
                ' Clears any message from a failed first attempt, so a success on the retry
                ' returns empty.
                sRet = ""
                Exit For
            Catch Exp As Exception
                ' Catching here keeps service faults out of the caller's Catch, which then sees
                ' only the last message, rethrown as a new Exception.
                sRet = Exp.Message
                Continue For
            End Try
        Next

        Return sRet

    End Function

    ''' <summary>
    ''' Same two-attempt pattern as ExConfAutorizacao, calling confirmarRecebimento. It returns
    ''' empty on success, or the last exception message when both attempts throw.
    ''' </summary>
    Private Shared Function ExConfRecebimento(ByVal sTerminal As String, ByRef oRET As wsFPopular.ConfirmacaoRecebimentoDTO, oPAR As wsFPopular.RecebimentoDTO) As String
        Dim i As Integer = 0
        Dim iMaxRetorno As Integer = 2
        Dim sRet As String = ""

        For i = 1 To iMaxRetorno

            If i > 1 Then
                Threading.Thread.Sleep(1000)
            End If

            Try
                ClassPBM.CriaLog("   Enviar " & i.ToString & " de " & iMaxRetorno.ToString, "K"c, sTerminal, "F"c)
                '# Chamada do web service
                oRET = WSFP.fpPopular.confirmarRecebimento(oPAR, WSFP.oUSU)
                ' An empty string signals success to ConfirmaRecebimento, which treats any other
                ' value as the error to rethrow.
                sRet = ""
                Exit For
            Catch Exp As Exception
                sRet = Exp.Message
                Continue For
            End Try
        Next

        Return sRet

    End Function

End Class
