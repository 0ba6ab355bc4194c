' Runs the point-of-sale side of TEF card transactions: it prints the receipt text of finished
' transactions, then confirms or undoes them, and it recovers transactions left pending.
' ImprimirTextoLst prints each transaction's lines through ImprimirTexto. When every print
' succeeds it finalizes the list; when one fails it hands the terminal to VerTEFPendente.
' VerTEFPendente asks the TEF layer for pending transactions and gets supervisor approval once
' through AutorizarDesfazimentoTEF, which loops over Autoriza. It then confirms, undoes or cancels
' each transaction and prints its result. Errors are caught into the shared _UltimaMensagem, so
' callers read it after a False return.
Imports Conexao
Imports Conexao.Util
Imports Conexao.GenericCommand
Imports Almevik
Imports Almevik.ProPublicas
Imports Almevik.StringConexao
Imports Auxiliares
Imports Auxiliares.Auxiliar
Imports Auxiliares.Publicas
Imports Auxiliares.clsEnum
Imports System.Data.SqlClient
Imports Auxiliares.SMessages
Imports ImpressoraFiscal.Fiscal
Imports System.Windows.Forms
Imports clsTEF

Public Class FuncaoClass

    ''' <summary>
    ''' Shared error text for the whole class. GetTEFAtivos, ImprimirTextoLst, ImprimirTexto and
    ''' VerTEFPendente clear it on entry. Because ImprimirTexto runs inside the other two, a message
    ''' it leaves can be overwritten by the caller's own catch.
    ''' </summary>
    Public Shared _UltimaMensagem As String = String.Empty

    ''' <summary>
    ''' Shows the login form modally for module iMod, using the caller's connection. Returns True
    ''' only when the form was not left with F9, the form reported access, and the user box is not
    ''' empty. A refused, non-blank user gets a message; F9 or a blank user returns False silently.
    ''' drUsuario receives the form's row whenever no exception occurs, even when access is refused.
    ''' </summary>
    Public Shared Function Autoriza(wTela As IWin32Window, oComando As Conexao.GenericCommand, iMod As Integer, Optional ByRef drUsuario As DataRow = Nothing) As Boolean
        Dim bTemAcesso As Boolean
        Dim fUsuario As New FormLogSql
        Try
            bTemAcesso = False
            drUsuario = Nothing

            fUsuario._sCodLoja = sCodLoja
            fUsuario._iModulo = iMod
            fUsuario._bCaixa = True
            fUsuario._oConexao = oComando.Connection
            fUsuario.ShowDialog(wTela)

            ' This branch tests the untrimmed text, while the refusal branch below trims it, so a
            ' blank-looking name with access granted still counts as filled.
            If Not fUsuario._bF9 AndAlso fUsuario._bAcesso AndAlso Not fUsuario.UsuarioTextBox.Text = String.Empty Then
                bTemAcesso = True
            ElseIf Not fUsuario._bF9 AndAlso Not fUsuario._bAcesso AndAlso Not Trim(fUsuario.UsuarioTextBox.Text) = String.Empty Then
                MessageBox.Show("Usuário Não Autorizado", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

            drUsuario = fUsuario._drUsuario

        Catch ex As Exception
            ' The form is still disposed by Finally before this wrapped exception reaches the
            ' caller.
            Throw New Exception("Autoriza - " & vbNewLine & ex.Message)
        Finally
            fUsuario.Dispose()
        End Try

        Return bTemAcesso
    End Function

    ''' <summary>
    '''   Autoriza o desfazimento de uma transação TEF
    '''   Em casos de queda de comunicação da rede, a transação é desfeita automaticamente
    '''   Em casos de queda de energia, é perguntando se o comprovante foi impresso corretamente
    '''   Caso esteja OK, é perguntado se irá confirmar ou desfazer a transação, caso contrário é Abandonada,
    '''   pois deve ser submetida a uma anulação no Gerenciador Padrão através da opção Administrativa
    ''' </summary>
    Private Shared Function AutorizarDesfazimentoTEF(ByVal wMe As IWin32Window, _
                                                     ByVal clsResult As clsRetornoComprovante, _
                                                     ByRef bConfirmar As Boolean) As Boolean

        Dim bAutorizouDesfazimento As Boolean
        Dim oSMessages As New SMessages
        Dim ocmd As GenericCommand
        Dim sCdTransacao As String
        Dim drUsuario As DataRow
        Dim dResult As DialogResult
        Dim sTipoAutorizacao As String

        ' The setting is read from online.ini in the current directory, with "N" as the default.
        ' Only "S" triggers the prompt. Otherwise the method returns True with bConfirmar False,
        ' and VerTEFPendente undoes the transaction without asking.
        bAutorizouDesfazimento = True
        bConfirmar = False

        sTipoAutorizacao = "N"
        objINI.VarInis("TEF", "Autorizar Desfazimento", sTipoAutorizacao, IO.Path.Combine(CurDir(), "online.ini"), "RW")

        If (sTipoAutorizacao = "S") Then

            ocmd = New GenericCommand
            Conectar(wMe, ocmd, TipoConexao.Caixa)

            ' Trimming with a null fallback lets the empty-string tests below work even when the
            ' TEF layer left these fields unset.
            clsResult._NSU = If(clsResult._NSU, "").Trim
            clsResult._TEFCodigoAutorizacao = If(clsResult._TEFCodigoAutorizacao, "").Trim
            clsResult._TEFCodigoControle = If(clsResult._TEFCodigoControle, "").Trim

            ' The label shown to the operator is the control code when present. Otherwise it is
            ' the NSU plus "/" plus the authorization code. Example: NSU "123" and authorization
            ' "ABC" give "123/ABC"; an empty NSU with "ABC" gives just "ABC".
            sCdTransacao = clsResult._TEFCodigoControle
            If sCdTransacao = String.Empty Then
                sCdTransacao = clsResult._NSU
                If Not clsResult._TEFCodigoAutorizacao = String.Empty Then
                    sCdTransacao &= If(sCdTransacao <> String.Empty, "/", "") & clsResult._TEFCodigoAutorizacao
                End If
            End If

            bConfirmar = False

            ' Yes means Confirmar, No means Desfazer, and Cancel means Abandonar. Any answer other
            ' than Yes or No leaves with False. Otherwise a login for module 341 is required, and
            ' a failed login shows the dialog again, so the loop ends only on a successful login
            ' or on Abandonar.
            Do
                dResult = oSMessages.SvMsgBox("Atenção", _
                                   "O Sistema está Tentando Anular a Transação " & vbNewLine & "#" & sCdTransacao & "." & vbNewLine & _
                                   vbNewLine & _
                                   "Verifique se o Comprovante foi Impresso" & vbNewLine & _
                                   "com Sucesso e Escolha a Opção Desejada" & vbNewLine & _
                                   vbNewLine & _
                                   "** ESTA AÇÃO NÃO PODERÁ SER DESFEITA **", _
                                   MessageBoxIcon.Question, _
                                   DialogResult.Yes & ";" & DialogResult.No & ";" & DialogResult.Cancel & ";", _
                                   "Confirmar" & ";" & "Desfazer" & ";" & "Abandonar", _
                                   wMe, DialogResult.Yes,
                                   ContentAlignment.BottomCenter)

                If Not dResult = DialogResult.Yes AndAlso _
                       Not dResult = DialogResult.No Then
                    bAutorizouDesfazimento = False
                    Exit Do
                End If

            Loop Until Autoriza(wMe, ocmd, 341, drUsuario)

            If bAutorizouDesfazimento Then

                Try

                    ' Logs occurrence type "K" with the billing date, the authorizing user and at
                    ' most 14 characters of the authorization code. PadRight(200) keeps
                    ' Substring(0, 14) from throwing on shorter codes. A logging failure is
                    ' swallowed, so it cannot change the decision returned.
                    Registra_Ocor("Transação TEF (" & If(dResult = DialogResult.Yes, "Confirmada", "Anulada") & "): " & clsResult._TEFCodigoControle & ". Autorizado Por: " & drUsuario.Item("cod_usuario_sistema").ToString.Trim & " - " & drUsuario.Item("dsc_usuario_sistema").ToString.Trim, objDATA.DToS(drEmpresa.Item("DTA_FATURAMENTO")), sCodLoja, "K", clsResult._TEFCodigoAutorizacao.PadRight(200).Substring(0, 14).Trim, ProPublicas.sUser, Nothing)

                Catch ex As Exception

                End Try

                ' Only Confirmar sets this. Desfazer leaves it False, which the caller turns into
                ' an undo or a cancellation.
                bConfirmar = (dResult = DialogResult.Yes)

            End If

        End If

        Return bAutorizouDesfazimento

    End Function

    ''' <summary>
    ''' Prepares the command's connection for the given connection type and the current store
    ''' through VerDadosInicial. It returns False instead of throwing when that setup raises.
    ''' </summary>
    Private Shared Function Conectar(wTela As IWin32Window, oCommand As Conexao.GenericCommand, oTipoConexao As Auxiliares.Auxiliar.TipoConexao) As Boolean
        Dim bRetorno As Boolean = Nothing
        Dim _srv As Conexao.Util.Server = Nothing

        Try
            bRetorno = VerDadosInicial(wTela, _srv, oCommand.Connection, , , sCodLoja, , True, , oTipoConexao)
        Catch ex As Exception
            bRetorno = False
        End Try

        Return bRetorno
    End Function

    ''' <summary>
    ''' Verifica se foram configurados dispositivos TEF
    ''' </summary>
    Public Shared Function GetTEFAtivos(ByRef dtTEFs As DataTable) As Boolean
        ' Queries the TEF managers with status "A", passing Nothing for the store parameter.
        ' Returns True only when at least one row comes back.
        Dim bExistem As Boolean = Nothing
        Dim lstCampos As New List(Of String)
        Dim lstValor As New List(Of Object)
        Dim sMsg As String = String.Empty

        bExistem = False
        dtTEFs = Nothing

        Try
            _UltimaMensagem = String.Empty

            'codloja
            lstCampos.Add("@codloja")
            lstValor.Add(Nothing)

            'statustef
            lstCampos.Add("@statustef")
            lstValor.Add("A")

            dtTEFs = GetTable(SelectGerenciadorTEF("S;"), lstCampos, lstValor, sMsg)

            ' GetTable's message is stored even on success, so it is empty only when GetTable left
            ' it empty.
            _UltimaMensagem = sMsg
            bExistem = (Not dtTEFs Is Nothing AndAlso dtTEFs.Rows.Count > 0)

        Catch ex As Exception
            _UltimaMensagem = "Class Administracao - FuncaoClass - GetTEFAtivos: " & vbNewLine & ex.Message
        End Try

        Return bExistem
    End Function

    Public Shared Function ImprimirTextoLst(wMe As IWin32Window, _
                                            drTerminal As DataRow, _
                                            oTEF As clsTEF.clsTEF, _
                                            lstTEF As List(Of clsTEF.clsRetornoComprovante), _
                                            ByRef bCpvVinculado As Boolean, _
                                            sCOO As String, _
                                            dValor As Decimal, _
                                            sFormaPgt As String, _
                                            ByRef strDCupom As ImpressoraFiscal.Fiscal.DadosCupom) As Boolean

        ' Starts True, so an empty list, or one with nothing to print, goes straight to the
        ' finalization pass.
        Dim bExecOk As Boolean = True

        Try
            _UltimaMensagem = String.Empty

            ' Printing stops at the first receipt that fails. Later transactions are not printed
            ' here.
            For Each clsTEFResult In lstTEF
                'Exibe os Dados de cada Transação
                If Not clsTEFResult._lsImprimir Is Nothing AndAlso _
                       clsTEFResult._lsImprimir.Count > 0 Then
                    bExecOk = ImprimirTexto(wMe, drTerminal, clsTEFResult._MsgTEFRet, clsTEFResult._lsImprimir, bCpvVinculado, sCOO, dValor, sFormaPgt, strDCupom)
                End If
                If Not bExecOk Then Exit For
            Next

            If Not bExecOk Then
                ' Recovery of the whole terminal's pending transactions takes over, including its
                ' own prompts. Its result is not used, and this method still returns False.
                VerTEFPendente(wMe, drTerminal.Item("COD_TERMINAL").ToString.Trim, drTerminal)
            Else
                'Realiza Desfaz ou Confirmação do TEF
                For index As Integer = (lstTEF.Count - 1) To 0 Step -1
                    If lstTEF(index)._RequerConfirmacao AndAlso _
                                                           Not lstTEF(index)._TrnFinalizado Then
                        oTEF.TEF_FimTransacao(drTerminal.Item("COD_TERMINAL").ToString.Trim, True, lstTEF(index))
                    End If
                    If lstTEF(index)._TrnFinalizado Then
                        oTEF.TEF_ApagarArquivos(drTerminal.Item("COD_TERMINAL").ToString.Trim, New List(Of clsTEF.clsRetornoComprovante) From {lstTEF(index)})
                    End If
                Next
            End If

        Catch ex As Exception
            bExecOk = False
            _UltimaMensagem = "Class Administracao - FuncaoClass - ImprimirTextoLst: " & vbNewLine & ex.Message
        End Try

        Return bExecOk

    End Function

    ''' <summary>
    ''' Joins the receipt lines with "|" and sends them to the device chosen by
    ''' COD_IMPRESSORA_FISCAL. "0" sends to paper through SAT or NFC-e, "M" shows the text on
    ''' screen, and "N" prints a report and asks the operator to confirm. Any other code uses the
    ''' fiscal printer, either as a linked voucher or as a management report. It repeats until
    ''' printing succeeds or the operator declines a retry.
    ''' </summary>
    Public Shared Function ImprimirTexto(wMe As IWin32Window, _
                                         drTerminal As DataRow, _
                                         sMsgTEF As String, _
                                         lsTexto As List(Of String), _
                                         ByRef bCpvVinculado As Boolean, _
                                         sCOO As String, _
                                         dValor As Decimal, _
                                         sFormaPgt As String, _
                                         ByRef strDCupom As ImpressoraFiscal.Fiscal.DadosCupom _
                                         ) As Boolean

        Dim bExecutado As Boolean = False
        Dim fObs As FormObs = Nothing
        Dim oMsg As FrmShowAlert = Nothing
        Dim oSat As ClassSAT.SAT.ImpressoraSat = Nothing
        Dim ofiscal As ImpressoraFiscal.Fiscal.Tef = Nothing

        Try
            _UltimaMensagem = String.Empty

            oSat = New ClassSAT.SAT.ImpressoraSat
            ofiscal = New ImpressoraFiscal.Fiscal.Tef

            IniciaShow(oMsg, "Imprimindo" & vbCr & sMsgTEF, wMe)

            Dim bPrimNfce As Boolean = True
            Dim sRecCupom As String = String.Empty
            Dim sTerminal As String = String.Empty
            Dim sTexto As String = String.Empty

            bPrimNfce = True

            Dim sImprTEF As String = drTerminal.Item("COD_IMPRESSORA_FISCAL").ToString.ToUpper.Trim
            sTerminal = drTerminal.Item("COD_TERMINAL").ToString.Trim
            'Vias
            Publicas.objAUX.GetValueDBNull(drTerminal.Item("QTD_VIAS_CUPOM"), 1)

            ' Example: lines {"A", "B"} become "A|B|", with a trailing separator.
            For Each sLn As String In lsTexto
                sTexto &= sLn & "|"
            Next

            oSat = Nothing

            ' Each pass tries the selected device once. A failure leads to the retry question at
            ' the bottom of the loop.
            While Not bExecutado

                Select Case sImprTEF

                    Case "0" 'Imprime no papel
                        If drTerminal.Item("FLG_TIPO_TERMINAL").ToString.Trim.ToUpper = "S" Then
                            If String.IsNullOrEmpty(oSat.sTerminal) Then
                                oSat.sTerminal = sTerminal
                                oSat.sPorta = drTerminal.Item("IDE_PORTA").ToString.Trim
                                oSat.sPortaCfg = drTerminal.Item("DSC_AUXILIAR").ToString.Trim
                            End If
                            bExecutado = ClassSAT.SAT.TextoLivre(wMe, oSat, lsTexto.ToArray)
                        Else

                            ImpressoraFiscal.Nfce.oTela = wMe
                            ImpressoraFiscal.Nfce._sTerminal = drTerminal.Item("COD_TERMINAL")
                            ImpressoraFiscal.Nfce._sNumSerie = drTerminal.Item("NRO_SERIE").ToString

                            ' Only the first NFC-e attempt in a call waits about three seconds,
                            ' pumping window messages once a second. Retries skip the wait because
                            ' bPrimNfce is cleared.
                            If bPrimNfce Then
                                bPrimNfce = False

                                For index As Integer = 1 To 3
                                    Application.DoEvents()
                                    Threading.Thread.Sleep(1000)
                                Next

                            End If

                            bExecutado = ImpressoraFiscal.Nfce.TextoLivre(sTexto, sRecCupom, drTerminal.Item("IDE_PORTA").ToString.Trim)

                        End If

                    Case "M" 'Mostra na tela
                        bExecutado = True
                        fObs = New FormObs
                        fObs.Text = "Comprovante"
                        With fObs
                            .ObsTextBox.Font = New Drawing.Font("Courier New", 10)
                            ' Turns "|" into line breaks and strips "<gui></gui>" markers. Closing
                            ' the viewer counts as a successful print.
                            .ObsTextBox.Text = sTexto.Replace("|", vbNewLine).Replace("<gui></gui>", "")
                            .ShowDialog(wMe)
                        End With

                    Case "N"

                        Dim cRelatorio As New clsReport.Relatorio(wMe, clsReport.Relatorio.enumReport.Tef)
                        cRelatorio.Imprimir("Comprovante TEF", sTexto.Replace("|", vbNewLine).Replace("<gui></gui>", ""), clsReport.Relatorio.enumTpPrint.SemPreview)

                        ' Success here depends only on the operator's answer, and the default
                        ' button is No.
                        bExecutado = MessageBox.Show(wMe, "Comprovante Impresso Corretamente ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes


                    Case Else
                        ' The linked voucher needs the COO, the value formatted with iCasasVlr
                        ' decimals, and the payment method. These are filled only while sCOO is
                        ' still empty, which is the case the first time.
                        If bCpvVinculado Then
                            'Verifica se os dados (pagamento vinculado) estão configurados
                            If String.IsNullOrEmpty(ofiscal.sCOO) Then
                                ofiscal = New ImpressoraFiscal.Fiscal.Tef
                                ofiscal.sCOO = sCOO
                                ofiscal.sValor = Publicas.objAUX.FormatDec(dValor, iCasasVlr, True)
                                ofiscal.sFormaPgto = sFormaPgt
                            End If
                            ' The open result is ANDed with the send, so text is not sent when
                            ' opening failed. FechaTef runs either way and receives strDCupom.
                            bExecutado = ImpressoraFiscal.Fiscal.AbrirTef(sImprTEF, ofiscal, sTerminal)
                            ' The ByRef flag is cleared after the first linked attempt. Later
                            ' receipts in the same ImprimirTextoLst call, and any retry here, go
                            ' down the management-report path.
                            bCpvVinculado = False

                            bExecutado = bExecutado AndAlso ImpressoraFiscal.Fiscal.EnviaTextoTef(sImprTEF, sTexto.Replace("|", vbCr), sTerminal)
                            If Not bExecutado Then ExibirMensagemErro()
                            ImpressoraFiscal.Fiscal.FechaTef(sImprTEF, sTerminal, strDCupom)
                        Else
                            ' Here "|" is kept and passed as the line separator, unlike the linked
                            ' path, which replaces it with carriage returns.
                            bExecutado = ImpressoraFiscal.Fiscal.EnviaTextoRelatorio(sImprTEF, sTexto.Replace("<gui></gui>", ""), "|", sTerminal)
                            If Not bExecutado Then ExibirMensagemErro()
                            ImpressoraFiscal.Fiscal.FechaRelatorio(sImprTEF, sTerminal, strDCupom)
                        End If
                End Select

                If Not bExecutado Then
                    ' Retry is the default answer. Choosing No returns False to the caller.
                    If MessageBox.Show(wMe, "Erro ao Imprimir Comprovante" & vbCr & "Tentar Novamente ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = DialogResult.No Then
                        Exit While
                    End If
                End If

            End While

        Catch ex As Exception
            _UltimaMensagem = "Class Administracao - FuncaoClass - ImprimirTexto: " & vbNewLine & ex.Message
        Finally
            ' Disposes the viewer and closes the "Imprimindo" alert on every exit path, including
            ' an exception.
            If Not fObs Is Nothing Then
                fObs.Dispose() : fObs.Refresh() : fObs = Nothing
            End If
            FechaShow(oMsg)
        End Try

        Return bExecutado

    End Function

    ''' <summary>
    ''' Problema identificado no sistema que deixa pendente transações TEF
    ''' </summary>
    Private Shared Function TEFSolicitaDesfazimento(ByVal sCdTef As String, ByVal sDsRede As String) As Boolean

        Dim bExisteTransacao As Boolean = True

        ' Every code except the "Desfeito" description counts as pending and leads to the
        ' authorization prompt.
        ' enumTEF lists the TEF providers the structure inserts and holds no "Desfeito": its name stands here.
        If sCdTef = "Desfeito" Then

            bExisteTransacao = False

        End If

        Return bExisteTransacao

    End Function

    ''' <summary>
    '''  Verifica se existe alguma transação pendente de confirmação/cancelamento por desfazimento automático
    ''' </summary>
    Public Shared Function VerTEFPendente(ByVal wMe As IWin32Window, sTerminal As String, ByVal drTerminal As DataRow) As Boolean

        ' Asks TEF for pending transactions on the terminal and resolves each in turn: end it with
        ' the operator's decision, or cancel it when finalized and not confirmed. It prints each
        ' result and confirms the new transaction only if the print succeeded. It returns True
        ' only when every step succeeded.
        Dim bProcessoOK As Boolean
        Dim oTEF As clsTEF.clsTEF = Nothing
        Dim clsResult As clsRetornoComprovante = Nothing
        Dim lClsResultOld As List(Of clsRetornoComprovante) = Nothing
        Dim bImpresso As Boolean = False
        Dim bPriAskOK As Boolean = True
        Dim bAskAudit As Boolean = True
        Dim bConfirmar As Boolean = False
        Dim strDCupom As ImpressoraFiscal.Fiscal.DadosCupom = Nothing

        Try
            _UltimaMensagem = String.Empty

            oTEF = New clsTEF.clsTEF(wMe)
            clsResult = New clsRetornoComprovante

            bImpresso = False
            bPriAskOK = True
            bAskAudit = True
            bConfirmar = False

            ' TEF_VerificarPendentes fills lClsResultOld by reference. Both "000000" and "000001"
            ' are accepted as a successful check.
            clsResult = oTEF.TEF_VerificarPendentes(sTerminal, lClsResultOld)
            bProcessoOK = (clsResult._Resultado = "000000" OrElse
                            clsResult._Resultado = "000001")

            If bProcessoOK AndAlso Not lClsResultOld Is Nothing Then
                For Each clsOld As clsRetornoComprovante In lClsResultOld

                    ' The provider fields are copied only from entries that have a code. An entry
                    ' without one is judged by the last code seen.
                    clsOld._CdTef = If(clsOld._CdTef, "").Trim

                    If Not clsOld._CdTef = String.Empty Then
                        clsResult._CdTef = clsOld._CdTef
                        clsResult._DsTef = clsOld._DsTef
                        clsResult._DsRede = clsOld._DsRede
                    End If

                    If TEFSolicitaDesfazimento(clsResult._CdTef, _
                                                   clsResult._DsRede) Then

                        ' Approval is asked at most once per call. The bConfirmar chosen then
                        ' applies to every later pending transaction. Abandonar stops the loop
                        ' with False before anything is finalized. Entries not judged pending keep
                        ' the current bConfirmar, which starts False.
                        If bPriAskOK Then

                            bPriAskOK = False 'Só executa uma vez esta rotina

                            If Not AutorizarDesfazimentoTEF(wMe, clsOld, bConfirmar) Then
                                bProcessoOK = False
                                Exit For
                            End If

                        End If

                    End If

                    clsResult = New clsRetornoComprovante

                    ' An unfinished transaction is ended with the decision. A finalized one needs
                    ' an explicit cancellation to be undone. Confirming a finalized one needs no
                    ' TEF call, so success is set directly.
                    If Not clsOld._TrnFinalizado Then
                        clsResult = oTEF.TEF_FimTransacao(sTerminal, bConfirmar, clsOld)
                    Else
                        If Not bConfirmar Then
                            clsResult = oTEF.TEF_Cancelamento(sTerminal, clsOld)
                        Else
                            clsResult._Resultado = "000000" 'OK
                        End If
                    End If

                    bProcessoOK = (clsResult._Resultado = "000000")

                    'Imprimir o Resultado TEF do Pendente
                    If Not bProcessoOK Then
                        Exit For
                    Else

                        ' Starts True, so a result with nothing to print counts as printed.
                        bImpresso = True

                        If Not clsResult._lsImprimir Is Nothing AndAlso _
                                clsResult._lsImprimir.Count > 0 Then
                            bImpresso = ImprimirTexto(wMe, _
                                                      drTerminal, _
                                                      clsResult._MsgTEFRet, _
                                                      clsResult._lsImprimir, False, "", 0, "", strDCupom)
                        End If

                        'Se tiver impresso corretamente, tudo será confirmado
                        If clsResult._RequerConfirmacao Then
                            ' The new transaction is confirmed only if its receipt printed.
                            ' Otherwise it is ended with False.
                            oTEF.TEF_FimTransacao(sTerminal, bImpresso, clsResult)
                        End If

                        If clsOld._TrnFinalizado Then
                            If bImpresso Then
                                ' Files of a finalized transaction are deleted only after a
                                ' successful print, so a failed print leaves them for a later
                                ' check.
                                oTEF.TEF_ApagarArquivos(sTerminal, New List(Of clsRetornoComprovante) From {clsOld})
                            End If
                        End If

                        ' A failed print makes the method return False, and the loop continues
                        ' only while prints succeed.
                        bProcessoOK = bImpresso

                    End If

                Next
            End If


        Catch ex As Exception
            bProcessoOK = False
            _UltimaMensagem = "Class Administracao - FuncaoClass - VerTEFPendente: " & vbNewLine & ex.Message
        Finally
            ' Only drops the local references. No TEF call is made here.
            If Not oTEF Is Nothing Then
                oTEF = Nothing
            End If
            If Not clsResult Is Nothing Then
                clsResult = Nothing
            End If
            If Not lClsResultOld Is Nothing Then
                lClsResultOld = Nothing
            End If
        End Try

        Return bProcessoOK

    End Function

End Class
