' Lets the user pick a BMPO report variant (monthly, acquisitions or complete), a year, and a
' month or a quarterly/annual period, then opens the matching report form modally and optionally a
' cover form. Load presets the complete variant, fills the month list and preselects a period from
' today's month, while the radio handlers switch which of the month and period groups is enabled.
' F12_Click validates the year through VerAno, which also writes it into the shared _strRelatorio,
' then sets sPeriodo from the month combo or VerTrimestre before handing _strRelatorio and
' _sTecnica to the report. Enter moves focus between fields, and F9, Esc and F12 act on the whole
' form.
Imports System.Windows.Forms
Imports Almevik
Imports Auxiliares.Auxiliar
Imports Auxiliares
Public Class FormBMPO
#Region "Variáveis"
    Private _oMsg As FormBrowse = New FormBrowse
    ''' <summary>
    ''' Report parameters shared across handlers: VerAno fills sAno and F12_Click fills sPeriodo
    ''' before the value is assigned to a report's strBMPO.
    ''' </summary>
    Private _strRelatorio As EstruturaControlados.Relatorios
    Private _dtMes As DataTable = New DataTable
    Public _bMensal As Boolean = False
    ''' <summary>
    ''' Cover form; a new instance is built each time the user accepts the cover prompt, so a closed
    ''' instance is never shown again.
    ''' </summary>
    Private _frmTermos As New FormRelTermo
    ''' <summary>
    ''' Starts as "N" at load, is then passed to Configuracao under GERAL / "Descricao Tecnica", and
    ''' whatever it holds afterwards is given to every report form.
    ''' </summary>
    Private _sTecnica As String = String.Empty
    ''' <summary>
    ''' Guards FormBMPO_Activated so control setup and initial focus run on the first activation; it
    ''' is cleared again if no control was active yet, so setup is retried.
    ''' </summary>
    Private bShow As Boolean
