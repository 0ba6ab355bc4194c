' Exchanges fixed-width text files with an external program through two configured folders: a
' request is written to the send folder under a per-terminal file name, and the reply is awaited
' in the response folder and parsed into the caller's structures. Configuracao sets the Shared
' paths, file name and timeout that every other method reads, so it must run before them; Confirma
' calls it itself before sending. Confirma builds a confirmation request, passes it to
' EnvioVidaLink, waits until the reply exists and can be opened exclusively, then parses it with
' PreencheDadosRecebimento. PreencheDadosAutorizacao parses an authorization reply that carries
' item lines. Because the state is Shared, the most recent Configuracao call decides the folders
' and file name for every caller.
Imports System.Threading
Imports System.IO
Imports System.Text
Imports Auxiliares
Imports Auxiliares.Publicas
Imports Conexao.Util
Imports Almevik.ProPublicas

Public Class VidaLink
   ''' <summary>
   ''' Folder for requests, read from the ENVIO setting and passed through objAUX.AjeitaPath with
   ''' "\"; most methods join it to _sNomeArquivo by plain concatenation.
   ''' </summary>
   Public Shared _sPathEnvio As String = String.Empty
   Public Shared _sPathResposta As String = String.Empty
   ''' <summary>
   ''' Built as "TRM." plus the terminal left-padded with "0" to 3 characters, so terminal "7" gives
   ''' "TRM.007"; the same name is used in both folders.
   ''' </summary>
   Public Shared _sNomeArquivo As String = String.Empty
   ''' <summary>
   ''' Seconds Confirma waits for a reply before asking the user whether to keep waiting;
   ''' Configuracao falls back to 60 when the setting is not a positive integer.
   ''' </summary>
   Public Shared _iTimeOut As Integer = 60

   ''' <summary>
   ''' Header data for one exchange, kept as strings; s4IdeFuncao holds an IdeFuncao code as text
   ''' and s4NroSeq must match the reply's first four columns.
   ''' </summary>
   Public Structure DadosVL4
      Public s4Arq As String
      Public s4NroAutorizacao As String
      Public s4CnpjConvenio As String
      Public s4IdeFuncao As String
      Public s4NroCartaoConvenio As String
      Public s4NomeConvenio As String
      Public s4NroSeq As String
      Public s4PlanoConvenio As String
      Public s4Retorno As String
      Public s4TipoAutorizacao As String
      Public s4Vendedor As String
   End Structure

   ''' <summary>
   ''' Two-digit function codes placed after the sequence number in a request header; a reply is
   ''' accepted only if it echoes the same code.
   ''' </summary>
   Public Enum IdeFuncao
      TesteAtividade = 11
      Consulta = 12
      Venda = 13
   End Enum

   ''' <summary>
   ''' Per-item values from a reply item line; each is read as digits with two implied decimals and
   ''' divided by 100.
   ''' </summary>
   Public Structure Medicamento4
      Public d4VlrPMC As Decimal
      Public d4VlrVista As Decimal
      Public d4VlrPrazo As Decimal
      Public d4VlrSubsidio As Decimal
      Public d4VlrReembolso As Decimal
      Public d4PerDesconto As Decimal
      Public d4PerComissao As Decimal
   End Structure

   ''' <summary>
   ''' Reads the TIMEOUT, ENVIO and RESPOSTA settings for this terminal and sCodLoja, creating
   ''' either folder if it does not exist. Any failure is rethrown as a plain Exception prefixed
   ''' with "Configuracao - ", so callers cannot tell the original exception type.
   ''' </summary>
   Public Shared Sub Configuracao(ByVal sTerminal As String)
      Dim sCorrente As String = String.Empty
      Try
         _sNomeArquivo = "TRM." & objSTR.PadL(sTerminal, 3, "0"c)
         sCorrente = _iTimeOut.ToString

         Almevik.ProPublicas.Configuracao(Nothing, "VIDALINK", "TIMEOUT", sCorrente, ConfiguracaoEnum.ConfigTabela, sTerminal, sCodLoja)
         ' A value such as "abc" fails TryParse, and "0" or "-5" fail the next check; both end at
         ' 60.
         If Not Integer.TryParse(sCorrente, _iTimeOut) Then
            _iTimeOut = 60
         End If
         If _iTimeOut <= 0 Then
            _iTimeOut = 60
         End If

         Almevik.ProPublicas.Configuracao(Nothing, "VIDALINK", "ENVIO", _sPathEnvio, ConfiguracaoEnum.ConfigTabela, sTerminal, sCodLoja)
         ' A blank folder setting is logged and raised; the Catch below wraps this message once
         ' more.
         If _sPathEnvio = String.Empty Then
            sCorrente = "**Diretório Envio VidaLink Não Configurado !**"
            ClassPBM.CriaLog(sCorrente, "K", sTerminal, "4")
            Throw New Exception(sCorrente)
         End If
         objAUX.AjeitaPath(_sPathEnvio, "\")
         If Not Directory.Exists(_sPathEnvio) Then
            Directory.CreateDirectory(_sPathEnvio)
         End If

         Almevik.ProPublicas.Configuracao(Nothing, "VIDALINK", "RESPOSTA", _sPathResposta, ConfiguracaoEnum.ConfigTabela, sTerminal, sCodLoja)
         If _sPathResposta = String.Empty Then
            sCorrente = "**Diretório Resposta VidaLink Não Configurado !**"
            ClassPBM.CriaLog(sCorrente, "K", sTerminal, "4")
            Throw New Exception(sCorrente)
         End If
         objAUX.AjeitaPath(_sPathResposta, "\")
         If Not Directory.Exists(_sPathResposta) Then
            Directory.CreateDirectory(_sPathResposta)
         End If
      Catch ex As Exception
         Throw New Exception("Configuracao - " & vbNewLine & ex.Message)
      End Try
   End Sub

   ''' <summary>
   ''' Returns True only when the reply appeared, its header matched the sent sequence and function,
   ''' and its status was "OK". Returns False without an exception when the user stops waiting or
   ''' the reply reports a failure, in which case any reply message is shown. If the header does not
   ''' match, bTrnOk keeps the value it had on entry.
   ''' </summary>
   Public Shared Function Confirma(ByRef strRecebimento As ClassPBM.Recebimento, ByRef strConfirmacaoRecebimento As ClassPBM.ConfirmacaoRecebimento) As Boolean
      Dim bEn As Boolean = False
      Dim sXML As String = ""

      Confirma = False
      Try
         ' Header layout: sequence padded to 4, function code as given, terminal padded to 4,
         ' coupon to 6, authorization to 12. Example: seq "12", function "13", terminal "5",
         ' coupon "345", authorization "9876" give "0012130005000345000000009876".
         sXML = objSTR.PadL(strRecebimento.strVidaLink.s4NroSeq, 4, "0"c) & strRecebimento.strVidaLink.s4IdeFuncao & objSTR.PadL(strRecebimento.sCodTerminal, 4, "0"c) & _
                objSTR.PadL(strRecebimento.sNroCupom, 6, "0"c) & objSTR.PadL(strRecebimento.sNroAutorizacao, 12, "0"c) & vbNewLine

         ' One line per item: product code space-padded on the left to 13, then the authorized
         ' quantity with no decimals zero-padded to 2, so 3 becomes "03". The last item gets no
         ' line break here because WriteLine adds one.
         For I As Integer = 0 To strRecebimento.strItem.Count - 1
            sXML = sXML & objSTR.PadL(strRecebimento.strItem(I).sCodPrd, 13, " "c) & _
                           objSTR.PadL(objAUX.FormatDec(CStr(strRecebimento.strItem(I).dQtdAutorizada), 0, True), 2, "0"c)
            If I < strRecebimento.strItem.Count - 1 Then
               sXML = sXML & vbNewLine
            End If
         Next I

         ' Rerun on every confirmation so the folders and file name belong to this terminal before
         ' anything is written.
         Configuracao(strRecebimento.sCodTerminal)
         If EnvioVidaLink(sXML, strRecebimento.sCodTerminal, strRecebimento.strVidaLink.s4IdeFuncao) Then
            Dim dHr1 As Date = PegaData()

            ' Polls once a second; requiring an exclusive open as well as existence keeps a reply
            ' that is still being written from being parsed.
            Do While Not bEn
               bEn = File.Exists(_sPathResposta & _sNomeArquivo) AndAlso ArquivoLivre(_sPathResposta & _sNomeArquivo)
               If bEn Then
                  Exit Do
               End If

               ' After _iTimeOut seconds the user is asked; Yes restarts the timer for another
               ' full period, No deletes both files and leaves bEn False so the function returns
               ' False.
               If DateDiff(DateInterval.Second, dHr1, PegaData()) >= _iTimeOut Then
                  If MessageBox.Show("Não Foi Possível Localizar Arquivo de Retorno VidaLink ." & vbNewLine & "Tenta Novamente ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.No Then
                     LimparPastas()
                     Exit Do
                  End If
                  dHr1 = PegaData()
               End If
               Thread.Sleep(1000)
            Loop

            If bEn Then
               strConfirmacaoRecebimento.sNroAutorizacao = strRecebimento.sNroAutorizacao
               strConfirmacaoRecebimento.strVidaLink.s4NroSeq = strRecebimento.strVidaLink.s4NroSeq
               ' s4IdeFuncao is a String, so this stores the Venda code "13", which
               ' PreencheDadosRecebimento then requires in the reply header.
               strConfirmacaoRecebimento.strVidaLink.s4IdeFuncao = IdeFuncao.Venda
               strConfirmacaoRecebimento.sCodTerminal = strRecebimento.sCodTerminal

               PreencheDadosRecebimento(strConfirmacaoRecebimento, _sPathResposta & _sNomeArquivo)

               If Not strConfirmacaoRecebimento.bTrnOk Then
                  If Not strConfirmacaoRecebimento.sMsg Is Nothing AndAlso strConfirmacaoRecebimento.sMsg.Trim <> String.Empty Then
                     MessageBox.Show(strConfirmacaoRecebimento.sMsg, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                  End If
                  Exit Function
               End If

               Confirma = True
            End If
         End If
      Catch ex As Exception
         Throw New Exception("Confirma - " & vbNewLine & ex.Message)
      End Try
   End Function

   ''' <summary>
   ''' Clears both folders of this terminal's files so a stale reply cannot be taken as the answer,
   ''' writes the request, and logs it. It either returns True or throws; no path in it returns
   ''' False.
   ''' </summary>
   Public Shared Function EnvioVidaLink(ByVal sConteudo As String, ByVal sTerminal As String, ByVal sIdeFuncao As String) As Boolean
      Dim sLinha As String = String.Empty
      Dim sLog As String = String.Empty
      Dim objTXTSaida As StreamWriter = Nothing
      Dim X As New Auxiliares.Data

      EnvioVidaLink = False
      Try
         If File.Exists(_sPathEnvio & _sNomeArquivo) Then
            File.Delete(_sPathEnvio & _sNomeArquivo)
         End If
         If File.Exists(Path.Combine(_sPathResposta, _sNomeArquivo)) Then
            File.Delete(Path.Combine(_sPathResposta, _sNomeArquivo))
         End If
         ' OpenOrCreate does not truncate, but the file was deleted just above, so no older
         ' content can remain after the new text.
         objTXTSaida = New StreamWriter(New FileStream(_sPathEnvio & _sNomeArquivo, FileMode.OpenOrCreate), Encoding.Default)
         objTXTSaida.WriteLine(sConteudo)
         objTXTSaida.Close()

         sLog = vbNewLine
         ' A code matching none of the cases adds no label; the log entry is still written.
         Select Case sIdeFuncao
            Case IdeFuncao.Consulta
               sLog = sLog & "***CONSULTA***" & vbNewLine
            Case IdeFuncao.TesteAtividade
               sLog = sLog & "***TESTE DE ATIVIDADE***" & vbNewLine
            Case IdeFuncao.Venda
               sLog = sLog & "***VENDA***" & vbNewLine
         End Select

         ' The ">AC-ENVIOU" marker tags outgoing content; the parsing methods log replies under
         ' "<VL-ENVIOU".
         sLog = sLog & ">AC-ENVIOU(" & X.DToC(Now) & " - " & X.DToHS(Now) & ")" & _sPathEnvio & _sNomeArquivo & vbNewLine
         sLog = sLog & sConteudo.Trim & vbNewLine
         ClassPBM.CriaLog(sLog, "K", sTerminal, "4")

         EnvioVidaLink = True
      Catch ex As Exception
         Throw New Exception("EnvioVidaLink - " & vbNewLine & ex.Message)
      Finally
         If Not objTXTSaida Is Nothing Then
            objTXTSaida.Close()
         End If
      End Try
   End Function

   ''' <summary>
   ''' Removes this terminal's request and reply files; Confirma calls it when the user abandons
   ''' waiting.
   ''' </summary>
   Public Shared Sub LimparPastas()
      If File.Exists(_sPathEnvio & _sNomeArquivo) Then
         File.Delete(_sPathEnvio & _sNomeArquivo)
      End If
      If File.Exists(_sPathResposta & _sNomeArquivo) Then
         File.Delete(_sPathResposta & _sNomeArquivo)
      End If
   End Sub

   ''' <summary>
   ''' This returns True only when the file can be opened exclusively, meaning the external
   ''' program has finished writing it.
   ''' </summary>
   Friend Shared Function ArquivoLivre(ByVal sArquivo As String) As Boolean
      Try
         Using fs As New FileStream(sArquivo, FileMode.Open, FileAccess.Read, FileShare.None)
         End Using
         Return True
      Catch ex As IOException
         Return False
      End Try
   End Function


   ''' <summary>
   ''' Parses a reply whose first line is a header and whose later lines are items. Header columns:
   ''' 0-3 sequence, 4-5 function, 6-7 status, 8-47 message and, on "OK", 48-59 authorization, 60-73
   ''' CNPJ, 74-81 plan, 82-111 card, 112-151 agreement name, 152 authorization type. Item lines are
   ''' parsed even after a mismatched header.
   ''' </summary>
   Public Shared Sub PreencheDadosAutorizacao(ByRef strConfirmacaoAutorizacao As ClassPBM.ConfirmacaoAutorizacao, ByVal sDirArquivo As String)
      Dim bPrimeiraLinha As Boolean
      Dim bDelArquivo As Boolean
      Dim objTXTEntrada As StreamReader = Nothing
      Dim sLinha As String = String.Empty
      Dim sLog As String = String.Empty
      Dim sLogIt As String = String.Empty
      Dim strItem As ClassPBM.Medicamento
      Dim X As New Auxiliares.Data

      bDelArquivo = False
      Try
         bPrimeiraLinha = True
         strConfirmacaoAutorizacao.strItem = New List(Of ClassPBM.Medicamento)

         objTXTEntrada = New StreamReader(sDirArquivo, System.Text.Encoding.GetEncoding("ISO-8859-1"))
         Do While Not objTXTEntrada.EndOfStream
            sLinha = objTXTEntrada.ReadLine()
            If bPrimeiraLinha Then
               bPrimeiraLinha = False
               ' A first line shorter than 6 characters throws here before bDelArquivo is set, so
               ' the file is kept; a shorter cut later in this block throws after it is set, so
               ' the file is deleted.
               If strConfirmacaoAutorizacao.strVidaLink.s4NroSeq = sLinha.Substring(0, 4).Trim AndAlso strConfirmacaoAutorizacao.strVidaLink.s4IdeFuncao = sLinha.Substring(4, 2).Trim Then
                  bDelArquivo = True
                  strConfirmacaoAutorizacao.bTrnOk = (sLinha.Substring(6, 2).ToUpper.Trim = "OK")
                  strConfirmacaoAutorizacao.sMsg = sLinha.Substring(8, 40).Trim
                  If strConfirmacaoAutorizacao.bTrnOk Then
                     strConfirmacaoAutorizacao.sNroAutorizacao = sLinha.Substring(48, 12).Trim
                     strConfirmacaoAutorizacao.strVidaLink.s4CnpjConvenio = sLinha.Substring(60, 14).Trim
                     strConfirmacaoAutorizacao.strVidaLink.s4PlanoConvenio = sLinha.Substring(74, 8).Trim
                     strConfirmacaoAutorizacao.strVidaLink.s4NroCartaoConvenio = sLinha.Substring(82, 30).Trim
                     strConfirmacaoAutorizacao.strVidaLink.s4NomeConvenio = sLinha.Substring(112, 40).Trim
                     strConfirmacaoAutorizacao.strVidaLink.s4TipoAutorizacao = sLinha.Substring(152, 1).Trim
                  End If
               Else
                  ' On a mismatch bTrnOk is not assigned; the caller sees only this message and
                  ' the log of expected versus received values.
                  strConfirmacaoAutorizacao.sMsg = "(AC) Erro no Arquivo de Resposta. Tente Novamente !"
                  ClassPBM.CriaLog("*** Erro - Arquivo de Resposta: " & sDirArquivo & vbNewLine & _
                            "    Funcao (E/R): " & strConfirmacaoAutorizacao.strVidaLink.s4IdeFuncao & "/" & sLinha.Substring(4, 2).Trim & vbNewLine & _
                            "    Seq (E/R): " & CStr(strConfirmacaoAutorizacao.strVidaLink.s4NroSeq) & "/" & sLinha.Substring(0, 4).Trim & vbNewLine, "K", strConfirmacaoAutorizacao.sCodTerminal, "4")
                  bDelArquivo = True
               End If
               sLog = sLog & sLinha & vbNewLine
            Else
               strItem = New ClassPBM.Medicamento
               ' Item columns: 0-12 product code kept untrimmed, 13-14 quantity, then
               ' seven-character amounts and five-character percentages with two implied decimals,
               ' so "0001990" becomes 19.90 and "01500" becomes 15.00.
               strItem.sCodPrd = sLinha.Substring(0, 13)
               strItem.dQtdAutorizada = Convert.ToInt32(sLinha.Substring(13, 2))
               strItem.strItemVidaLink.d4VlrPMC = Convert.ToDecimal(sLinha.Substring(15, 7)) / 100
               strItem.dVlrPrecoVendaLiq = Convert.ToDecimal(sLinha.Substring(22, 7)) / 100
               strItem.strItemVidaLink.d4VlrVista = Convert.ToDecimal(sLinha.Substring(29, 7)) / 100
               strItem.strItemVidaLink.d4VlrPrazo = Convert.ToDecimal(sLinha.Substring(36, 7)) / 100
               strItem.strItemVidaLink.d4VlrSubsidio = Convert.ToDecimal(sLinha.Substring(43, 7)) / 100
               strItem.strItemVidaLink.d4VlrReembolso = Convert.ToDecimal(sLinha.Substring(50, 7)) / 100
               strItem.strItemVidaLink.d4PerDesconto = Convert.ToDecimal(sLinha.Substring(57, 5)) / 100
               strItem.strItemVidaLink.d4PerComissao = Convert.ToDecimal(sLinha.Substring(62, 5)) / 100
               strConfirmacaoAutorizacao.strItem.Add(strItem)
               sLog = sLog & sLinha & vbNewLine
            End If
         Loop
         objTXTEntrada.Close()
         If sLog <> String.Empty Then
            Dim X1 As String = "<VL-ENVIOU(" & X.DToC(Now) & " - " & X.DToHS(Now) & ")" & sDirArquivo & vbNewLine & sLog.Trim & vbNewLine
            ClassPBM.CriaLog(X1, "K", strConfirmacaoAutorizacao.sCodTerminal, "4")
         End If

      Catch ex As Exception
         Throw New Exception("PreencheDadosAutorizacao - " & vbNewLine & ex.Message)
      Finally
         If Not objTXTEntrada Is Nothing Then
            objTXTEntrada.Close()
            objTXTEntrada.Dispose()
            objTXTEntrada = Nothing
         End If
         ' Set whenever the header reached its comparison, matched or not, so an empty file is the
         ' only readable case left in place.
         If bDelArquivo Then
            File.Delete(sDirArquivo)
            If File.Exists(sDirArquivo) Then
               ClassPBM.CriaLog("*** Erro: Nao foi Possivel Apagar Arquivo: " & sDirArquivo & vbNewLine, "K", strConfirmacaoAutorizacao.sCodTerminal, "4")
            End If
         End If
      End Try
   End Sub

   ''' <summary>
   ''' Reads the same header as PreencheDadosAutorizacao, but takes the authorization from columns
   ''' 55-66. A mismatched header leaves the status fields untouched, logs no error and keeps the
   ''' file. Every later line is appended to sComprovante with "@" turned into a line break;
   ''' sComprovante is appended to, not reset, so earlier content in the caller's structure remains.
   ''' </summary>
   Public Shared Sub PreencheDadosRecebimento(ByRef strConfirmacaoRecebimento As ClassPBM.ConfirmacaoRecebimento, ByVal sDirArquivo As String)
      Dim bPrimeiraLinha As Boolean
      Dim bDelArquivo As Boolean
      Dim objTXTEntrada As StreamReader = Nothing
      Dim sMsg As String = String.Empty
      Dim sLinha As String = String.Empty
      Dim sLog As String = String.Empty
      Dim X As New Auxiliares.Data

      bDelArquivo = False
      Try
         bPrimeiraLinha = True
         strConfirmacaoRecebimento.strItem = New List(Of ClassPBM.Medicamento)

         objTXTEntrada = New StreamReader(sDirArquivo, System.Text.Encoding.GetEncoding("ISO-8859-1"))
         Do While Not objTXTEntrada.EndOfStream
            sLinha = objTXTEntrada.ReadLine()
            If bPrimeiraLinha Then
               bPrimeiraLinha = False
               If strConfirmacaoRecebimento.strVidaLink.s4NroSeq = sLinha.Substring(0, 4).Trim AndAlso strConfirmacaoRecebimento.strVidaLink.s4IdeFuncao = sLinha.Substring(4, 2).Trim Then
                  bDelArquivo = True
                  sMsg = sLinha.Substring(6, 2).Trim
                  strConfirmacaoRecebimento.bTrnOk = (sMsg.ToUpper = "OK")
                  strConfirmacaoRecebimento.sMsg = sLinha.Substring(8, 40).Trim
                  If strConfirmacaoRecebimento.bTrnOk Then
                     strConfirmacaoRecebimento.sNroAutorizacao = sLinha.Substring(55, 12).Trim
                  End If
               End If
               sLog = sLog & sLinha & vbNewLine
            Else
               strConfirmacaoRecebimento.sComprovante &= sLinha.Replace("@", vbNewLine)
               objSTR.Occurs(strConfirmacaoRecebimento.sComprovante, vbNewLine)
               sLog = sLog & sLinha & vbNewLine
            End If
         Loop
         objTXTEntrada.Close()
         If sLog <> String.Empty Then
            sMsg = "<VL-ENVIOU(" & X.DToC(Now) & " - " & X.DToHS(Now) & ")" & sDirArquivo & vbNewLine
            sMsg = sMsg & sLog.Trim & vbNewLine
            ClassPBM.CriaLog(sMsg, "K", strConfirmacaoRecebimento.sCodTerminal, "4")
         End If

      Catch ex As Exception
         Throw New Exception("PreencheDadosRecebimento - " & vbNewLine & ex.Message)
      Finally
         If Not objTXTEntrada Is Nothing Then
            objTXTEntrada.Close()
            objTXTEntrada.Dispose()
            objTXTEntrada = Nothing
         End If
         ' Only a matching reply is deleted here; a mismatched one stays until the next
         ' EnvioVidaLink or LimparPastas call removes it.
         If bDelArquivo Then
            File.Delete(sDirArquivo)
            If File.Exists(sDirArquivo) Then
               ClassPBM.CriaLog("*** Erro: Nao foi Possivel Apagar Arquivo: " & sDirArquivo & vbNewLine, "K", strConfirmacaoRecebimento.sCodTerminal, "4")
            End If
         End If
      End Try
   End Sub
End Class
