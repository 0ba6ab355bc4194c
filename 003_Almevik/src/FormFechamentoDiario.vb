' Carries out the store's day closing, started either by the user's F12 or, with bAutomatico,
' straight from Shown, and lists each step on the screen. Load reads the store row into drEmpresa
' and leaves F12 enabled only when that succeeds. Fechar claims the store's closing flag, runs the
' steps in a fixed order and releases the flag in Finally; FecharCaixas, Relatorio and Executar
' are those steps, Executa runs one SQL text, and DisplayList and Aviso report progress. Every
' step shares _oCommand and _oAdo, so the steps run strictly one after another inside the event
' handlers.
Imports Conexao
Imports Auxiliares.Publicas

''' <summary>
''' Daily closing of the store: closes the cash registers into the store's own (LOJA) register,
''' backs the database up, writes the day's cash report and moves the billing date on by one day.
''' Each step is listed on the screen. The monthly inventory, demand and curves are VALNEVIK's.
''' </summary>
Public Class FormFechamentoDiario

    ''' <summary>
    ''' True when the closing starts by itself as the screen opens and no question is asked; False
    ''' when the user starts it with F12.
    ''' </summary>
    Public bAutomatico As Boolean
    ''' <summary>True once the billing date has moved on.</summary>
    Public bFezFechamento As Boolean

    ''' <summary>
    ''' Every step sets its own CommandText on this one command. Parameters are cleared right after
    ''' the flag check, so the texts built by CommandFechamentoDiario and run through Executa go
    ''' without parameters.
    ''' </summary>
    Private _oCommand As New GenericCommand
    Private _oAdo As New ADOSeven.GenericSql

    Private Sub FormFechamentoDiario_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            bFezFechamento = False
            RichTextBoxList.ReadOnly = True
            RichTextBoxList.Font = New Font("Courier New", 8, FontStyle.Regular)
            ' VerDadosInicial fills drEmpresa, which the title and message read. If it fails, F12
            ' is disabled, and that also stops the automatic run in Shown. The message names the
            ' day after the billing date, computed with AddDays(1).
            If ProPublicas.VerDadosInicial(Me, New Util.Server, _oCommand.Connection, False, False, ProPublicas.sCodLoja, True) Then
                Text &= " (" & drEmpresa("COD_LOJA").ToString & " - " & drEmpresa("DSC_LOJA").ToString & ")"
                LabelMensagem.Text = "Fechamento do Dia " & objDATA.DToC(drEmpresa("DTA_FATURAMENTO")) & vbNewLine &
                                     "Fecha os Caixas, Faz o Back-Up e Passa o Faturamento Para " & objDATA.DToC(objDATA.DToDT(drEmpresa("DTA_FATURAMENTO")).AddDays(1))
            Else
                LabelMensagem.Text = "Sem Conexão Com a Base de Dados Local"
                F12Button.Enabled = False
            End If
        Catch ex As Exception
            LabelMensagem.Text = ex.Message
            F12Button.Enabled = False
        End Try
    End Sub

    Private Sub FormFechamentoDiario_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
        ' The automatic run starts in Shown rather than Load, so the window is already visible
        ' while DisplayList writes to it. The form closes in either case; when Load disabled F12,
        ' nothing runs and bFezFechamento stays False.
        If bAutomatico Then
            If F12Button.Enabled Then bFezFechamento = Fechar()
            Close()
        End If
    End Sub

    Private Sub F12Button_Click(sender As Object, e As EventArgs) Handles F12Button.Click
        If MessageBox.Show(Me, "Confirma o Fechamento do Dia " & objDATA.DToC(drEmpresa("DTA_FATURAMENTO")) & " ?", "Atenção",
                           MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
            ' DisplayList calls DoEvents, so the button is disabled during the run to keep a
            ' second click from starting Fechar again. After a success it stays disabled, so the
            ' new day cannot be closed from this same window; after a failure it is enabled again
            ' for another try.
            F12Button.Enabled = False
            bFezFechamento = Fechar()
            F12Button.Enabled = Not bFezFechamento
        End If
    End Sub

    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        Close()
    End Sub

    Private Sub FormFechamentoDiario_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' The F12 key acts only while the button is enabled, following the state that Load and the
        ' click handler keep.
        If e.KeyCode = Keys.F12 AndAlso F12Button.Enabled Then
            F12Button.PerformClick()
        ElseIf e.KeyCode = Keys.F9 OrElse e.KeyCode = Keys.Escape Then
            F9Button.PerformClick()
        End If
    End Sub

    ''' <summary>
    ''' The newest line goes at the top. With "M" the top line is replaced instead, so a running
    ''' count overwrites the previous one.
    ''' </summary>
    Public Sub DisplayList(ByVal sMsg As String, ByVal bHora As Boolean, ByVal sFuncao As String)
        ' A worked case: with text "A\nB\n" and "M", iFim is 1, and the new line C gives "C\nB\n".
        ' With an empty box iFim stays -1, so the line is simply prepended; bHora adds the
        ' timestamp in front.
        Dim iFim As Integer = -1
        Dim sLinha As String = If(bHora, Date.Now.ToString("dd/MM/yyyy HH:mm:ss") & " ", "") & sMsg & vbLf
        If sFuncao = "M" Then iFim = RichTextBoxList.Text.IndexOf(vbLf)
        If iFim > -1 Then
            RichTextBoxList.Text = sLinha & RichTextBoxList.Text.Substring(iFim + 1)
        Else
            RichTextBoxList.Text = sLinha & RichTextBoxList.Text
        End If
        RichTextBoxList.Refresh()
        ' DoEvents lets the window repaint and handle input while the long closing runs without
        ' yielding.
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Runs the closing under the store's closing flag (TB_EMPRESAS.FLG_FECHAMENTO), so two machines
    ''' cannot close the same day. True once the billing date has moved on.
    ''' </summary>
    Private Function Fechar() As Boolean
        Dim dtFlag As New DataTable
        Dim sMaquina As String = My.Computer.Name
        ' The time is dropped with .Date, and AddDays moves across month and year ends, so dtNovo
        ' is always the next calendar day.
        Dim dtFaturamento As Date = objDATA.DToDT(drEmpresa("DTA_FATURAMENTO")).Date
        Dim dtNovo As Date = dtFaturamento.AddDays(1)
        Dim bLiberar As Boolean = False
        Fechar = False
        Try
            DisplayList("INICIO " & objDATA.DToC(dtFaturamento), True, "")
            ' The query receives this machine's name, and the check below treats the store as held
            ' here only when the returned FLG_FECHAMENTO equals that name. A missing store row
            ' throws while bLiberar is still False, so the flag is left untouched.
            _oCommand.CommandText = CommandFechamentoDiario.SelectFechamentoDiarioAutorizado()
            _oCommand.Parameters.Clear()
            _oCommand.Parameters.AddWithValue("@codloja", ProPublicas.sCodLoja)
            _oCommand.Parameters.AddWithValue("@flgfechamento", sMaquina)
            If Not _oAdo.GenericReadSql(dtFlag, _oCommand, "Fechamento") OrElse dtFlag.Rows.Count = 0 Then
                Throw New Exception("Loja " & ProPublicas.sCodLoja & " Não Localizada")
            End If
            If dtFlag.Rows(0)("FLG_FECHAMENTO").ToString <> sMaquina Then
                Aviso("Fechamento Já Em Execução Na Máquina " & dtFlag.Rows(0)("FLG_FECHAMENTO").ToString)
                Return False
            End If
            ' bLiberar becomes True only once this machine holds the flag, so Finally never clears
            ' a flag held by another machine.
            bLiberar = True
            _oCommand.Parameters.Clear()

            ' The order is: program before, release of quotes in use up to the end of the billing
            ' day, registers, backup, report, quote numbers, new billing date. An exception in any
            ' step skips the rest, so the date moves on only after all earlier steps have
            ' finished.
            Executar("EXECUTAR ANTES DO FECHAMENTO")

            DisplayList("Liberando Orçamentos em Uso", True, "")
            Executa(CommandFechamentoDiario.DeletaOrcamentoUso(ProPublicas.sCodLoja, objDATA.DToS(dtFaturamento) & " 23:59:59"))

            FecharCaixas()

            ClassBackup.backup(Me, Me, False, False, False, bAutomatico)

            Relatorio(dtFaturamento)

            DisplayList("Gravando Número dos Orçamentos", True, "")
            Executa(CommandFechamentoDiario.UpdateBkpNroOrcamento(ProPublicas.sCodLoja))

            DisplayList("Faturamento Para " & objDATA.DToC(dtNovo), True, "")
            Executa(CommandFechamentoDiario.UpdateFaturamento(ProPublicas.sCodLoja, objDATA.DToS(dtNovo)))
            Util.Registra_Ocor("Usuário " & ProPublicas.sUser & " Fez o Fechamento Diário de " & objDATA.DToC(dtFaturamento) & " Maquina " & sMaquina,
                               objDATA.DToS(dtFaturamento), ProPublicas.sCodLoja, "A", ProPublicas.sCodLoja, ProPublicas.sUser, _oCommand.Connection)
            ' The result turns True right after the date update and the log entry. A later failure
            ' in the re-read or the program after the closing shows the error but leaves the
            ' result True.
            Fechar = True

            ' The store row is read again, so the program goes on with the new billing date.
            ProPublicas.VerDadosInicial(Me, New Util.Server, _oCommand.Connection, False, False, ProPublicas.sCodLoja, True)

            Executar("EXECUTAR APOS FECHAMENTO")
            DisplayList("FIM", True, "")
        Catch ex As Exception
            DisplayList("** Erro: " & ex.Message, True, "")
            objLogERR.LogSimples("FormFechamentoDiario.Fechar: " & ex.ToString)
            If Not bAutomatico Then MessageBox.Show(Me, ex.Message, "Erro Fechamento Diário", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' Releasing the flag has its own Try, so a failure there is only logged and changes
            ' neither the result nor the error already shown. The flag is cleared by writing an
            ' empty name.
            If bLiberar Then
                Try
                    _oCommand.CommandText = CommandFechamentoDiario.UpdateFechamentoDiarioLiberado()
                    _oCommand.Parameters.Clear()
                    _oCommand.Parameters.AddWithValue("@codloja", ProPublicas.sCodLoja)
                    _oCommand.Parameters.AddWithValue("@flgfechamento", String.Empty)
                    _oAdo.GenericExecSqlNonQuery(_oCommand, False)
                Catch ex As Exception
                    objLogERR.LogSimples("FormFechamentoDiario.Liberar: " & ex.ToString)
                End Try
                _oCommand.Parameters.Clear()
            End If
        End Try
    End Function

    ''' <summary>
    ''' Closes every open register. When the LOJA user is active for the store, what each register
    ''' holds in cash and cheques first goes into the store's own register.
    ''' </summary>
    Private Sub FecharCaixas()
        Dim dtCaixas As New DataTable
        Dim dtLoja As New DataTable
        Dim dtCaixaLoja As New DataTable
        Dim lCaixas As New List(Of String)
        DisplayList("Fechando Caixas", True, "")
        _oCommand.CommandText = CommandFechamentoDiario.SelectCaixa(ProPublicas.sCodLoja, "'A'")
        _oAdo.GenericReadSql(dtCaixas, _oCommand, "Caixas")
        For Each drCaixa As DataRow In dtCaixas.Rows
            ' The LOJA register receives the balances, so it is left out of the registers to
            ' close. The upper-case comparison excludes LOJA in any casing.
            If drCaixa("COD_USUARIO_SISTEMA").ToString.ToUpper <> "LOJA" Then lCaixas.Add(drCaixa("COD_USUARIO_SISTEMA").ToString)
        Next
        ' With no other register open, nothing is moved or zeroed, and "M" replaces the "Fechando
        ' Caixas" line with this one.
        If lCaixas.Count = 0 Then
            DisplayList("Fechando Caixas (Nenhum Aberto)", True, "M")
            Return
        End If

        _oCommand.CommandText = CommandFechamentoDiario.SelectCaixaLoja(ProPublicas.sCodLoja)
        ' Balances are moved only when SelectCaixaLoja returns a row. When VerificaCaixaLoja finds
        ' no LOJA register, one is inserted first so that the updates have a row to add to.
        If _oAdo.GenericReadSql(dtLoja, _oCommand, "CaixaLoja") AndAlso dtLoja.Rows.Count > 0 Then
            _oCommand.CommandText = CommandFechamentoDiario.VerificaCaixaLoja(ProPublicas.sCodLoja)
            If Not _oAdo.GenericReadSql(dtCaixaLoja, _oCommand, "Loja") OrElse dtCaixaLoja.Rows.Count = 0 Then
                Executa(CommandFechamentoDiario.InsertCaixa(ProPublicas.sCodLoja, "LOJA"))
            End If
            For Each drCaixa As DataRow In dtCaixas.Rows
                If lCaixas.Contains(drCaixa("COD_USUARIO_SISTEMA").ToString) Then
                    DisplayList("Caixa " & drCaixa("COD_USUARIO_SISTEMA").ToString & " Para a Loja: " &
                                objAUX.FormatDec(drCaixa("SALDO_DINHEIRO"), 2, False) & " / " & objAUX.FormatDec(drCaixa("SALDO_CHEQUE"), 2, False), True, "")
                    ' Each register's cheque, cash and their sum go in as two-decimal text; for
                    ' example, cash 150 and cheque 50 pass a sum of 200.
                    Executa(CommandFechamentoDiario.UpdateCaixaLoja(ProPublicas.sCodLoja, objAUX.FormatDec(drCaixa("SALDO_CHEQUE"), 2, False),
                                                                    objAUX.FormatDec(drCaixa("SALDO_DINHEIRO"), 2, False),
                                                                    objAUX.FormatDec(drCaixa("SALDO_DINHEIRO") + drCaixa("SALDO_CHEQUE"), 2, False)))
                End If
            Next
        End If
        ' Zeroing runs whether or not balances were moved. The codes are joined with "','", so
        ' registers A and B are passed as A','B.
        Executa(CommandFechamentoDiario.ZeraCaixa(ProPublicas.sCodLoja, String.Join("','", lCaixas)))
        ' "M" replaces the top line. After transfers, that is the last transfer line; otherwise it
        ' is the "Fechando Caixas" line.
        DisplayList("Fechando Caixas (" & lCaixas.Count & ")", True, "M")
    End Sub

    ''' <summary>
    ''' Writes the day's cash report as Fechamento\CaixaYYYYMMDD.html under the working folder and
    ''' mails it to the address of the FECHAMENTO/EMAIL setting, when there is one.
    ''' </summary>
    Private Sub Relatorio(ByVal dtFaturamento As Date)
        Dim dsReport As New DataSet
        Dim sEmail As String = String.Empty
        ' The path is built from the current directory at the time of the closing. CreateDirectory
        ' below raises no error when the folder already exists.
        Dim sArquivo As String = IO.Path.Combine(CurDir(), "Fechamento", "Caixa" & objDATA.DToS(dtFaturamento) & ".html")
        DisplayList("Relatório do Caixa", True, "")
        ' The data runs from the billing day to its 23:59:59. If the data or the report fails,
        ' nothing is mailed, no error is raised and the closing goes on.
        If FuncoesFechamentoDiario.DadosCaixa(_oCommand, dsReport, objDATA.DToS(dtFaturamento), objDATA.DToS(dtFaturamento) & " 23:59:59", False) Then
            IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(sArquivo))
            If FuncoesFechamentoDiario.RelDadosCaixa(sArquivo, dsReport, objDATA.DToS(dtFaturamento), objDATA.DToS(dtFaturamento)) Then
                DisplayList("Relatório do Caixa: " & sArquivo, True, "M")
                ProPublicas.Configuracao(Me, "FECHAMENTO", "EMAIL", sEmail, ProPublicas.ConfiguracaoEnum.Apotheke, String.Empty, ProPublicas.sCodLoja, Auxiliares.Auxiliar.TipoConexao.Local, "R")
                ' Mail is sent only when both the destination setting and the store's SMTP server
                ' are filled. Recipients are taken by position, counting ";" with Occurs, so
                ' "x;y;" makes two passes.
                If sEmail <> String.Empty AndAlso drEmpresa("SMTP_EMAIL").ToString <> String.Empty Then
                    Try
                        objAUX.AjeitaPath(sEmail, ";")
                        Dim aDestinos As New ArrayList
                        For iPos As Integer = 1 To objSTR.Occurs(sEmail, ";")
                            aDestinos.Add(objSTR.RetString(sEmail, ";", iPos))
                        Next
                        objAUX.EnviarEmail("Fechamento " & drEmpresa("DSC_LOJA").ToString & " " & objDATA.DToC(dtFaturamento), String.Empty, aDestinos,
                                           drEmpresa("DSC_EMAIL").ToString, drEmpresa("PWD_EMAIL").ToString, drEmpresa("SMTP_EMAIL").ToString, sArquivo,
                                           CInt(Val(drEmpresa("NRO_PORTA").ToString)), False, False)
                        DisplayList("Relatório Enviado Para " & sEmail, True, "")
                    Catch ex As Exception
                        DisplayList("Relatório Não Enviado: " & ex.Message, True, "")
                    End Try
                End If
            End If
        End If
    End Sub

    ''' <summary>Runs the program named in the store's sSecao/001 setting, if any, and waits for it.</summary>
    Private Sub Executar(ByVal sSecao As String)
        Dim sPrograma As String = String.Empty
        ProPublicas.Configuracao(Me, sSecao, "001", sPrograma, ProPublicas.ConfiguracaoEnum.Apotheke, String.Empty, ProPublicas.sCodLoja, Auxiliares.Auxiliar.TipoConexao.Local, "R")
        ' A setting that names a missing file is skipped without a message. WaitForExit holds the
        ' closing until the program ends, so whatever it does comes before the next step.
        If sPrograma <> String.Empty AndAlso IO.File.Exists(sPrograma) Then
            DisplayList("Executando " & sPrograma, True, "")
            Using oProcesso As Process = Process.Start(sPrograma)
                oProcesso.WaitForExit()
            End Using
        End If
    End Sub

    ''' <summary>
    ''' The command runs with whatever parameters it holds at that moment; once Fechar clears them,
    ''' the SQL text must carry its own values.
    ''' </summary>
    Private Sub Executa(ByVal sSql As String)
        _oCommand.CommandText = sSql
        _oAdo.GenericExecSqlNonQuery(_oCommand, False)
    End Sub

    Private Sub Aviso(ByVal sMsg As String)
        DisplayList(sMsg, True, "")
        ' In an automatic run the message goes to the error log instead of a dialog, so the
        ' unattended closing does not stop waiting on a box.
        If bAutomatico Then
            objLogERR.LogSimples("FormFechamentoDiario: " & sMsg)
        Else
            MessageBox.Show(Me, sMsg, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

End Class
