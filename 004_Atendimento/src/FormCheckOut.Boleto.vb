' Checks that the boleto settings, the identified customer and, for short numeric bank codes, the
' store's company record are complete, then builds a boleto request and sends it through
' GeraBoleto, which saves a PDF under a BOLETO folder. Settings are read from the remote
' connection into the shared _strBoleto structure, the payer comes from publica.oCliDataRow and
' the beneficiary from drEmpresa. The Boolean result reports success, and the ByRef parameters
' pass back the due date, document number and PDF path. The returned token is stored in
' _strVenda.sDSC_TOKEN. The shared alert form _oMsg shows progress and is closed before each
' message box and again in Finally.
Imports Conexao.GenericConnection
Imports System.IO
Imports System.Data.SqlClient
Imports Auxiliares
Imports Auxiliares.Constantes
Imports Auxiliares.Propriedades
Imports Auxiliares.Publicas
Imports Conexao.StringTreatment
Imports Conexao.StringFunction
Imports Conexao.DataBaseFunctions
Imports Conexao.DataBaseExternalFunctions
Imports Conexao.GenericCommand
Imports Conexao.GenericObject
Imports Conexao.GenericTaskTable
Imports Conexao.MakeDBCommands
Imports Conexao.GenericTask
Imports Identificacao
Imports Almevik
Imports Almevik.ClassEstrutura
Imports TorneRia
Imports TorneRia.publica
Imports PBM
Imports Recebimento
Imports ImpressoraFiscal
Imports Integracao
Imports NotaFiscal
Imports Recebimento.Publica
Imports Quitacao
Imports Entregas
Imports Boleto.ClassCloud
Imports Administracao.SAT.ClassSAT
Imports clsBarrasQrCode.clsBarraQrCode
Imports clsTEF
Imports PDVVUF.clsPDV.Impostos
Imports PDVVUF.clsPDV
Imports clsBalanca.class_balanca

