' Reads a card-benefit authorization back from a daily fixed-width transaction file and turns it
' into a printable receipt. IniciarClasse resets the shared result and calls Configuracao, which
' picks the response folder and derives the file name from the billing date. VerificaRetorno
' checks that the file exists and LerArquivoRetorno scans it for the authorization number held in
' _strEnvio, filling _strRetorno and _strConfirmacaoAutorizacao. Callers can then set totals and
' item names through the Update helpers before Confirma calls MontaComprovante. All state sits in
' shared fields, so each call overwrites what the previous one left.
Imports System.Web
Imports Auxiliares
Imports Auxiliares.Constantes
Imports System.Text
Imports System.IO
Imports Almevik

Public Class FuncionalCard

    Public Enum Convenio
        BeneficioTeste = 88
    End Enum

    Public Enum Inicializacao
        ''' <summary>
        ''' Members without a value count on from the one before, so Estado is 2 and Prescritor is
        ''' 3; Motivos jumps to 5, leaving 4 unused.
        ''' </summary>
        Convenio = 1
        Estado
        Prescritor
        Motivos = 5
    End Enum

    ''' <summary>
    ''' LerArquivoRetorno compares the string sIdeFuncao with these values, so the caller must store
    ''' the number, for example "4" for Consulta.
    ''' </summary>
    Public Enum IdeFuncao
        Venda = 3
        Consulta = 4
    End Enum

    Public Enum CR
        CRM = 1
        ''' <summary>
        ''' Implicitly 2.
        ''' </summary>
        CRO
    End Enum

    Public Enum TipoTerminal
        CupomFiscal = 1
        ''' <summary>
        ''' Nfce is 2 and SAT is 3 by implicit numbering.
        ''' </summary>
        Nfce
        SAT
    End Enum

    Public Structure SolicitacaoE
        Public sCodCR As String
        Public sCrUf As String
        Public sNroPedido As String
        Public sCodAtendente As String
        Public iCR As CR
        Public dateReceita As Date
        Public strItemPbm As List(Of ClassPBM.Medicamento)
    End Structure

    Public Structure MedicamentoE
        Public sDsPrd As String
        Public sPRD_EAN As String
        Public dPRD_QTD As Decimal
        Public dPRD_PMC As Decimal
        ''' <summary>
        ''' Per-unit discount: LerArquivoRetorno stores it divided by 100, and MontaComprovante
        ''' multiplies it by the quantity.
        ''' </summary>
        Public dPRD_DESC As Decimal
        Public dPRD_VREPASSE As Decimal
        Public dPRD_PLOJA As Decimal
        Public dPrd_DescPerc As Decimal
    End Structure

    Public Structure GeralEnvio
        Public sIdeFuncao As String
        Public sNroSeq As String
        Public sNOTA_TIPO As String
        Public sNUMFISCAL As String
        Public sNFCE_CHAV As String
        Public strAutorizacao As SolicitacaoE
        Public strConsulta As Consulta
    End Structure

    Public Structure GeralRetorno
        Public sIdeFuncao As String
        Public sNroSeq As String
        Public sMsgRet As String
        Public sNSU As String
        Public sNUM_TRANS As String
        Public sREC_VEN As String
        Public sDATA As String
        Public sHORA As String
        Public sCARTAO As String
        Public sNOM_CARTAO As String
        Public sTerminal As String
        Public bTrnOk As Boolean
        Public sCodAtendente As String
        Public sDATA_SALDO As String
        ''' <summary>
        ''' Not filled from the file; only UpdateRetornoDecimal sets this and dTotalDesconto, and
        ''' the receipt prints them as they stand.
        ''' </summary>
        Public dValorCompra As Decimal
        Public dTotalDesconto As Decimal
        Public dVALOR As Decimal
        Public dVLR_CARTAO As Decimal
        Public dVLR_VISTA As Decimal
        Public dSALDO_DISP As Decimal
        Public strItem As List(Of ClassPBM.Medicamento)
    End Structure

    Public Const Pergunta As String = "PE"
    Public Shared _oData As New Auxiliares.Data
    ''' <summary>
    ''' Must be filled by the caller before VerificaRetorno, because the search key
    ''' (strConsulta.sNroAut) and the function code come from here.
    ''' </summary>
    Public Shared _strEnvio As GeralEnvio
    Public Shared _strRetorno As GeralRetorno
    ''' <summary>
    ''' Rebuilt only when a consultation line is matched; otherwise it keeps whatever an earlier
    ''' call left.
    ''' </summary>
    Public Shared _strConfirmacaoAutorizacao As ClassPBM.ConfirmacaoAutorizacao
    Public Shared _sCodTerminal As String = New String(String.Empty)
    Public Shared _sPathResposta As String = String.Empty
    Public Shared _sNomeArquivo As String = String.Empty
    Public Shared _iTimeOut As Integer = 60

    ''' <summary>
    ''' Sets _sNomeArquivo and _sPathResposta, which VerificaRetorno and LerArquivoRetorno both
    ''' read, and makes sure the folder exists.
    ''' </summary>
    Public Shared Sub Configuracao(sTerminal As String)

        Dim sData As String = String.Empty

        Try
            sData = _oData.DToC(drEmpresa("DTA_FATURAMENTO"))
            ' Takes characters 0-1, 3-4 and 8-9 of the formatted billing date, so a dd/mm/yyyy
            ' string gives "IF" + dd + mm + yy + ".TXT"; a shorter string makes Substring throw.
            _sNomeArquivo = "IF" & sData.Substring(0, 2) & sData.Substring(3, 2) & sData.Substring(8, 2) & ".TXT"

            ProPublicas.Configuracao(Nothing, "FuncionalCard", "RESPOSTA", _sPathResposta, ProPublicas.ConfiguracaoEnum.DiretorioCmd, sTerminal, ProPublicas.sCodLoja)

            ' With no configured folder, a default is passed to the INI helper in "RW" mode, so an
            ' INI value can take its place before the empty check below.
            If _sPathResposta = String.Empty Then
                _sPathResposta = "c:\Funcional\Log\"
                Call objINI.VarIni("Funcional Card", "Resposta", _sPathResposta, sINISHP, "RW")
                _sPathResposta = _sPathResposta.Trim
            End If

            If _sPathResposta = String.Empty Then
                sData = "**Diretório Resposta FUNCIONALCARD Não Configurado !**"
                Call ClassPBM.CriaLog(sData, "K", sTerminal, "N")
                Throw New Exception(sData)
            End If

            ' LerArquivoRetorno joins folder and file name by plain concatenation, so the folder
            ' string must end with the backslash for that path to be correct.
            Call objAUX.AjeitaPath(_sPathResposta, "\")

            If Not Directory.Exists(_sPathResposta) Then
                Directory.CreateDirectory(_sPathResposta)
            End If

        Catch ex As Exception
            ' Every failure, including the missing-folder case above, reaches the caller with this
            ' prefix added.
            Throw New Exception("Configuracao - " & vbNewLine & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Succeeds even when the receipt cannot be built; the outcome is in
    ''' strConfirmacaoRecebimento.bTrnOk, and the receipt text, authorization and terminal are
    ''' copied from the shared result.
    ''' </summary>
    Public Shared Function Confirma(oMe As Form, ByRef strRecebimento As ClassPBM.Recebimento, ByRef strConfirmacaoRecebimento As ClassPBM.ConfirmacaoRecebimento) As Boolean

        Dim bRet As Boolean = False

        Try
            strConfirmacaoRecebimento.sMsg = String.Empty

            strConfirmacaoRecebimento.bTrnOk = MontaComprovante()
            strConfirmacaoRecebimento.sMsg = _strRetorno.sMsgRet
            strConfirmacaoRecebimento.sCodTerminal = _sCodTerminal
            strConfirmacaoRecebimento.sComprovante = _strRetorno.sREC_VEN
            strConfirmacaoRecebimento.sNroAutorizacao = _strRetorno.sNUM_TRANS
            strConfirmacaoRecebimento.sNroCupom = strRecebimento.sNroCupom

            bRet = True

        Catch ex As Exception
            Throw New Exception("Confirma - " & vbNewLine & ex.Message)
        End Try

        Return bRet

    End Function

    ''' <summary>
    ''' Returns False instead of throwing; the reason is left in _strRetorno.sMsgRet, which is reset
    ''' here together with bTrnOk.
    ''' </summary>
    Public Shared Function IniciarClasse() As Boolean

        Dim bRet As Boolean = False

        Try
            _strRetorno = New GeralRetorno
            _strRetorno.bTrnOk = False
            _strRetorno.sMsgRet = String.Empty

            If String.IsNullOrEmpty(sINISHP) Then
                objAUX.GetWindowsDir(sINISHP, "")
                ' When no INI path is set, it falls back to 7Shop.ini in the folder GetWindowsDir
                ' returns.
                sINISHP = Path.Combine(sINISHP, "7Shop.ini")
            End If

            Configuracao(_sCodTerminal)

            bRet = True

        Catch ex As Exception
            _strRetorno.sMsgRet = "IniciarClasse - " & ex.Message

        End Try

        Return bRet

    End Function

    ''' <summary>
    ''' Accepts the first line whose authorization field matches, whose field at 38 is not "251000"
    ''' and whose two characters at 56 are "00"; every other line is skipped.
    ''' </summary>
    Public Shared Sub LerArquivoRetorno()

        Dim objReader As StreamReader = Nothing
        Dim objWriter As StreamWriter = Nothing

        Dim oMedicamentoR As ClassPBM.Medicamento
        Dim sAutorizacao As String = New String(String.Empty)
        Dim sConteudo As String = New String(String.Empty)
        Dim sLinha As String = New String(String.Empty)
        Dim sArquivo As String = New String(String.Empty)
        Dim i As Integer = New Integer
        Dim iQtdItem As Integer = New Integer
        Dim iTamanho As Integer = New Integer

        Try
            sArquivo = _sPathResposta & _sNomeArquivo
            ' The 9-character field at offset 15 is zero-padded, so the key is padded to match:
            ' "1234" becomes "000001234".
            sAutorizacao = _strEnvio.strConsulta.sNroAut.Trim.PadLeft(9, "0"c)
            objReader = New StreamReader(sArquivo, System.Text.Encoding.GetEncoding("ISO-8859-1"))

            Do While Not objReader.EndOfStream

                sLinha = objReader.ReadLine

                ' Lines shorter than the offsets read here make Substring throw, and the exception
                ' ends the whole scan.
                If sLinha.Substring(15, 9).Trim = sAutorizacao Then
                    If sLinha.Substring(38, 6).Trim <> "251000" Then
                        If sLinha.Substring(56, 2).Trim = "00" Then
                            sConteudo = "<N-ENVIOU (" & _oData.DToC(Date.Now) & " - " & _oData.DToHS(Date.Now) & ") " & sArquivo & vbNewLine & sLinha & vbNewLine & vbNewLine
                            ClassPBM.CriaLog(sConteudo, "K", _sCodTerminal, "N")

                            _strRetorno.bTrnOk = True

                            ' A match for any other function only sets bTrnOk and leaves the loop,
                            ' without items or card data.
                            If _strEnvio.sIdeFuncao = IdeFuncao.Consulta Then
                                _strRetorno.strItem = New List(Of ClassPBM.Medicamento)
                                _strConfirmacaoAutorizacao = New ClassPBM.ConfirmacaoAutorizacao

                                sAutorizacao = sLinha.Substring(78, 1)
                                ' The item count is one digit at offset 78, and at least three
                                ' blocks are always read. For example '2' becomes 3, so blocks
                                ' start at 79, 108 and 137.
                                iQtdItem = (Asc(sAutorizacao) - Asc("0"))

                                If iQtdItem < 3 Then
                                    iQtdItem = 3
                                End If

                                Dim iInicio As Integer = 79
                                iTamanho = 29

                                ' Each 29-character block is a 13-character product code, a
                                ' 4-digit quantity and a 12-digit discount in cents. Blocks with
                                ' quantity 0 are read but not added.
                                For i = iInicio To ((iInicio + (iTamanho * iQtdItem)) - 1) Step iTamanho
                                    oMedicamentoR = New ClassPBM.Medicamento
                                    oMedicamentoR.sCodPrd = sLinha.Substring(i, 13)
                                    oMedicamentoR.dQtdAutorizada = Convert.ToInt32(sLinha.Substring(i + 13, 4))

                                    If oMedicamentoR.dQtdAutorizada > 0 Then
                                        oMedicamentoR.strItemFuncionalCard.sPRD_EAN = oMedicamentoR.sCodPrd
                                        oMedicamentoR.strItemFuncionalCard.dPRD_QTD = oMedicamentoR.dQtdAutorizada
                                        oMedicamentoR.strItemFuncionalCard.dPRD_DESC = Convert.ToDecimal(sLinha.Substring(i + 13 + 4, 12)) / 100
                                        _strRetorno.strItem.Add(oMedicamentoR)
                                    End If
                                Next

                                _strRetorno.sNSU = sLinha.Substring(8, 6).Trim
                                _strRetorno.sNUM_TRANS = sLinha.Substring(15, 9).Trim

                                With _strConfirmacaoAutorizacao
                                    .bTrnOk = _strRetorno.bTrnOk
                                    .sMsg = _strRetorno.sMsgRet
                                    .sNroAutorizacao = _strRetorno.sNUM_TRANS
                                    .sCodTerminal = _sCodTerminal
                                End With

                                _strRetorno.sTerminal = sLinha.Substring(0, 8).Trim
                                _strRetorno.sDATA = sLinha.Substring(24, 8).Trim
                                _strRetorno.sHORA = sLinha.Substring(32, 6).Trim
                                _strRetorno.dVALOR = Convert.ToDecimal(sLinha.Substring(44, 12)) / 100
                                _strRetorno.sCARTAO = sLinha.Substring(58, 20).Trim

                                ' After the loop i is one block past the last item (166 for three
                                ' blocks), so these fields start at i+25: card value at 191, cash
                                ' value at 203, 24-character name at 215 and balance at 239.
                                _strRetorno.dVLR_CARTAO = Convert.ToDecimal(sLinha.Substring(i + 25, 12)) / 100
                                _strRetorno.dVLR_VISTA = Convert.ToDecimal(sLinha.Substring(i + 25 + 12, 12)) / 100
                                _strRetorno.sNOM_CARTAO = sLinha.Substring(i + 25 + 12 + 12, 24).Trim
                                _strRetorno.dSALDO_DISP = Convert.ToDecimal(sLinha.Substring(i + 25 + 12 + 12 + 24, 12)) / 100

                                ' Turns "12345678" into "12/34/5678" and, on the next line,
                                ' "123456" into "12:34:56"; the second Insert counts the slash the
                                ' first one added.
                                _strRetorno.sDATA = _strRetorno.sDATA.Insert(2, "/").Insert(5, "/")
                                _strRetorno.sHORA = _strRetorno.sHORA.Insert(2, ":").Insert(5, ":")

                                'Solução Paliativa para o Problema do Funcional Card
                                If _strRetorno.strItem.Count > 0 Then
                                    With _strRetorno.strItem
                                        UpdateMedicamentoDecimal(.Item(0), "PRD_VREPASSE", _strRetorno.dVLR_CARTAO)
                                    End With
                                End If

                                ' The confirmation receives a snapshot of the result, taken after
                                ' the first item has been updated.
                                _strConfirmacaoAutorizacao.strFuncionalCard = _strRetorno
                            End If

                            Exit Do

                        End If
                    End If
                End If
            Loop

            objReader.Close()

            ' Covers both a file with no accepted line and an accepted line for a function other
            ' than Consulta that left bTrnOk False.
            If _strRetorno.bTrnOk = False Then
                _strRetorno.sMsgRet = "Autorização Não Localizada !"
            End If

        Catch ex As Exception
            _strRetorno.bTrnOk = False
            Throw New Exception("LerArquivoRetorno - " & vbNewLine & ex.Message)
        Finally
            If objReader IsNot Nothing Then objReader.Close()
            If objWriter IsNot Nothing Then objWriter.Close()
            ' sConteudo is empty unless a line was accepted, so an accepted line is logged both
            ' above and here.
            Call ClassPBM.CriaLog(sConteudo, "K", _sCodTerminal, "N")
        End Try

    End Sub

    ''' <summary>
    ''' Two passes write the same header and amounts: pass 1, the user copy, ends with the
    ''' cardholder name, and pass 2, the accredited copy, lists the items and adds the signature
    ''' block. The 40-column centring assumes that receipt width.
    ''' </summary>
    Public Shared Function MontaComprovante() As Boolean

        Dim bRet As Boolean = False

        Try

            Dim sComprovante As String = String.Empty
            Dim sQtdPrd As String = String.Empty
            Dim i, Z As Integer

            For i = 1 To 2  '1 - Usuário, 2 - Credenciado
                sComprovante &= "COMPROVANTE DE VENDA " & i.ToString
                If i Mod 2 <> 0 Then
                    sComprovante &= " - VIA - USUARIO"
                Else
                    sComprovante &= "-VIA-CREDENCIADO"
                End If
                sComprovante &= vbNewLine

                sComprovante &= "CARTAO: " & _strRetorno.sCARTAO.Trim & vbNewLine
                sComprovante &= "DATA: " & _strRetorno.sDATA & Space(1) & "HORA: " & _strRetorno.sHORA & vbNewLine
                sComprovante &= "AUTORIZACAO: " & _strRetorno.sNUM_TRANS & vbNewLine
                sComprovante &= vbNewLine

                sComprovante &= "COMPRA $ : " & objAUX.FormatDec(_strRetorno.dValorCompra.ToString, 2, True) & vbNewLine &
                                "DESCONTO : " & objAUX.FormatDec(_strRetorno.dTotalDesconto.ToString, 2, True) & vbNewLine &
                                "A PAGAR  : " & objAUX.FormatDec(_strRetorno.dVALOR.ToString, 2, True) & vbNewLine &
                                "VALOR A PAGAR A VISTA  : " & objAUX.FormatDec(_strRetorno.dVLR_VISTA.ToString, 2, True) & vbNewLine &
                                "VALOR A PAGAR NO CARTAO: " & objAUX.FormatDec(_strRetorno.dVLR_CARTAO.ToString, 2, True) & vbNewLine

                If i Mod 2 <> 0 Then
                    sComprovante &= vbNewLine & vbNewLine
                    sComprovante &= _strRetorno.sNOM_CARTAO.Trim & vbNewLine
                Else
                    sComprovante &= "ITENS       QUANT DE:     POR:     %DESC" & vbNewLine
                    For Z = 0 To _strRetorno.strItem.Count - 1
                        With _strRetorno.strItem.Item(Z)
                            sQtdPrd = objAUX.FormatDec(.strItemFuncionalCard.dPRD_QTD.ToString, 0, True).Trim

                            ' Columns: the name padded to 30 then cut to 12; the quantity
                            ' zero-padded to 2 then right-aligned in 5; the shop price times
                            ' quantity; the discount times quantity; the percentage. For example
                            ' "ABC" with quantity 1 starts "ABC" + 9 spaces + "   01".
                            sComprovante &= .strItemFuncionalCard.sDsPrd.PadRight(30).Substring(0, 12) & sQtdPrd.PadLeft(2, "0"c).PadLeft(5) & " " & objAUX.FormatDec((.strItemFuncionalCard.dPRD_PLOJA * .strItemFuncionalCard.dPRD_QTD).ToString, 2, True).Trim.PadRight(7) & " " & objAUX.FormatDec((.strItemFuncionalCard.dPRD_DESC * .strItemFuncionalCard.dPRD_QTD).ToString, 2, True).Trim.PadRight(6) & " " & objAUX.FormatDec(.strItemFuncionalCard.dPrd_DescPerc.ToString, 2, True).Trim.PadLeft(6) & "%" & vbNewLine
                        End With
                    Next
                    sComprovante &= vbNewLine & vbNewLine & vbNewLine
                    sComprovante &= "RECONHECO A DIVIDA E AUTORIZO O DESCONTO" & vbNewLine
                    sComprovante &= "DO VALOR NA FORMA PREVISTA" & vbNewLine
                    sComprovante &= vbNewLine & vbNewLine
                    sComprovante &= objSTR.PadC("______________________________", 40, Chr(32)) & vbNewLine
                    sComprovante &= objSTR.PadC("ASSINATURA", 40, Chr(32)) & vbNewLine
                    sComprovante &= vbNewLine
                    sComprovante &= objSTR.PadC("RG: ______________________________", 40, Chr(32)) & vbNewLine
                End If

                sComprovante &= vbNewLine
                sComprovante &= objSTR.PadC("FUNCIONAL CARD", 40, Chr(32)) & vbNewLine
                sComprovante &= vbNewLine
            Next

            _strRetorno.sREC_VEN = sComprovante

            bRet = True

        Catch ex As Exception
            ' Errors are not thrown; Confirma passes this message and the False result on.
            _strRetorno.sMsgRet = "FuncionalCard-MontaComprovante: " & ex.Message
        End Try

        Return bRet

    End Function

    ''' <summary>
    ''' Field names are trimmed and upper-cased before matching, so " prd_vrepasse" also works; any
    ''' other name changes nothing. The two helpers that follow behave the same way.
    ''' </summary>
    Public Shared Sub UpdateMedicamentoDecimal(ByRef oMedicamentoE As ClassPBM.Medicamento, sCampo As String, dConteudo As Decimal)

        Select Case sCampo.Trim.ToUpper
            Case Is = "PRD_VREPASSE" : oMedicamentoE.strItemFuncionalCard.dPRD_VREPASSE = CDec(dConteudo)
        End Select

    End Sub

    Public Shared Sub UpdateMedicamentoString(ByRef oMedicamentoE As ClassPBM.Medicamento, sCampo As String, sConteudo As String)

        Select Case sCampo.Trim.ToUpper
            Case Is = "DSPRD" : oMedicamentoE.strItemFuncionalCard.sDsPrd = sConteudo
        End Select

    End Sub

    Public Shared Sub UpdateRetornoDecimal(sCampo As String, dConteudo As Decimal)
        Select Case sCampo.Trim.ToUpper
            Case Is = "VALORCOMPRA" : _strRetorno.dValorCompra = CDec(dConteudo)
            Case Is = "TOTALDESCONTO" : _strRetorno.dTotalDesconto = CDec(dConteudo)
        End Select
    End Sub

    ''' <summary>
    ''' Builds the path with Path.Combine and leaves the parsing to LerArquivoRetorno; a missing
    ''' file only sets the message and bTrnOk without throwing.
    ''' </summary>
    Public Shared Function VerificaRetorno(ByRef _Me As Form) As Boolean

        Dim bRet As Boolean = False
        Dim sArquivo As String = String.Empty

        Try

            sArquivo = Path.Combine(_sPathResposta, _sNomeArquivo)

            If File.Exists(sArquivo) Then
                LerArquivoRetorno()
            Else
                _strRetorno.bTrnOk = False
                _strRetorno.sMsgRet = "Arquivo de Transações Não Localizado !" & vbCr & sArquivo
            End If

        Catch ex As Exception
            Throw New Exception("VerificaRetorno - " & vbNewLine & ex.Message)
        End Try

        Return bRet

    End Function

    ''' <summary>
    ''' Holds only the authorization number that LerArquivoRetorno searches for.
    ''' </summary>
    Public Structure Consulta
        Public sNroAut As String
    End Structure

End Class
