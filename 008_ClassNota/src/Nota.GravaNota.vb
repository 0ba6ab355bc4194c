' Emits an outgoing fiscal note and records it through one shared method, GravaNotaFiscal. It
' first opens the database connection; if an external NFe route is enabled in online.ini, the
' whole job goes to NotaParceiros.EmitirNFe instead. Otherwise it builds a line-based text payload
' (header, parties, products, transport, extra "15" fields), writes it under the work folder, runs
' the configured emitter program, polls for a ".OK" reply file and parses it with LerNfe. The
' reply code then decides whether the note is inserted, a range or status is updated, or
' contingency is handled. Shared fields (_oMsg, _bEmitiuNFe, _sValor, oXMLVenda, drEmpresa,
' sWinDir) carry state across the helpers, and any note number taken from GetnNFe is passed back
' to UpdateNfe with an empty status on every failure path.
Imports System.IO
Imports System.Windows.Forms
Imports System.Data.SqlClient
Imports Conexao
Imports Auxiliares
Imports Auxiliares.Constantes
Imports Auxiliares.Auxiliar
Imports Auxiliares.FormFuncoes
Imports Auxiliares.FuncoesSptrans.FuncoesSptrans
Imports Auxiliares.NF
Imports Auxiliares.Publicas
Imports Almevik
Imports Almevik.ProPublicas
Imports PDVVUF
Imports SelecionaCfop.FormBrowser


Partial Public Class Nota

