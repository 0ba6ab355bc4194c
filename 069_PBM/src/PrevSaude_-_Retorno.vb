' Waits for the PrevSaude reply file and turns it into _strRetorno. VerificaRetorno polls the
' reply folder, copies the reply to the working file, deletes the original and calls
' LerArquivoRetorno. LerArquivoRetorno parses the header line, then reads item or receipt lines
' according to the function recorded in _strEnvio. LimpaPastas removes the request, reply and
' working files so that a stale file is not read as the next answer. Configuracao must run first,
' since every path and name comes from its shared fields.
Imports System.IO
Imports System.Text


Partial Public Class PrevSaude


#Region "Leitura do Arquivo"

    Public Shared Sub LerArquivoRetorno()

        Dim _sr As StreamReader = Nothing
        Dim _sw As StreamWriter = Nothing

        Dim _oMedicamentoP As ClassPBM.Medicamento

        Dim sLinha As String = String.Empty

        Dim sConteudoLOG As String = New String(String.Empty)
        Dim sFileWrk As String = New String(String.Empty)

        Dim iNumeroLinha As Integer = 0

        Try

            sFileWrk = _sPathRespostaWRK & _sNomeArquivoWRK

            _sr = New StreamReader(sFileWrk, Encoding.GetEncoding("ISO-8859-1"))
            Do While _sr.EndOfStream = False

                sLinha = _sr.ReadLine
                ' Every raw line is collected for the log written in Finally, including the lines
                ' of a failed reply.
                sConteudoLOG = sConteudoLOG + sLinha & vbNewLine

                With _strRetorno

                    If iNumeroLinha = 0 Then

                        ' *** CABEC
                        .sNroSeq = sLinha.Substring(0, 4)
                        .sIdeFuncao = sLinha.Substring(4, 2)
                        ' A sequence mismatch only records a message here; the decision comes
                        ' after the status check below.
                        If _strEnvio.sNroSeq <> .sNroSeq Then

                            .sMsgRet = "Informação de Envio Difere do Retorno."
                            sConteudoLOG += .sMsgRet & vbNewLine
                        End If

                        If sLinha.Substring(6, 2).ToUpper = "OK" Then
                            .bTrnOk = True
                        Else

                            .bTrnOk = False
                            ' Padding to 250 keeps Substring from throwing on a short error line;
                            ' the message sits in columns 8 to 47.
                            .sMsgRet = sLinha.PadRight(250).Substring(8, 40).Trim

                            Exit Do
                        End If

                        '*** Trata Resposta
                        If _strEnvio.sNroSeq <> .sNroSeq AndAlso .sNroSeq <> "0000" Then
                            .bTrnOk = False

                            Exit Sub
                        End If

                        If .bTrnOk Then

                            Select Case _strEnvio.sIdeFuncao

                                Case IdeFuncao.Consulta

                                    ' A Consulta starts a fresh item list, replacing any items
                                    ' kept from a previous exchange.
                                    .strItem = New List(Of ClassPBM.Medicamento)

                                    ' The transaction NSU is in columns 48 to 54 and the host NSU
                                    ' in columns 55 to 66. A header shorter than 67 characters
                                    ' throws and fails the read.
                                    .sNSU_TRANS = sLinha.Substring(48, 7).Trim
                                    .sNSU_HOST = sLinha.Substring(55, 12).Trim


                                Case IdeFuncao.Venda
                                    .sNSU_TRANS = sLinha.Substring(48, 7).Trim
                                    .sNSU_HOST = sLinha.Substring(55, 12).Trim

                            End Select

                        End If

                    Else

                        If .bTrnOk Then

                            Select Case _strEnvio.sIdeFuncao

                                Case IdeFuncao.Consulta

                                    ' The confirmation record is rebuilt on every item line from
                                    ' the current _strRetorno and the authorization number of the
                                    ' Consulta.
                                    _strConfirmacaoAutorizacao = New ClassPBM.ConfirmacaoAutorizacao

                                    With _strConfirmacaoAutorizacao
                                        .strPrevSaude = _strRetorno

                                        .bTrnOk = _strRetorno.bTrnOk
                                        .sMsg = _strRetorno.sMsgRet
                                        .sNroAutorizacao = _strEnvio.strConsulta.sNroAut.Trim
                                        .sCodTerminal = _sCodTerminal
                                        .strPrevSaude.sNSU_TRANS = _strRetorno.sNSU_TRANS
                                    End With

                                    _oMedicamentoP = New ClassPBM.Medicamento

                                    With _oMedicamentoP

                                        .sCodPrd = sLinha.Substring(0, 13)
                                        ' The quantity is the two digits in columns 13 and 14;
                                        ' non-numeric text throws and ends the read as a failure.
                                        .dQtdAutorizada = Convert.ToInt32(sLinha.Substring(13, 2))

                                        ' Items with a zero authorized quantity are skipped and
                                        ' never reach the item list.
                                        If .dQtdAutorizada > 0 Then

                                            With .strItemPrevSaude
                                                .sCOD_EAN = _oMedicamentoP.sCodPrd
                                                .dQTDE = Convert.ToDecimal(sLinha.Substring(13, 2))

                                                ' Prices are seven-digit amounts in cents, so
                                                ' "0001250" becomes 12.50.
                                                .dPMC = Convert.ToDecimal(sLinha.Substring(15, 7)) / 100
                                                .dPRECO_VENDA = Convert.ToDecimal(sLinha.Substring(22, 7)) / 100
                                                .dPRECO_PBM = Convert.ToDecimal(sLinha.Substring(29, 7)) / 100
                                                .sFLAG_LPM = sLinha.Substring(36, 7)

                                                .dVALOR_REEMB = Convert.ToDecimal(sLinha.Substring(43, 7)) / 100
                                            End With

                                            ' This is the list created while reading the header,
                                            ' so Consulta items collect there in file order.
                                            _strRetorno.strItem.Add(_oMedicamentoP)
                                        End If

                                    End With


                                Case IdeFuncao.Venda

                                    ' *** REC_VEN
                                    If iNumeroLinha = 1 Then ' armazena registro RECVEN / SAAV
                                        .sREC_VEN = sLinha.Replace("@", vbNewLine)
                                    End If

                            End Select

                        End If

                    End If

                End With

                iNumeroLinha += 1
            Loop

            ' *** Fecha arquivo
            _sr.Close()

            ' The working copy is removed only after a full read; an exception leaves it in place
            ' for LimpaPastas.
            File.Delete(sFileWrk)

        Catch ex As Exception

            ' Any parse error marks the reply as failed before the exception is rethrown with the
            ' method name prefixed.
            _strRetorno.bTrnOk = False

            Throw New Exception("LerArquivoRetorno - " & vbNewLine & ex.Message)

        Finally
            If Not _sr Is Nothing Then _sr.Close()
            If Not _sw Is Nothing Then _sw.Close()
            ClassPBM.CriaLog(sConteudoLOG, "K", _sCodTerminal, "S")
        End Try

    End Sub

