' Checks the terminal typed on the position form against its configured fiscal device, computes
' cash-register balances, and runs a PAF maintenance read over sales. VerificaTerminal works from
' the terminal row _drTerminal. It looks for the ECF file named after the store and terminal codes
' and fills _strTerminal. Then, depending on _bEcf, _bFechado and COD_IMPRESSORA_FISCAL, it checks
' the ECF printer, the SAT or the homologation SAT, and reports any failure text through sMsg.
' VerificaValor derives one payment-form balance from the _drCaixa row. VerificaVenda reads the
' PAF MANUTENCAO setting, reads sales and their items, and then blanks the setting.
Imports System.IO
Imports System.Data.OleDb
Imports Conexao
Imports Conexao.ADOSeven
Imports Almevik
Imports ImpressoraFiscal.Fiscal
Imports Auxiliares
Imports Auxiliares.FuncoesClass
Imports GeraPaf
Imports ClassSAT.SAT
Imports ImpressoraFiscal.Nfce
Imports Microsoft.Reporting.WinForms
Imports Conexao.GenericCommand

Partial Public Class FormPosicao
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns True only when a branch below explicitly sets bRet, so every unmatched path returns
    ''' False. If _drTerminal is Nothing or the terminal box is empty, it returns False and leaves
    ''' sMsg untouched. sMsg is ByRef so the caller can show the reason.
    ''' </summary>
    Private Function VerificaTerminal(ByRef sMsg As String) As Boolean
        Dim bRet As Boolean
        Dim sTxt As New String("")

        bRet = False

        Try

            ' Exit Try jumps past End Try, running Finally first. The two early failures below
            ' therefore skip the textbox reselection and the _oMsg.Close call.
            If _drTerminal IsNot Nothing Then

                If _drTerminal.Item("COD_IMPRESSORA_FISCAL").ToString.Trim = String.Empty Then
                    sMsg = "Não Há NENHUMA Impressora Configurada Neste Terminal."
                    Exit Try
                End If

                ' In manual (homologation) mode, only a terminal whose printer code is exactly "M"
                ' is accepted.
                If _bManual Then

                    If _drTerminal.Item("COD_IMPRESSORA_FISCAL").ToString.Trim <> "M" Then
                        sMsg = "Esse Não é um Terminal de Homologação."
                        Exit Try
                    End If
                End If

                If Me.TerminalTextBox.Text.Trim <> String.Empty Then

                    ' Clears every field of _strTerminal before filling it again, so nothing from
                    ' a previous terminal survives.
                    _strTerminal = Nothing

                    ' Builds the ECF file path from the current directory plus "ECF", the store
                    ' code left-padded to 4 digits, a dot, and the terminal left-padded to 3
                    ' digits. For example, store 12 and terminal 5 give ECF0012.005 in CurDir.
                    sTxt = CurDir() : objAUX.AjeitaPath(sTxt, "\") : sTxt = sTxt & "ECF" & objSTR.PadL(drEmpresa("COD_LOJA").ToString, 4, "0"c)
                    sTxt = sTxt & "." & objSTR.PadL(Me.TerminalTextBox.Text, 3, "0"c)

                    If File.Exists(sTxt) Then

                        ' Copies the terminal's printer settings into _strTerminal so that
                        ' ArquivoEcf and the checks below work from one structure. QTD_VIAS_CUPOM
                        ' must be numeric, or CInt throws and the Catch reports it.
                        _strTerminal.sTerminal = Me.TerminalTextBox.Text
                        _strTerminal.sImpressora = _drTerminal.Item("DSC_IMPRESSORAS_FISCAL").ToString
                        _strTerminal.iVias = CInt(_drTerminal.Item("QTD_VIAS_CUPOM").ToString)
                        _strTerminal.sTexto = _drTerminal.Item("FLG_ARQUIVO_TEXTO").ToString
                        _strTerminal.sPorta = _drTerminal.Item("IDE_PORTA").ToString
                        _strTerminal.sTipo = _drTerminal.Item("COD_IMPRESSORA_FISCAL").ToString

                        ' When ArquivoEcf returns False, no branch sets bRet, so the method
                        ' returns False with whatever sMsg ArquivoEcf left.
                        If ArquivoEcf(_strTerminal) Then
                            If _bEcf Then

                                ' Writes the RetornaErro tag into the printer's ini section before
                                ' any device call.
                                GravarTagInfoIni_SN(_strTerminal.sTipo, "ECF\RetornarAvisoErro", "RetornaErro")

                                ' The printer itself is queried only if the serial number read
                                ' into sNroSerie passes Verificaserie.
                                If Verificaserie(_strTerminal.sNroSerie) Then
                                    bRet = ImpressoraFiscal.Fiscal.VerificaImpressora(_strTerminal.sTipo)
                                End If

                                ' sMsg always takes the accumulated _sbErro text, even on success,
                                ' so the caller should rely on the return value rather than on an
                                ' empty message.
                                sMsg = _sbErro.ToString

                                VerificaImposto()

                            ElseIf Not _bFechado Then
                                bRet = True
                            Else

                                ' The register is closed and there is no ECF, so the configured
                                ' printer code selects the device check.
                                Select Case _drTerminal.Item("COD_IMPRESSORA_FISCAL").ToString.Trim
                                    Case "0" 'SAT Sat Bematech 2X

                                        Dim impSat As ImpressoraSat
                                        Dim vSat As VendaSat

                                        ' Only terminals typed "S" query the SAT. Any other type
                                        ' takes the _drCaixa path below.
                                        If _drTerminal.Item("FLG_TIPO_TERMINAL").ToString.Trim = "S" Then

                                            vSat = Nothing
                                            impSat = Nothing

                                            ' Shows a waiting alert while the SAT parameters are
                                            ' filled in. FechaShow closes it again before
                                            ' ConsultarSAT is called.
                                            _oMsg = New FrmShowAlert
                                            _oMsg.lblMSG.Text = "Aguardando Resposta [SAT]"
                                            _oMsg.Show(Me)
                                            _oMsg.Refresh()
                                            _oMsg.lblMSG.Refresh()

                                            impSat.sTerminal = _drTerminal("COD_TERMINAL").ToString.Trim
                                            impSat.sPorta = _drTerminal.Item("IDE_PORTA").ToString.Trim
                                            ' Keeps only the first ';'-separated field of
                                            ' DSC_AUXILIAR and re-appends the ';'. For example,
                                            ' "COM3;9600" becomes "COM3;".
                                            impSat.sPortaCfg = objSTR.RetString(_drTerminal.Item("DSC_AUXILIAR").ToString.Trim, ";", 1) & ";"

                                            FechaShow(_oMsg)

                                            bRet = ConsultarSAT(Me, impSat, vSat)

                                            If Not bRet Then
                                                sMsg = "Não Foi Possível Consultar SAT !"
                                            End If

                                            VerificaImposto()

                                        Else

                                            ' Publishes the form and the register's terminal and
                                            ' serial number to shared state before CtgValidade
                                            ' runs for that terminal. The result is True
                                            ' regardless of what CtgValidade finds.
                                            oTela = Me
                                            _sTerminal = CStr(_drCaixa.Item("COD_TERMINAL"))
                                            _sNumSerie = _drCaixa("NRO_SERIE").ToString
                                            CtgValidade(Me, True, _drCaixa.Item("COD_TERMINAL").ToString.Trim)
                                            bRet = True
                                        End If

                                    Case "N"

                                        ' Code "N" needs only a printer description
                                        ' (DSC_IMPRESSORAS_FISCAL). No device is contacted.
                                        If _strTerminal.sImpressora = String.Empty Then
                                            sMsg = "Não Localizado o Tipo da Impressora !"
                                        Else
                                            bRet = True
                                        End If

                                        VerificaImposto()

                                    Case "M" 'SAT Homologação

                                        ' On success any message VerificaSAThomo wrote is
                                        ' discarded. On failure its sMsg is kept for the caller.
                                        bRet = VerificaSAThomo(Me.TerminalTextBox.Text.Trim, sMsg)

                                        If bRet Then
                                            sMsg = String.Empty
                                        End If

                                    Case Else
                                        sMsg = "Não Localizado o Tipo da Impressora !"
                                        bRet = False
                                End Select

                            End If

                        End If

                    Else
                        sMsg = "Não Existe Arquivo ECF para o Terminal " & Me.TerminalTextBox.Text & "!"
                    End If
                End If
            End If

            ' On failure, focus returns to the terminal box with its text selected so the user can
            ' retype it.
            If Not bRet Then
                Me.TerminalTextBox.Select()
                Me.TerminalTextBox.SelectAll()
            End If

            _oMsg.Close()

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro VerificaTerminal", MessageBoxButtons.OK, MessageBoxIcon.Error)
            bRet = False
        Finally
            ' Runs on every exit, including Exit Try, so the alert window is handled even on the
            ' early failures.
            FechaShow(_oMsg)
        End Try

        Return bRet

    End Function

    ''' <summary>
    ''' Returns the balance of one payment form for the label named in sCampo, computed as sales
    ''' plus entries minus withdrawals minus returns from the _drCaixa row. For example, cash sales
    ''' 100.00, entries 20.00, withdrawals 30.00 and returns 5.00 give 85.00. A name not listed in
    ''' the Select returns the Decimal default, 0.
    ''' </summary>
    Private Function VerificaValor(sCampo As String) As Decimal

        Try

            Dim dDinheiroVenda As Decimal
            Dim dChequeVenda As Decimal
            Dim dCartaoVenda As Decimal
            Dim dCartaoOnVenda As Decimal
            Dim dConvenioVenda As Decimal
            Dim dCorrenteVenda As Decimal
            Dim dClienteVenda As Decimal
            Dim dOutrosVenda As Decimal
            Dim dDinheiroEntrada As Decimal
            Dim dChequeEntrada As Decimal
            Dim dCartaoEntrada As Decimal
            Dim dCartaoOnEntrada As Decimal
            Dim dConvenioEntrada As Decimal
            Dim dCorrenteEntrada As Decimal
            Dim dClienteEntrada As Decimal
            Dim dOutrosEntrada As Decimal
            Dim dDinheiroSaida As Decimal
            Dim dChequeSaida As Decimal
            Dim dCartaoSaida As Decimal
            Dim dCartaoOnSaida As Decimal
            Dim dConvenioSaida As Decimal
            Dim dCorrenteSaida As Decimal
            Dim dClienteSaida As Decimal
            Dim dOutrosSaida As Decimal
            Dim dDinheiroDev As Decimal
            Dim dChequeDev As Decimal
            Dim dCartaoDev As Decimal
            Dim dCartaoOnDev As Decimal
            Dim dConvenioDev As Decimal
            Dim dCorrenteDev As Decimal
            Dim dClienteDev As Decimal
            Dim dOutrosDev As Decimal

            ' Each column is converted with CStr, so a DBNull or non-numeric value depends on how
            ' FormatDec treats it. All values are rounded to ProPublicas.iCasasVlr places.
            With _drCaixa
                dDinheiroVenda = objAUX.FormatDec(CStr(.Item("VLR_DINHEIRO_VENDAS")), ProPublicas.iCasasVlr, True)
                dChequeVenda = objAUX.FormatDec(CStr(.Item("VLR_CHEQUE_VENDAS")), ProPublicas.iCasasVlr, True)
                dCartaoVenda = objAUX.FormatDec(CStr(.Item("VLR_CARTAO_VENDAS")), ProPublicas.iCasasVlr, True)
                dCartaoOnVenda = objAUX.FormatDec(CStr(.Item("VLR_CARTAOON_VENDAS")), ProPublicas.iCasasVlr, True)
                dConvenioVenda = objAUX.FormatDec(CStr(.Item("VLR_CONVENIO_VENDAS")), ProPublicas.iCasasVlr, True)
                dCorrenteVenda = objAUX.FormatDec(CStr(.Item("VLR_CORRENTE_VENDAS")), ProPublicas.iCasasVlr, True)
                dClienteVenda = objAUX.FormatDec(CStr(.Item("VLR_CLIENTE_VENDAS")), ProPublicas.iCasasVlr, True)
                dOutrosVenda = objAUX.FormatDec(CStr(.Item("VLR_OUTROS_VENDAS")), ProPublicas.iCasasVlr, True)
                dDinheiroEntrada = objAUX.FormatDec(CStr(.Item("VLR_DINHEIRO_ENTRADA")), ProPublicas.iCasasVlr, True)
                dChequeEntrada = objAUX.FormatDec(CStr(.Item("VLR_CHEQUE_ENTRADA")), ProPublicas.iCasasVlr, True)
                dCartaoEntrada = objAUX.FormatDec(CStr(.Item("VLR_CARTAO_ENTRADA")), ProPublicas.iCasasVlr, True)
                dCartaoOnEntrada = objAUX.FormatDec(CStr(.Item("VLR_CARTAOON_ENTRADA")), ProPublicas.iCasasVlr, True)
                dConvenioEntrada = objAUX.FormatDec(CStr(.Item("VLR_CONVENIO_ENTRADA")), ProPublicas.iCasasVlr, True)
                dCorrenteEntrada = objAUX.FormatDec(CStr(.Item("VLR_CORRENTE_ENTRADA")), ProPublicas.iCasasVlr, True)
                dClienteEntrada = objAUX.FormatDec(CStr(.Item("VLR_CLIENTE_ENTRADA")), ProPublicas.iCasasVlr, True)
                dOutrosEntrada = objAUX.FormatDec(CStr(.Item("VLR_OUTROS_ENTRADA")), ProPublicas.iCasasVlr, True)
                dDinheiroSaida = objAUX.FormatDec(CStr(.Item("VLR_DINHEIRO_SAIDA")), ProPublicas.iCasasVlr, True)
                dChequeSaida = objAUX.FormatDec(CStr(.Item("VLR_CHEQUE_SAIDA")), ProPublicas.iCasasVlr, True)
                dCartaoSaida = objAUX.FormatDec(CStr(.Item("VLR_CARTAO_SAIDA")), ProPublicas.iCasasVlr, True)
                dCartaoOnSaida = objAUX.FormatDec(CStr(.Item("VLR_CARTAOON_SAIDA")), ProPublicas.iCasasVlr, True)
                dConvenioSaida = objAUX.FormatDec(CStr(.Item("VLR_CONVENIO_SAIDA")), ProPublicas.iCasasVlr, True)
                dCorrenteSaida = objAUX.FormatDec(CStr(.Item("VLR_CORRENTE_SAIDA")), ProPublicas.iCasasVlr, True)
                dClienteSaida = objAUX.FormatDec(CStr(.Item("VLR_CLIENTE_SAIDA")), ProPublicas.iCasasVlr, True)
                dOutrosSaida = objAUX.FormatDec(CStr(.Item("VLR_OUTROS_SAIDA")), ProPublicas.iCasasVlr, True)
                dDinheiroDev = objAUX.FormatDec(CStr(.Item("VLR_DINHEIRO_DEVOLUCAO")), ProPublicas.iCasasVlr, True)
                dChequeDev = objAUX.FormatDec(CStr(.Item("VLR_CHEQUE_DEVOLUCAO")), ProPublicas.iCasasVlr, True)
                dCartaoDev = objAUX.FormatDec(CStr(.Item("VLR_CARTAO_DEVOLUCAO")), ProPublicas.iCasasVlr, True)
                dCartaoOnDev = objAUX.FormatDec(CStr(.Item("VLR_CARTAOON_DEVOLUCAO")), ProPublicas.iCasasVlr, True)
                dConvenioDev = objAUX.FormatDec(CStr(.Item("VLR_CONVENIO_DEVOLUCAO")), ProPublicas.iCasasVlr, True)
                dCorrenteDev = objAUX.FormatDec(CStr(.Item("VLR_CORRENTE_DEVOLUCAO")), ProPublicas.iCasasVlr, True)
                dClienteDev = objAUX.FormatDec(CStr(.Item("VLR_CLIENTE_DEVOLUCAO")), ProPublicas.iCasasVlr, True)
                dOutrosDev = objAUX.FormatDec(CStr(.Item("VLR_OUTROS_DEVOLUCAO")), ProPublicas.iCasasVlr, True)
            End With

            ' The result is passed through FormatDec again so it carries the same number of
            ' decimal places as its inputs.
            Select Case sCampo
                Case "SaldoDinheiroLabel"
                    VerificaValor = objAUX.FormatDec(CStr(dDinheiroVenda + dDinheiroEntrada - dDinheiroSaida - dDinheiroDev), ProPublicas.iCasasVlr, True)
                Case "SaldoChequeLabel"
                    VerificaValor = objAUX.FormatDec(CStr(dChequeVenda + dChequeEntrada - dChequeSaida - dChequeDev), ProPublicas.iCasasVlr, True)
                Case "SaldoCartaoLabel"
                    VerificaValor = objAUX.FormatDec(CStr(dCartaoVenda + dCartaoEntrada - dCartaoSaida - dCartaoDev), ProPublicas.iCasasVlr, True)
                Case "SaldoCartaoOnLabel"
                    VerificaValor = objAUX.FormatDec(CStr(dCartaoOnVenda + dCartaoOnEntrada - dCartaoOnSaida - dCartaoOnDev), ProPublicas.iCasasVlr, True)
                Case "SaldoConvenioLabel"
                    VerificaValor = objAUX.FormatDec(CStr(dConvenioVenda + dConvenioEntrada - dConvenioSaida - dConvenioDev), ProPublicas.iCasasVlr, True)
                Case "SaldoContaLabel"
                    VerificaValor = objAUX.FormatDec(CStr(dCorrenteVenda + dCorrenteEntrada - dCorrenteSaida - dCorrenteDev), ProPublicas.iCasasVlr, True)
                Case "SaldoClienteLabel"
                    VerificaValor = objAUX.FormatDec(CStr(dClienteVenda + dClienteEntrada - dClienteSaida - dClienteDev), ProPublicas.iCasasVlr, True)
                Case "SaldoOutrosLabel"
                    VerificaValor = objAUX.FormatDec(CStr(dOutrosVenda + dOutrosEntrada - dOutrosSaida - dOutrosDev), ProPublicas.iCasasVlr, True)
            End Select
        Catch ex As Exception
            ' Prefixes the method name so the caller's error text shows where the failure
            ' happened. The original stack trace is not carried over.
            Throw New Exception("VerificaValor" & vbCrLf & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Runs only when the company's UF passes VerificaPerfil with profile 1. The work is gated by
    ''' the PAF/MANUTENCAO store setting, read with "R" and later written with "W".
    ''' </summary>
    Private Sub VerificaVenda()

        Dim sTxt As New String("")
        Dim oComando As GenericCommand = New GenericCommand
        Dim oDtTbl1 As DataTable = New DataTable
        Dim oDtTbl2 As DataTable = New DataTable
        Dim oDtTbl3 As DataTable = New DataTable
        Dim oDataSet As DataSet = New DataSet

        Try
            If GeraPaf.ClassFuncoes.VerificaPerfil(drEmpresa("UF").ToString.ToUpper, 1) Then
                Configuracao(Me, "PAF", "MANUTENCAO", sTxt, ProPublicas.ConfiguracaoEnum.loja, "99", ProPublicas.sCodLoja, TipoConexao.sevenPdv, "R")

                ' An empty setting, or one that objAUX.TestData rejects, means nothing to process,
                ' and the setting is left as it is.
                If sTxt <> String.Empty Then
                    If objAUX.TestData(sTxt) Then
                        oComando.CommandText = CStr(_oComando.Connection)
                        ' The "Venda" read fills oDtTbl1, and each iteration below reads the
                        ' "Itens" dataset with the same command.
                        If _oAdo.GenericReadSql(oDtTbl1, oComando, "Venda", Nothing, True) Then
                            If oDtTbl1.Rows.Count > 0 Then
                                For iLp As Integer = 0 To oDtTbl1.Rows.Count - 1
                                    ' A fresh DataSet each pass keeps tables from the previous
                                    ' read from accumulating.
                                    oDataSet = New DataSet
                                    If _oAdo.GenericReadSql(oDataSet, oComando, "Itens", Nothing, True) Then
                                        If oDataSet.Tables.Count > 0 Then
                                            If oDataSet.Tables(0).Rows.Count > 0 Then
                                                Dim iPos As Integer = oDataSet.Tables(0).Rows.Count
                                            End If
                                        End If
                                    End If
                                Next
                                ' Writes an empty value back to the setting. This happens only
                                ' when the "Venda" read returned at least one row, so an empty
                                ' sales read leaves the setting for the next call.
                                sTxt = String.Empty
                                Configuracao(Me, "PAF", "MANUTENCAO", sTxt, ProPublicas.ConfiguracaoEnum.loja, "99", ProPublicas.sCodLoja, TipoConexao.sevenPdv, "W")
                            End If
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            ' Wraps the error with the "Erro VerificaPAFECF" label and rethrows it, leaving the
            ' caller to report it.
            Throw New Exception("Erro VerificaPAFECF" & vbCrLf & ex.Message)
        End Try

    End Sub

End Class
