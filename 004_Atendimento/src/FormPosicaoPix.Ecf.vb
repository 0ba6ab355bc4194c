' Runs fiscal printer (ECF) operations for the cash position form: X reading, Z reduction, coupon
' cancellation, cash withdrawal, and checks on the ECF record and serial number. A Z reduction
' runs in a fixed order: ImprimeReducaoZ gets two confirmations and a time check,
' AlimentaDadosEcfAntes captures the pre-reduction data, ReducaoZ runs, and AlimentaDadosEcf
' stores the post-reduction totals together with the captured data. Every method shares form
' state: the _sbLog builder (flushed by GravaLog per terminal), the _oMsg progress window, the
' _oComando command, and the _drTerminal/_drCaixa rows that supply the terminal code.
Imports Auxiliares
Imports Auxiliares.Auxiliar
Imports Auxiliares.Publicas
Imports Almevik
Imports Almevik.ProPublicas
Imports Almevik.ClassEstrutura
Imports ImpressoraFiscal.Fiscal
Imports Conexao
Imports Conexao.ADOSeven

Partial Public Class FormPosicaoPix
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds one TB_ECF record and one TB_DADOS_ECF record per tax row from the post-Z data and
    ''' sends them all in a single non-query. Any exception is appended to _sbLog without clearing
    ''' it, so the error is logged after whatever lines were already collected, and the progress
    ''' window is closed in every case.
    ''' </summary>
    Private Sub AlimentaDadosEcf(ByVal sImp As String, ByVal dtEcfAntes As DataTable)
        Dim dtEcf As New DataTable
        Dim dtDadosEcf As New DataTable
        Dim strEcf As TB_ECF
        Dim strDadosEcf As TB_DADOS_ECF

        Try
            _oMsg = New FrmShowAlert
            _oMsg.lblMSG.Text = "Alimentando Dados Ecf..."
            _oMsg.Show(Me)
            _oMsg.Refresh()
            _oMsg.lblMSG.Refresh()

            _sbLog.Clear()
            _sbLog.AppendLine(">> FormPosicao.AlimentaDadosEcf")
            _sbLog.AppendLine("   Terminal" & vbTab & _drTerminal("COD_TERMINAL").ToString)
            _sbLog.Append("   DadosReducaoZ")
            GravaLog(sImp, _sbLog, _drTerminal("COD_TERMINAL").ToString)

            ' DadosReducaoZ receives the two empty tables and the terminal code, and everything
            ' below reads dtEcf (summary) and dtDadosEcf (per-tax rows) from what it left in them.
            DadosReducaoZ(sImp, dtDadosEcf, dtEcf, CStr(_drTerminal("COD_TERMINAL")))

            _sbLog.Clear()
            _sbLog.AppendLine("   >> dtEcf_PosZ" & vbTab & If(dtEcf IsNot Nothing AndAlso dtEcf.Rows.Count > 0, dtEcf.Rows.Count.ToString, "Sem Dados"))

            ' Pre-Z data is merged only when both tables have rows; with either one empty, dtEcf
            ' is used as read after the reduction.
            If dtEcf IsNot Nothing AndAlso dtEcfAntes IsNot Nothing AndAlso dtEcf.Rows.Count > 0 AndAlso dtEcfAntes.Rows.Count > 0 Then
                _sbLog.AppendLine("   >> TransfereDadosAntesdaZ")
                TransfereDadosAntesdaZ(dtEcfAntes, dtEcf)
            End If

            ' A blank DTA_ECF in the first row means no usable reduction data, and in that case
            ' nothing is inserted.
            If dtEcf IsNot Nothing AndAlso dtEcf.Rows.Count > 0 AndAlso dtEcf.Rows(0)("DTA_ECF").ToString.Trim <> String.Empty Then
                _sbLog.AppendLine("   DTA_ECF" & vbTab & dtEcf.Rows(0)("DTA_ECF").ToString.Trim)

                With dtEcf.Rows(0)
                    strEcf.sCOD_LOJA = sCodLoja
                    strEcf.sNRO_TERMINAL = CStr(_drTerminal("COD_TERMINAL"))
                    strEcf.sDTA_ECF = CStr(.Item("DTA_ECF"))
                    strEcf.sDTA_REDUCAO = .Item("DTA_REDUCAO").ToString.Trim
                    strEcf.sCOO_REDUCAOZ = objSTR.PadL(.Item("COO_REDUCAOZ").ToString.Trim, 6, " "c).Trim
                    ' PegaNumVda appends its own trace to _sbLog, so its query and result appear
                    ' inside this method's log block written further down.
                    strEcf.sNRO_VENDA_INICIAL = PegaNumVda(CStr(_drTerminal("COD_TERMINAL")), strEcf.sDTA_ECF, False, "NRO_VENDA")
                    strEcf.sNRO_VENDA_FINAL = PegaNumVda(CStr(_drTerminal("COD_TERMINAL")), strEcf.sDTA_ECF, True, "NRO_VENDA")
                    strEcf.sCOO_INICIAL = .Item("COO_INICIAL").ToString.Trim
                    strEcf.sCOO_FINAL = .Item("COO_FINAL").ToString.Trim
                    ' When NullOrEmptyOrPositiveVal flags the printer's COO, the value is replaced
                    ' by the first (bFinal False) or last (bFinal True) COO recorded in the sales
                    ' table for this terminal and date.
                    If NullOrEmptyOrPositiveVal(strEcf.sCOO_INICIAL) Then
                        strEcf.sCOO_INICIAL = PegaNumVda(CStr(_drTerminal("COD_TERMINAL")), strEcf.sDTA_ECF, False, "COO")
                    End If
                    If NullOrEmptyOrPositiveVal(strEcf.sCOO_FINAL) Then
                        strEcf.sCOO_FINAL = PegaNumVda(CStr(_drTerminal("COD_TERMINAL")), strEcf.sDTA_ECF, True, "COO")
                    End If
                    ' Strings.Right keeps at most the last six characters (1234567 becomes
                    ' 234567), and PadL is then called with "0" and width 6, so both COO fields
                    ' are six characters long.
                    strEcf.sCOO_INICIAL = objSTR.PadL(Strings.Right(strEcf.sCOO_INICIAL.Trim, 6), 6, "0"c)
                    strEcf.sCOO_FINAL = objSTR.PadL(Strings.Right(strEcf.sCOO_FINAL.Trim, 6), 6, "0"c)
                    strEcf.sCCF_INICIAL = .Item("CCF_INICIAL").ToString.Trim
                    strEcf.sCCF_FINAL = .Item("CCF_FINAL").ToString.Trim
                    ' CCF gets the same fallback to the sales table as COO, but it is not cut to
                    ' its last six characters before padding.
                    If NullOrEmptyOrPositiveVal(strEcf.sCCF_INICIAL) Then
                        strEcf.sCCF_INICIAL = PegaNumVda(CStr(_drTerminal("COD_TERMINAL")), strEcf.sDTA_ECF, False, "CCF")
                    End If
                    If NullOrEmptyOrPositiveVal(strEcf.sCCF_FINAL) Then
                        strEcf.sCCF_FINAL = PegaNumVda(CStr(_drTerminal("COD_TERMINAL")), strEcf.sDTA_ECF, True, "CCF")
                    End If
                    strEcf.sCCF_INICIAL = objSTR.PadL(strEcf.sCCF_INICIAL, 6, "0"c)
                    strEcf.sCCF_FINAL = objSTR.PadL(strEcf.sCCF_FINAL, 6, "0"c)
                    strEcf.sNRO_REDUCAOZ = objSTR.PadL(.Item("NRO_REDUCAOZ").ToString.Trim, 6, " "c).Trim
                    strEcf.sNRO_REINICIO = objSTR.PadL(.Item("NRO_REINICIO").ToString.Trim, 6, " "c).Trim
                    strEcf.sNRO_SERIE = objSTR.PadL(.Item("NRO_SERIE").ToString.Trim, 30, " "c).Trim
                    strEcf.sNRO_FABRICACAO = objSTR.PadL(.Item("NRO_SERIE").ToString.Trim, 50, " "c).Trim
                    ' CDec throws on DBNull or non-numeric cells, which sends control to the Catch
                    ' block before any SQL is run.
                    strEcf.dNRO_GTFINAL = CDec(.Item("NRO_GTFINAL"))
                    strEcf.dNRO_GTINICIAL = CDec(.Item("NRO_GTINICIAL"))
                    strEcf.dQTD_CANCELADO = CDec(.Item("QTD_CANCELADO"))
                    strEcf.dVLR_ACRESCIMO = CDec(.Item("VLR_ACRESCIMO"))
                    ' Gross value is derived from the grand-total counters rather than read from a
                    ' column, e.g. GT final 15000.00 minus GT inicial 12000.00 gives 3000.00.
                    strEcf.dVLR_BRUTO = strEcf.dNRO_GTFINAL - strEcf.dNRO_GTINICIAL
                    strEcf.dVLR_CANCELAMENTO = CDec(.Item("VLR_CANCELAMENTO"))
                    strEcf.dVLR_DESCONTO = CDec(.Item("VLR_DESCONTO"))
                    strEcf.dVLR_NAO_FISCAL = CDec(.Item("VLR_NAO_FISCAL"))
                End With

                _oComando.CommandText = StringConexao.InsertEcf(strEcf)

                If dtDadosEcf.Rows.Count > 0 Then
                    _sbLog.AppendLine("   DadosECF")
                    For i As Integer = 0 To dtDadosEcf.Rows.Count - 1
                        With dtDadosEcf.Rows(i)
                            strDadosEcf.sCOD_LOJA = sCodLoja
                            ' Each detail row takes its date, terminal and serial from the header
                            ' record, which ties it to the ECF row inserted in the same command.
                            strDadosEcf.sDTA_ECF = strEcf.sDTA_ECF
                            strDadosEcf.sNRO_TERMINAL = strEcf.sNRO_TERMINAL
                            strDadosEcf.sNRO_SERIE = strEcf.sNRO_SERIE
                            strDadosEcf.sCOD_TRIBUTADO = .Item("COD_TRIBUTADO").ToString.Trim
                            strDadosEcf.dPER_TRIBUTACAO = CDec(.Item("PER_TRIBUTACAO"))
                            ' ICMS is computed here, e.g. 18 percent on a sale of 250.00 gives 18
                            ' * 250 / 100 = 45.00, and it is formatted to iCasasVlr decimal places
                            ' before conversion.
                            strDadosEcf.dVLR_ICMS = CDec(objAUX.FormatDec(CStr(.Item("PER_TRIBUTACAO") * .Item("VLR_VENDA") / 100), iCasasVlr, True))
                            strDadosEcf.dVLR_VENDA = CDec(.Item("VLR_VENDA"))
                        End With
                        _oComando.CommandText &= StringConexao.InsertDadosEcf(strDadosEcf)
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
            MessageBox.Show(Me, ex.Message, "Erro AlimentaDadosEcf", MessageBoxButtons.OK, MessageBoxIcon.Hand)
        Finally
            FechaShow(_oMsg)
        End Try
    End Sub

    ''' <summary>
    ''' Captures the printer data before the Z reduction into the caller's dtEcf (ByRef) and returns
    ''' DadosAntesReducaoZ's result. The result stays False if an exception happens before that call
    ''' returns.
    ''' </summary>
    Private Function AlimentaDadosEcfAntes(ByVal sImp As String, ByRef dtEcf As DataTable) As Boolean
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
            _sbLog.AppendLine("   dtEcf_Antes" & vbTab & If(dtEcf Is Nothing OrElse dtEcf.Rows.Count <= 0, "Sem Dados", dtEcf.Rows.Count.ToString))
            _sbLog.AppendLine("<< FormPosicao.AlimentaDadosEcfAntes: " & bRetorno.ToString)
            GravaLog(sImp, _sbLog, _drTerminal("COD_TERMINAL").ToString)

        Catch ex As Exception
            ' The builder is cleared here, unlike in AlimentaDadosEcf, so the logged block holds
            ' only the error line.
            _sbLog.Clear()
            _sbLog.AppendLine("   Erro AlimentaDadosEcfAntes: " & vbTab & ex.Message)
            GravaLog(sImp, _sbLog, _drTerminal("COD_TERMINAL").ToString)
            MessageBox.Show(Me, ex.Message, "Erro AlimentaDadosEcfAntes", MessageBoxButtons.OK, MessageBoxIcon.Hand)
        Finally
            FechaShow(_oMsg)
        End Try

        Return bRetorno
    End Function

    ''' <summary>
    ''' Cancels the open coupon on the printer. Under PAF, when the printer returned a COO, it also
    ''' records the cancellation as an "NC" coupon. A non-numeric counter makes CInt throw, and the
    ''' method then returns False.
    ''' </summary>
    Private Function CancelaCupom(ByVal sTipoImp As String) As Boolean
        Dim bRetorno As Boolean
        Dim sMsg As String = String.Empty
        Dim strCupom As DadosCupom

        Try
            bRetorno = ImpressoraFiscal.Fiscal.CancelaCupom(sTipoImp, _drCaixa("COD_TERMINAL").ToString, sMsg, strCupom, "")

            If bRetorno AndAlso _bPaf AndAlso strCupom.sCOO IsNot Nothing AndAlso strCupom.sCOO <> String.Empty Then
                FuncoesClass.GravaCupom(sCodLoja, _drCaixa("COD_TERMINAL").ToString, _oData.DToST(Now, False), "NC", sCancelamento, String.Empty, _oData.DToST(Now, False), CInt(strCupom.sCOO), CInt(strCupom.sCCF), CInt(strCupom.sCDC), CInt(strCupom.sGRG), CInt(strCupom.sGNF), "N", 0, 0)
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message & vbCrLf & sMsg, "Erro FinalizaCupom", MessageBoxButtons.OK, MessageBoxIcon.Hand)
            bRetorno = False
        End Try

        Return bRetorno
    End Function

    ''' <summary>
    ''' Returns True without printing when the user declines; No is the default button. It returns
    ''' False only when Leiturax fails or throws.
    ''' </summary>
    Private Function ImprimeLeituraX(ByVal sTipoImp As String, ByVal sNroTerminal As String) As Boolean
        Dim bRetorno As Boolean = True

        Try
            If MessageBox.Show(Me, "Efetua Leitura 'X' ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                bRetorno = Leiturax(sTipoImp, sNroTerminal)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ImprimeLeituraX", MessageBoxButtons.OK, MessageBoxIcon.Hand)
            bRetorno = False
        End Try

        Return bRetorno
    End Function

    ''' <summary>
    ''' Returns True when the user cancels at any prompt, so False means only that ReducaoZ failed
    ''' or an exception occurred.
    ''' </summary>
    Private Function ImprimeReducaoZ(ByVal sTipoImp As String, ByVal sNroTerminal As String) As Boolean
        Dim bRetorno As Boolean
        Dim sHora As New String(String.Empty)
        Dim dtEcfAntes As DataTable = Nothing
        Dim bContinua As Boolean = False
        Dim dtFaturamento As Date

        bRetorno = True

        Try
            ' The billing date comes from the company row; it is shown in the second confirmation
            ' and passed to ReducaoZ, so the reduction is tied to that date rather than to the
            ' clock.
            dtFaturamento = CDate(drEmpresa("DTA_FATURAMENTO"))

            If MessageBox.Show(Me, "Efetua Redução 'Z' ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes AndAlso
               MessageBox.Show(Me, "Confirma Redução 'Z' de " & _oData.DToC(dtFaturamento) & " ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then

                ' 18:00:00 is the starting value passed to Configuracao for this station's
                ' "HORARIO REDUCAO Z" setting, which is then compared below.
                sHora = "18:00:00"
                Configuracao(Me, "CHECK-OUT", "HORARIO REDUCAO Z", sHora, ProPublicas.ConfiguracaoEnum.Estacao, _drCaixa("COD_TERMINAL").ToString, sCodLoja, Auxiliar.TipoConexao.Local, "RW")

                ' Times are compared as HH:mm:ss strings, e.g. 17:30:00 < 18:00:00 counts as
                ' early. An early reduction needs an extra confirmation and Autoriza(343) to pass.
                If _oData.DToHS(Now) >= sHora OrElse
                   (_oData.DToHS(Now) < sHora AndAlso
                    MessageBox.Show(Me, "Horário Para Redução 'Z' Inferior ao Configurado, esta Operação" & vbCrLf & "Irá Bloquear Novas Vendas HOJE, Confirma Mesmo Assim ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes AndAlso
                    Autoriza(343, True)) Then
                    bContinua = True
                End If

                If bContinua Then
                    ' The pre-Z snapshot must be taken before ReducaoZ, and a False result here
                    ' stops the reduction from running.
                    bContinua = AlimentaDadosEcfAntes(sTipoImp, dtEcfAntes)
                    ExibirMensagemErro("")
                End If

                If bContinua Then
                    sHora = String.Empty
                    ' The reduction is stamped with the current time, not the configured one.
                    sHora = _oData.DToHS(Now)
                    bRetorno = ReducaoZ(sTipoImp, _oData.DToS(dtFaturamento), sHora, sNroTerminal)
                    ExibirMensagemErro("")

                    If bRetorno Then
                        ' Post-Z data is stored only after a successful reduction, with the
                        ' snapshot captured earlier passed along for merging.
                        AlimentaDadosEcf(sTipoImp, dtEcfAntes)
                        ExibirMensagemErro("")

                        If _bPaf Then
                            GeraPaf.ClassFuncoes.Executar(Me, "FECHAMENTOTERMINAL|" & sTipoImp & ";" & sNroTerminal & ";")
                        End If
                    End If
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ImprimeReducaoZ", MessageBoxButtons.OK, MessageBoxIcon.Hand)
            bRetorno = False
        End Try

        Return bRetorno
    End Function

    ''' <summary>
    ''' Returns the first or last value of column TpOrder (NRO_VENDA, COO or CCF) among this store's
    ''' sales for the terminal and date. It returns an empty string when no row matches or on error.
    ''' It uses its own command and SQL objects so that _oComando is left untouched.
    ''' </summary>
    Private Function PegaNumVda(ByVal sTerminal As String, ByVal sdtMov As String, ByVal bFinal As Boolean, ByVal TpOrder As String) As String
        Dim sRetorno As String
        Dim dt As New DataTable
        Dim oAdo As New ADOSeven.GenericSql
        Dim oComando As New GenericCommand

        sRetorno = String.Empty

        Try
            oComando.Connection = GenericCommand.GenericConnection

            _sbLog.AppendLine("   >> PegaNumVda(" & sTerminal & ", " & sdtMov & ", " & bFinal.ToString & ", " & TpOrder & ")")

            oComando.CommandText = StringConexao.SelectNumVendaWithTerminal(sTerminal, sdtMov, sCodLoja, bFinal, TpOrder)

            _sbLog.AppendLine("      Comando:" & vbCrLf & oComando.CommandText)

            If oAdo.GenericReadSql(dt, oComando, "TB_VENDAS", Nothing, True) AndAlso dt.Rows.Count > 0 Then
                ' The same TpOrder name selects the ordering in the query and the column read from
                ' the first row, so both must name the same column.
                sRetorno = CStr(dt.Rows(0)(TpOrder))
            End If

            _sbLog.AppendLine("   << PegaNumVda:" & vbTab & sRetorno)

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro PegaNumVda", MessageBoxButtons.OK, MessageBoxIcon.Hand)
            sRetorno = String.Empty
        End Try

        Return sRetorno
    End Function

    ''' <summary>
    ''' Opens the drawer and prints a withdrawal or supply (bSaida) of sValor for the given payment
    ''' code. It records the resulting non-fiscal coupon and returns the printer call's result.
    ''' </summary>
    Private Function SangriaEcf(ByVal stipoImp As String, ByVal sValor As String, ByVal bSaida As Boolean, ByVal sMeioPgt As String) As Boolean
        Dim bRetorno As Boolean
        Dim sMeio As New String(String.Empty)
        Dim sErro As New String(String.Empty)
        Dim bImpressora As Boolean
        Dim strCupom As DadosCupom

        Try
            bRetorno = False

            bImpressora = VerificaImpressora(stipoImp)
            ' sErro starts with any text VerificaImpressora left in _sbErro. A printer that does
            ' not respond and left no text gets a generic message, and the method returns False.
            sErro = _sbErro.ToString

            If Not bImpressora Then
                If sErro = String.Empty Then
                    sErro = "Impressora Não Responde"
                End If
            End If

            If bImpressora Then
                ' Payment codes map to printer labels: 4, 9 and 10 all become PRAZO, and any code
                ' not listed leaves sMeio empty.
                Select Case sMeioPgt
                    Case 1
                        sMeio = "DINHEIRO"
                    Case 6
                        sMeio = "TEF"
                    Case 2
                        sMeio = "CHEQUE"
                    Case 3
                        sMeio = "CARTAO"
                    Case 4, 10, 9
                        sMeio = "PRAZO"
                    Case 5
                        sMeio = "OUTROS"
                    Case 12
                        sMeio = "PIX"
                End Select

                AbrirGaveta(stipoImp, "")

                bRetorno = ImpressoraFiscal.Fiscal.Sangria(stipoImp, _drCaixa("COD_TERMINAL").ToString, sValor, bSaida, strCupom, sErro, sMeio)

                ' The coupon is recorded as "CN" whenever a COO came back, whether or not Sangria
                ' returned True. Convert.ToDecimal parses sValor with the current culture.
                If strCupom.sCOO IsNot Nothing AndAlso strCupom.sCOO <> String.Empty Then
                    FuncoesClass.GravaCupom(sCodLoja, _drCaixa("COD_TERMINAL").ToString, _oData.DToST(Now, False), "CN", sMeio, "SANGRIA", _oData.DToST(Now, False), CInt(strCupom.sCOO), CInt(strCupom.sCCF), CInt(strCupom.sCDC), CInt(strCupom.sGRG), CInt(strCupom.sGNF), "N", 0, Convert.ToDecimal(sValor))
                End If

                FechaShow(_oMsg)
                ExibirMensagemErro("")
            End If

            ' Any message from the printer check or the Sangria call is shown here, even when the
            ' operation succeeded.
            If sErro <> String.Empty Then
                MessageBox.Show(Me, sErro, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Hand)
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro SangriaEcf", MessageBoxButtons.OK, MessageBoxIcon.Hand)
            bRetorno = False
        End Try

        FechaShow(_oMsg)
        Return bRetorno
    End Function

    ''' <summary>
    ''' Reads the ECF rows for the store and billing date. It returns True when there are none or
    ''' exactly one, and False when there are two or more. Errors are rethrown with the method name
    ''' prepended.
    ''' </summary>
    Private Function VerificaPrimeiro(ByVal sDtFatat As String) As Boolean
        Dim bRetorno As Boolean
        Dim oComando As New GenericCommand
        Dim oAdo As New ADOSeven.GenericSql
        Dim dt As New DataTable

        Try
            bRetorno = True
            oComando.Connection = GenericCommand.GenericConnection
            oComando.CommandText = CStr(GeraPaf.ClassComando.ECF(sCodLoja, sDtFatat))

            If oAdo.GenericReadSql(dt, oComando, "ECF", Nothing, True) AndAlso dt.Rows.Count > 0 Then
                bRetorno = (dt.Rows.Count = 1)
            End If

        Catch ex As Exception
            Throw New Exception("Erro VerificaPrimeiro" & vbCrLf & ex.Message)
        End Try

        Return bRetorno
    End Function

    ''' <summary>
    ''' Validates the serial number kept in _strTerminal for the terminal's printer type and
    ''' rethrows any failure with the method name prepended. The progress window is closed on both
    ''' the success and the error path.
    ''' </summary>
    Private Function Verificaserie(ByVal sNumero As String) As Boolean
        Dim bRetorno As Boolean
        Dim sSerie As New String(String.Empty)

        bRetorno = False

        Try
            IniciaShow(_oMsg, "Aguarde Verificando Ecf...", Me, 0, False)
            sSerie = _strTerminal.sNroSerie
            bRetorno = ValidaNumerodeSerie(_strTerminal.sTipo, _strTerminal.sTerminal, sSerie)
            FechaShow(_oMsg)
            ExibirMensagemErro("")
        Catch ex As Exception
            FechaShow(_oMsg)
            Throw New Exception("Erro VerificaSerie" & vbCrLf & ex.Message)
        End Try

        FechaShow(_oMsg)
        Return bRetorno
    End Function

End Class
