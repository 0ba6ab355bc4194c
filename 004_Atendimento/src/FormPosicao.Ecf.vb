' Drives fiscal printer (ECF) operations for the point-of-sale form: X reading, Z reduction,
' coupon cancellation, cash withdrawal (sangria) and a serial-number check. For a Z reduction,
' ImprimeReducaoZ confirms with the user and checks the time, then AlimentaDadosEcfAntes captures
' a pre-reduction table. ReducaoZ then runs on the printer, and AlimentaDadosEcf turns the
' printer's totals into one batched set of inserts. The methods share the log builder _sbLog, the
' progress window _oMsg, the command _oComando and the terminal rows _drTerminal/_drCaixa. Each
' method clears or appends to _sbLog before calling GravaLog, so the order of those calls decides
' what is written.
Imports Conexao
Imports Auxiliares.Auxiliar
Imports Auxiliares.Publicas
Imports Almevik
Imports Almevik.StringConexao
Imports Almevik.ProPublicas
Imports ImpressoraFiscal
Imports ClassPrint
Imports GeraPaf
Imports Conexao.GenericCommand
Imports Integracao
Imports Almevik.ClassEstrutura

Partial Public Class FormPosicao
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds the ECF header row and its per-tax detail rows from the printer's post-reduction data
    ''' and stores them with a single SQL execution. dtEcfAntes is the table returned by
    ''' AlimentaDadosEcfAntes. Errors are logged and shown but not rethrown, so the caller's later
    ''' steps still run.
    ''' </summary>
    Private Sub AlimentaDadosEcf(sImp As String, dtEcfAntes As DataTable)
        Dim dtEcf As New DataTable
        Dim dtDadosEcf As New DataTable
        Dim dtRetorno As New DataTable

        Dim tbEcf As New TB_ECF
        Dim tbDadosEcf As New TB_DADOS_ECF

        Try
            _oMsg = New Auxiliares.FrmShowAlert
            _oMsg.lblMSG.Text = "Alimentando Dados Ecf..."
            _oMsg.Show(Me)
            _oMsg.Refresh()
            _oMsg.lblMSG.Refresh()

            _sbLog.Clear()
            _sbLog.AppendLine(">> FormPosicao.AlimentaDadosEcf")
            _sbLog.AppendLine("   Terminal" & vbTab & _drTerminal("COD_TERMINAL").ToString)
            _sbLog.Append("   DadosReducaoZ")
            GravaLog(sImp, _sbLog, _drTerminal("COD_TERMINAL").ToString)

            ' The rest of the method reads only dtEcf (header) and dtDadosEcf (tax lines), so they
            ' must be populated here; if dtEcf comes back empty nothing is inserted.
            DadosReducaoZ(sImp, dtDadosEcf, dtEcf, _drTerminal("COD_TERMINAL"))

            _sbLog.Clear()
            ' These lines reach the log file only through the GravaLog calls further down, so if
            ' the DTA_ECF check below fails they are never written.
            _sbLog.AppendLine("   >> dtEcf_PosZ" & vbTab & If(dtEcf IsNot Nothing AndAlso dtEcf.Rows.Count > 0, dtEcf.Rows.Count.ToString, "Sem Dados"))
            ' Pre-reduction values are merged in only when both tables have rows; otherwise the
            ' post-reduction row is used as read.
            If dtEcf IsNot Nothing AndAlso dtEcfAntes IsNot Nothing AndAlso dtEcf.Rows.Count > 0 AndAlso dtEcfAntes.Rows.Count > 0 Then
                _sbLog.AppendLine("   >> TransfereDadosAntesdaZ")
                TransfereDadosAntesdaZ(dtEcfAntes, dtEcf)
            End If

            ' Without a first row holding a non-blank DTA_ECF, nothing is inserted and no error is
            ' raised.
            If dtEcf IsNot Nothing AndAlso dtEcf.Rows.Count > 0 AndAlso dtEcf.Rows(0)("DTA_ECF").ToString.Trim <> String.Empty Then
                _sbLog.AppendLine("   DTA_ECF" & vbTab & dtEcf.Rows(0)("DTA_ECF").ToString.Trim)
                With dtEcf.Rows(0)

                    tbEcf.sCOD_LOJA = sCodLoja
                    tbEcf.sNRO_TERMINAL = _drTerminal("COD_TERMINAL")
                    tbEcf.sDTA_ECF = .Item("DTA_ECF")
                    tbEcf.sDTA_REDUCAO = .Item("DTA_REDUCAO").ToString.Trim
                    tbEcf.sCOO_REDUCAOZ = objSTR.PadL(.Item("COO_REDUCAOZ").ToString.Trim, 6, " "c).Trim
                    ' The same lookup is called with bFinal False and True to get the starting and
                    ' ending value of the named column for this terminal and date. It returns an
                    ' empty string when no sale is found or the query fails.
                    tbEcf.sNRO_VENDA_INICIAL = PegaNumVda(_drTerminal("COD_TERMINAL"), tbEcf.sDTA_ECF, False, "NRO_VENDA")
                    tbEcf.sNRO_VENDA_FINAL = PegaNumVda(_drTerminal("COD_TERMINAL"), tbEcf.sDTA_ECF, True, "NRO_VENDA")

                    tbEcf.sCOO_INICIAL = .Item("COO_INICIAL").ToString.Trim
                    tbEcf.sCOO_FINAL = .Item("COO_FINAL").ToString.Trim


                    ' When NullOrEmptyOrPositiveVal accepts the printer's COO, the value stored in
                    ' the sales table is used instead; the CCF block below does the same.
                    If NullOrEmptyOrPositiveVal(tbEcf.sCOO_INICIAL) Then
                        tbEcf.sCOO_INICIAL = PegaNumVda(_drTerminal("COD_TERMINAL"), tbEcf.sDTA_ECF, False, "COO")
                    End If

                    If NullOrEmptyOrPositiveVal(tbEcf.sCOO_FINAL) Then
                        tbEcf.sCOO_FINAL = PegaNumVda(_drTerminal("COD_TERMINAL"), tbEcf.sDTA_ECF, True, "COO")
                    End If

                    ' Only the last six characters are kept before padding with "0", e.g.
                    ' "1234567" becomes "234567" and "42" becomes "000042", so the stored COO is
                    ' always six characters wide.
                    tbEcf.sCOO_INICIAL = objSTR.PadL(Strings.Right(tbEcf.sCOO_INICIAL.Trim, 6), 6, "0"c)
                    tbEcf.sCOO_FINAL = objSTR.PadL(Strings.Right(tbEcf.sCOO_FINAL.Trim, 6), 6, "0"c)

                    tbEcf.sCCF_INICIAL = .Item("CCF_INICIAL").ToString.Trim
                    tbEcf.sCCF_FINAL = .Item("CCF_FINAL").ToString.Trim

                    If NullOrEmptyOrPositiveVal(tbEcf.sCCF_INICIAL) Then
                        tbEcf.sCCF_INICIAL = PegaNumVda(_drTerminal("COD_TERMINAL"), tbEcf.sDTA_ECF, False, "CCF")
                    End If

                    If NullOrEmptyOrPositiveVal(tbEcf.sCCF_FINAL) Then
                        tbEcf.sCCF_FINAL = PegaNumVda(_drTerminal("COD_TERMINAL"), tbEcf.sDTA_ECF, True, "CCF")
                    End If

                    ' Unlike COO, CCF is padded but not cut to its last six characters, so a
                    ' longer value keeps its full length.
                    tbEcf.sCCF_INICIAL = objSTR.PadL(tbEcf.sCCF_INICIAL, 6, "0"c)
                    tbEcf.sCCF_FINAL = objSTR.PadL(tbEcf.sCCF_FINAL, 6, "0"c)

                    tbEcf.sNRO_REDUCAOZ = objSTR.PadL(.Item("NRO_REDUCAOZ").ToString.Trim, 6, " "c).Trim
                    tbEcf.sNRO_REINICIO = objSTR.PadL(.Item("NRO_REINICIO").ToString.Trim, 6, " "c).Trim
                    tbEcf.sNRO_SERIE = objSTR.PadL(.Item("NRO_SERIE").ToString.Trim, 30, " "c).Trim
                    tbEcf.sNRO_FABRICACAO = objSTR.PadL(.Item("NRO_SERIE").ToString.Trim, 50, " "c).Trim
                    tbEcf.dNRO_GTFINAL = .Item("NRO_GTFINAL")
                    tbEcf.dNRO_GTINICIAL = .Item("NRO_GTINICIAL")
                    tbEcf.dQTD_CANCELADO = .Item("QTD_CANCELADO")
                    tbEcf.dVLR_ACRESCIMO = .Item("VLR_ACRESCIMO")
                    ' The gross value is derived from the grand totals rather than read from the
                    ' printer, e.g. 15250.00 − 12000.00 = 3250.00.
                    tbEcf.dVLR_BRUTO = tbEcf.dNRO_GTFINAL - tbEcf.dNRO_GTINICIAL
                    tbEcf.dVLR_CANCELAMENTO = .Item("VLR_CANCELAMENTO")
                    tbEcf.dVLR_DESCONTO = .Item("VLR_DESCONTO")
                    tbEcf.dVLR_NAO_FISCAL = .Item("VLR_NAO_FISCAL")
                End With

                ' The header insert starts the command text and each detail insert is appended to
                ' it, so the header and all tax lines go to the database in one execution.
                _oComando.CommandText = InsertEcf(tbEcf)

                If dtDadosEcf.Rows.Count > 0 Then
                    _sbLog.AppendLine("   DadosECF")

                    ' A single tbDadosEcf object is reused; every field it carries is reassigned
                    ' on each pass before InsertDadosEcf turns it into SQL text.
                    For i As Integer = 0 To dtDadosEcf.Rows.Count - 1
                        With dtDadosEcf.Rows(i)
                            tbDadosEcf.sCOD_LOJA = sCodLoja
                            tbDadosEcf.sDTA_ECF = tbEcf.sDTA_ECF
                            tbDadosEcf.sNRO_TERMINAL = tbEcf.sNRO_TERMINAL
                            tbDadosEcf.sNRO_SERIE = tbEcf.sNRO_SERIE
                            tbDadosEcf.sCOD_TRIBUTADO = .Item("COD_TRIBUTADO").ToString.Trim
                            tbDadosEcf.dPER_TRIBUTACAO = .Item("PER_TRIBUTACAO")
                            ' The tax amount is the rate applied to the sale value, rounded by
                            ' FormatDec to iCasasVlr places, e.g. 18 × 250.00 / 100 = 45.00.
                            tbDadosEcf.dVLR_ICMS = objAUX.FormatDec((.Item("PER_TRIBUTACAO") * .Item("VLR_VENDA")) / 100, iCasasVlr, True)
                            tbDadosEcf.dVLR_VENDA = .Item("VLR_VENDA")
                        End With

                        _oComando.CommandText &= InsertDadosEcf(tbDadosEcf)
                    Next
                End If

                _sbLog.AppendLine("   Comando: " & vbCrLf & _oComando.CommandText)
                _oAdo.GenericExecSqlNonQuery(_oComando, False, False, True, True)
                _sbLog.AppendLine("   SQL (OK)")
                GravaLog(sImp, _sbLog, _drTerminal("COD_TERMINAL").ToString)
            End If
        Catch ex As Exception
            _sbLog.AppendLine("   Erro AlimentaDadosEcf: " & vbTab & ex.Message)
            GravaLog(sImp, _sbLog, _drTerminal("COD_TERMINAL").ToString)
            MessageBox.Show(Me, ex.Message, "Erro AlimentaDadosEcf", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' The progress window opened at the top is closed on every path, including errors.
            FechaShow(_oMsg)
        End Try
    End Sub

    ''' <summary>
    ''' Captures printer data before the reduction through DadosAntesReducaoZ and hands it back
    ''' through the ByRef table. The Boolean is DadosAntesReducaoZ's result, or False after an
    ''' exception, and ImprimeReducaoZ issues the reduction only on True.
    ''' </summary>
    Private Function AlimentaDadosEcfAntes(sImp As String, ByRef dtEcf As DataTable) As Boolean
        Dim bRetorno As Boolean = False

        Try
            IniciaShow(_oMsg, "Verificando Dados, Antes da Reducao Z...", Me, 0, False)

            _sbLog.Clear()
            _sbLog.AppendLine(">> FormPosicao.AlimentaDadosEcfAntes")
            _sbLog.AppendLine("   Terminal" & vbTab & _drTerminal("COD_TERMINAL").ToString)
            _sbLog.AppendLine("   DadosAntesReducaoZ")
            GravaLog(sImp, _sbLog, _drTerminal("COD_TERMINAL").ToString)

            bRetorno = DadosAntesReducaoZ(sImp, dtEcf)

            _sbLog.Clear()
            _sbLog.AppendLine("   dtEcf_Antes" & vbTab & If(dtEcf IsNot Nothing AndAlso dtEcf.Rows.Count > 0, dtEcf.Rows.Count.ToString, "Sem Dados"))
            _sbLog.AppendLine("<< FormPosicao.AlimentaDadosEcfAntes: " & bRetorno.ToString)
            GravaLog(sImp, _sbLog, _drTerminal("COD_TERMINAL").ToString)
        Catch ex As Exception
            _sbLog.Clear()
            _sbLog.AppendLine("   Erro AlimentaDadosEcfAntes: " & vbTab & ex.Message)
            GravaLog(sImp, _sbLog, _drTerminal("COD_TERMINAL").ToString)
            MessageBox.Show(Me, ex.Message, "Erro AlimentaDadosEcfAntes", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            FechaShow(_oMsg)
        End Try

        Return bRetorno

    End Function

    ''' <summary>
    ''' Cancels the open coupon on the printer. Only in PAF mode, after the printer confirms and
    ''' returns a COO, is an "NC" record written with the returned counters. An exception shows the
    ''' message with sCOO and returns False.
    ''' </summary>
    Private Function CancelaCupom(sTipoImp As String) As Boolean
        Dim bRetorno As Boolean

        Dim sCOO As String = String.Empty
        Dim dadosFiscais As DadosCupom

        Try
            bRetorno = ImpressoraFiscal.Fiscal.CancelaCupom(sTipoImp, _drCaixa("COD_TERMINAL").ToString, sCOO, dadosFiscais, "")
            If bRetorno Then
                If _bPaf Then
                    If dadosFiscais.sCOO IsNot Nothing AndAlso dadosFiscais.sCOO <> String.Empty Then
                        FuncoesClass.GravaCupom(sCodLoja, _drCaixa("COD_TERMINAL").ToString, _oData.DToST(Date.Now, False), "NC", sCancelamento, String.Empty, _oData.DToST(Date.Now, False), dadosFiscais.sCOO, dadosFiscais.sCCF, dadosFiscais.sCDC, dadosFiscais.sGRG, dadosFiscais.sGNF, "N", 0, 0)
                    End If
                End If
            End If
        Catch Ex As Exception
            MessageBox.Show(Me, Ex.Message & vbCrLf & sCOO, "Erro FinalizaCupom", MessageBoxButtons.OK, MessageBoxIcon.Error)
            bRetorno = False
        End Try

        Return bRetorno
    End Function

    ''' <summary>
    ''' Returns True when the user declines, because bRetorno starts True and only Leiturax or an
    ''' exception changes it.
    ''' </summary>
    Private Function ImprimeLeituraX(ByVal sTipoImp As String, sNroTerminal As String) As Boolean
        Dim bRetorno As Boolean = True
        Try
            If MessageBox.Show(Me, "Efetua Leitura 'X' ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                bRetorno = Leiturax(sTipoImp, sNroTerminal)
            End If
        Catch Ex As Exception
            MessageBox.Show(Me, Ex.Message, "Erro ImprimeLeituraX", MessageBoxButtons.OK, MessageBoxIcon.Error)
            bRetorno = False
        End Try
        Return bRetorno
    End Function

    ''' <summary>
    ''' Runs the full Z-reduction sequence. The result stays True when the user declines a prompt,
    ''' the time or authorization check fails, or the pre-reduction capture fails. Only ReducaoZ's
    ''' own result or an exception sets it to False.
    ''' </summary>
    Private Function ImprimeReducaoZ(ByVal sTipoImp As String, sNroTerminal As String) As Boolean
        Dim bRetorno As Boolean = True

        Dim sHorario As New String("".ToArray)
        Dim sMsg As New String("".ToArray)
        Dim dtEcf As DataTable
        Dim bExecutaReducao As Boolean = False
        Dim dtMovto As Date = Nothing

        Try
            ' The movement date comes from the company's billing date, not the clock; it is shown
            ' in the second confirmation and passed to ReducaoZ.
            dtMovto = drEmpresa("DTA_FATURAMENTO")
            If MessageBox.Show(Me, "Efetua Redução 'Z' ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                If MessageBox.Show(Me, "Confirma Redução 'Z' de " & _oData.DToC(dtMovto) & " ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                    ' Defaults to "18:00:00" unless Configuracao replaces it with the setting
                    ' stored for this terminal and store.
                    sHorario = "18:00:00"
                    ProPublicas.Configuracao(Me, "CHECK-OUT", "HORARIO REDUCAO Z", sHorario, 2, _drCaixa("COD_TERMINAL").ToString, sCodLoja, 0, "RW")
                    ' This is an ordinal string comparison, so it is correct only while both sides
                    ' use the same zero-padded 24-hour form, e.g. "09:30:00" < "18:00:00" takes
                    ' the early branch.
                    If Me._oData.DToHS(Date.Now) >= sHorario Then
                        bExecutaReducao = True
                    ElseIf (Me._oData.DToHS(Date.Now) < sHorario) AndAlso MessageBox.Show(Me, "Horário Para Redução 'Z' Inferior ao Configurado, esta Operação" & vbNewLine & "Irá Bloquear Novas Vendas HOJE, Confirma Mesmo Assim ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                        ' An early reduction needs an extra confirmation plus a successful
                        ' Autoriza(343, True) check; without them nothing is sent to the printer.
                        If Autoriza(343, True) Then
                            bExecutaReducao = True
                        End If
                    End If

                    If bExecutaReducao Then
                        ' The snapshot must be taken before ReducaoZ because AlimentaDadosEcf
                        ' receives it afterwards; a failed capture cancels the reduction.
                        bExecutaReducao = AlimentaDadosEcfAntes(sTipoImp, dtEcf)
                        ExibirMensagemErro("")
                    End If

                    If bExecutaReducao Then
                        sHorario = String.Empty
                        ' The reduction is sent with the current time, not the configured
                        ' threshold.
                        sHorario = _oData.DToHS(Date.Now)
                        bRetorno = ReducaoZ(sTipoImp, _oData.DToS(dtMovto), sHorario, sNroTerminal)
                        ExibirMensagemErro("")
                        If bRetorno Then
                            ' Database recording happens only after the printer reports success,
                            ' and its own failures do not change bRetorno.
                            AlimentaDadosEcf(sTipoImp, dtEcf)
                            ExibirMensagemErro("")
                            If _bPaf Then
                                ' The PAF step receives a pipe-separated command name followed by
                                ' semicolon-terminated arguments, e.g.
                                ' "FECHAMENTOTERMINAL|tipo;terminal;".
                                GeraPaf.ClassFuncoes.Executar(Me, "FECHAMENTOTERMINAL|" & sTipoImp & ";" & sNroTerminal & ";")
                            End If
                        End If
                    End If
                End If
            End If
        Catch Ex As Exception
            MessageBox.Show(Me, Ex.Message, "Erro ImprimeReducaoZ", MessageBoxButtons.OK, MessageBoxIcon.Error)
            bRetorno = False
        End Try

        Return bRetorno
    End Function

    ''' <summary>
    ''' Returns the column named by TpOrder from the first row of SelectNumVendaWithTerminal's
    ''' result. It returns an empty string when there are no rows, the read fails or an exception
    ''' occurs. It uses its own command object rather than _oComando and appends to _sbLog without
    ''' clearing it, so its trace ends up in the caller's log.
    ''' </summary>
    Private Function PegaNumVda(sTerminal As String, sdtMov As String, bFinal As Boolean, TpOrder As String) As String
        Dim sRetorno As String = String.Empty

        Dim dtVendas As New DataTable
        Dim oAuxCon As New ADOSeven.GenericSql
        Dim del_oComando As New GenericCommand

        Try
            del_oComando.Connection = GenericCommand.GenericConnection

            _sbLog.AppendLine("   >> PegaNumVda(" & sTerminal & ", " & sdtMov & ", " & bFinal.ToString & ", " & TpOrder & ")")
            del_oComando.CommandText = SelectNumVendaWithTerminal(sTerminal, sdtMov, sCodLoja, bFinal, TpOrder)

            _sbLog.AppendLine("      Comando:" & vbCrLf & del_oComando.CommandText)
            If oAuxCon.GenericReadSql(dtVendas, del_oComando, "TB_VENDAS", Nothing, True) Then
                If dtVendas.Rows.Count > 0 Then
                    ' The query must return a column named exactly as TpOrder, or this line throws
                    ' and the catch returns an empty string.
                    sRetorno = dtVendas.Rows(0).Item(TpOrder)
                End If
            End If
            _sbLog.AppendLine("   << PegaNumVda:" & vbTab & sRetorno)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro PegaNumVda", MessageBoxButtons.OK, MessageBoxIcon.Error)
            sRetorno = String.Empty
        End Try

        Return sRetorno

    End Function

    ''' <summary>
    ''' Withdraws or supplies cash on the fiscal printer and records the returned counters. The
    ''' result is False unless the printer connects and ImpressoraFiscal.Fiscal.Sangria reports
    ''' success.
    ''' </summary>
    Private Function SangriaEcf(stipoImp As String, sValor As String, bSaida As Boolean, sMeioPgt As String) As Boolean
        Dim bRetorno As Boolean

        Dim sMsg As New String("".ToArray)
        Dim sErro As New String("".ToArray)
        Dim bconexao As Boolean
        Dim DadosFiscais As New DadosCupom

        Try
            bRetorno = False
            bconexao = ImpressoraFiscal.Fiscal.VerificaImpressora(stipoImp)
            ' The printer library's error text is read right after the check, and a generic
            ' message stands in when it is empty.
            sErro = ImpressoraFiscal.Fiscal._sbErro.ToString
            If bconexao = False Then
                If sErro = String.Empty Then
                    sErro = "Impressora Não Responde"
                End If
                MessageBox.Show(Me, sErro, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
                ' Exit Try skips the later error display, so the message is not shown twice, and
                ' leaves the result False.
                Exit Try
            End If

            If bconexao Then
                ' Maps the payment-method code to the label sent to the printer, e.g. "10" becomes
                ' "PRAZO"; an unmapped code leaves the label empty.
                Select Case sMeioPgt
                    Case "1"
                        sMsg = "DINHEIRO"
                    Case "6"
                        sMsg = "TEF"
                    Case "2"
                        sMsg = "CHEQUE"
                    Case "3"
                        sMsg = "CARTAO"
                    Case "4", "10", "9"
                        sMsg = "PRAZO"
                    Case "5"
                        sMsg = "OUTROS"
                End Select

                ' The drawer is opened before the withdrawal is sent, whatever its outcome.
                ImpressoraFiscal.Fiscal.AbrirGaveta(stipoImp, "")
                bRetorno = ImpressoraFiscal.Fiscal.Sangria(stipoImp, _drCaixa("COD_TERMINAL").ToString, sValor, bSaida, DadosFiscais, sErro, sMsg)

                ' A "CN" record is written whenever the printer returned a COO, even if Sangria
                ' reported failure. A non-numeric sValor makes Convert.ToDecimal throw into the
                ' catch below.
                If DadosFiscais.sCOO IsNot Nothing AndAlso DadosFiscais.sCOO <> String.Empty Then
                    FuncoesClass.GravaCupom(sCodLoja, _drCaixa("COD_TERMINAL").ToString, _oData.DToST(Date.Now, False), "CN", sMsg, "SANGRIA", _oData.DToST(Date.Now, False), DadosFiscais.sCOO, DadosFiscais.sCCF, DadosFiscais.sCDC, DadosFiscais.sGRG, DadosFiscais.sGNF, "N", 0, Convert.ToDecimal(sValor))
                End If

                FechaShow(_oMsg)
                ExibirMensagemErro("")
            End If

            ' Errors that ImpressoraFiscal.Fiscal.Sangria wrote into sErro are shown here, after
            ' the progress window is closed.
            If sErro <> String.Empty Then
                MessageBox.Show(Me, sErro, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro SangriaEcf", MessageBoxButtons.OK, MessageBoxIcon.Error)
            bRetorno = False
        End Try

        FechaShow(_oMsg)
        Return bRetorno
    End Function

    ''' <summary>
    ''' Returns False only when the ECF query for this store and date yields two or more rows. No
    ''' rows, one row, or a failed read all leave it True. Exceptions are rethrown with a prefixed
    ''' message.
    ''' </summary>
    Private Function VerificaPrimeiro(sDtFatat As String) As Boolean
        Dim bRetorno As Boolean

        Dim del_oComando As New GenericCommand
        Dim oAux As New ADOSeven.GenericSql
        Dim dtAux As New DataTable

        Try
            bRetorno = True
            del_oComando.Connection = GenericCommand.GenericConnection
            del_oComando.CommandText = GeraPaf.ClassComando.ECF(sCodLoja, sDtFatat)
            If oAux.GenericReadSql(dtAux, del_oComando, "ECF", Nothing, True) Then
                If dtAux.Rows.Count > 0 Then
                    bRetorno = dtAux.Rows.Count = 1
                End If
            End If
        Catch ex As Exception
            Throw New Exception("Erro VerificaPrimeiro" & vbNewLine & ex.Message)
        End Try

        Return bRetorno
    End Function

    ''' <summary>
    ''' Checks the serial number stored on _strTerminal against the printer through
    ''' ValidaNumerodeSerie, using the terminal's type and id. The progress window is closed before
    ''' any exception is wrapped and rethrown.
    ''' </summary>
    Private Function Verificaserie(sNumero As String) As Boolean
        Dim bRetorno As Boolean
        Dim sValor As New String("".ToArray)
        Dim sMVLR As String = String.Empty

        bRetorno = False

        Try
            IniciaShow(_oMsg, "Aguarde Verificando Ecf...", Me, 0, False)
            sValor = _strTerminal.sNroSerie

            bRetorno = ValidaNumerodeSerie(Me._strTerminal.sTipo, Me._strTerminal.sTerminal, sValor)

            FechaShow(_oMsg)
            ExibirMensagemErro("")
        Catch ex As Exception
            FechaShow(_oMsg)
            Throw New Exception("Erro VerificaSerie" & vbNewLine & ex.Message)
        End Try
        FechaShow(_oMsg)

        Return bRetorno
    End Function

End Class