#End Region

#Region "Limpa Pastas"

    ''' <summary>
    ''' File.Delete does not throw for a missing file, so the empty Catch only absorbs errors such
    ''' as a missing folder or a locked file. Cleanup never stops the caller.
    ''' </summary>
    Public Shared Sub LimpaPastas()

        Dim oE As Exception

        Try

            File.Delete(Path.Combine(_sPathEnvio, _sNomeArquivo))
            File.Delete(Path.Combine(_sPathResposta, _sNomeArquivo))
            File.Delete(Path.Combine(_sPathRespostaWRK, _sNomeArquivoWRK))

        Catch oE

        End Try

    End Sub

#End Region

#Region "Verifica Retorno"

    Public Shared Function VerificaRetorno(ByRef _Me As Form) As Boolean

        Dim _dAumenta As DateTime = New Date(0)
        Dim bTrnOK As Boolean = False
        Dim sConteudoLOG = String.Empty
        Dim sFile = String.Empty

        Try

            '*** Verifica TimeOut
            _dAumenta = DateTime.Now

            Do While True

                ' Polls every 100 ms and lets pending window events run during the wait, so _bSair
                ' can change while the loop runs.
                Threading.Thread.Sleep(100)
                Application.DoEvents()
                sFile = _sPathResposta & _sNomeArquivo

                If File.Exists(sFile) Then
                    ' If the copy fails, the reply stays in place and is tried again on the next
                    ' poll.
                    If ClassPBM.CopyFile(sFile, _sPathRespostaWRK & _sNomeArquivoWRK) Then
                        sConteudoLOG = "<S-ENVIOU (" & _oData.DToC(Date.Now) & " - " & _oData.DToHS(Date.Now) & ") " & sFile
                        ClassPBM.CriaLog(sConteudoLOG, "K", _sCodTerminal, "S")

                        sConteudoLOG = String.Empty
                        File.Delete(sFile)
                        ' The original is deleted before parsing, so only the working copy remains
                        ' for LerArquivoRetorno.
                        LerArquivoRetorno()

                        Exit Do
                    End If
                End If

                ' Polling continues while the wait is not cancelled and the timeout has not
                ' passed. With 60 seconds, the prompt appears once 60 seconds have passed since
                ' the start or since the last retry.
                If Not _bSair Then
                    If DateDiff(DateInterval.Second, _dAumenta, Date.Now) < _iTimeOut Then
                        Continue Do
                    End If
                End If

                ' Answering No records whether the wait was cancelled or timed out, then clears
                ' the folders. Answering Yes after a cancel clears the flag but keeps the original
                ' start time, so only the remaining timeout is waited. Answering Yes after a
                ' timeout restarts the clock.
                If MessageBox.Show(_Me, "Não Foi Possível Localizar Arquivo de Retorno PrevSaude." & vbNewLine & "Tenta Novamente ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
                    If _bSair Then
                        _strRetorno.sMsgRet = "PROCEDIMENTO CANCELADO PELO USUARIO"
                    Else
                        _strRetorno.sMsgRet = "PROCEDIMENTO ABORTADO POR TIMEOUT"
                    End If
                    sConteudoLOG &= "**" & _strRetorno.sMsgRet & "**" & vbNewLine

                    LimpaPastas()

                    Exit Do
                Else
                    If _bSair Then
                        _bSair = False
                    Else
                        _dAumenta = DateTime.Now
                    End If
                End If

            Loop


        Catch ex As Exception
            Throw New Exception("VerificaRetorno - " & vbNewLine & ex.Message)

        Finally
            ' Logged in Finally so that the cancel or timeout message is written even when parsing
            ' threw.
            ClassPBM.CriaLog(sConteudoLOG, "K", _sCodTerminal, "S")
        End Try

        Return bTrnOK

    End Function

#End Region


End Class
