' Edits, saves and deletes the accounting plan entry for one CFOP in the current store, with six
' text fields on one form. On Load the command gets its connection, and on Shown Preenche reads
' the stored entry into the fields. VerTela then records a baseline snapshot in _sTabela. F9 and
' F12 each take a fresh snapshot into _sTela and compare it with that baseline, to decide whether
' to ask before leaving or whether to write. F8 deletes the entry and clears the fields, and the
' keyboard shortcuts go through the same handlers as the buttons.
Imports Conexao

Public Class FormContabeis
    Public _iIdeCfop As Integer
    Public _sCfop As String = New String(String.Empty)
    Public _sTabela As String = New String(String.Empty)
    Public _sTela As String = New String(String.Empty)
    Private _oComando As New GenericCommand
    Private _oAdo As New ADOSeven.GenericSql
    ''' <summary>
    ''' Set by Sair just before the form closes, so it can be read after the form is gone to tell
    ''' that it ended through F9.
    ''' </summary>
    Public _bF9 As Boolean
    Public _bAdmin As Boolean

    ''' <summary>
    ''' Holds the rows from the last Preenche query, and only its first row is shown.
    ''' </summary>
    Private _dtContabeis As New DataTable
    Private _oData As New Auxiliares.Data

    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        Try
            ' Turning the button off while the handler runs stops a second click or key press from
            ' starting it again, and every exit path turns it back on.
            If F9Button.Enabled Then
                F9Button.Enabled = False
                VerTela(_sTela)
                ' The question is asked only when a baseline exists and the screen differs from
                ' it, so a form whose query found no entry closes without asking.
                If (_sTabela <> String.Empty) And (_sTela <> _sTabela) Then
                    If MessageBox.Show(Me, "Abandona Digitação?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = System.Windows.Forms.DialogResult.No Then
                        F9Button.Enabled = True
                        Exit Sub
                    End If
                End If
                Sair(True)
                F9Button.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            F9Button.Enabled = True
        End Try
    End Sub

    Private Sub F12Button_Click(sender As Object, e As EventArgs) Handles F12Button.Click
        Dim bRet As Boolean
        Try
            If F12Button.Enabled Then
                F12Button.Enabled = False
                VerTela(_sTela)
                ' A save happens only when the screen differs from the baseline. If the user loads
                ' an entry and presses F12 without editing, no command runs.
                If _sTela <> _sTabela Then
                    bRet = True
                End If
                If bRet Then
                    ' Every field is trimmed before the insert, matching the trimmed values that
                    ' VerTela compares.
                    _oComando.CommandText = Comando.PlanoContabeisInsert(_iIdeCfop, Almevik.ProPublicas.sCodLoja, ContaTextBox.Text.Trim, TpContaTextBox.Text.Trim, _
                                                                         NroAnaliTextBox.Text.Trim, CodAnaliTextBox.Text.Trim, AnaliticaTextBox.Text.Trim, _
                                                                         CorrelaTextBox.Text.Trim)
                    If Not _oAdo.GenericExecSqlNonQuery(_oComando, True, False, True, True) Then
                        MessageBox.Show(Me, "Não Foi Possível Gravar as Informações no Banco de Dados!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Else
                        ' After a successful write the baseline is taken again, so a second F12 or
                        ' an F9 without new edits sees no changes.
                        VerTela(_sTabela)
                    End If
                End If
                F12Button.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            F12Button.Enabled = True
        End Try
    End Sub

    ''' <summary>
    ''' Returns True only when the user confirms and the delete command succeeds, and any exception
    ''' is thrown again with this method's name in front of the message.
    ''' </summary>
    Private Function DeletaDados() As Boolean
        Try
            DeletaDados = False
            If MessageBox.Show(Me, "Deleta Plano Contabel?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = System.Windows.Forms.DialogResult.Yes Then
                _oComando.CommandText = Comando.PlanoContabeisDelete(_iIdeCfop, Almevik.ProPublicas.sCodLoja)
                If Not _oAdo.GenericExecSqlNonQuery(_oComando, True, False, True, True) Then
                    MessageBox.Show(Me, "Não Foi Possível Gravar as Informações no Banco de Dados!", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Exit Function
                Else
                    ' The log entry uses the company's billing date taken from drEmpresa and
                    ' formatted by DToS.
                    Util.Registra_Ocor("Usuário Deletou Plano Contabeis CFOP " & _sCfop, _oData.DToS(CDate(Auxiliares.Publicas.drEmpresa.Item("DTA_FATURAMENTO"))), Almevik.ProPublicas.sCodLoja, _
                                  "A1", Almevik.ProPublicas.sCodLoja, Almevik.ProPublicas.sUser, Nothing)
                    DeletaDados = True
                    ' Clearing the fields also resets the baseline to the blank snapshot, so a
                    ' later F9 closes without asking.
                    Call LimpaTela()
                End If
            End If
        Catch ex As Exception
            Throw New Exception("Erro DeletaDados" & vbCrLf & ex.Message)
        End Try
    End Function

    Private Sub FormContabeis_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' The connection must be set here, before Shown runs Preenche, because every query and
            ' command uses this shared _oComando.
            _oComando.Connection = GenericCommand.GenericConnection
            cfopTextBox.Text = _sCfop
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormContabeis_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub FormContabeis_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Try
            Call Preenche()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormContabeis_Show", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub LimpaTela()
        Try
            ContaTextBox.Text = String.Empty
            TpContaTextBox.Text = String.Empty
            NroAnaliTextBox.Text = String.Empty
            CodAnaliTextBox.Text = String.Empty
            AnaliticaTextBox.Text = String.Empty
            CorrelaTextBox.Text = String.Empty
            ' The baseline becomes the snapshot of an empty screen, which VerTela turns into an
            ' empty string.
            Call VerTela(_sTabela)
        Catch ex As Exception
            Throw New Exception("Erro LimpaTela" & vbCrLf & ex.Message)
        End Try
    End Sub

    Private Sub Preenche()
        Try
            ' The query selects by CFOP id and store code, the same pair that the insert and
            ' delete use.
            _oComando.CommandText = Comando.PlanoContabeis(_iIdeCfop, Almevik.ProPublicas.sCodLoja)
            _dtContabeis = New DataTable
            If _oAdo.GenericReadSql(_dtContabeis, _oComando, "Plano") Then
                ' If the read fails or returns no rows, the fields stay blank and _sTabela keeps
                ' its earlier value, which is empty on first show.
                If _dtContabeis.Rows.Count > 0 Then
                    With _dtContabeis.Rows(0)
                        ContaTextBox.Text = .Item("COD_CONTA").ToString
                        TpContaTextBox.Text = .Item("COD_TIPO_CONTA").ToString
                        NroAnaliTextBox.Text = .Item("NRO_CONTA_ANALITICA").ToString
                        CodAnaliTextBox.Text = .Item("COD_CONTA_ANALITICA").ToString
                        AnaliticaTextBox.Text = .Item("DSC_CONTA_ANALITICA").ToString
                        CorrelaTextBox.Text = .Item("COD_CONTA_CORRELACIONADA").ToString
                    End With
                    VerTela(_sTabela)
                End If
            End If
        Catch ex As Exception
            Throw New Exception("Erro Preenche" & vbCrLf & ex.Message)
        End Try
    End Sub

    Private Sub Sair(bF9 As Boolean)
        Try
            _bF9 = bF9
            ' The flag is set before Close, so it is already in place when closing handlers run.
            Me.Close()
        Catch ex As Exception
            Throw New Exception("Erro Sair" & vbCrLf & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the snapshot that dirty checks compare: the six trimmed field values, each followed by
    ''' a separator, in screen order, or an empty string when all six are empty. _sTabela holds the
    ''' snapshot taken after a load, save or clear, and _sTela holds the
    ''' one taken at the time of a check.
    ''' </summary>
    Private Sub VerTela(ByRef sTela As String)
        Try
            sTela = String.Empty
            sTela = sTela & ContaTextBox.Text.Trim & vbNullChar
            sTela = sTela & TpContaTextBox.Text.Trim & vbNullChar
            sTela = sTela & NroAnaliTextBox.Text.Trim & vbNullChar
            sTela = sTela & CodAnaliTextBox.Text.Trim & vbNullChar
            sTela = sTela & AnaliticaTextBox.Text.Trim & vbNullChar
            sTela = sTela & CorrelaTextBox.Text.Trim & vbNullChar
            ' Six separators alone mean every field is blank. If only Conta holds "A", the string
            ' has length 7 and is kept.
            If sTela.Length = 6 Then sTela = String.Empty
        Catch ex As Exception
            Throw New Exception("Erro VerTela" & vbCrLf & ex.Message)
        End Try
    End Sub

    Private Sub FormContabeis_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        Try
            ' F8 ignores the result of DeletaDados, and F9 and F12 reuse the button handlers, so
            ' their Enabled guards and messages apply to key presses too.
            Select Case e.KeyValue
                Case Keys.F8
                    Call DeletaDados()
                Case Keys.F9
                    Call F9Button_Click(sender, New EventArgs)
                Case Keys.F12
                    Call F12Button_Click(sender, New EventArgs)
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
End Class