Partial Public Class FormCheckOut
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' sEmitirBoleto works in both directions. An empty value makes the user answer a Yes/No
    ''' prompt, and the answer is written back as "S" or "N". Any preset value skips the prompt.
    ''' sNroBoleto is used only when the sale number does not form a numeric document.
    ''' </summary>
    Private Function VerificaBoleto(ByVal dValor As Decimal, ByVal sDtaVencimento As String, ByVal iParcela As Integer, ByRef sEmitirBoleto As String, ByVal sNroBoleto As String, Optional ByRef sVenc As String = "", Optional ByRef sDoc As String = "", Optional ByRef sPathBol As String = "") As Boolean

        Dim oBoleto As New Boleto.ClassCloud.Boleto
        Dim oDados As New Boleto.ClassCloud.DadosBoleto
        Dim strSite As New Boleto.ClassCloud.Site

        Dim sPath As New String(CChar(String.Empty), 0)
        Dim sChamada As New String(CChar(String.Empty), 0)
        ' sChamada holds the name of the current step, so a rethrown error shows where it failed.
        Dim sWhere As New String(CChar(String.Empty), 0)
        Dim strSQL As New String(CChar(String.Empty), 0)
        Dim dRet As Date

        Dim oComando As New Conexao.GenericCommand

        Try

            ' Starts as False, so leaving early after the user declines returns False.
            VerificaBoleto = False

            'CRIA E EXIBE MSG
            Call FechaShow(_oMsg)
            ' Any earlier alert is closed first, so only one progress window stays open at a time.
            _oMsg = New FrmShowAlert
            _oMsg.lblMSG.Text = "Verificando Boleto. . ."
            _oMsg.Show(Me)
            _oMsg.lblMSG.Refresh()
            _oMsg.Refresh()

            oComando.Connection = _oComandoLocal.Connection

            sChamada = "Verificando Configuracao"
            ' Each call reads one BOLETO key for this store and terminal from the remote
            ' connection into the _strBoleto field that the checks below inspect.
            Call Configuracao(Me, "BOLETO", "BANCO", _strBoleto.sBanco, ProPublicas.ConfiguracaoEnum.LojaMaquina, _sTerminal, sCodLoja, TipoConexao.Remoto, "R")
            Call Configuracao(Me, "BOLETO", "AGENCIA", _strBoleto.sAgencia, ProPublicas.ConfiguracaoEnum.LojaMaquina, _sTerminal, sCodLoja, TipoConexao.Remoto, "R")
            Call Configuracao(Me, "BOLETO", "CONTA", _strBoleto.sConta, ProPublicas.ConfiguracaoEnum.LojaMaquina, _sTerminal, sCodLoja, TipoConexao.Remoto, "R")
            Call Configuracao(Me, "BOLETO", "CARTEIRA", _strBoleto.sCarteira, ProPublicas.ConfiguracaoEnum.LojaMaquina, _sTerminal, sCodLoja, TipoConexao.Remoto, "R")
            Call Configuracao(Me, "BOLETO", "ENDERECO", _strBoleto.sEndereco, ProPublicas.ConfiguracaoEnum.LojaMaquina, _sTerminal, sCodLoja, TipoConexao.Remoto, "R")
            Call Configuracao(Me, "BOLETO", "TOKEN", _strBoleto.sToken, ProPublicas.ConfiguracaoEnum.LojaMaquina, _sTerminal, sCodLoja, TipoConexao.Remoto, "R")
            Call Configuracao(Me, "BOLETO", "SEQUENCIA", _strBoleto.sSeqFis, ProPublicas.ConfiguracaoEnum.LojaMaquina, _sTerminal, sCodLoja, TipoConexao.Remoto, "R")

            sChamada = "verificando Dados Banco"

            ' A bank code that passes TestNumeroInt and has at most 4 characters needs agency,
            ' account, carteira, address, token and sequence. Any other value, such as a 5-digit
            ' code, needs only bank, address, token and sequence.
            If _strBoleto.sBanco IsNot Nothing AndAlso objAUX.TestNumeroInt(_strBoleto.sBanco) AndAlso _strBoleto.sBanco.Length < 5 Then

                VerificaBoleto = (_strBoleto.sBanco IsNot Nothing AndAlso _strBoleto.sBanco <> String.Empty) AndAlso (_strBoleto.sConta IsNot Nothing AndAlso _strBoleto.sConta <> String.Empty) AndAlso (_strBoleto.sAgencia IsNot Nothing AndAlso _strBoleto.sAgencia <> String.Empty) AndAlso (_strBoleto.sCarteira IsNot Nothing AndAlso _strBoleto.sCarteira <> String.Empty) AndAlso (_strBoleto.sEndereco IsNot Nothing AndAlso _strBoleto.sEndereco <> String.Empty) AndAlso (_strBoleto.sToken IsNot Nothing AndAlso _strBoleto.sToken <> String.Empty) AndAlso (_strBoleto.sSeqFis IsNot Nothing AndAlso _strBoleto.sSeqFis <> String.Empty)

            Else

                VerificaBoleto = (_strBoleto.sBanco IsNot Nothing AndAlso _strBoleto.sBanco <> String.Empty) AndAlso (_strBoleto.sEndereco IsNot Nothing AndAlso _strBoleto.sEndereco <> String.Empty) AndAlso (_strBoleto.sToken IsNot Nothing AndAlso _strBoleto.sToken <> String.Empty) AndAlso (_strBoleto.sSeqFis IsNot Nothing AndAlso _strBoleto.sSeqFis <> String.Empty)

            End If

            ' The prompt appears only when the settings are valid and the caller gave no choice.
            ' Exit Try returns False, and Finally still closes the alert.
            If VerificaBoleto AndAlso sEmitirBoleto = "" Then

                sEmitirBoleto = "S"
                If MessageBox.Show(Me, "Gerar Boleto ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = DialogResult.No Then

                    sEmitirBoleto = "N"

                    Exit Try

                End If

            End If

            If VerificaBoleto Then

                sChamada = "verificando Cliente"

                ' A customer must be identified, because the payer block is built entirely from
                ' this row.
                VerificaBoleto = publica.oCliDataRow IsNot Nothing

                If VerificaBoleto Then

                    ' Each of these eight columns is copied into the payer address below, so a
                    ' blank one stops generation.
                    VerificaBoleto = (publica.oCliDataRow.Item("NOME_FANTASIA").ToString <> String.Empty) AndAlso _
                    (publica.oCliDataRow.Item("CNPJ_CPF").ToString <> String.Empty) AndAlso _
                    (publica.oCliDataRow.Item("UF").ToString <> String.Empty) AndAlso _
                    (publica.oCliDataRow.Item("NRO_CEP").ToString <> String.Empty) AndAlso _
                    (publica.oCliDataRow.Item("NOME_LOGRADOURO").ToString <> String.Empty) AndAlso _
                    (publica.oCliDataRow.Item("NRO_IMOVEL").ToString <> String.Empty) AndAlso _
                    (publica.oCliDataRow.Item("BAIRRO").ToString <> String.Empty) AndAlso _
                    (publica.oCliDataRow.Item("MUNICIPIO").ToString <> String.Empty)

                    If VerificaBoleto Then

                        sChamada = "verificando Banco"

                        ' This repeats the bank-code test above. Only short numeric codes require
                        ' the company fields. Otherwise those fields are still copied below but
                        ' are not checked.
                        If _strBoleto.sBanco IsNot Nothing AndAlso objAUX.TestNumeroInt(_strBoleto.sBanco) AndAlso _strBoleto.sBanco.Length < 5 Then

                            VerificaBoleto = drEmpresa.Item("DSC_FANTASIA").ToString <> String.Empty AndAlso _
                                drEmpresa.Item("NRO_CNPJ").ToString <> String.Empty AndAlso _
                                drEmpresa.Item("UF").ToString <> String.Empty AndAlso _
                                drEmpresa.Item("NRO_CEP").ToString <> String.Empty AndAlso _
                                drEmpresa.Item("DSC_ENDERECO").ToString <> String.Empty AndAlso _
                                drEmpresa.Item("NRO_IMOVEL").ToString <> String.Empty AndAlso _
                                drEmpresa.Item("DSC_BAIRRO").ToString <> String.Empty AndAlso _
                                drEmpresa.Item("DSC_MUNICIPIO").ToString <> String.Empty

                        Else

                            VerificaBoleto = True

                        End If

                        If VerificaBoleto Then

                            oBoleto.strBenificiario = New Beneficiario
                            oBoleto.strPagador = New Pagador
                            oBoleto.strConta = New Conta
                            oBoleto.dvalor = dValor

                            sChamada = "verificando Documento"

                            ' The document is the sale number plus a two-digit installment, and an
                            ' installment of zero or less counts as 1. For example, sale 1234 with
                            ' installment 3 gives 123403.
                            If iParcela > 0 Then

                                oBoleto.sDocumento = _strVenda.sNRO_VENDA & Auxiliares.Publicas.objSTR.PadL(iParcela, 2, "0")

                            Else

                                oBoleto.sDocumento = _strVenda.sNRO_VENDA & Auxiliares.Publicas.objSTR.PadL("1", 2, "0")

                            End If

                            sChamada = "verificando sequencial"

                            ' A numeric document becomes the integer sequence. Otherwise
                            ' sNroBoleto plus the same two-digit suffix is used. If that value is
                            ' not numeric, Convert.ToInt32 throws and the error is reported under
                            ' this step.
                            If (Auxiliares.Publicas.objAUX.TestNumeroInt(oBoleto.sDocumento)) Then
                                oBoleto.iSequencial = Convert.ToInt32(oBoleto.sDocumento)
                            Else
                                oBoleto.sDocumento = sNroBoleto
                                If iParcela > 0 Then

                                    oBoleto.sDocumento += Auxiliares.Publicas.objSTR.PadL(iParcela, 2, "0")

                                Else

                                    oBoleto.sDocumento += Auxiliares.Publicas.objSTR.PadL("1", 2, "0")

                                End If
                                oBoleto.iSequencial = Convert.ToInt32(oBoleto.sDocumento)
                            End If

                            sChamada = "verificando Data da venda"

                            ' The first 8 characters of the sale date-time are the issue date. A
                            ' shorter value makes Substring throw.
                            oBoleto.sEmissao = _strVenda.sDTA_HRA_VENDA.Substring(0, 8)
                            oBoleto.sTitulo = "FAT"

                            sChamada = "verificando vencimento"

                            ' Due date priority: the explicit sDtaVencimento, then the customer's
                            ' DTA_VENCIMENTO, then the sale date plus 7 days.
                            If sDtaVencimento <> String.Empty Then

                                dRet = _oData.SToD(sDtaVencimento)

                            Else

                                If publica.oCliDataRow.Item("DTA_VENCIMENTO") IsNot DBNull.Value Then

                                    dRet = publica.oCliDataRow.Item("DTA_VENCIMENTO")

                                Else

                                    dRet = _oData.SToD(_strVenda.sDTA_HRA_VENDA).AddDays(7)

                                End If

                                sChamada = "verificando dias carencia"

                                ' When no explicit date was given, a positive DIAS_CARENCIA is
                                ' added. For example, with no customer date, a sale on the 10th
                                ' and 5 grace days, the due date is the 10th plus 7 plus 5, giving
                                ' the 22nd. Without grace days or a customer date, the sale date
                                ' plus 7 is computed again, which gives the same value.
                                If publica.oCliDataRow.Item("DIAS_CARENCIA") IsNot DBNull.Value AndAlso publica.oCliDataRow.Item("DIAS_CARENCIA") > 0 Then

                                    dRet = dRet.AddDays(CDbl(publica.oCliDataRow.Item("DIAS_CARENCIA")))

                                ElseIf publica.oCliDataRow.Item("DTA_VENCIMENTO") Is DBNull.Value Then

                                    dRet = _oData.SToD(_strVenda.sDTA_HRA_VENDA).AddDays(7)

                                End If

                            End If

                            ' The formatted due date and document number go back to the caller
                            ' even if generation then fails.
                            oBoleto.sVencimento = _oData.DToS(dRet)
                            sVenc = oBoleto.sVencimento
                            sDoc = oBoleto.sDocumento

                            sChamada = "verificando Agencia"

                            ' The bank account data comes straight from the BOLETO settings read
                            ' at the start.
                            With oBoleto.strConta
                                .sAgencia = _strBoleto.sAgencia
                                .sBanco = _strBoleto.sBanco
                                .sCarteira = _strBoleto.sCarteira
                                .sNumero = _strBoleto.sConta
                            End With

                            sChamada = "verificando Endereco Beneficiario"

                            With oBoleto.strBenificiario.strEndereco
                                ' Complemento was not part of the company check, so it may be
                                ' empty here.
                                oBoleto.strBenificiario.sNome = drEmpresa.Item("DSC_FANTASIA").ToString
                                oBoleto.strBenificiario.scprf = drEmpresa.Item("NRO_CNPJ").ToString
                                .suf = drEmpresa.Item("UF").ToString
                                .scep = drEmpresa.Item("NRO_CEP").ToString
                                .slogradouro = drEmpresa.Item("DSC_ENDERECO").ToString
                                .snumero = drEmpresa.Item("NRO_IMOVEL").ToString
                                .sbairro = drEmpresa.Item("DSC_BAIRRO").ToString
                                .slocalidade = drEmpresa.Item("DSC_MUNICIPIO").ToString
                                .scomplemento = drEmpresa.Item("DSC_COMPLEMENTO").ToString
                            End With

                            sChamada = "verificando Endereco Pagador"

                            With oBoleto.strPagador.strEndereco
                                ' The payer data matches the columns checked earlier, plus
                                ' COMPLEMENTO, which may be blank.
                                oBoleto.strPagador.sNome = publica.oCliDataRow.Item("NOME_FANTASIA").ToString
                                oBoleto.strPagador.scprf = publica.oCliDataRow.Item("CNPJ_CPF").ToString
                                .suf = publica.oCliDataRow.Item("UF").ToString
                                .scep = publica.oCliDataRow.Item("NRO_CEP").ToString
                                .slogradouro = publica.oCliDataRow.Item("NOME_LOGRADOURO").ToString
                                .snumero = publica.oCliDataRow.Item("NRO_IMOVEL").ToString
                                .sbairro = publica.oCliDataRow.Item("BAIRRO").ToString
                                .slocalidade = publica.oCliDataRow.Item("MUNICIPIO").ToString
                                .scomplemento = publica.oCliDataRow.Item("COMPLEMENTO").ToString
                            End With

                            sChamada = "URL"

                            ' The request goes to the configured base address with a fixed boletos
                            ' route, and the configured token is sent as the account token.
                            strSite.sUrl = _strBoleto.sEndereco & "/api/v1/boletos"
                            strSite.sTokenConta = _strBoleto.sToken

                            sChamada = "Path"

                            ' The PDF is named after the sale number shown in NroVendaTextBox and
                            ' the document number, in a BOLETO subfolder of the process's current
                            ' directory.
                            sPath = CurDir() & "\BOLETO\" & NroVendaTextBox.Text & "_" & oBoleto.sDocumento & ".PDF"
                            sPathBol = sPath

                            _oMsg.lblMSG.Text = "Gerando Boleto. . ."
                            _oMsg.lblMSG.Refresh()
                            _oMsg.Refresh()

                            sChamada = "Gerando Boleto"

                            ' The result of GeraBoleto replaces the earlier validation result. On
                            ' success it fills oDados, including the boleto token.
                            VerificaBoleto = GeraBoleto(oBoleto, oDados, strSite, sPath, True)

                            sChamada = "verificando Retorno"

                            If VerificaBoleto Then

                                ' The token is kept on the sale so later steps can refer to the
                                ' issued boleto.
                                _strVenda.sDSC_TOKEN = oDados.sTokenBol

                            Else

                                ' On failure, a returned error text takes priority. Otherwise
                                ' sHtml is opened only if it parses as an absolute http or https
                                ' URL.
                                If oBoleto.sErro <> String.Empty Then

                                    Call FechaShow(_oMsg)
                                    MessageBox.Show(Me, oBoleto.sErro, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

                                ElseIf oBoleto.sHtml <> String.Empty Then

                                    Dim oUriHtml As Uri = Nothing

                                    If Uri.TryCreate(oBoleto.sHtml.Trim(), UriKind.Absolute, oUriHtml) AndAlso _
                                        (oUriHtml.Scheme = Uri.UriSchemeHttp OrElse oUriHtml.Scheme = Uri.UriSchemeHttps) Then

                                        Try

                                            Call FechaShow(_oMsg)
                                            ' Shell waits for the launched process to exit, so
                                            ' checkout blocks until that window closes. If Shell
                                            ' throws, Process.Start opens the URL with the system
                                            ' default handler instead.
                                            Call Shell("iexplore.exe """ & oUriHtml.AbsoluteUri & """", AppWinStyle.MaximizedFocus, True)

                                        Catch ex As Exception

                                            System.Diagnostics.Process.Start(oUriHtml.AbsoluteUri)

                                        End Try

                                    End If

                                End If

                            End If

                        Else

                            ' The company record is incomplete. The alert is closed first so the
                            ' message box is not hidden behind it.
                            Call FechaShow(_oMsg)
                            MessageBox.Show(Me, "Dados da Loja Incompleto Para Geração de Boleto!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

                        End If

                    Else

                        ' One of the required customer columns is blank.
                        Call FechaShow(_oMsg)
                        MessageBox.Show(Me, "Dados do Cliente Incompleto Para Geração de Boleto!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

                    End If

                Else

                    Call FechaShow(_oMsg)
                    ' No customer row is loaded.
                    MessageBox.Show(Me, "Para Geração de Boleto Necessário Identificar Cliente!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

                End If

            Else

                ' The settings are incomplete. The warning appears only when a bank is configured,
                ' so a store with no bank configured returns False silently.
                With _strBoleto

                    If .sBanco IsNot Nothing AndAlso .sBanco <> String.Empty Then

                        Call FechaShow(_oMsg)
                        MessageBox.Show(Me, "Para Geração de Boleto Verifique as Configurações!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

                    End If

                End With

            End If

        Catch ex As Exception

            ' The original message is rethrown with the failing step name, so the caller can tell
            ' which stage failed.
            Throw New Exception("Erro VerificaBoleto(" + sChamada + ")" & vbCrLf & ex.Message)

        Finally

            ' Runs on every path, including Exit Try and exceptions, so the progress window is
            ' never left open.
            Call FechaShow(_oMsg)

        End Try

    End Function

End Class
