' Builds the PrevSaude request text from _strEnvio and hands it over as a file in the send folder.
' SolicitacaoPrevSaude clears old files, takes a new sequence number and lays out the fixed-width
' header, plus the item lines for a sale. GeraArquivo then writes that text to the working file,
' logs it and copies it to the send folder. The two Update helpers each set a single item field
' chosen by name.
Imports System.IO
Imports System.Text

Imports Auxiliares.Publicas

Partial Public Class PrevSaude

#Region "Solicitacao"

    Public Shared Function SolicitacaoPrevSaude() As Boolean

        Dim sConteudo As String
        Dim bTrnOK As Boolean
        Dim sMsg As String = New String(String.Empty)

        sConteudo = New String(String.Empty)
        bTrnOK = False

        Try

            ' sMsg names the current step so that an exception message shows where the failure
            ' happened, for example "SolicitacaoPrevSaude (GeraArquivo)".
            sMsg = "LimpaPasta"
            LimpaPastas()

            sMsg = "Pega Numero"
            ' Each request gets a new number, and the reply header must carry the same number or
            ' "0000" to be accepted.
            _strEnvio.sNroSeq = ClassPBM.PegaNroSequencial("S")


            With _strEnvio
                Select Case .sIdeFuncao

                    Case IdeFuncao.Consulta
                        sMsg = "Consulta"
                        With .strConsulta
                            ' A Consulta request is the sequence in 4 digits, the function in 2
                            ' and the authorization in 12, all zero-padded. Sequence 12 with
                            ' authorization 345 gives "001204000000000345".
                            sConteudo = objSTR.PadL(_strEnvio.sNroSeq, 4, "0") &
                                        objSTR.PadL(_strEnvio.sIdeFuncao, 2, "0") &
                                        objSTR.PadL(.sNroAut, 12, "0")
                        End With

                    Case IdeFuncao.Venda
                        sMsg = "Venda"
                        With _strConfirmacaoAutorizacao
                            ' The sale header is the sequence in 4 digits, the function in 2, the
                            ' terminal in 4, the coupon in 6 and the authorization in 12. These
                            ' are followed by a space, the note type and the NFC-e key padded with
                            ' spaces to 44. The terminal code and the items come from
                            ' _strConfirmacaoAutorizacao, so a Consulta must have filled it first.
                            sConteudo = objSTR.PadL(_strEnvio.sNroSeq, 4, "0") &
                                objSTR.PadL(_strEnvio.sIdeFuncao, 2, "0") &
                                objSTR.PadL(.sCodTerminal, 4, "0") &
                                objSTR.PadL(_strEnvio.sNUMFISCAL, 6, "0") &
                                objSTR.PadL(_strEnvio.strConsulta.sNroAut, 12, "0") &
                                " " &
                                _strEnvio.sNOTA_TIPO &
                                objSTR.PadR(Trim(_strEnvio.sNFCE_CHAV), 44, " ") & vbNewLine

                            ' *** Dados Item
                            If .strPrevSaude.strItem.Count > 0 Then
                                For d As Integer = 0 To .strPrevSaude.strItem.Count - 1
                                    With .strPrevSaude.strItem(d).strItemPrevSaude
                                        ' Item line layout: EAN 13, quantity 2, price 7, a
                                        ' space, category 8, seven zeros, and description 40.
                                        ' The price is written with two decimal places and its
                                        ' separators removed, so 12.50 becomes "0001250".
                                        sConteudo = sConteudo &
                                                 objSTR.PadR(.sCOD_EAN.Trim, 13, " ") &
                                                 objSTR.PadL(.dQTDE, 2, "0") &
                                                 objSTR.PadL(.dPRD_PLOJA.ToString("0.00").Replace(",", "").Replace(".", ""), 7, "0") & " " &
                                                 objSTR.PadL(Trim(.sPRD_CAT_COD), 8, "0") &
                                                 objSTR.PadL("0", 7, "0") &
                                                 objSTR.PadR(.sDsPrd, 40, " ") & vbNewLine

                                    End With
                                Next
                            End If

                        End With

                    ' Any other function leaves the content empty, and an empty request file is
                    ' still written and sent.
                    Case Else

                End Select
            End With

            sMsg = "GeraArquivo"
            bTrnOK = GeraArquivo(sConteudo)

        Catch ex As Exception
            Throw New Exception("SolicitacaoPrevSaude (" & sMsg & ") - " & vbNewLine & ex.Message)
        End Try

        Return bTrnOK
    End Function

#End Region

#Region "Gera Arquivo"

    ''' <summary>
    ''' Writes the request to the working file, then copies it to the send folder under the
    ''' terminal's file name. The result is whether that copy succeeded.
    ''' </summary>
    Public Shared Function GeraArquivo(sConteudo As String) As Boolean

        Dim bTrnOK As Boolean
        Dim _sw As StreamWriter = Nothing
        Dim sFileWrk As String = New String(String.Empty)
        Dim sConteudoLOG As String = New String(String.Empty)

        bTrnOK = False

        Try

            sFileWrk = Path.Combine(_sPathRespostaWRK, _sNomeArquivoWRK)

            _sw = New StreamWriter(New FileStream(sFileWrk, FileMode.OpenOrCreate), Encoding.Default)
            _sw.Write(sConteudo)
            _sw.Close()

            sConteudoLOG = vbNewLine
            Select Case _strEnvio.sIdeFuncao
                Case IdeFuncao.Confirmacao

                Case IdeFuncao.Consulta
                    sConteudoLOG = "**CONSULTA**"

                Case IdeFuncao.Venda
                    sConteudoLOG = "**VENDA**"

            End Select
            sConteudoLOG &= vbNewLine

            sConteudoLOG &= ">AC-ENVIOU (" & _oData.DToC(Date.Now) & " - " & _oData.DToHS(Date.Now) & ") " & _sPathEnvio & _sNomeArquivo & vbNewLine
            sConteudoLOG &= sConteudo & vbNewLine

            bTrnOK = ClassPBM.CopyFile(sFileWrk, Path.Combine(_sPathEnvio, _sNomeArquivo))

            File.Delete(sFileWrk)

        Catch ex As Exception
            Throw New Exception("GeraArquivo - " & vbNewLine & ex.Message)

        Finally
            ' The log is written even when writing or copying threw.
            ClassPBM.CriaLog(sConteudoLOG, "K", _sCodTerminal, "S")
            If _sw IsNot Nothing Then _sw.Close()
        End Try

        Return bTrnOK
    End Function

#End Region


    Public Shared Sub UpdateMedicamentoDecimal(ByRef oMedicamentoE As ClassPBM.Medicamento, sCampo As String, dConteudo As Decimal)

        ' Field names are matched trimmed and case-insensitively, so " prd_ploja " matches;
        ' unknown names change nothing.
        Select Case sCampo.Trim.ToUpper
            Case "PRD_PLOJA"
                oMedicamentoE.strItemPrevSaude.dPRD_PLOJA = dConteudo

        End Select

    End Sub

    Public Shared Sub UpdateMedicamentoString(ByRef oMedicamentoE As ClassPBM.Medicamento, sCampo As String, sConteudo As String)

        ' Matched the same way as the decimal helper, so only "DSPRD" sets the description and any
        ' other name changes nothing.
        Select Case sCampo.Trim.ToUpper
            Case "DSPRD"
                oMedicamentoE.strItemPrevSaude.sDsPrd = sConteudo

        End Select

    End Sub

End Class