#End Region
#Region "Botoes"
    Private Sub F9_Click(sender As Object, e As EventArgs) Handles F9.Click
        Try
            Sair()
        Catch ex As Exception
            Throw New Exception("F9_Click -" & vbNewLine & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' All three report forms are built up front, though at most one is shown per click. Both paths
    ''' call VerAno first, so the year is validated and stored before any report opens; the outer
    ''' blank check means VerAno only has to reject non-numeric text here.
    ''' </summary>
    Private Sub F12_Click(sender As Object, e As EventArgs) Handles F12.Click
        Dim oRel As RelatBMPO = New RelatBMPO
        Dim oRelMensal As RelatBMPO_Mensal = New RelatBMPO_Mensal
        Dim oRelCompleto As RelatBMPO_Completo = New RelatBMPO_Completo
        Dim sMes As String = String.Empty
        ' A Boolean set to Nothing holds False; it is only assigned on the quarterly path.
        Dim bEstoque As Boolean = Nothing
        Try
            If String.IsNullOrEmpty(txt_Ano.Text.Trim) = False Then
                If rb_Mensal.Checked Then ' Relatório Mensal BMPO
                    If VerAno() = True Then
                        ' The combo's value member is the two-letter code from ListaMes, e.g. "MR"
                        ' when MARÇO is selected, and that code becomes sPeriodo.
                        sMes = cb_Mes.SelectedValue.ToString
                        _strRelatorio.sPeriodo = sMes
                        oRelMensal._sTecnica = _sTecnica
                        oRelMensal.strBMPO = _strRelatorio
                        oRelMensal.ShowDialog(Me)
                        ' The cover prompt defaults to No (Button2) and is asked after the report
                        ' dialog closes, whatever the report found.
                        If MessageBox.Show(Me, "Imprime Capa ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = vbYes Then
                            _frmTermos = New FormRelTermo
                            _frmTermos._opcao = "1"
                            _frmTermos.ShowDialog(Me)
                        End If
                        ' bAchou is read from the report after its dialog closes; when it is set,
                        ' this form closes too.
                        If oRelMensal.bAchou = True Then
                            Me.Close()
                        End If
                    End If 'If VerAno() = True Then
                Else ' Relatório Trimestral BMPO
                    If VerAno() = True Then
                        _strRelatorio.sPeriodo = VerTrimestre()
                        ' Asked once for both quarterly variants, defaulting to Yes (Button1); the
                        ' answer becomes the chosen report's _bEstoque.
                        bEstoque = MessageBox.Show(Me, "Relatório BMPO com Movimentados ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1) = vbYes
                        If rb_Aquisicoes.Checked = True Then ' BMPO Aquisições
                            oRel._sTecnica = _sTecnica
                            oRel.strBMPO = _strRelatorio
                            oRel._bEstoque = bEstoque
                            oRel.ShowDialog(Me)
                            If MessageBox.Show(Me, "Imprime Capa ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = vbYes Then
                                _frmTermos = New FormRelTermo
                                _frmTermos._opcao = "1"
                                _frmTermos.ShowDialog(Me)
                            End If
                            If oRel.bAchou = True Then
                                Me.Close()
                            End If
                        ElseIf rb_Completo.Checked = True Then ' BMPO Completo
                            oRelCompleto._sTecnica = _sTecnica
                            oRelCompleto.strBMPO = _strRelatorio
                            oRelCompleto._bEstoque = bEstoque
                            oRelCompleto.ShowDialog(Me)
                            If MessageBox.Show(Me, "Imprime Capa ?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = vbYes Then
                                _frmTermos = New FormRelTermo
                                _frmTermos._opcao = "1"
                                _frmTermos.ShowDialog(Me)
                            End If
                        End If
                    End If 'If VerAno() = True Then
                End If ' If rb_Mensal.Checked Then ' Relatório Mensal BMPO
            Else
                ' Blank year: warn and put the caret back in the year box without opening any
                ' report.
                MessageBox.Show("Informe o Ano de Exercicio ! ", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                txt_Ano.Focus()
                txt_Ano.Select()
                Exit Sub
            End If ' If String.IsNullOrEmpty(txt_Ano.Text.Trim) = False Then
        Catch ex As Exception
            ' Every handler rethrows as a new Exception whose message is prefixed with the method
            ' name.
            Throw New Exception("F12_Click -" & vbNewLine & ex.Message)
        End Try
    End Sub
#End Region
#Region "Radio"
    ''' <summary>
    ''' CheckedChanged fires on both check and uncheck, and this handler does not look at Checked,
    ''' so either transition enables the period group and disables the month group.
    ''' </summary>
    Private Sub rb_Aquisicoes_CheckedChanged(sender As Object, e As EventArgs) Handles rb_Aquisicoes.CheckedChanged
        Try
            _bMensal = True
            gp_Mes.Enabled = Not (_bMensal)
            gp_Periodo.Enabled = _bMensal
        Catch ex As Exception
            Throw New Exception("rb_Aquisicoes_CheckedChanged -" & vbNewLine & ex.Message)
        End Try
    End Sub
    Private Sub rb_Completo_CheckedChanged(sender As Object, e As EventArgs) Handles rb_Completo.CheckedChanged
        Try
            _bMensal = True
            gp_Mes.Enabled = Not (_bMensal)
            gp_Periodo.Enabled = _bMensal
        Catch ex As Exception
            Throw New Exception("rb_Completo_CheckedChanged -" & vbNewLine & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Only the checked transition switches to the month group; _bMensal acts as a temporary toggle
    ''' and is left False after every call.
    ''' </summary>
    Private Sub rb_Mensal_CheckedChanged(sender As Object, e As EventArgs) Handles rb_Mensal.CheckedChanged
        Try
            If rb_Mensal.Checked Then
                _bMensal = True
                gp_Mes.Enabled = _bMensal
                gp_Periodo.Enabled = Not (_bMensal)
                ListaMes()
            End If
            _bMensal = False
        Catch ex As Exception
            Throw New Exception("rb_Mensal_CheckedChanged -" & vbNewLine & ex.Message)
        End Try
    End Sub
#End Region
#Region "Rotinas"
    ''' <summary>
    ''' Binds the month combo to the twelve-row table from ListaMes, showing MES and returning ID,
    ''' and selects the first row, JANEIRO.
    ''' </summary>
    Protected Sub CarregaMes()
        Try
            _dtMes = ListaMes()
            If _dtMes.Rows.Count > 0 Then
                cb_Mes.DataSource = _dtMes
                cb_Mes.DisplayMember = _dtMes.Columns("MES").ToString()
                cb_Mes.ValueMember = _dtMes.Columns("ID").ToString()
                cb_Mes.SelectedIndex = 0
            Else
                cb_Mes.SelectedIndex = 0
            End If
        Catch ex As Exception
            Throw New Exception("CarregaMes -" & vbNewLine & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Walks the control tree depth-first, sending the same Win32 message with the same parameters
    ''' to every control and recursing into any control that has children. Reading Handle makes each
    ''' control's window handle exist before the message is sent.
    ''' </summary>
    Private Sub DotComponents(ByRef oControls As Control.ControlCollection)
        Dim oControl As Control
        For Each oControl In oControls
            clsWin32.SendMessage(oControl.Handle, 296UI, clsWin32.MakeParam(2, 1), 0)
            If oControl.Controls IsNot Nothing AndAlso oControl.Controls.Count > 0 Then
                DotComponents(oControl.Controls)
            End If
        Next oControl
    End Sub
#End Region
#Region "Funções"
    ''' <summary>
    ''' On first activation it prepares the controls, then focuses rb_Completo when gp_BMPO is
    ''' enabled, otherwise rb_Primeiro when gp_Periodo is enabled. Later activations only pull focus
    ''' back when the form is visible but not focused.
    ''' </summary>
    Private Sub FormBMPO_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        If bShow = False Then
            bShow = True
            DotComponents(Me.Controls)
            ' No active control yet: clear the guard so the next activation repeats the setup.
            If Me.ActiveControl Is Nothing Then
                bShow = False
                Exit Sub
            End If
            If gp_BMPO.Enabled = True Then
                rb_Completo.Focus()
                rb_Completo.Select()
            ElseIf gp_Periodo.Enabled = True Then
                rb_Primeiro.Focus()
                rb_Primeiro.Select()
            End If
        Else
            If Me.Focused = False AndAlso Me.Visible = True Then
                Me.Activate()
                Me.Focus()
            End If
        End If
    End Sub
    Private Sub FormBMPO_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim dtHoje As Date = System.DateTime.Now
        Dim dtMes As Integer = dtHoje.Month
        Try
            bShow = False
            ' Checking rb_Completo raises its CheckedChanged handler; the two group states are
            ' then set explicitly as well.
            rb_Completo.Checked = True
            gp_Periodo.Enabled = True
            gp_Mes.Enabled = False
            CarregaMes()
            _sTecnica = "N"
            ProPublicas.Configuracao(Me, "GERAL", "Descricao Tecnica", _sTecnica, ProPublicas.ConfiguracaoEnum.Caracter, Nothing, ProPublicas.sCodLoja, TipoConexao.NaoTerminado, "R")
            ' Preselects the quarter before the current one: January picks the annual option,
            ' April–June the first quarter, July–September the second, October–December the third,
            ' and February or March (Case Else) the fourth; e.g. in May rb_Primeiro is checked.
            Select Case dtMes
                Case 1
                    rb_Anual.Checked = True
                Case 4, 5, 6
                    rb_Primeiro.Checked = True
                Case 7, 8, 9
                    rb_Segundo.Checked = True
                Case 10, 11, 12
                    rb_Terceiro.Checked = True
                Case Else
                    rb_Quarto.Checked = True
            End Select
        Catch ex As Exception
            Throw New Exception("FormBMPO_Load -" & vbNewLine & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Returns a fresh table on each call with an ID column holding the two-letter month code and a
    ''' MES column holding the name, twelve rows in calendar order.
    ''' </summary>
    Protected Function ListaMes() As DataTable
        Try
            Dim dtRetorno As DataTable = New DataTable
            With dtRetorno
                .Columns.Add("ID")
                .Columns.Add("MES")
                With .Rows
                    .Add("JA", "JANEIRO")
                    .Add("FV", "FEVEREIRO")
                    .Add("MR", "MARÇO")
                    .Add("AB", "ABRIL")
                    .Add("MA", "MAIO")
                    .Add("JN", "JUNHO")
                    .Add("JL", "JULHO")
                    .Add("AG", "AGOSTO")
                    .Add("SE", "SETEMBRO")
                    .Add("OT", "OUTUBRO")
                    .Add("NV", "NOVEMBRO")
                    .Add("DZ", "DEZEMBRO")
                End With
            End With
            Return dtRetorno
        Catch ex As Exception
            Throw New Exception("ListaMes -" & vbNewLine & ex.Message)
        End Try
    End Function
    Private Sub Sair()
        Try
            Me.Close()
        Catch Ex As Exception
            Throw New Exception("Sair - " & Ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Returns True only for non-blank numeric year text, and only then stores the trimmed text,
    ''' unparsed, in _strRelatorio.sAno. Blank text warns, refocuses txt_Ano and leaves through Exit
    ''' Function, returning the default False. Non-numeric text shows a different warning and also
    ''' returns False.
    ''' </summary>
    Protected Function VerAno() As Boolean
        Dim bRetorno As Boolean = False
        Dim bAchou As Boolean = False
        Try
            bRetorno = False
            If String.IsNullOrEmpty(txt_Ano.Text.Trim) = False Then
                If IsNumeric(txt_Ano.Text.Trim) = False Then
                    MessageBox.Show("Ano Inválido !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Else
                    bAchou = True
                End If
            Else
                MessageBox.Show("Informe o Ano de Exercicio ! ", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                txt_Ano.Focus()
                txt_Ano.Select()
                Exit Function
            End If
            If bAchou = True Then
                _strRelatorio.sAno = txt_Ano.Text.Trim
            End If
            Return bAchou
        Catch ex As Exception

            Throw New Exception("VerAno -" & vbNewLine & ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Select Case compares gp_Periodo.Enabled with each Boolean Case expression and takes the
    ''' first equal one. With the group enabled and rb_Terceiro checked, the first two cases give
    ''' False and the third gives True, so "T" is returned. With the group disabled, the letter of
    ''' the first unchecked button is returned instead. If nothing matches, the result is the empty
    ''' string.
    ''' </summary>
    Protected Function VerTrimestre() As String
        Dim sRetorno As String = ""
        Try

            Select Case gp_Periodo.Enabled
                Case rb_Primeiro.Checked = True
                    sRetorno = "P"
                Case rb_Segundo.Checked = True
                    sRetorno = "S"
                Case rb_Terceiro.Checked = True
                    sRetorno = "T"
                Case rb_Quarto.Checked = True
                    sRetorno = "Q"
                Case rb_Anual.Checked = True
                    sRetorno = "A"
            End Select
            Return sRetorno
        Catch ex As Exception
            Throw New Exception("VerTrimestre -" & vbNewLine & ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Turns Enter into field navigation: from the year box it jumps to the F12 button, and
    ''' elsewhere it moves to the next tab stop, wrapping around and entering nested containers.
    ''' </summary>
    Private Sub Enter_KeyDown(sender As Object, e As KeyEventArgs) Handles rb_Primeiro.KeyDown, rb_Segundo.KeyDown, cb_Mes.KeyDown, rb_Terceiro.KeyDown, rb_Quarto.KeyDown, rb_Anual.KeyDown, rb_Mensal.KeyDown, rb_Aquisicoes.KeyDown, txt_Ano.KeyDown, rb_Completo.KeyDown
        Try
            If e.KeyValue = 13 Then
                If sender.GetType = GetType(Form) OrElse sender.GetType = GetType(Button) Then
                    Exit Sub
                Else
                    ' Marking the key handled and suppressing KeyPress stops the control from also
                    ' acting on Enter.
                    e.Handled = True
                    e.SuppressKeyPress = True
                    If sender Is txt_Ano Then
                        F12.Focus()
                        F12.Select()
                    Else
                        Me.SelectNextControl(Me.ActiveControl, True, True, True, True)
                    End If
                End If
            End If
        Catch ex As Exception
            Throw New Exception("Enter_KeyDown -" & vbNewLine & ex.Message)
        End Try
    End Sub
#End Region
    ''' <summary>
    ''' Form-level shortcuts: F9 and Esc both end in Sair, and F12 runs the same code as clicking
    ''' the F12 button.
    ''' </summary>
    Private Sub FormBMPO_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        Try
            Select Case e.KeyCode
                Case Keys.F9
                    F9_Click(sender, New System.EventArgs)
                Case Keys.Escape
                    Sair()
                Case Keys.F12
                    F12_Click(sender, New System.EventArgs)
            End Select
        Catch ex As Exception
            Throw New Exception("FormBMPO_KeyDown -" & vbNewLine & ex.Message)
        End Try
    End Sub
End Class
