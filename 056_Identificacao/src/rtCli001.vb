' Identifies the customer, the dependent and the dependent's own dependent before a sale paid on
' credit terms ("a prazo"), working on the shared publica rows oCliDataRow, oDepDataRow and
' oDepDepDataRow, which a caller may preload and which this form reads and replaces. Load connects
' and shows any preloaded rows, Shown validates a preloaded client through VerificaCliente, and
' Enter in cliTextBox or depTextBox runs the searches that fill those rows and register them with
' _oPub.StructureManager. F12 (f12Button_Click) can save a new due date, tests the sale value
' against a credit limit through _oPub.VerLim with a supervisor override, and then closes. A close
' only goes through when it is routed via f9Button, because rtCli001_FormClosing cancels any other
' sender while _bSair is True.
Imports System.Threading
Imports Conexao.Util
Imports Auxiliares
Imports Almevik
Imports TorneRia

''' <summary>
''' The public fields let the caller set _tpConexao, _oDadosVda, _bAtendimento and _sCaixa before
''' Load runs, and read _bMudouCli, _bF9 and txtObservacao from the form; most handlers catch their
''' own exceptions and report them in a MessageBox.
''' </summary>
Public Class rtCli001
    Inherits Form

    ''' <summary>
    ''' _oADO runs the due-date UPDATE in f12Button_Click and is handed to pesquisaDepDep for the
    ''' sub-dependent lookups.
    ''' </summary>
    Private _oADO As New Conexao.ADOSeven.GenericSql()
    Private _oFuncao As New TorneRia.SFuncoes()
    ''' <summary>
    ''' _oData supplies DToC, CToS and DToS for comparing, writing and logging dates; DToC output is
    ''' compared directly with FechamentoMaskedTextBox.Text to detect an edited due date.
    ''' </summary>
    Private _oData As New Auxiliares.Data()

    ''' <summary>
    ''' _temDependente holds the result of pesquisadepe or Cadastrardep in depTextBox_KeyPress and
    ''' is one of the two conditions under which f12Button_Click registers the dependent row.
    ''' </summary>
    Private _temDependente As Boolean
    ''' <summary>
    ''' _temDepDep is passed to each pesquisaDepDep call and, like _temDependente, is one of the
    ''' conditions for registering the sub-dependent row in f12Button_Click.
    ''' </summary>
    Private _temDepDep As Boolean

    ''' <summary>
    ''' _bSair gates closing: while True, rtCli001_FormClosing cancels the close; the f9Button route
    ''' clears it and calls Close again so the second FormClosing goes through.
    ''' </summary>
    Private _bSair As Boolean = True
    ''' <summary>
    ''' _sCodDependente is passed to pesquisadepe and then used as the parent code for
    ''' pesquisaDepDep when a different dependent was picked.
    ''' </summary>
    Private _sCodDependente As New String(String.Empty)
    ''' <summary>
    ''' _sCodClienteString is handed to PesquisaCliente and emptied when VerificaCliente rejects the
    ''' client type.
    ''' </summary>
    Private _sCodClienteString As New String(String.Empty)
    ''' <summary>
    ''' _sCliente keeps the client code that Shown confirmed against cliTextBox; cliTextBox_KeyPress
    ''' compares a new search result with it to decide whether the dependents and the screen must be
    ''' reset.
    ''' </summary>
    Private _sCliente As New String(String.Empty)

    ''' <summary>
    ''' _oPub receives every confirmed row through StructureManager, provides VerLim for the limit
    ''' test, and gets its DadosGerais from _oDadosVda in Load.
    ''' </summary>
    Public _oPub As New publica()
    ''' <summary>
    ''' _bAtendimento changes which permission code depTextBox_KeyPress needs before a new dependent
    ''' may be registered: 352 when False, 565 when True.
    ''' </summary>
    Public _bAtendimento As Boolean = False
    ''' <summary>
    ''' _sCaixa is passed to Autoriza_Modulo_Funcao in the same position where VerificaAcesso passes
    ''' sUser, for the codes 351, 352, 565 and 616.
    ''' </summary>
    Public _sCaixa As New String(String.Empty)

    '----- Propriedades públicas
    Public _bMudouCli As Boolean
    ''' <summary>
    ''' _bF9 becomes True after the F9 close route runs; f12Button_Click also passes it to
    ''' AutorizarLimite and skips the "not authorized" message when it is True.
    ''' </summary>
    Public _bF9 As Boolean
    ''' <summary>
    ''' _oDadosVda has to be set before Load, which assigns it to _oPub.DadosGerais; f12Button_Click
    ''' reads valorVendaPRZ and streg from there.
    ''' </summary>
    Public _oDadosVda As New TorneRia.publica.EnvDadosGeral

    '----- Parâmetro para passar o tipo de conexão
    Public _tpConexao As New Auxiliar.TipoConexao

    ''' <summary>
    ''' Exposes the observation typed in obsTextBox so the caller can read it from the form.
    ''' </summary>
    Public ReadOnly Property txtObservacao() As String
        Get
            Return obsTextBox.Text
        End Get
    End Property

    ''' <summary>
    ''' The Enabled check and toggle keep a second click from running while CloseHandle is still
    ''' executing; sender here is f9Button, which is the only sender that lets FormClosing close the
    ''' form.
    ''' </summary>
    Private Sub f9Button_Click(sender As Object, e As EventArgs) Handles f9Button.Click
        Try
            If f9Button.Enabled Then
                f9Button.Enabled = False
                CloseHandle(sender, e)
                f9Button.Enabled = True
                ' Set only after CloseHandle returns, so it marks that the F9 route was taken.
                _bF9 = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            f9Button.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Confirms the identification in a fixed order: an optional due-date update, then the
    ''' client-type decision, then the credit-limit test with an optional override, and finally
    ''' CloseHandle with f9Button as sender so the form really closes. Paths that stop early leave
    ''' the form open with focus on cliTextBox or depTextBox.
    ''' </summary>
    Private Sub f12Button_Click(sender As Object, e As EventArgs) Handles f12Button.Click
        Dim tipoCliente As Char
        Dim sMensagem As String = New String(String.Empty)
        Dim sVendedor As String = New String(String.Empty)
        Dim sSql As New Conexao.GenericCommand
        Try
            If f12Button.Enabled Then
                ' Disabling the button blocks re-entry while message boxes or database calls run;
                ' it is enabled again at the end or before each early Exit Sub.
                f12Button.Enabled = False

                '----- Verifica se vai ter Alteração da data de Fechamento
                If FechamentoMaskedTextBox.Enabled Then
                    ' A change is detected in two ways: the stored date is NULL and the mask still
                    ' has content after removing "/" and trimming, or the stored date exists and
                    ' its DToC text differs from the mask text. A mask holding only its separators
                    ' and spaces counts as empty, so a NULL date with an untouched mask offers no
                    ' update.
                    If (TorneRia.publica.oCliDataRow("DTA_VENCIMENTO") Is DBNull.Value AndAlso FechamentoMaskedTextBox.Text.Replace("/", "").Trim <> String.Empty) OrElse _
                      (TorneRia.publica.oCliDataRow("DTA_VENCIMENTO") IsNot DBNull.Value AndAlso _oData.DToC(CDate(TorneRia.publica.oCliDataRow("DTA_VENCIMENTO"))) <> FechamentoMaskedTextBox.Text) Then

                        ' The command uses the shared GenericConnection, the same connection
                        ' VerDadosInicial received in Load.
                        sSql.Connection = Conexao.GenericCommand.GenericConnection
                        If MessageBox.Show(Me, "Deseja Alterar a Data de Vencimento do Cliente?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = Windows.Forms.DialogResult.Yes Then
                            ' sVendedor is reused as the SQL literal for the new date: the CToS
                            ' text wrapped in single quotes, or the bare word NULL when the mask
                            ' is empty, which clears DTA_VENCIMENTO.
                            If FechamentoMaskedTextBox.Text.Replace("/", "").Trim <> String.Empty Then
                                sVendedor = "'" & _oData.CToS(FechamentoMaskedTextBox.Text) & "'"
                            Else
                                sVendedor = "NULL"
                            End If
                            ' The UPDATE also stamps DTA_ALTERACAO with the server clock and
                            ' COD_LOJA with the current store; single quotes in the store and
                            ' client codes are doubled before concatenation.
                            sSql.CommandText = " UPDATE TB_CLIENTE SET " & vbNewLine & _
                                                   " DTA_VENCIMENTO = " & sVendedor & ", " & vbNewLine & _
                                                   " DTA_ALTERACAO = GETDATE(), " & vbNewLine & _
                                                   " COD_LOJA = '" & Replace(Almevik.ProPublicas.sCodLoja, "'", "''") & "' " & vbNewLine & _
                                               " WHERE " & vbNewLine & _
                                                   " COD_CLIENTE = '" & Replace(TorneRia.publica.oCliDataRow("COD_CLIENTE").ToString, "'", "''") & "'"
                            _oADO.GenericExecSqlNonQuery(sSql, True, False, True, True)

                            ' The log entry carries the user, the literal that was written (quoted
                            ' date or NULL), the client code and the company billing date in DToS
                            ' form.
                            Conexao.Util.Registra_Ocor("Usuario " & Almevik.ProPublicas.sUser & " Alterou Data Vencimento " & sVendedor & " Do Cliente " & TorneRia.publica.oCliDataRow("COD_CLIENTE") & "!", _
                                                       _oData.DToS(Auxiliares.Publicas.drEmpresa("dta_faturamento")), Almevik.ProPublicas.sCodLoja, "K", TorneRia.publica.oCliDataRow("COD_CLIENTE"), Almevik.ProPublicas.sCodLoja, Nothing)
                        End If
                    End If
                End If

                '----- Se Consumidor de Uso Exclusivo de Convênio não continua
                If TorneRia.publica.oCliDataRow("COD_TIPO_CLIENTE") = Auxiliares.Auxiliar.tipoClienteEnum.ConsumidorUsoExclusivoConvenio Then
                    ' A client of type ConsumidorUsoExclusivoConvenio skips the dependents and the
                    ' limit test: only the client row is registered and the form closes.
                    _oPub.StructureManager("I", "C", TorneRia.publica.oCliDataRow)
                    CloseHandle(f9Button, New EventArgs)
                ElseIf Trim(_oPub.DadosGerais.valorVendaPRZ) <> "?" AndAlso _tpConexao = Auxiliares.Auxiliar.TipoConexao.Server Then
                    ' tipoCliente selects which limit VerLim tests: "E" when a sub-dependent is
                    ' loaded, "C" for VIP and normal consumers, "D" otherwise.
                    If TorneRia.publica.oDepDepDataRow IsNot Nothing Then
                        tipoCliente = "E"
                    ElseIf TorneRia.publica.oCliDataRow IsNot Nothing AndAlso TorneRia.publica.oDepDataRow IsNot Nothing Then
                        ' With client and dependent loaded but no sub-dependent, TB_CONSUMIDOR_SEC
                        ' is read for other consumers whose COD_CONSUMIDOR_RELAC is this
                        ' dependent; a match means a sub-dependent is looked up before choosing
                        ' the limit.
                        Dim _oGenericCmd As New Conexao.GenericCommand
                        Dim _oDtaTable As New DataTable
                        Dim _oGenericSQl As New Conexao.ADOSeven.GenericSql

                        _oGenericCmd.Connection = Conexao.GenericCommand.GenericConnection
                        _oGenericCmd.CommandText = "Select * From TB_CONSUMIDOR_SEC Where COD_CLIENTE='" & Replace(TorneRia.publica.oCliDataRow.Item("COD_CLIENTE").ToString, "'", "''") & "' " & _
                            "And COD_CONSUMIDOR_RELAC='" & Replace(TorneRia.publica.oDepDataRow.Item("COD_CONSUMIDOR").ToString, "'", "''") & "' And COD_CONSUMIDOR <> COD_CONSUMIDOR_RELAC "
                        If _oGenericSQl.GenericReadSql(_oDtaTable, _oGenericCmd, "CLIENTE", Nothing, True) Then
                            If _oDtaTable.Rows.Count > 0 Then
                                ' When pesquisaDepDep yields a sub-dependent row, that row is
                                ' registered, appended to depTextBox and the "E" limit is used;
                                ' otherwise the dependent's "D" limit applies.
                                TorneRia.Diversos.pesquisaDepDep(TorneRia.publica.oDepDataRow.Item("COD_CLIENTE").ToString, TorneRia.publica.oDepDataRow.Item("COD_CONSUMIDOR").ToString, "", TorneRia.publica.oDepDepDataRow, Conexao.GenericCommand.GenericConnection, _oADO, False, "")
                                If TorneRia.publica.oDepDepDataRow IsNot Nothing Then
                                    _oPub.StructureManager("I", "E", TorneRia.publica.oDepDepDataRow)
                                    PreencheForm("E")
                                    tipoCliente = "E"
                                Else
                                    tipoCliente = "D"
                                End If

                            Else
                                tipoCliente = "D"
                            End If
                        Else
                            tipoCliente = "D"
                        End If
                    ElseIf TorneRia.publica.oCliDataRow("COD_TIPO_CLIENTE") = Auxiliares.Auxiliar.tipoClienteEnum.ConsumidorConvenio OrElse _
                      TorneRia.publica.oCliDataRow("COD_TIPO_CLIENTE") = Auxiliares.Auxiliar.tipoClienteEnum.ConsumidorComXCB Then

                        ' Reaching this branch means oCliDataRow or oDepDataRow is Nothing, since
                        ' the branch above needs both; each check names the missing one, returns
                        ' focus to its box and re-enables F12 before leaving.
                        If TorneRia.publica.oCliDataRow Is Nothing Then
                            MessageBox.Show(Me, "Cliente Não Localizado.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            cliTextBox.Select()
                            f12Button.Enabled = True
                            Exit Sub
                        ElseIf TorneRia.publica.oDepDataRow Is Nothing Then
                            MessageBox.Show(Me, "Dependente Não Localizado.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                            depTextBox.Select()
                            f12Button.Enabled = True
                            Exit Sub
                        End If
                    ElseIf TorneRia.publica.oCliDataRow("COD_TIPO_CLIENTE") = Auxiliares.Auxiliar.tipoClienteEnum.ConsumidorVIP OrElse _
                        TorneRia.publica.oCliDataRow("COD_TIPO_CLIENTE") = Auxiliares.Auxiliar.tipoClienteEnum.ConsumidorNormal Then
                        ' VIP and normal consumers are tested against the client limit.
                        tipoCliente = "C"
                    Else
                        ' Any other client type falls back to the dependent limit.
                        tipoCliente = "D"
                    End If
                    ' streg "D" or "C" bypasses VerLim; otherwise a VerLim result of zero or more
                    ' passes, and a negative one leads to the override prompt, which shows
                    ' whatever sMensagem holds.
                    If _oPub.DadosGerais.streg = "D" OrElse _oPub.DadosGerais.streg = "C" OrElse _
                        _oPub.VerLim(tipoCliente, _oPub.DadosGerais.valorVendaPRZ, sMensagem) >= 0 Then

                        ' Rows are registered client first, then dependent, then sub-dependent;
                        ' the nesting keeps a sub-dependent from being registered without its
                        ' dependent.
                        _oPub.StructureManager("I", "C", TorneRia.publica.oCliDataRow)

                        '----- Seleciona o dependente
                        If _temDependente OrElse TorneRia.publica.oDepDataRow IsNot Nothing Then

                            _oPub.StructureManager("I", "D", TorneRia.publica.oDepDataRow)

                            '----- Seleciona o Dependente do Dependente
                            If _temDepDep OrElse TorneRia.publica.oDepDepDataRow IsNot Nothing Then
                                _oPub.StructureManager("I", "E", TorneRia.publica.oDepDepDataRow)
                            End If

                        End If
                        ' f9Button as sender makes FormClosing clear _bSair and close the form.
                        CloseHandle(f9Button, New EventArgs)
                    Else
                        ' After a failed limit test the user may ask for a supervisor override
                        ' through AutorizarLimite; declining or being refused keeps the form open
                        ' with focus on cliTextBox.
                        If MessageBox.Show(Me, sMensagem & vbNewLine & "Autoriza?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = Windows.Forms.DialogResult.Yes Then

                            If AutorizarLimite(Almevik.ProPublicas.sUser, Auxiliares.Publicas.drEmpresa("COD_LOJA"), _bF9) Then
                                ' On an authorized override the same client, dependent and
                                ' sub-dependent registration as the passing branch runs before
                                ' closing.
                                _oPub.StructureManager("I", "C", TorneRia.publica.oCliDataRow)

                                '----- Seleciona o dependente
                                If _temDependente OrElse TorneRia.publica.oDepDataRow IsNot Nothing Then

                                    _oPub.StructureManager("I", "D", TorneRia.publica.oDepDataRow)

                                    '----- Seleciona o Dependente do Dependente
                                    If _temDepDep OrElse TorneRia.publica.oDepDepDataRow IsNot Nothing Then
                                        _oPub.StructureManager("I", "E", TorneRia.publica.oDepDepDataRow)
                                    End If

                                End If
                                CloseHandle(f9Button, New EventArgs)
                            Else
                                ' The refusal message is skipped when _bF9 is True.
                                If _bF9 = False Then
                                    MessageBox.Show(Me, "Usuário Não Autorizado!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                End If
                                cliTextBox.Focus()
                            End If

                        Else
                            cliTextBox.Focus()
                        End If
                    End If
                Else
                    ' Covers valorVendaPRZ equal to "?" and the OffLine connection: this method
                    ' runs no limit test or registration for them and just closes.
                    CloseHandle(f9Button, New EventArgs)

                End If

                ' Reached on every path that did not leave through Exit Sub.
                f12Button.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Runs the FormClosing logic directly with a new FormClosingEventArgs; whether the form closes
    ''' depends on the sender passed in, which has to be f9Button.
    ''' </summary>
    Private Sub CloseHandle(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim fcli As New FormClosingEventArgs(CloseReason.ApplicationExitCall, False)
            Call rtCli001_FormClosing(sender, fcli)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro CloseHandle", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' FechamentoMaskedTextBox ignores paramBoolean and follows VerificaAcesso, which rethrows its
    ''' errors; there is no Try here, so such an exception reaches the caller's handler.
    ''' </summary>
    Private Sub habilitaDesabilita(ByVal paramBoolean As Boolean)
        FechamentoMaskedTextBox.Enabled = VerificaAcesso()
        depTextBox.Enabled = paramBoolean
        depDepTextBox.Enabled = paramBoolean
        obsTextBox.Enabled = paramBoolean
    End Sub

    ''' <summary>
    ''' Blanks the client and dependent fields and labels; it does not touch depDepTextBox or the
    ''' shared rows, so callers clear those themselves.
    ''' </summary>
    Private Sub LimpaTela()
        Try
            cliTextBox.Text = String.Empty
            depTextBox.Text = String.Empty
            obsTextBox.Text = String.Empty

            FechamentoMaskedTextBox.Clear()
            pagtoLabel.Text = String.Empty
            descLabel.Text = String.Empty
            limCliLabel.Text = String.Empty
            debCliLabel.Text = String.Empty
            sldCliLabel.Text = String.Empty

            debDepLabel.Text = String.Empty
            limDepLabel.Text = String.Empty
            sldDepLabel.Text = String.Empty
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro LimpaTela", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Copies one shared row into the screen: "C" client, "D" dependent, "E" sub-dependent appended
    ''' to the dependent name, "L" resets to empty text and "0,00". The char is upper-cased first,
    ''' so "c" works too; any other letter changes nothing.
    ''' </summary>
    Private Sub PreencheForm(ByVal tipoChar As Char)
        Try
            Select Case UCase(tipoChar)
                Case "C"
                    With TorneRia.publica.oCliDataRow
                        cliTextBox.Text = .Item("NOME_FANTASIA").ToString
                        If Not .Item("DTA_VENCIMENTO") Is DBNull.Value Then
                            FechamentoMaskedTextBox.Text = _oData.DToC(.Item("DTA_VENCIMENTO"))
                        Else
                            FechamentoMaskedTextBox.Clear()
                        End If
                        ' A blank PERCT_FATURA or DESCONTO shows "0,00" instead of an empty label.
                        pagtoLabel.Text = CStr(IIf(Trim(CStr(.Item("PERCT_FATURA").ToString)) <> String.Empty, .Item("PERCT_FATURA").ToString, "0,00"))
                        descLabel.Text = CStr(IIf(Trim(CStr(.Item("DESCONTO").ToString)) <> String.Empty, .Item("DESCONTO").ToString, "0,00"))
                        ' Client amounts come from oDadosCli strings: the comma becomes a dot
                        ' before GetValueNothing (fallback "0") and FormatDec with two decimals,
                        ' e.g. cliLimite "1500,5" is passed on as "1500.5". Dependent amounts in
                        ' "D" and "E" are shown as stored, without this step.
                        limCliLabel.Text = Auxiliares.Publicas.objAUX.FormatDec(GetValueNothing(TorneRia.publica.oDadosCli.cliLimite.Replace(",", "."), "0"), 2, True)
                        debCliLabel.Text = Auxiliares.Publicas.objAUX.FormatDec(GetValueNothing(TorneRia.publica.oDadosCli.cliDebito.Replace(",", "."), "0"), 2, True)
                        sldCliLabel.Text = Auxiliares.Publicas.objAUX.FormatDec(GetValueNothing(TorneRia.publica.oDadosCli.cliSaldo.Replace(",", "."), "0"), 2, True)
                    End With
                Case "D"
                    With TorneRia.publica.oDepDataRow
                        depTextBox.Text = .Item("NOME_CONSUMIDOR").ToString
                        debDepLabel.Text = TorneRia.publica.oDadosCli.depDebito
                        limDepLabel.Text = TorneRia.publica.oDadosCli.depLimite
                        sldDepLabel.Text = TorneRia.publica.oDadosCli.depSaldo
                    End With
                Case "E"
                    With TorneRia.publica.oDepDepDataRow
                        ' The " \ " separator builds "dependent \ sub-dependent", the exact text
                        ' VerificaDep rebuilds to decide whether depTextBox was edited; e.g. "DEP
                        ' A" becomes "DEP A \ DEP B".
                        depTextBox.Text &= " \ " & .Item("NOME_CONSUMIDOR").ToString
                        debDepLabel.Text = TorneRia.publica.oDadosCli.depdepDebito
                        limDepLabel.Text = TorneRia.publica.oDadosCli.depdepLimite
                        sldDepLabel.Text = TorneRia.publica.oDadosCli.depdepSaldo
                    End With
                ' "L" resets the screen only; the shared rows stay as they are.
                Case "L"
                    cliTextBox.Text = String.Empty
                    FechamentoMaskedTextBox.Clear()
                    pagtoLabel.Text = "0,00"
                    descLabel.Text = "0,00"
                    limCliLabel.Text = "0,00"
                    debCliLabel.Text = "0,00"
                    sldCliLabel.Text = "0,00"

                    depTextBox.Text = String.Empty
                    debDepLabel.Text = "0,00"
                    limDepLabel.Text = "0,00"
                    sldDepLabel.Text = "0,00"

                    obsTextBox.Text = String.Empty

            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro PreencheForm", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Any sender other than f9Button is cancelled while _bSair is True, so the window's own close
    ''' box does nothing. With f9Button this event is cancelled too, but _bSair is cleared and Close
    ''' raises a nested FormClosing that passes untouched.
    ''' </summary>
    Private Sub rtCli001_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Try
            If _bSair Then
                If sender IsNot f9Button Then
                    e.Cancel = True
                Else
                    e.Cancel = True
                    _bSair = False
                    Me.Close()
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro rtCli001_FormClosing", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Connects, links _oDadosVda to _oPub, clears the screen and, when the caller preloaded
    ''' oCliDataRow, registers and shows the client, its dependent and sub-dependent. F12 is enabled
    ''' only when a dependent row is present.
    ''' </summary>
    Private Sub rtCli001_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim oServer As Conexao.Util.Server

        Try
            '----- Passar o tipo de conexão
            If Almevik.ProPublicas.VerDadosInicial(Me, oServer, _
                               Conexao.GenericCommand.GenericConnection, _
                               False, False, _
                               Almevik.ProPublicas.sCodLoja, True, True, False, _tpConexao, False) = False Then
                ' A failed connection closes the form through the F9 route, so nothing can be
                ' entered.
                MessageBox.Show(Me, "Não Foi Possível Conectar ao Banco de Dados !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
                f9Button_Click(f9Button, New EventArgs)
                Exit Sub
            End If

            ' Has to precede any f12Button_Click run, which reads valorVendaPRZ and streg from
            ' _oPub.DadosGerais.
            _oPub.DadosGerais = _oDadosVda

            LimpaTela()
            ' Inputs start disabled and are enabled below only when a dependent row is preloaded.
            habilitaDesabilita(False)

            If TorneRia.publica.oCliDataRow IsNot Nothing Then

                _oPub.StructureManager("I", "C", TorneRia.publica.oCliDataRow)
                PreencheForm("C")

                If TorneRia.publica.oDepDataRow IsNot Nothing Then
                    habilitaDesabilita(True)
                    ' depDepTextBox stays disabled even after habilitaDesabilita(True); the
                    ' sub-dependent is reached only through the searches from depTextBox.
                    depDepTextBox.Enabled = False
                    f12Button.Enabled = True

                    _oPub.StructureManager("I", "D", TorneRia.publica.oDepDataRow)
                    PreencheForm("D")

                    If TorneRia.publica.oDepDepDataRow IsNot Nothing Then
                        depDepTextBox.Enabled = False

                        _oPub.StructureManager("I", "E", TorneRia.publica.oDepDepDataRow)
                        PreencheForm("E")
                    End If

                    ' Moves focus to the next control in tab order.
                    SelectNextControl(Me.ActiveControl, True, True, True, True)
                Else
                    ' Without a dependent, F12 stays off until one is identified.
                    f12Button.Enabled = False
                End If

            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro rtCli001_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Validates a preloaded client after the window is visible, so prompts from VerificaCliente
    ''' appear over it. The Server and OffLine branches run the same steps; OffLine only marks the
    ''' title and warns first. The balance-visibility setting is read only on Server.
    ''' </summary>
    Private Sub rtCli001_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Dim vlrLimite As Decimal = 0
        Dim sCaixa As String = String.Empty

        Try
            ' Starts False and is set True below when the shown client name differs from the row.
            _bMudouCli = False
            If _tpConexao = Auxiliar.TipoConexao.Server Then

                If TorneRia.publica.oCliDataRow IsNot Nothing Then
                    ' A client with COD_EXTERNO filled is accepted as is: F12 is enabled and the
                    ' inputs stay locked, without calling VerificaCliente.
                    If Not Trim(GetValueDBNull(TorneRia.publica.oCliDataRow("COD_EXTERNO"), "")) = "" Then
                        f12Button.Enabled = True
                        habilitaDesabilita(False)
                    Else
                        habilitaDesabilita(False)

                        ' The literal False goes into the ByRef Bfaz, so its result is not kept;
                        ' what matters here is the state VerificaCliente leaves in the shared rows
                        ' and controls.
                        Call VerificaCliente(False)

                        ' VerificaCliente may have set oCliDataRow to Nothing, hence the recheck;
                        ' normal consumers are left out of this comparison.
                        If Not TorneRia.publica.oCliDataRow Is Nothing AndAlso cliTextBox.Text <> "" _
                            AndAlso TorneRia.publica.oCliDataRow("COD_TIPO_CLIENTE") <> Auxiliares.Auxiliar.tipoClienteEnum.ConsumidorNormal Then

                            ' A matching name records the client code in _sCliente, which
                            ' cliTextBox_KeyPress later uses to detect a client change.
                            If TorneRia.publica.oCliDataRow("NOME_FANTASIA").ToString.Trim = Trim(cliTextBox.Text) Then
                                _bMudouCli = False
                                _sCliente = TorneRia.publica.oCliDataRow("COD_CLIENTE")
                            Else
                                _bMudouCli = True
                            End If
                        End If

                        ' With a dependent present, F12 and the observation box open, and focus
                        ' goes to the due date when VerificaAcesso allowed editing it, otherwise
                        ' to F12.
                        If TorneRia.publica.oDepDataRow IsNot Nothing Then
                            f12Button.Enabled = True
                            obsTextBox.Enabled = True
                            If FechamentoMaskedTextBox.Enabled Then
                                FechamentoMaskedTextBox.Select()
                                FechamentoMaskedTextBox.Focus()
                                FechamentoMaskedTextBox.SelectAll()
                            Else
                                f12Button.Select()
                                f12Button.Focus()
                            End If
                        End If

                    End If
                Else
                    f12Button.Enabled = False
                    habilitaDesabilita(False)
                End If

            Else
                ' OffLine mode: the title gains " Off-Line" and the user is warned before the same
                ' steps as on Server run.
                Me.Text = Me.Text & " Off-Line"
                MessageBox.Show(Me, "Cliente Trabalhando Offline.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)

                If TorneRia.publica.oCliDataRow IsNot Nothing Then
                    If Not Trim(GetValueDBNull(TorneRia.publica.oCliDataRow("COD_EXTERNO"), "")) = "" Then
                        f12Button.Enabled = True
                        habilitaDesabilita(False)
                    Else
                        habilitaDesabilita(False)

                        Call VerificaCliente(False)

                        If Not TorneRia.publica.oCliDataRow Is Nothing AndAlso cliTextBox.Text <> "" _
                            AndAlso TorneRia.publica.oCliDataRow("COD_TIPO_CLIENTE") <> Auxiliares.Auxiliar.tipoClienteEnum.ConsumidorNormal Then

                            If TorneRia.publica.oCliDataRow("NOME_FANTASIA").ToString.Trim = Trim(cliTextBox.Text) Then
                                _bMudouCli = False
                                _sCliente = TorneRia.publica.oCliDataRow("COD_CLIENTE")
                            Else
                                _bMudouCli = True
                            End If
                        End If

                        If TorneRia.publica.oDepDataRow IsNot Nothing Then
                            f12Button.Enabled = True
                            obsTextBox.Enabled = True
                            If FechamentoMaskedTextBox.Enabled Then
                                FechamentoMaskedTextBox.Select()
                                FechamentoMaskedTextBox.Focus()
                                FechamentoMaskedTextBox.SelectAll()
                            Else
                                f12Button.Select()
                                f12Button.Focus()
                            End If
                        End If

                    End If
                Else
                    f12Button.Enabled = False
                    habilitaDesabilita(False)
                End If
            End If

            '----- Tentar Identificar se o Saldo vai ser Exibido
            Try
                ' Inner Try so a failure reading this setting keeps the rest of Shown's work. Only
                ' "N", in either case, hides the client limit, debit and balance with their
                ' captions Label2 to Label4; any other value shows them, and OffLine keeps the
                ' designer visibility.
                If _tpConexao = Auxiliar.TipoConexao.Server Then
                    Configuracao(Nothing, "Geral", "Identifica Saldo", sCaixa, ConfiguracaoEnum.ConfigRegEditAtendLocal, "", Almevik.ProPublicas.sCodLoja, _tpConexao, "RW")
                    If sCaixa.ToUpper = ("N") Then
                        '----- Tira o Saldo da Tela
                        sldCliLabel.Visible = False
                        debCliLabel.Visible = False
                        limCliLabel.Visible = False

                        Label2.Visible = False
                        Label3.Visible = False
                        Label4.Visible = False
                    Else

                        '----- Exibe o Saldo na Tela
                        sldCliLabel.Visible = True
                        debCliLabel.Visible = True
                        limCliLabel.Visible = True

                        Label2.Visible = True
                        Label3.Visible = True
                        Label4.Visible = True
                    End If
                End If

            Catch ex As Exception
                MessageBox.Show(Me, ex.Message, "Erro rtCli001_Shown - Saldo -", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro rtCli001_Shown - ", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Checks the client in oCliDataRow against the text in cliTextBox and applies the rules of its
    ''' type. Bfaz returns whether the client may proceed; it is set True when the text does not
    ''' match the row, since nothing is checked then. A rejected client is removed from oCliDataRow
    ''' and sCodCliente.
    ''' </summary>
    Private Sub VerificaCliente(Optional ByRef Bfaz As Boolean = False)
        Dim sMensagem As String = New String(String.Empty)
        Dim sDebug As String = New String(String.Empty)
        Dim frmObs As New FormObs

        Try

            ' The "Debug/Verifica" setting defaults to "N"; "S" shows a message box before each
            ' step.
            sDebug = "N"
            Configuracao(Nothing, "Debug", "Verifica", sDebug, ConfiguracaoEnum.ConfigRegEditLocal, "", Almevik.ProPublicas.sCodLoja, _tpConexao, "RW")
            If sDebug = "S" Then
                MessageBox.Show(Me, "Verificando Cliente")
            End If

            ' The text matches the row in two ways: a code before the first "-", or the whole
            ' name. E.g. "123 - LOJA" has "-" at index 4, so "123" is compared with COD_CLIENTE; a
            ' "-" at index 0 is not taken as a code separator.
            If (cliTextBox.Text.IndexOf("-") > 0 AndAlso TorneRia.publica.oCliDataRow("COD_CLIENTE") = Trim(cliTextBox.Text.Substring(0, cliTextBox.Text.IndexOf("-")))) _
                OrElse TorneRia.publica.oCliDataRow("NOME_FANTASIA").ToString.Trim = cliTextBox.Text.Trim Then
                If sDebug = "S" Then
                    MessageBox.Show(Me, "Verificando Tipo de Cliente")
                End If
                '----- Verifica o Tipo do Cliente
                Select Case TorneRia.publica.oCliDataRow("COD_TIPO_CLIENTE")
                    ' This type is filled in and sent straight to F12; the dependent inputs stay
                    ' disabled.
                    Case Auxiliares.Auxiliar.tipoClienteEnum.ConsumidorUsoExclusivoConvenio
                        PreencheForm("C")
                        habilitaDesabilita(False)
                        f12Button.Enabled = True
                        f12Button.Focus()

                    ' Convênio types: a blocked status needs an override, then a due date or
                    ' positive debt triggers VerVencimento; a refusal at either step clears the
                    ' client.
                    Case Auxiliares.Auxiliar.tipoClienteEnum.ConsumidorComXCB, Auxiliares.Auxiliar.tipoClienteEnum.ConsumidorConvenio

                        Bfaz = True
                        If sDebug = "S" Then
                            MessageBox.Show(Me, "Verificando Status do Cliente")
                        End If

                        ' STATUS_CLIENTE "B" replaces Bfaz with the answer of
                        ' AutorizarClienteBloqueado.
                        If TorneRia.publica.oCliDataRow("STATUS_CLIENTE") = "B" Then
                            Bfaz = AutorizarClienteBloqueado(Almevik.ProPublicas.sUser, _
                                                             Auxiliares.Publicas.drEmpresa("COD_LOJA"), False)
                        End If

                        '----- Verifica Data de Vencimento do Cliente
                        If Bfaz Then

                            If sDebug = "S" Then
                                MessageBox.Show(Me, "Verificando Vencimento do Cliente")
                            End If

                            ' The due-date check runs when DTA_VENCIMENTO is not NULL or
                            ' cliDebito, read with CDbl, is above zero; a client with neither
                            ' keeps Bfaz True.
                            If TorneRia.publica.oCliDataRow("DTA_VENCIMENTO") IsNot DBNull.Value OrElse CDbl(TorneRia.publica.oDadosCli.cliDebito) > 0 Then

                                ' Pauses the UI thread for 500 ms before VerVencimento.
                                Thread.Sleep(500)
                                If sDebug = "S" Then
                                    MessageBox.Show(Me, "Verificando Autorizacao de Vencimento do Cliente")
                                End If

                                ' VerVencimento receives the client code, the due date (Nothing
                                ' when NULL), DIAS_CARENCIA (0 when NULL) and the company billing
                                ' date; its Boolean result becomes Bfaz.
                                Bfaz = TorneRia.publica.VerVencimento(TorneRia.publica.sCodCliente, GetValueDBNull(TorneRia.publica.oCliDataRow("DTA_VENCIMENTO"), Nothing), GetValueDBNull(TorneRia.publica.oCliDataRow("DIAS_CARENCIA"), 0), _
                                                                        Auxiliares.Publicas.drEmpresa("DTA_FATURAMENTO"), True, Almevik.ProPublicas.sUser, Almevik.ProPublicas.sCodLoja, Nothing)
                            End If

                            ' An accepted client opens depTextBox, and a stored observation
                            ' returned by CheckObs for the argument "1" is shown in a modal
                            ' FormObs.
                            If Bfaz Then
                                depTextBox.Enabled = True
                                SelectNextControl(Me.ActiveControl, True, True, True, True)

                                '----- Verificando Observação Cliente
                                If sDebug = "S" Then
                                    MessageBox.Show(Me, "Verificando observacao do Cliente")
                                End If
                                If CheckObs(TorneRia.publica.oCliDataRow("COD_CLIENTE"), "1", sMensagem) Then
                                    frmObs.textObs.Text = sMensagem
                                    frmObs.ShowDialog(Me)
                                    frmObs.Dispose()
                                End If

                            Else
                                ' Clearing oCliDataRow and sCodCliente makes later checks treat
                                ' the client as not identified.
                                TorneRia.publica.oCliDataRow = Nothing
                                TorneRia.publica.sCodCliente = ""
                                TorneRia.publica.oCliDataRow = Nothing
                            End If
                        Else
                            TorneRia.publica.oCliDataRow = Nothing
                            TorneRia.publica.sCodCliente = ""
                            TorneRia.publica.oCliDataRow = Nothing
                        End If

                    ' Normal consumers are registered at once; a loaded dependent and
                    ' sub-dependent are registered and shown, and F12 is enabled even without a
                    ' dependent.
                    Case Auxiliares.Auxiliar.tipoClienteEnum.ConsumidorNormal

                        If sDebug = "S" Then
                            MessageBox.Show(Me, "Preenchimento Cliente")
                        End If

                        _oPub.StructureManager("I", "C", TorneRia.publica.oCliDataRow)
                        PreencheForm("C")

                        '----- Verifica Consumidor Normal

                        If sDebug = "S" Then
                            MessageBox.Show(Me, "Verificando Dependente do Cliente")
                        End If

                        If TorneRia.publica.oDepDataRow IsNot Nothing Then

                            depTextBox.Enabled = True
                            obsTextBox.Enabled = True
                            f12Button.Enabled = True

                            _oPub.StructureManager("I", "D", TorneRia.publica.oDepDataRow)

                            If sDebug = "S" Then
                                MessageBox.Show(Me, "Preenchimento dep do Cliente")
                            End If

                            PreencheForm("D")

                            '----- Seleciona o Dependente do Dependente
                            If sDebug = "S" Then
                                MessageBox.Show(Me, "Verificando dep do dep do Cliente")
                            End If

                            If TorneRia.publica.oDepDepDataRow IsNot Nothing Then
                                _oPub.StructureManager("I", "E", TorneRia.publica.oDepDepDataRow)
                                If sDebug = "S" Then
                                    MessageBox.Show(Me, "Preenchimento dep do dep do Cliente")
                                End If
                                PreencheForm("E")
                            End If

                            SelectNextControl(Me.ActiveControl, True, True, True, True)
                        End If

                        If f12Button.Enabled = False Then
                            f12Button.Enabled = True
                        End If

                    ' Any other type may not pay on credit terms: the client is cleared and Bfaz
                    ' keeps the caller's value.
                    Case Else
                        MessageBox.Show("Pagamento a Prazo Não Autorizado Para Este Tipo de Cliente!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        TorneRia.publica.oCliDataRow = Nothing
                        TorneRia.publica.sCodCliente = ""
                        TorneRia.publica.oCliDataRow = Nothing
                        _sCodClienteString = String.Empty
                End Select
            Else
                ' The text does not match the row, so there is nothing to check and the client
                ' counts as accepted.
                Bfaz = True
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro VerificaCliente", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' True only when permission 421 is granted, a client row exists and the client's due date in
    ''' DToS form sorts before the company billing date; a NULL on either side becomes Date.Now. The
    ''' result enables FechamentoMaskedTextBox, and errors are rethrown with the method name.
    ''' </summary>
    Private Function VerificaAcesso() As Boolean
        Dim retorno As Boolean
        Dim sDtaVenc As String

        Try
            retorno = Conexao.Permissao.Autoriza_Modulo_Funcao(421, Almevik.ProPublicas.sUser, Almevik.ProPublicas.sCodLoja, Conexao.GenericCommand.GenericConnection, False, "", False)
            retorno = retorno AndAlso TorneRia.publica.oCliDataRow IsNot Nothing

            If retorno Then
                sDtaVenc = _oData.DToS(Auxiliares.Publicas.objAUX.GetValueDBNull(Auxiliares.Publicas.drEmpresa("dta_faturamento"), Date.Now))
                ' Compares the DToS strings with <, so the result follows their text ordering.
                retorno = _oData.DToS(Auxiliares.Publicas.objAUX.GetValueDBNull(TorneRia.publica.oCliDataRow("dta_vencimento"), Date.Now)) < sDtaVenc
            End If
        Catch ex As Exception
            Throw New Exception("Erro VerificaAcesso" + vbNewLine + ex.Message)
        End Try

        Return retorno
    End Function

    ''' <summary>
    ''' Decides whether F12 may go ahead with the dependent in depTextBox. OffLine only needs
    ''' non-empty text; on Server the text has to belong to a loaded oDepDataRow. Text that differs
    ''' from the stored names leads the user to search again or restore them, and False is returned
    ''' only when the dependent is missing or an error occurs.
    ''' </summary>
    Private Function VerificaDep() As Boolean
        Dim sDepArray As String = String.Empty
        Dim resultado As Boolean
        Try

            resultado = True
            If _tpConexao = Auxiliares.Auxiliar.TipoConexao.OffLine Then

                If Trim(depTextBox.Text) = String.Empty Then
                    MessageBox.Show("Por Favor Selecione um Dependente.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                    depTextBox.Select()
                    resultado = False
                End If

            Else
                If Trim(depTextBox.Text) = String.Empty OrElse (Trim(depTextBox.Text) <> String.Empty AndAlso TorneRia.publica.oDepDataRow Is Nothing) Then
                    MessageBox.Show("Por Favor Selecione um Dependente.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                    depTextBox.Select()
                    resultado = False

                ElseIf TorneRia.publica.oDepDataRow IsNot Nothing Then
                    ' Builds the same text PreencheForm "D" and "E" produce, so an unedited box
                    ' matches exactly.
                    sDepArray = TorneRia.publica.oDepDataRow("NOME_CONSUMIDOR").ToString

                    If TorneRia.publica.oDepDepDataRow IsNot Nothing Then
                        sDepArray &= " \ " & TorneRia.publica.oDepDepDataRow("NOME_CONSUMIDOR").ToString
                    End If
                    If depTextBox.Text <> sDepArray Then
                        '----- Quer Trocar o Dependente ?
                        If MessageBox.Show("Deseja Trocar o Dependente?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
                            TorneRia.publica.oDepDataRow = Nothing
                            TorneRia.publica.oDepDepDataRow = Nothing
                            ' Clearing both rows and simulating Enter reruns the dependent search
                            ' with the typed text.
                            depTextBox_KeyPress(depTextBox, New KeyPressEventArgs(ChrW(13)))
                        Else

                            '----- Seleciona o dependente
                            If TorneRia.publica.oDepDataRow IsNot Nothing Then
                                ' Answering No restores the stored dependent names on screen and
                                ' reopens F12 and the inputs.
                                habilitaDesabilita(True)
                                depDepTextBox.Enabled = False
                                f12Button.Enabled = True

                                _oPub.StructureManager("I", "D", TorneRia.publica.oDepDataRow)
                                PreencheForm("D")

                                '----- Seleciona o Dependente do Dependente
                                If TorneRia.publica.oDepDepDataRow IsNot Nothing Then
                                    depDepTextBox.Enabled = False

                                    _oPub.StructureManager("I", "E", TorneRia.publica.oDepDepDataRow)
                                    PreencheForm("E")
                                End If

                                SelectNextControl(Me.ActiveControl, True, True, True, True)
                            Else
                                f12Button.Enabled = False
                            End If
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro VerificaDep", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            resultado = False
        End Try
        Return resultado
    End Function

    ''' <summary>
    ''' On Enter: builds the sector filter, searches for the client and on success registers it,
    ''' resets dependents when the client changed and runs VerificaCliente. When nothing is found on
    ''' Server, an unknown client may be registered through FormCli001 if code 351 is granted.
    ''' </summary>
    Private Sub cliTextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles cliTextBox.KeyPress
        Dim objF As New SFiles
        Dim ok As Boolean = False
        Dim VerCliente As Boolean = False
        Dim setores As String = String.Empty
        Dim iCont As Integer
        Dim sSqlData As String = New String(String.Empty)
        Try
            If e.KeyChar = ChrW(13) Then
                ' The "Filtro/Setor" setting becomes a quoted, comma-separated list for
                ' PesquisaCliente: a single value 05 becomes '05', and a list whose RetString
                ' items are 01 and 02 becomes '01','02'.
                Call Configuracao(Me, "Filtro", "Setor", setores, ConfiguracaoEnum.ConfigRegEditAtendLocal, "", Almevik.ProPublicas.sCodLoja, _tpConexao, "RW")
                If setores <> String.Empty Then
                    If setores.IndexOf(",") >= 0 Then
                        Auxiliares.Publicas.objAUX.AjeitaPath(setores, ",")
                        sSqlData = String.Empty

                        For iCont = 0 To Auxiliares.Publicas.objSTR.Occurs(setores, ",") - 1
                            If iCont > 0 Then
                                sSqlData &= ","
                            End If
                            sSqlData &= "'" & Auxiliares.Publicas.objSTR.RetString(setores, ",", iCont + 1) & "'"
                        Next iCont

                        setores = sSqlData
                    Else
                        setores = "'" & setores & "'"
                    End If
                End If
                ' An empty search asks for confirmation first, because it may return many clients.
                If Trim(cliTextBox.Text) = String.Empty Then
                    If MessageBox.Show(Me, "Sem Informações a Pesquisa Pode Demorar, Continua Mesmo Assim ?", "Informação", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.No Then
                        cliTextBox.Select()
                        Exit Sub
                    End If
                End If

                ' PesquisaCliente fills oCliDataRow and _sCodClienteString; VerCliente is passed
                ' in and read below to decide whether registration is offered.
                If Diversos.PesquisaCliente(Me, cliTextBox.Text.Trim, TorneRia.publica.oCliDataRow, _
                                            Conexao.GenericCommand.GenericConnection, _sCodClienteString, -1, setores, VerCliente) Then

                    ' The screen is reset before the new client is shown.
                    PreencheForm("L")

                    ' A client different from _sCliente drops the old dependent rows, sets
                    ' _bMudouCli and disables F12 until the new dependent is chosen.
                    If Not TorneRia.publica.oCliDataRow Is Nothing AndAlso _sCliente <> TorneRia.publica.oCliDataRow("COD_CLIENTE") Then
                        habilitaDesabilita(False)
                        TorneRia.publica.oDepDataRow = Nothing
                        TorneRia.publica.oDepDepDataRow = Nothing
                        _bMudouCli = True
                        f12Button.Enabled = False
                        LimpaTela()
                    End If

                    ' Showing NOME_FANTASIA here makes the name comparison in VerificaCliente
                    ' match, so its type rules run for the search result.
                    cliTextBox.Text = TorneRia.publica.oCliDataRow("NOME_FANTASIA")
                    _oPub.StructureManager("I", "C", TorneRia.publica.oCliDataRow)

                    ' sCodCliente mirrors the client code; the OffLine F12 path tests it instead
                    ' of the row.
                    TorneRia.publica.sCodCliente = TorneRia.publica.oCliDataRow("COD_CLIENTE")

                    PreencheForm("C")

                    Call VerificaCliente(ok)


                    ' ok is False in every branch of VerificaCliente that clears oCliDataRow, so
                    ' AndAlso stops before the row is read. Normal consumers get F12 here because
                    ' the F12 key path lets them through without VerificaDep.
                    If (ok AndAlso TorneRia.publica.oCliDataRow("COD_TIPO_CLIENTE") = Auxiliares.Auxiliar.tipoClienteEnum.ConsumidorNormal) Then
                        f12Button.Enabled = True
                    End If

                Else

                    '----- Verifica se Vai Cadastrar Cliente
                    If _tpConexao = Auxiliares.Auxiliar.TipoConexao.Server Then
                        ' Registration is offered only on Server, when VerCliente is False and
                        ' code 351 is granted; code 616 sets bCgCpfBranco on the new form and the
                        ' typed text becomes sNomeIden.
                        If Not VerCliente AndAlso Conexao.Permissao.Autoriza_Modulo_Funcao(351, _sCaixa, Almevik.ProPublicas.sCodLoja, Conexao.GenericCommand.GenericConnection, False, "", False) Then
                            If MessageBox.Show(Me, "Desejar Cadastrar ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, _
                                            MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                                Dim fCli001 As New Formcli001.FormCli001

                                fCli001.bIden = True
                                fCli001.bCgCpfBranco = Conexao.Permissao.Autoriza_Modulo_Funcao(616, _sCaixa, Almevik.ProPublicas.sCodLoja, Conexao.GenericCommand.GenericConnection, False, "", False)
                                fCli001.sNomeIden = cliTextBox.Text

                                fCli001.ShowDialog(Me)
                                fCli001.Dispose()
                            Else
                                cliTextBox.Select()
                            End If
                        ElseIf Not VerCliente Then
                            MessageBox.Show(Me, "Cadastro de Cliente Não Permitido !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                            cliTextBox.Select()
                        End If
                    End If

                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro cliTextBox_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' On Enter: searches for a dependent of the loaded client, lets FormDep001 register one when
    ''' none is found, then checks FLAG_BLOQUEIO, loads any sub-dependent and shows the observation
    ''' of the deepest row found. The dependent held before the search is kept in codigoDependente
    ''' and dr to tell a new choice from the same one.
    ''' </summary>
    Private Sub depTextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles depTextBox.KeyPress
        Dim codigoDependente As String
        Dim dr As DataRow = Nothing
        Dim codigoCliTemp As String = New String(String.Empty)
        Try
            If e.KeyChar = ChrW(13) Then
                codigoDependente = String.Empty
                If Trim(depTextBox.Text) = String.Empty AndAlso _
                   MessageBox.Show("Se Não Digitar Algo, Sua Pesquisa Pode Demorar um Pouco. Deseja Continuar Mesmo Assim?", "Informação", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.No Then
                    depTextBox.Select()
                    Exit Sub
                End If
                ' codigoDependente and dr remember the previous dependent; they stay empty on a
                ' first search.
                If TorneRia.publica.oDepDataRow IsNot Nothing Then
                    codigoDependente = TorneRia.publica.oDepDataRow("COD_CONSUMIDOR").ToString
                    dr = TorneRia.publica.oDepDataRow
                End If

                Try
                    ' codigoCliTemp ("S" or "N") goes to Cadastrardep: outside attendance
                    ' permission 352 is needed for "S", in attendance 565; any error gives "N".
                    Dim Form As String = _sCaixa
                    If Not _bAtendimento AndAlso Not Conexao.Permissao.Autoriza_Modulo_Funcao(352, Form, Auxiliares.Publicas.drEmpresa("COD_LOJA"), Conexao.GenericCommand.GenericConnection, False, "", False) Then
                        codigoCliTemp = "N"
                    ElseIf Not _bAtendimento OrElse (_bAtendimento AndAlso Conexao.Permissao.Autoriza_Modulo_Funcao(565, Form, Auxiliares.Publicas.drEmpresa("COD_LOJA"), Conexao.GenericCommand.GenericConnection, False, "", False)) Then
                        codigoCliTemp = "S"
                    Else
                        codigoCliTemp = "N"
                    End If
                Catch ex As Exception
                    codigoCliTemp = "N"
                End Try

                ' pesquisadepe may replace oDepDataRow and receives _sCodDependente; its Boolean
                ' says whether a dependent was found.
                _temDependente = Diversos.pesquisadepe(TorneRia.publica.oCliDataRow("COD_CLIENTE"), depTextBox.Text, _
                                                       TorneRia.publica.oDepDataRow, Conexao.GenericCommand.GenericConnection, _sCodDependente, False)

                '----- Verifica se a Pesquisa do Dependente já Foi Feita
                If TorneRia.publica.oDepDataRow IsNot Nothing AndAlso Trim(codigoDependente) = String.Empty Then
                    ' On a first search the found row becomes the reference, so codigoDependente
                    ' equals the new code and the same-dependent branch below runs.
                    codigoDependente = TorneRia.publica.oDepDataRow("COD_CONSUMIDOR").ToString
                    dr = TorneRia.publica.oDepDataRow
                End If


                ' No dependent found: Cadastrardep may register one and fill oDepDataRow, whose
                ' code then becomes the reference.
                If Not _temDependente Then
                    Dim f As New FormDep001.Cadastro
                    _temDependente = f.Cadastrardep(Me, codigoCliTemp, TorneRia.publica.oCliDataRow("COD_CLIENTE"), depTextBox.Text, TorneRia.publica.oDepDataRow, Conexao.GenericCommand.GenericConnection)
                    If TorneRia.publica.oDepDataRow IsNot Nothing Then
                        codigoDependente = TorneRia.publica.oDepDataRow("COD_CONSUMIDOR")
                        dr = TorneRia.publica.oDepDataRow
                    End If
                End If

                ' Nothing is registered unless a dependent exists and a reference code was taken.
                If _temDependente AndAlso Trim(codigoDependente) <> String.Empty Then
                    Dim codigo As String

                    If _temDependente Then
                        ' codigo is the code now in oDepDataRow; comparing it with
                        ' codigoDependente tells a newly chosen dependent from the previous one.
                        codigo = TorneRia.publica.oDepDataRow("COD_CONSUMIDOR")
                    Else
                        codigo = codigoDependente
                    End If

                    _oPub.StructureManager("I", "D", TorneRia.publica.oDepDataRow)

                    PreencheForm("D")

                    ' New dependent: FLAG_BLOQUEIO "A" proceeds, "B" needs
                    ' AutorizarClienteBloqueado, any other value is refused and the row cleared.
                    ' Example: previous code 10, the search picks 12 with flag "B", and without
                    ' authorization oDepDataRow becomes Nothing and F12 is disabled.
                    If codigoDependente <> codigo Then
                        '----- Verifica se não está Excluido Dependente
                        If TorneRia.publica.oDepDataRow("FLAG_BLOQUEIO") = "A" Then

                            ' _sCodDependente, filled through pesquisadepe, is the parent code for
                            ' the sub-dependent search.
                            Diversos.pesquisaDepDep(TorneRia.publica.oCliDataRow("COD_CLIENTE").ToString, _sCodDependente, String.Empty, TorneRia.publica.oDepDepDataRow, Conexao.GenericCommand.GenericConnection, Me._oADO, _temDepDep, "")

                            If TorneRia.publica.oDepDepDataRow IsNot Nothing Then
                                _oPub.StructureManager("I", "E", TorneRia.publica.oDepDepDataRow)
                                PreencheForm("E")
                            End If

                            f12Button.Enabled = True
                            obsTextBox.Enabled = True
                            obsTextBox.Focus()
                        ElseIf TorneRia.publica.oDepDataRow("FLAG_BLOQUEIO") = "B" Then
                            If AutorizarClienteBloqueado(Almevik.ProPublicas.sUser, Auxiliares.Publicas.drEmpresa("COD_LOJA"), True) Then

                                Diversos.pesquisaDepDep(TorneRia.publica.oCliDataRow("COD_CLIENTE").ToString, _sCodDependente, String.Empty, TorneRia.publica.oDepDepDataRow, Conexao.GenericCommand.GenericConnection, Me._oADO, _temDepDep, "")

                                If TorneRia.publica.oDepDepDataRow IsNot Nothing Then
                                    _oPub.StructureManager("I", "E", TorneRia.publica.oDepDepDataRow)
                                    PreencheForm("E")
                                End If

                                f12Button.Enabled = True
                                obsTextBox.Enabled = True
                                obsTextBox.Focus()
                            Else
                                TorneRia.publica.oDepDataRow = Nothing
                                f12Button.Enabled = False
                                depTextBox.Select()
                            End If
                        Else
                            MessageBox.Show("Não é permitido a Identificação de Dependentes Excluídos", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                            TorneRia.publica.oDepDataRow = Nothing
                        End If
                    Else
                        '----- Verifica se Está Excluido Dependente
                        If TorneRia.publica.oDepDataRow("FLAG_BLOQUEIO") = "B" Then
                            ' Same dependent as before: only flag "B" asks for authorization, and
                            ' a refusal clears the row and sends focus back to depTextBox.
                            If AutorizarClienteBloqueado(Almevik.ProPublicas.sUser, Auxiliares.Publicas.drEmpresa("COD_LOJA"), True) Then

                                Diversos.pesquisaDepDep(TorneRia.publica.oCliDataRow("COD_CLIENTE").ToString, _sCodDependente, String.Empty, TorneRia.publica.oDepDepDataRow, Conexao.GenericCommand.GenericConnection, Me._oADO, _temDepDep, "")

                                If TorneRia.publica.oDepDepDataRow IsNot Nothing Then
                                    _oPub.StructureManager("I", "E", TorneRia.publica.oDepDepDataRow)
                                    PreencheForm("E")
                                End If

                                f12Button.Enabled = True
                                obsTextBox.Enabled = True
                                obsTextBox.Focus()
                            Else
                                TorneRia.publica.oDepDataRow = Nothing
                                f12Button.Enabled = False
                                depTextBox.Select()
                            End If
                        Else

                            ' Any other flag restores the saved row dr before reloading its
                            ' sub-dependent by the row's own COD_CONSUMIDOR.
                            TorneRia.publica.oDepDataRow = dr
                            dr = Nothing

                            Diversos.pesquisaDepDep(TorneRia.publica.oCliDataRow("COD_CLIENTE").ToString, TorneRia.publica.oDepDataRow("COD_CONSUMIDOR"), String.Empty, TorneRia.publica.oDepDepDataRow, Conexao.GenericCommand.GenericConnection, Me._oADO, _temDepDep, "")
                            If TorneRia.publica.oDepDepDataRow IsNot Nothing Then
                                _oPub.StructureManager("I", "E", TorneRia.publica.oDepDepDataRow)
                                PreencheForm("E")
                            End If

                            f12Button.Enabled = True
                            obsTextBox.Enabled = True
                            obsTextBox.Focus()
                        End If
                    End If
                End If

                ' Only one observation is shown: the sub-dependent's when that row exists,
                ' otherwise the dependent's.
                If TorneRia.publica.oDepDepDataRow IsNot Nothing Then
                    If Trim(TorneRia.publica.oDepDepDataRow("OBSERVACAO").ToString) <> String.Empty Then
                        MessageBox.Show("Situação Dependente do Dependente : " & vbNewLine & Trim(TorneRia.publica.oDepDepDataRow("OBSERVACAO")), "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                    End If

                ElseIf TorneRia.publica.oDepDataRow IsNot Nothing Then
                    If Trim(TorneRia.publica.oDepDataRow("OBSERVACAO").ToString) <> String.Empty Then
                        MessageBox.Show("Situação do Dependente : " & vbNewLine & Trim(TorneRia.publica.oDepDataRow("OBSERVACAO")), "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro depTextBox_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' Enter moves focus to F12.
    ''' </summary>
    Private Sub obsTextBox_KeyDown(sender As Object, e As KeyEventArgs) Handles obsTextBox.KeyDown
        If e.KeyData = Keys.Enter Then
            f12Button.Focus()
        End If
    End Sub

    ''' <summary>
    ''' F9 closes through the f9Button route. F12 picks a path: on Server a non-normal client has to
    ''' pass VerificaDep, a normal client goes straight to f12Button_Click, and OffLine needs
    ''' sCodCliente, else VerificaDep only prompts. A mouse click on f12Button reaches
    ''' f12Button_Click without these checks.
    ''' </summary>
    Private Sub rtCli001_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Dim arg As New EventArgs()

        Try

            Select Case e.KeyValue

                Case System.Windows.Forms.Keys.F9
                    f9Button.Select()
                    f9Button_Click(f9Button, arg)

                Case System.Windows.Forms.Keys.F12
                    f12Button.Select()
                    If _tpConexao = Auxiliar.TipoConexao.Server AndAlso _
                     (TorneRia.publica.oCliDataRow IsNot Nothing AndAlso TorneRia.publica.oCliDataRow("COD_TIPO_CLIENTE") <> Auxiliares.Auxiliar.tipoClienteEnum.ConsumidorNormal AndAlso VerificaDep()) _
                     OrElse (_tpConexao = Auxiliar.TipoConexao.OffLine AndAlso TorneRia.publica.sCodCliente <> String.Empty) Then
                        ' AndAlso binds tighter than OrElse, so the test reads (Server and
                        ' non-normal client and VerificaDep) or (OffLine and sCodCliente set);
                        ' VerificaDep is evaluated only after the Server client tests pass.
                        f12Button_Click(f12Button, arg)
                    ElseIf _tpConexao = Auxiliar.TipoConexao.Server AndAlso _
                        TorneRia.publica.oCliDataRow IsNot Nothing AndAlso TorneRia.publica.oCliDataRow("COD_TIPO_CLIENTE") = Auxiliares.Auxiliar.tipoClienteEnum.ConsumidorNormal Then
                        f12Button_Click(f12Button, arg)
                    ElseIf _tpConexao = Auxiliar.TipoConexao.OffLine Then
                        ' Reached OffLine with sCodCliente empty; the return value is ignored and
                        ' VerificaDep only prompts for a dependent when the box is empty.
                        VerificaDep()
                    End If
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro rtCli001_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' When focus leaves cliTextBox with text differing from the client row, the user either
    ''' searches again (dependents cleared, Enter simulated) or restores the stored client,
    ''' dependent and sub-dependent. Any exception, including the NullReferenceException when
    ''' oCliDataRow is Nothing, is swallowed, so leaving the box never shows an error.
    ''' </summary>
    Private Sub cliTextBox_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles cliTextBox.Validated
        Try
            If Not cliTextBox.Text = TorneRia.publica.oCliDataRow("NOME_FANTASIA").ToString Then
                '----- Quer Trocar o Cliente ?
                If MessageBox.Show("Deseja Trocar o Cliente?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
                    TorneRia.publica.oDepDataRow = Nothing
                    TorneRia.publica.oDepDepDataRow = Nothing
                    cliTextBox_KeyPress(cliTextBox, New KeyPressEventArgs(ChrW(13)))
                Else

                    ' PreencheForm "C" rewrites cliTextBox with the stored name, undoing the edit.
                    PreencheForm("C")

                    '----- Seleciona o dependente
                    If TorneRia.publica.oDepDataRow IsNot Nothing Then
                        habilitaDesabilita(True)
                        depDepTextBox.Enabled = False
                        f12Button.Enabled = True

                        _oPub.StructureManager("I", "D", TorneRia.publica.oDepDataRow)
                        PreencheForm("D")

                        '----- Seleciona o Dependente do Dependente
                        If TorneRia.publica.oDepDepDataRow IsNot Nothing Then
                            depDepTextBox.Enabled = False

                            _oPub.StructureManager("I", "E", TorneRia.publica.oDepDepDataRow)
                            PreencheForm("E")
                        End If

                        SelectNextControl(Me.ActiveControl, True, True, True, True)
                    Else
                        f12Button.Enabled = False
                    End If
                End If

            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub FechamentoMaskedTextBox_GotFocus(sender As Object, e As EventArgs) Handles FechamentoMaskedTextBox.GotFocus
        Try
            ' Selecting everything lets typing replace the whole date.
            FechamentoMaskedTextBox.SelectAll()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Enter moves to the next enabled input: dependent, then observation, then F12.
    ''' </summary>
    Private Sub FechamentoMaskedTextBox_KeyDown(sender As Object, e As KeyEventArgs) Handles FechamentoMaskedTextBox.KeyDown
        Try
            If e.KeyValue = System.Windows.Forms.Keys.Enter Then
                If depTextBox.Enabled Then
                    depTextBox.Focus()
                    depTextBox.Select()
                    depTextBox.SelectAll()
                ElseIf obsTextBox.Enabled Then
                    obsTextBox.Focus()
                    obsTextBox.Select()
                    obsTextBox.SelectAll()
                Else
                    f12Button.Focus()
                    f12Button.Select()
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FechamentoMaskedTextBox_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