#Region "GRAVA NOTA FISCAL E OUTROS ROTINAS DE IMPRESSAO"

    'GRAVA, PODE SER /NORMAL, MERCADORIA DEVOLVIDA, DEVOLVER PARA FORNECEDOR, PODE UTILIZAR TAMBEM COMO SIMPLES NOTA FISCAL
    ' GRAVA NOTA SAIDA
    Public Shared Function GravaNotaFiscal(ByVal wtela As System.Windows.Forms.IWin32Window, ByVal strLoja As NotaCliente, ByVal strCliente As NotaCliente, _
                            ByRef strProduto As List(Of NotaProduto), ByRef strDadosNota As DadosNota, _
                            ByVal strTrans As Transportador, ByVal tpConexao As TipoConexao, Optional ByVal lstPagamento As List(Of FormaPagamentoNFe) = Nothing, _
                            Optional ByVal sDespesas As String = "N", Optional ByVal sManual As String = "", Optional ByRef strFatura As List(Of Fatura) = Nothing, _
                            Optional ByVal sTipOcor As String = "7", Optional ByVal bForcaCfop As Boolean = False, Optional ByVal sCfopPadrao As String = "", _
                            Optional ByVal dOutrosPagto As Decimal = 0) As Boolean

        Dim bRetorno As Boolean
        Dim drIni As DataRow = Nothing

        Dim sCaminho As String = ""
        Dim sDados As String = ""
        Dim sNFe As String = ""
        Dim sArquivoNota As String = ""
        Dim sLinhaArquivo As String = ""
        Dim sCFop As String = ""
        Dim sCfopDados As String = ""
        Dim sPgm As String = ""
        Dim strOutrasDespesas As String = ""
        Dim sTpNfe As String = ""
        Dim sDespesasAcessorias As String = ""
        Dim sAcresDesc As String = ""
        Dim sPath_DebugIni As String = ""
        Dim sMostraDebugIni As String = ""
        Dim sTarcom As String = ""
        Dim sMsg As String = ""
        Dim sStatus As String = ""
        Dim sTPamb As String = ""
        Dim sDadosAdicionais As String = ""
        Dim sTipoNFe As String = ""
        Dim bNotaOrcamento As Boolean
        Dim bTrataEnviarEmail As Boolean
        Dim bAbandona As Boolean
        Dim lstProdutos As List(Of NotaProduto)
        ' Number of product lines the payload may hold; raised to 50 further down when the
        ' accessory-expenses setting read by LerIni is "S".
        Dim iLinhasProduto As Integer = 30
        Dim oStream As System.IO.FileStream = Nothing
        Dim oSFiles As New SFiles
        Dim oNota As New Db_Nota
        Dim dVlOutros As Decimal

        Dim cCmd As New GenericCommand
        Dim cn As New Util.Server
        Dim oCfop As New SelecionaCfop.FormBrowser
        Dim oDespesa As New FormComplemento
        Dim oProduto As NotaProduto

        ' Reset on entry because the Finally block reads this shared flag to decide whether an
        ' already emitted NFe must be cancelled.
        _bEmitiuNFe = False
        bNotaOrcamento = False
        bTrataEnviarEmail = True
        lstProdutos = Nothing

        ' Closes any progress window left open by an earlier call before a new one is created.
        Call Auxiliar.FechaShowAndNull(_oMsg)

        Try

            _oTela = wtela
            _enumTipoConexao = tpConexao

            _oMsg = New FrmShowAlert()
            dVlOutros = 0
            _oMsg = New FrmShowAlert()
            _oMsg.lblMSG.Text = "Gerando Nota..."


            _oMsg.Show()
            _oMsg.lblMSG.Refresh()
            _oMsg.Refresh()


            ' Opens the connection on cCmd.Connection; every later query, number request and
            ' insert runs over it, so nothing else can start if this fails.
            bRetorno = ProPublicas.VerDadosInicial(Nothing, cn, cCmd.Connection, False, False, sCodLoja, False, False, False, tpConexao, False)

            If Not bRetorno Then
                Throw New Exception("GravaNotaFiscal" & vbNewLine & "Não Foi Possível Conectar ao Banco de Dados Para Geração de Nota.")
            End If


            ' When NFeExterno reports an external route and online.ini enables it, the whole
            ' emission is delegated and its result returned at once, skipping every step below;
            ' otherwise the local file-based flow continues.
            If NFeExterno(cCmd, drIni) Then
                Dim sHabilitaNFe As String = "N"
                objINI.VarInis("NFe Geral", "Habilitar Emissao de NFe", sHabilitaNFe, Path.Combine(CurDir(), "online.ini"), "R")

                If sHabilitaNFe = "S" Then
                    Call Auxiliar.FechaShowAndNull(_oMsg)
                    bRetorno = NotaParceiros.EmitirNFe(wtela, cCmd, drIni, strLoja, strCliente, strProduto, strDadosNota, strTrans, tpConexao, lstPagamento, sDespesas, strFatura, False, "")
                    Return bRetorno
                End If
            End If

            objAUX.GetWindowsDir(sWinDir, "")

            sDespesasAcessorias = "N"
            sAcresDesc = "N"
            sTipoNFe = ""

            bRetorno = False

            'interface grafica
            sPgm = "NTFLAY.EXE"

            'Path padrao
            sCaminho = "c:\tempntf\"

            sNFe = "NTFIMP.EXE"

            ' _sValor is a shared field and may be Nothing on the first call; it is normalised
            ' before the configuration call can read or write it.
            _sValor = If(_sValor, "").Trim

            ' For operation "V" the stock value type is forced to "V"; for other operations with
            ' products it comes from the "ESTOQUE" configuration.
            If (Not strProduto Is Nothing AndAlso strProduto.Count > 0) AndAlso strDadosNota.sCodOperacao <> "V" Then
                Configuracao(Nothing, "ESTOQUE", "TIPO DE VALOR NA MOVIMENTACAO", _sValor, ProPublicas.ConfiguracaoEnum.String, String.Empty, sCodLoja, tpConexao, "RW")
            ElseIf strDadosNota.sCodOperacao = "V" Then
                _sValor = "V"
            End If

            ' LerIni receives the defaults set above (work folder, emitter command, layout program
            ' and the two "N" flags) together with sDespesas.
            Call LerIni(sCaminho, sNFe, sPgm, sDespesasAcessorias, sAcresDesc, strDadosNota.sUsuario, tpConexao, sDespesas)

            sArquivoNota = ""

            ' A non-empty sManual selects the manual path ("M"): no payload file is written, no
            ' emitter runs, and the note is inserted directly further down.
            If sManual <> String.Empty Then
                sTipoNFe = "M"
            Else
                ' With DEBUG.INI present, the emitter command is rebuilt from its path plus the
                ' "ARQUIVO TEXTO"/"PRINCIPAL" setting, or a built-in command when that setting is
                ' empty.
                If File.Exists(CurDir() & "\DEBUG.INI") Then
                    'pegar dados do debug.ini
                    objINI.VarIni("Geral", "Path", sPath_DebugIni, Path.Combine(CurDir(), "DEBUG.INI"), "R")
                    objINI.VarIni("Geral", "Mostra", sMostraDebugIni, Path.Combine(CurDir(), "DEBUG.INI"), "R")

                    objAUX.AjeitaPath(sPath_DebugIni, "\")

                    sNFe = String.Empty

                    Configuracao(Nothing, "ARQUIVO TEXTO", "PRINCIPAL", sNFe, ProPublicas.ConfiguracaoEnum.String, String.Empty, sCodLoja, tpConexao, "RW")
                    If sNFe <> String.Empty Then
                        sNFe = sPath_DebugIni & sNFe
                    Else
                        sNFe = sPath_DebugIni & "SHPNFeSI.Exe Migrate|"
                    End If
                End If

                If sNFe = String.Empty Then Throw New Exception("NFe não Configurada, Verifique !")

                ' Only commands containing "SHPNFE" are supported (type "D"); without DEBUG.INI
                ' the command left by LerIni must already contain it, or the next check throws.
                If sNFe.ToUpper.IndexOf("SHPNFE") >= 0 Then sTipoNFe = "D"

                If sTipoNFe = "" Then
                    Throw New Exception("NFe " & sNFe & ", não Desenvolvida." & vbNewLine & " Verifique !")
                End If

                sLinhaArquivo = ""

                If Not strProduto Is Nothing AndAlso strProduto.Count > 0 Then
                    ' The file is named after the first product's sale number; without products
                    ' the note number is used. For SisAcbr_SQLServer the first product's machine
                    ' code becomes the extension.
                    sArquivoNota = EmptyIfNullDbNull(strProduto(0).sNroVenda, "").Trim
                    If tpConexao = TipoConexao.SisAcbr_SQLServer Then
                        sLinhaArquivo = EmptyIfNullDbNull(strProduto(0).sCdMaq, "").Trim
                    End If
                Else
                    sArquivoNota = EmptyIfNullDbNull(strDadosNota.sNroNota, "").Trim
                End If

                ' Keeps the last seven characters after left-padding with zeros, so sale "12345"
                ' becomes "0012345". Machine code "7" then gives "D0012345.007"; with no machine
                ' code the extension is whatever ConvData returns for the billing date.
                sArquivoNota = Strings.Right(sArquivoNota.PadLeft(50, "0"c), 7)
                sArquivoNota = "D" & sArquivoNota & "." & If(sLinhaArquivo <> "", sLinhaArquivo.PadLeft(3, "0"c), objDATA.ConvData(objDATA.DToS(drEmpresa.Item("DTA_FATURAMENTO")), "T"c))

                If sTipoNFe = "D" Then
                    ' For type "D" no space is inserted, so the configured command must end with
                    ' its own separator, as the built-in default does with "|".
                    sNFe = sNFe & sCaminho & sArquivoNota
                Else
                    sNFe = sNFe & " " & sCaminho & sArquivoNota
                End If
            End If


            If strDadosNota.sDadosAdicionais <> String.Empty Then
                If (oNota.sDadAdic1 Is Nothing) Then oNota.sDadAdic1 = String.Empty
                oNota.sDadAdic1 &= strDadosNota.sDadosAdicionais
            End If

            ' Converting through Int64 drops leading zeros, so model "055" is stored back as "55".
            ' Non-numeric text throws and is rewrapped by the outer Catch.
            If strDadosNota.sNroModelo <> String.Empty Then strDadosNota.sNroModelo = System.Convert.ToInt64(strDadosNota.sNroModelo)
            If strDadosNota.sNroSerie <> String.Empty Then strDadosNota.sNroSerie = System.Convert.ToInt64(strDadosNota.sNroSerie)

            objAUX.AjeitaPath(sCaminho, "\")

            ' INICIO
            If strDadosNota.sCodOperacao = "X" Then
                ' Operation "X" works on a range; when no final number is given, the range is just
                ' the starting note.
                strDadosNota.sNroNotaFinal = If(strDadosNota.sNroNotaFinal, "").Trim
                If strDadosNota.sNroNotaFinal.Trim = String.Empty Then
                    strDadosNota.sNroNotaFinal = strDadosNota.sNroNota
                End If
            End If

            If sDespesasAcessorias = "S" Then
                iLinhasProduto = 50
            End If

            objAUX.Debug("SELECIONA CFOP " & sAcresDesc & vbNewLine & " WINDOWS = " & sWinDir & vbNewLine, "P", False)

            ' The CFOP picker appears only when the acres/desc setting is "S" or the caller forces
            ' it, and never for operations "C", "X" or "4".
            If (sAcresDesc.ToUpper = "S") OrElse bForcaCfop Then

                If strDadosNota.sCodOperacao <> "C" AndAlso strDadosNota.sCodOperacao <> "X" AndAlso strDadosNota.sCodOperacao <> "4" Then
                    Try
                        'ABRE OS CFOS PARA PODER DIGITAR
                        oCfop._bTodos = True

                        If Not sCfopPadrao Is Nothing AndAlso sCfopPadrao <> String.Empty Then
                            oCfop._sCfopPadrao = sCfopPadrao
                        End If

                        If Not oNota.sOperacao Is Nothing AndAlso oNota.sOperacao <> String.Empty Then
                            oCfop._sTipo = CStr(oNota.sOperacao)
                        Else
                            oCfop._sTipo = "S"
                        End If

                        ' Modal on the caller's window; the chosen code, description and type are
                        ' read from _oCfop after it closes.
                        oCfop.ShowDialog(wtela)

                        If Not oCfop._oCfop.sCodigo Is Nothing Then
                            sCFop = oCfop._oCfop.sCodigo
                            sCfopDados = oCfop._oCfop.sDescricao
                            sTarcom = oCfop._oCfop.sTipo
                        End If

                        ' Declining to continue without a CFOP returns False before any number is
                        ' taken, so nothing needs to be released; Finally still closes the
                        ' progress window.
                        If sCFop = String.Empty AndAlso _
                            MessageBox.Show("Não há CFOP Selecionado. Continua Mesmo Assim ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = Windows.Forms.DialogResult.No Then
                            bRetorno = False
                            Return bRetorno
                        End If

                        ' The CFOP's type fills the operation code only when the caller left it
                        ' blank; a code the caller supplied is never overwritten.
                        If sTarcom <> String.Empty Then
                            If (If(strDadosNota.sCodOperacao, "").Trim = "") Then
                                strDadosNota.sCodOperacao = sTarcom
                            End If
                        End If

                    Catch ex As Exception
                        Throw New Exception("Erro Cfop" & vbNewLine & ex.Message)
                    End Try
                End If
            End If

            ' Any amount entered in the expenses dialog goes onto the first product only, and is
            ' written back into the list so the change holds even if NotaProduto is a value type.
            If sDespesas.ToUpper = "S" Then
                oDespesa.ShowDialog(wtela)
                If oDespesa.dDespesas > 0 Then
                    If strProduto.Count > 0 Then
                        oProduto = strProduto(0)
                        oProduto.dDespesas = oDespesa.dDespesas
                        strProduto(0) = oProduto
                    End If
                End If
            End If

            ' id
            If tpConexao = TipoConexao.SisAcbr_SQLServer AndAlso _
                Not strProduto Is Nothing AndAlso strProduto.Count > 0 AndAlso _
                 Not strProduto(0).sNroVenda Is Nothing Then

                ' Header line: sale number widened to nine characters with "0" (or nine zeros
                ' without a sale), then billing date, user widened to five characters with spaces,
                ' current time and operation code.
                sDados = objSTR.PadL(CStr(strProduto(0).sNroVenda), 9, "0"c) & objDATA.DToS(drEmpresa.Item("DTA_FATURAMENTO")) & objSTR.PadL(strDadosNota.sUsuario, 5, " "c) & objDATA.HorarioAtual(0) & strDadosNota.sCodOperacao & vbNewLine
            Else
                sDados = "000000000" & objDATA.DToS(drEmpresa.Item("DTA_FATURAMENTO")) & objSTR.PadL(strDadosNota.sUsuario, 5, " "c) & objDATA.HorarioAtual(0) & strDadosNota.sCodOperacao & vbNewLine
            End If


            ' Recipient and issuer blocks are written only when both parties have a code and a
            ' company name; otherwise the payload has no party lines.
            If Not strCliente.sCodCliente Is Nothing AndAlso Not strCliente.sDscRazao Is Nothing AndAlso _
                Not strLoja.sCodCliente Is Nothing AndAlso Not strLoja.sDscRazao Is Nothing Then
                MontaDestEmit(sDados, strCliente, strLoja, strDadosNota.sUsuario)
            End If

            If Not strProduto Is Nothing AndAlso strProduto.Count > 0 AndAlso Not strProduto(0).sCodProduto Is Nothing Then

                ' Operation "V" uses the overload that fills lstProdutos and reads the shared
                ' oXMLVenda totals; every other operation uses the overload that also sets sTpNfe,
                ' sTPamb and bTrataEnviarEmail, and its product list is kept for InsertNota.
                If strDadosNota.sCodOperacao = "V" Then

                    MontaProdutos(sDados, strProduto, lstProdutos, strDadosNota, oNota, strOutrasDespesas, _
                                   iLinhasProduto, sCFop, sCfopDados, strDadosNota.sUsuario, dVlOutros)


                    If dOutrosPagto > 0 Then
                        ' Adds the other-payment discount as a decimal with two places,
                        ' zero-padded to 12 characters.
                        sDados &= "15InfoDscFinal=" & objSTR.PadL(objSTR.SetPoint(CStr(dOutrosPagto), 2, 0, " "c), 12, "0"c) & vbNewLine
                    End If

                    ' Freight and other-expense totals from the sale XML replace the transport
                    ' values and mark them as distributed, so the emitter spreads them over the
                    ' items.
                    If Not oXMLVenda Is Nothing AndAlso Not oXMLVenda.total Is Nothing AndAlso Not oXMLVenda.total.ICMStot Is Nothing Then
                        If oXMLVenda.total.ICMStot.vFrete_ttlnfe > 0 Then
                            strTrans.dFreteValor = oXMLVenda.total.ICMStot.vFrete_ttlnfe
                            sDados = sDados & "15FreteDistribuido=S" & vbNewLine
                        End If

                        If oXMLVenda.total.ICMStot.vOutro > 0 Then
                            strTrans.dOutrasDespesas = oXMLVenda.total.ICMStot.vOutro
                            sDados = sDados & "15DespesaDistribuida=S" & vbNewLine
                        End If
                    End If

                    ' For sales, the e-mail handling flag is true only when MontaProdutos produced
                    ' other-expenses text.
                    bTrataEnviarEmail = If(strOutrasDespesas, "").Trim <> ""

                Else

                    MontaProdutos(sDados, strProduto, strDadosNota, sTpNfe, strOutrasDespesas, _
                                   iLinhasProduto, sCFop, sCfopDados, strDadosNota.sUsuario, _oMsg, oNota, strDadosNota.sOperacao, dVlOutros, bTrataEnviarEmail, dOutrosPagto, sTPamb)

                    lstProdutos = strProduto

                End If
            End If

            ' Operation text goes on a "05" line and the customer's SUFRAMA code on a "06" line,
            ' each only when filled.
            If strDadosNota.sOperacao <> String.Empty Then sDados = sDados & "05" & strDadosNota.sOperacao & vbNewLine

            If Not strCliente.sCodSuframa Is Nothing AndAlso strCliente.sCodSuframa <> String.Empty Then
                sDados = sDados & ("06" & strCliente.sCodSuframa & vbNewLine)
            End If

            'PEGAR FRETE E ESPECIE
            If strDadosNota.sCodOperacao <> "C" AndAlso strDadosNota.sCodOperacao <> "X" AndAlso strDadosNota.sCodOperacao <> "4" Then
                sStatus = "N"

                ' A Notas.ini flag in the work folder decides whether the transporter form opens;
                ' when it does, the "Transportador" key is written as "N" before the form is
                ' shown.
                objINI.VarIni("Gerais", "Transportador Kuiper", sStatus, Path.Combine(sCaminho, "Notas.ini"), "RW")

                If sStatus = "S" Then
                    objINI.VarIni("Gerais", "Transportador", "N", Path.Combine(sCaminho, "Notas.ini"), "W")

                    Dim frmt As New FormTransportadora With {._oCNX = cCmd.Connection, ._sDadosPadrao = "", .sDiretorioArquivoTexto = sCaminho, ._strTransport = strTrans, ._tpConexao = tpConexao}
                    ' Cancelling the transporter form aborts the whole emission through the outer
                    ' Catch, which rethrows the exception.
                    If Not frmt.ShowDialog(wtela) = Windows.Forms.DialogResult.OK Then
                        Throw New Exception("Abandonado Pelo Operador.")
                    End If

                    strTrans = frmt._strTransport
                    ' Keeps only one piece of the freight mode text, split on " - ".
                    strTrans.sFreteModalidade = objSTR.RetString(strTrans.sFreteModalidade, " - ", 1)
                End If
            End If

            MontaTransportadora(sDados, strTrans)

            ' Ten spaces stand in for the note number until GetnNFe, sManual or the existing note
            ' number replaces it.
            strDadosNota.sNrNfe = Space(10)

            ' Each filled additional-data field is appended followed by a period, so "A" and "B"
            ' become "A.B.".
            If (Not oNota.sDadAdic1 Is Nothing AndAlso oNota.sDadAdic1 <> String.Empty) OrElse _
               (Not oNota.sDadAdic2 Is Nothing AndAlso oNota.sDadAdic2 <> String.Empty) OrElse _
               (Not oNota.sDadAdic3 Is Nothing AndAlso oNota.sDadAdic3 <> String.Empty) Then

                If Not oNota.sDadAdic1 Is Nothing AndAlso oNota.sDadAdic1 <> String.Empty Then
                    sDadosAdicionais &= oNota.sDadAdic1 & "."
                End If

                If Not oNota.sDadAdic2 Is Nothing AndAlso oNota.sDadAdic2 <> String.Empty Then
                    sDadosAdicionais &= oNota.sDadAdic2 & "."
                End If

                If Not oNota.sDadAdic3 Is Nothing AndAlso oNota.sDadAdic3 <> String.Empty Then
                    sDadosAdicionais &= oNota.sDadAdic3 & "."
                End If

            End If

            ' New notes (anything other than "C", "X" or "4") need a series and a model before a
            ' number can be requested.
            If sTipoNFe <> "M" Then
                If strDadosNota.sCodOperacao <> "C" AndAlso strDadosNota.sCodOperacao <> "X" AndAlso strDadosNota.sCodOperacao <> "4" Then
                    If strDadosNota.sNroSerie Is Nothing OrElse strDadosNota.sNroSerie = String.Empty Then
                        Throw New Exception("Erro GravaNotaFiscal - Número de Serie Não Preenchido.")
                    ElseIf strDadosNota.sNroModelo Is Nothing OrElse strDadosNota.sNroModelo = String.Empty Then
                        Throw New Exception("Erro GravaNotaFiscal - Número de Modelo Não Preenchido.")
                    Else

                        If sManual <> String.Empty Then
                            strDadosNota.sNrNfe = sManual
                        Else
                            ' Requests the next NFe number for this store, series and model; a
                            ' non-blank result marks a number that each failure path below hands
                            ' back to UpdateNfe with an empty status.
                            strDadosNota.sNrNfe = Nota.GetnNFe(CStr(strLoja.sCodCliente), strDadosNota.sNroSerie, strDadosNota.sNroModelo, cCmd.Connection, tpConexao, "M", "")
                        End If

                        bNotaOrcamento = strDadosNota.sNrNfe.ToString.Trim <> String.Empty

                        ' DadosNfe adds the remaining note data to sDados; if it fails, the number
                        ' taken above is handed back before returning False.
                        bRetorno = DadosNfe(wtela, sDados, strDadosNota.sNrNfe, strDadosNota.sNroSerie, strOutrasDespesas, strDadosNota.sCodOperacao, strDadosNota.sChave, strDadosNota.lstNrRef, strLoja, _
                                             strCliente, strDadosNota.sMsg, cCmd.Connection, lstPagamento, strDadosNota.lstMsgPromocional, strFatura, bTrataEnviarEmail, sDadosAdicionais)

                        If Not bRetorno Then
                            If bNotaOrcamento Then
                                bNotaOrcamento = False
                                UpdateNfe(CStr(strLoja.sCodCliente), strDadosNota.sNroSerie, strDadosNota.sNroModelo, strDadosNota.sNrNfe, String.Empty, cCmd.Connection, tpConexao)
                            End If
                            Return bRetorno
                        Else
                            ' Change value is formatted with two decimals and any comma turned
                            ' into a dot.
                            sDados = sDados & "15vTroco=" & objAUX.FormatDec(strDadosNota.vTroco.ToString, 2, True).Replace(",", ".") & vbNewLine
                            ' Tells the emitter whether ICMS relief is already calculated; this is
                            ' "S" only for sales that have sale XML.
                            sDados = sDados & "15ICMSDesonCalculado=" & If(strDadosNota.sCodOperacao = "V" AndAlso Not oXMLVenda Is Nothing, "S", "N") & vbNewLine
                        End If
                    End If
                Else

                    ' Event operations ("4") add IBGE location data and the event fields; if
                    ' PreencheDadosIbge fails, the method returns the current bRetorno, which is
                    ' False at this point.
                    If strDadosNota.sCodOperacao = "4" AndAlso Not strDadosNota.sCodEvento Is Nothing Then

                        If Not PreencheDadosIbge(wtela, sDados, CStr(strLoja.sCodCliente), strLoja, False, cCmd.Connection) Then
                            Return bRetorno
                        End If

                        sDados &= "15EveCodigo=" & Trim(strDadosNota.sCodEvento) & vbCrLf
                        sDados &= "15EveDescricao=" & Trim(strDadosNota.sDscEvento) & vbCrLf
                        sDados &= "15EvenSeq=" & Trim(strDadosNota.sSeqEvento.ToString) & vbCrLf
                        If Not strDadosNota.sCorrecaoCC Is Nothing AndAlso strDadosNota.sCorrecaoCC.Trim <> String.Empty Then
                            sDados &= "15EveCorrecaoCC=" & Trim(strDadosNota.sCorrecaoCC.ToString) & vbCrLf
                        End If

                        If Not strDadosNota.sJustificativa Is Nothing AndAlso strDadosNota.sJustificativa.Trim <> String.Empty Then
                            sDados &= "15EveJust=" & Trim(strDadosNota.sJustificativa.ToString) & vbCrLf
                        End If
                    End If

                    ' Operations "C", "X" and "4" act on an existing note, so its number is reused
                    ' rather than a new one being requested.
                    strDadosNota.sNrNfe = strDadosNota.sNroNota
                    sDados &= "15nfNumero=" & Trim(strDadosNota.sNroNota) & vbCrLf

                    If strDadosNota.sNroNotaFinal <> String.Empty Then
                        sDados &= "15nfNumeroFinal=" & strDadosNota.sNroNotaFinal & vbCrLf
                    End If

                    sDados &= "15nfSerie=" & Trim(strDadosNota.sNroSerie) & vbCrLf


                    ' Complementary info is added only if no earlier step already wrote a
                    ' "15nfInfCompl" line.
                    If sDadosAdicionais <> String.Empty AndAlso sDados.IndexOf("15nfInfCompl") < 0 Then
                        sDados &= "15nfInfCompl=" & sDadosAdicionais & "."
                    End If
                End If

                bRetorno = False

                ' Any leftover request file from an earlier run is deleted so the emitter never
                ' reads stale content.
                If File.Exists(sCaminho & sArquivoNota) Then
                    File.Delete(sCaminho & sArquivoNota)
                End If

                If oSFiles.CriarArquivo(sCaminho & sArquivoNota, oStream, 5000) Then
                    oSFiles.AddText(oStream, sDados)
                    oStream.Close()

                    Try
                        ' Starting a task and waiting on it runs the emitter synchronously; any
                        ' failure, including one wrapped by the task, is caught and rethrown with
                        ' the command line.
                        Task.Factory.StartNew(Sub() ExecutarProcesso(sNFe, sWinDir, False, True, True)).Wait()
                        ' For "SHPNFE" commands, the method also waits until the emitter process
                        ' has ended before looking for the reply.
                        If sNFe.ToUpper.IndexOf("SHPNFE") >= 0 Then EsperarProcessoTerminar(GetShortNameFile(sNFe))
                    Catch ex As Exception
                        Throw New Exception("GravaNotaFical [ExecutarProcesso]: " & vbNewLine & sNFe & vbNewLine & ex.Message)
                    End Try

                    ' Polls every 500 ms, after a one-second pause, for the ".OK" reply. Answering
                    ' Yes stops waiting, hands back the taken number and skips reading the reply;
                    ' No (the default) keeps polling.
                    If sTipoNFe = "D" Then
                        bAbandona = True
                        System.Threading.Thread.Sleep(1000)
                        'conferindo se o arquivo existe para que o texto possa ser processado
                        Do While Not File.Exists(sCaminho & Path.GetFileNameWithoutExtension(sArquivoNota) & ".OK")
                            If MessageBox.Show(wtela, _
                                                "Arquivo de Resposta não Localizado !" & vbNewLine & "Abandona NFE ?", "Atenção", _
                                                MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2) = _
                                                Windows.Forms.DialogResult.Yes Then
                                bAbandona = False

                                If bNotaOrcamento Then
                                    bNotaOrcamento = False
                                    UpdateNfe(CStr(strLoja.sCodCliente), strDadosNota.sNroSerie, strDadosNota.sNroModelo, strDadosNota.sNrNfe, "", cCmd.Connection, tpConexao)
                                End If

                                Exit Do
                            End If
                            System.Threading.Thread.Sleep(500)
                        Loop

                        If bAbandona Then

                            ' Parses the reply file into oNota; the four reply codes are trimmed
                            ' and defaulted to empty so the comparisons below never meet Nothing.
                            oNota = LerNfe("G", sCaminho & Path.GetFileNameWithoutExtension(sArquivoNota) & ".OK", lstProdutos, strCliente, strFatura, strDadosNota.sNrNfe, strDadosNota.sCodOperacao, strDadosNota.sOperacao, strDadosNota.sCodMaq)
                            oNota.sCodRetorno = If(oNota.sCodRetorno, "").ToString.Trim
                            oNota.sMensagem = If(oNota.sMensagem, "").ToString.Trim
                            oNota.sCodRetornoSit = If(oNota.sCodRetornoSit, "").ToString.Trim
                            oNota.sCodRetornoInvoicy = If(oNota.sCodRetornoInvoicy, "").ToString.Trim

                            Select Case strDadosNota.sCodOperacao
                                Case "4" 'EVENTO
                                    ' An event counts as done only when the general code is "1"
                                    ' and the situation code is "135".
                                    bRetorno = (oNota.sCodRetorno = "1" AndAlso oNota.sCodRetornoSit = "135")
                                Case "C"
                                    If oNota.sCodRetorno = "1" Then
                                        ' The sentinel -999999 means no stored note id, so the
                                        ' status is recorded across the note range instead of on a
                                        ' single note.
                                        If strDadosNota.sIdeNota = -999999 Then
                                            bRetorno = NFe_Range("C", CStr(strLoja.sCodCliente), strDadosNota, cCmd.Connection, tpConexao)
                                        Else
                                            bRetorno = UpdateNota(CStr(strLoja.sCodCliente), strDadosNota.sIdeNota, _
                                                                strDadosNota.sCodOperacao, cCmd.Connection, tpConexao)
                                        End If
                                    Else
                                        bRetorno = False
                                    End If
                                Case "X" 'inutilização
                                    ' Because AndAlso short-circuits, the range is only updated
                                    ' after a "1" reply.
                                    bRetorno = oNota.sCodRetorno = "1" AndAlso
                                               NFe_Range("I", CStr(strLoja.sCodCliente), strDadosNota, cCmd.Connection, tpConexao)
                                Case Else 'nota fiscal normal

                                    bRetorno = False

                                    ' Reply codes "108" or "109" from this service trigger
                                    ' contingency handling; after that the number is no longer
                                    ' handed back here.
                                    If oNota.sCodRetornoInvoicy = "108" OrElse oNota.sCodRetornoInvoicy = "109" Then
                                        bNotaOrcamento = False
                                        TratarContingencia(wtela, CStr(strLoja.sCodCliente), strDadosNota, oNota, sNFe, Path.Combine(sCaminho, sArquivoNota), cCmd.Connection, tpConexao)
                                    ElseIf oNota.sCodRetornoSit = "302" Then
                                        ' Situation "302" is treated as a processed reply so the
                                        ' number is marked "N" and the key saved, yet bRetorno
                                        ' stays False and _bEmitiuNFe stays False, so Finally does
                                        ' not try to cancel.
                                        oNota.sCodRetorno = "1"
                                    End If

                                    If oNota.sCodRetorno = "1" Then
                                        bNotaOrcamento = False

                                        ' Once this is True, any later failure (for example
                                        ' InsertNota returning False) makes the Finally block call
                                        ' CancelaNFeInvoicy for this note.
                                        _bEmitiuNFe = (oNota.sCodRetornoSit <> "302")
                                        UpdateNfe(CStr(strLoja.sCodCliente), strDadosNota.sNroSerie, strDadosNota.sNroModelo, strDadosNota.sNrNfe, If(oNota.sCodRetornoSit = "302", "N", "Q"), cCmd.Connection, tpConexao)

                                        strDadosNota.sChave = CStr(oNota.sChacesso)

                                        If oNota.sCodRetornoSit = "302" Then
                                            bRetorno = False
                                        Else

                                            If dVlOutros > 0 Then
                                                oNota.dVlOutros = dVlOutros
                                            End If

                                            ' The CFOP comes from the picker first, then the
                                            ' caller's default, then the first product's own CFOP.
                                            If sCFop = String.Empty Then
                                                If sCfopPadrao <> String.Empty Then
                                                    sCFop = sCfopPadrao
                                                ElseIf Not lstProdutos Is Nothing AndAlso lstProdutos.Count > 0 AndAlso lstProdutos(0).sCfop <> String.Empty Then
                                                    sCFop = lstProdutos(0).sCfop.ToString.Trim
                                                End If
                                            End If

                                            strDadosNota.sData = String.Empty
                                            ' Inserts the note with the parsed reply, the product
                                            ' list built earlier and the chosen CFOP; its result
                                            ' becomes the method's result.
                                            bRetorno = InsertNota(wtela, oNota, lstProdutos, strCliente, sCFop, strDadosNota, (tpConexao = TipoConexao.SisAcbr_SQLServer), cCmd.Connection, False)

                                        End If
                                    End If
                            End Select

                            ' On any failed outcome the number is handed back if still held, and
                            ' the emitter's message (or a generic one) is shown.
                            If Not bRetorno Then
                                If bNotaOrcamento = True Then
                                    UpdateNfe(CStr(strLoja.sCodCliente), strDadosNota.sNroSerie, strDadosNota.sNroModelo, strDadosNota.sNrNfe, String.Empty, cCmd.Connection, tpConexao)
                                End If

                                MessageBox.Show(wtela, CStr(If(oNota.sMensagem <> "", oNota.sMensagem, "Não foi Possível Obter Retorno !")), "Atenção", _
                                                MessageBoxButtons.OK, MessageBoxIcon.Information)
                            End If

                        End If

                    End If

                    ' Deletes the request file and the reply files with the ".OK", ".STG" and
                    ' ".001" extensions; errors here are ignored so cleanup never changes the
                    ' result.
                    Try
                        File.Delete(sCaminho & sArquivoNota)
                        File.Delete(sCaminho & Path.GetFileNameWithoutExtension(sArquivoNota) & ".OK")
                        File.Delete(sCaminho & Path.GetFileNameWithoutExtension(sArquivoNota) & ".STG")
                        File.Delete(sCaminho & Path.GetFileNameWithoutExtension(sArquivoNota) & ".001")
                    Catch ex As Exception

                    End Try

                Else
                    ' When the request file could not be created, nothing was sent, so the number
                    ' is handed back and the result stays False.
                    If bNotaOrcamento Then
                        bNotaOrcamento = False
                        UpdateNfe(CStr(strLoja.sCodCliente), strDadosNota.sNroSerie, strDadosNota.sNroModelo, strDadosNota.sNrNfe, String.Empty, cCmd.Connection, tpConexao)
                    End If
                End If

            ElseIf sTipoNFe = "M" Then
                'aqui é nota compra, onde tem impressão manual de nota fiscal de produtor
                oNota = LerNfe("M", String.Empty, strProduto, strCliente, strDadosNota.sNrNfe, _
                                strDadosNota.sCodOperacao, strDadosNota.sOperacao, strDadosNota.sCodMaq, strFatura)


                oNota.sNrNota = strDadosNota.sNroNota

                If sCFop = String.Empty Then
                    If sCfopPadrao <> String.Empty Then
                        sCFop = sCfopPadrao
                    ElseIf Not strProduto Is Nothing AndAlso strProduto.Count > 0 AndAlso Not strProduto(0).sCfop Is Nothing AndAlso strProduto(0).sCfop.ToString <> String.Empty Then
                        sCFop = strProduto(0).sCfop.ToString
                    End If
                End If
                strDadosNota.sData = String.Empty

                ' INSERE NOTA NO SISTEMA

                bNotaOrcamento = False
                bRetorno = InsertNota(wtela, oNota, lstProdutos, strCliente, sCFop, strDadosNota, (tpConexao = TipoConexao.SisAcbr_SQLServer), cCmd.Connection, False)
            End If


            Try
                ' An occurrence is logged only for a failed note whose reply carried a code; on
                ' Access the default occurrence type "7" becomes "8". Logging errors are
                ' swallowed.
                If Not bRetorno AndAlso sDados <> String.Empty Then
                    If If(oNota.sCodRetorno, "").ToString.Trim <> String.Empty Then
                        If sTipOcor = "7" AndAlso tpConexao = TipoConexao.Access Then sTipOcor = "8"
                        sMsg = "retorno: " & oNota.sCodRetorno

                        If If(oNota.sMensagem, "").ToString.Trim <> String.Empty Then
                            sMsg = sMsg & " Mensagem: " & oNota.sMensagem
                        End If

                        Util.Registra_Ocor(("Não Foi Possível Gravar a nota!" & sMsg & vbNewLine & sDados), objDATA.DToS(drEmpresa.Item("DTA_FATURAMENTO")), _
                                        sCodLoja, sTipOcor, sCodLoja, sUser, cCmd.Connection)
                    End If
                End If
            Catch ex As Exception

            End Try

            Return bRetorno

        Catch ex As Exception
            ' Any exception hands back a held number and is rethrown with the method name
            ' prefixed, so callers get an exception rather than False.
            bRetorno = False

            If bNotaOrcamento = True Then
                UpdateNfe(CStr(strLoja.sCodCliente), strDadosNota.sNroSerie, strDadosNota.sNroModelo, strDadosNota.sNrNfe, String.Empty, cCmd.Connection, tpConexao)
            End If
            Throw New Exception("Erro GravaNotaFiscal - " & vbNewLine & ex.Message)
        Finally
            ' Runs on every exit: an NFe reported as emitted but not recorded is cancelled, and
            ' the flag stays True only if cancelling fails.
            If _bEmitiuNFe = True AndAlso bRetorno = False Then
                _bEmitiuNFe = Not CancelaNFeInvoicy(wtela, strDadosNota, strLoja, strCliente, cCmd.Connection, tpConexao)
            End If

            Call Auxiliar.FechaShowAndNull(_oMsg)
        End Try

        Return bRetorno

    End Function
#End Region

End Class
