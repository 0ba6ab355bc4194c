' Lets the operator choose a PBM from the list in _dtSel, then either loads one pending
' authorization from the local database, confirms a pre-authorization, or requests a new one
' through ClassPBM. The outcome goes into _strConfirmacaoAutorizacao and _dtOrc. The caller must
' fill _dtSel, _sCodTerminal, _sNroVda and _dvgProduto before showing the form, and reads the
' public fields back after it closes. Every exit path goes through Sair, which records in _bF9
' whether F9 ended the dialog and sets DialogResult.
Imports System.Windows.Forms

Public Class FormPBM

    ''' <summary>
    ''' _dtSel must carry DSC_PBM and COD_PBM columns; an empty table closes the form during Load,
    ''' and one row makes Load run F12 with no user choice.
    ''' </summary>
    Public _dtReceita As New DataTable
    Public _dtOrc As New DataTable
    Public _dtSel As New DataTable
    Public _dateOrc As Date
    Public _sCodTerminal As String = New String(String.Empty)
    Public _sNroVda As String = New String(String.Empty)
    ''' <summary>
    ''' After F12, bTrnOk says whether the chosen PBM flow succeeded; sCodPbm and sDscPbm are set
    ''' only on success.
    ''' </summary>
    Public _strConfirmacaoAutorizacao As PBM.ClassPBM.ConfirmacaoAutorizacao
    ''' <summary>
    ''' Only its row count is read; with rows, the M/F/D/U/O/B flow counts as successful and skips
    ''' the database search.
    ''' </summary>
    Public _dvgProduto As New DataGridView
    Public _bF9 As Boolean
    Private _oAdo As New Conexao.ADOSeven.GenericSql
    Private _oCmd As New Conexao.GenericCommand
    Private _oPbm As New PBM.ClassPBM

    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        Try

            ' The key handlers call this method directly, which bypasses a disabled button, so the
            ' Enabled test is what stops a second run while one is in progress.
            If F9Button.Enabled Then
                F9Button.Enabled = False

                Sair(True)

                F9Button.Enabled = True

            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            F9Button.Enabled = True

        End Try
    End Sub
    Private Sub F12Button_Click(sender As Object, e As EventArgs) Handles F12Button.Click
        Dim Autorizacao As PBM.ClassPBM.Autorizacao
        Dim Solicitacao As PBM.ClassPBM.Solicitacao = Nothing
        Dim sMsgErro As String = New String(String.Empty)

        Try
            If F12Button.Enabled Then
                F12Button.Enabled = False
                Dim bRetorno As Boolean = False

                ' Convert.ToString turns a Nothing value into an empty string, so "no selection"
                ' is caught here as well.
                If Convert.ToString(PbmComboBox.SelectedValue).Trim = String.Empty Then
                    MessageBox.Show(Me, "Por Favor Selecione o Pbm .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    PbmComboBox.Select()
                    F12Button.Enabled = True
                    Exit Sub
                End If


                ' The codes split into three flows: local pending authorization, confirmation of
                ' an existing pre-authorization, and a new pre-authorization that needs the sale
                ' number.
                Select Case PbmComboBox.SelectedValue

                    Case "M", "F", "D", "U", "O", "B"

                        If _dvgProduto.Rows.Count > 0 Then
                            bRetorno = True
                        Else
                            'Pesquisa Autorizacao
                            bRetorno = PesquisaAutorizacao()

                        End If

                        ' The local flow sets bTrnOk itself; in the ClassPBM flows the called
                        ' method receives the structure and fills it.
                        _strConfirmacaoAutorizacao.bTrnOk = bRetorno

                    Case "E", "N", "C", "4"
                        Autorizacao = New PBM.ClassPBM.Autorizacao

                        Autorizacao.sCodTerminal = _sCodTerminal
                        bRetorno = _oPbm.ConfirmaPreAutorizacao(Me, PbmComboBox.SelectedValue.ToString, Autorizacao, _strConfirmacaoAutorizacao)

                    Case "T", "S"

                        Autorizacao = New PBM.ClassPBM.Autorizacao
                        Solicitacao.sCodTerminal = _sCodTerminal
                        Solicitacao.sNroVda = _sNroVda

                        bRetorno = _oPbm.PreAutorizacao(Me, PbmComboBox.SelectedValue.ToString, Solicitacao, _strConfirmacaoAutorizacao, sMsgErro)

                    Case Else
                        MessageBox.Show(Me, "PBM Não Homologado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        _strConfirmacaoAutorizacao.bTrnOk = False

                End Select

                If bRetorno Then
                    _strConfirmacaoAutorizacao.sCodPbm = CStr(PbmComboBox.SelectedValue)
                    _strConfirmacaoAutorizacao.sDscPbm = PbmComboBox.Text.Trim
                End If

                F12Button.Enabled = True

                ' The form closes whatever bRetorno is, so the caller must check bTrnOk rather
                ' than the DialogResult, which is always Cancel.
                Sair(False)
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            F12Button.Enabled = True

        End Try
    End Sub
    Private Sub FormPBM_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            'Carrega ComboBox
            If Not FuncoesClass.ConectarLocal(_oCmd) Then
                MessageBox.Show(Me, "Não Foi Possível Conectar Ao Banco De Dados Local !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                ' The form is closed without touching _strConfirmacaoAutorizacao.
                Call Sair(False)
            Else
                If _dtSel.Rows.Count > 0 Then
                    With PbmComboBox
                        .DataSource = _dtSel
                        .DisplayMember = "DSC_PBM"
                        .ValueMember = "COD_PBM"

                        If _dtSel.Rows.Count = 1 Then
                            ' With a single PBM the form closes inside Load, so the user never
                            ' sees it.
                            F12Button_Click(sender, New System.EventArgs())
                        Else
                            PbmComboBox.SelectedIndex = 0
                        End If

                    End With

                Else
                    Sair(False)
                End If

            End If


        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormPBM_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try
    End Sub
    Private Function PesquisaAutorizacao() As Boolean
        Dim frmBrowser As Almevik.Formbrowser = Nothing

        PesquisaAutorizacao = False

        Try
            ' The form is hidden so that the browser and the messages appear alone; Sair still
            ' closes it afterwards.
            Call Me.Hide()

            ' The search is limited to the current store and the selected PBM code.
            _oCmd.CommandText = ComandoClass.PesquisaOrcamento(Almevik.ProPublicas.sCodLoja, String.Empty, String.Empty, String.Empty, String.Empty, True, CStr(PbmComboBox.SelectedValue), True, True)

            If _oAdo.GenericReadSql(_dtOrc, _oCmd, "TB_ORCAMENTO", Nothing, True) AndAlso _dtOrc.Rows.Count > 0 Then

                ' With several pending rows the user picks in the browser, and the browser's
                ' _dtSel replaces _dtOrc.
                If _dtOrc.Rows.Count > 1 Then
                    frmBrowser = New Almevik.Formbrowser
                    frmBrowser._sTipo = "O"
                    frmBrowser._sTitulo = "Autorização Pbm"
                    frmBrowser._bPbm = True
                    frmBrowser._objData = _dtOrc

                    frmBrowser.ShowDialog(Me)
                    _dtOrc = New DataTable
                    _dtOrc = frmBrowser._dtSel
                End If

                ' For example, 3 rows with 1 chosen returns True; if the browser hands back 2
                ' rows, a message is shown, _dtOrc is emptied and the result is False; if nothing
                ' is chosen (0 rows), it returns False with no message.
                If _dtOrc.Rows.Count = 1 Then
                    PesquisaAutorizacao = True
                ElseIf _dtOrc.Rows.Count > 1 Then
                    MessageBox.Show(Me, "Não foi Possível Carregar mais de uma Autorização !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    _dtOrc = New DataTable
                End If

            Else
                MessageBox.Show(Me, "Não há Autorizações Pendentes !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)

            End If

        Catch ex As Exception
            ' The error is rethrown with the method name as a prefix, so F12's handler shows where
            ' it came from.
            Throw New Exception("Erro PesquisaAutorizacao" + vbNewLine + ex.Message)

        Finally
            ' The browser is disposed on every path, including after an exception.
            If frmBrowser IsNot Nothing Then frmBrowser.Dispose()

        End Try
    End Function
    Private Sub Sair(f9Button As Boolean)

        Try
            ' Callers read _bF9 to tell an F9 exit from an F12 or Load exit.
            _bF9 = f9Button
            ' Through DialogResult, as Close does on .NET: Mono refuses a Close while the programme's
            ' screen that just ended itself is still taken as the active one.
            DialogResult = DialogResult.Cancel


        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Sair", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try
    End Sub

    Private Sub FormPBM_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try
            ' F9 and F12 are sent to the button handlers, so the keys behave exactly like the
            ' buttons.
            Select Case e.KeyValue

                Case Keys.F9
                    F9Button_Click(sender, New System.EventArgs())


                Case Keys.F12
                    F12Button_Click(sender, New System.EventArgs())

            End Select

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormPBM_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

    End Sub

    Private Sub PbmComboBox_KeyDown(sender As Object, e As KeyEventArgs) Handles PbmComboBox.KeyDown
        Try

            ' Enter starts F12 only when the list has items and some text is shown, so an empty
            ' combo cannot start a transaction.
            If e.KeyCode = Keys.Enter _
                AndAlso PbmComboBox.Items.Count > 0 _
                AndAlso PbmComboBox.Text <> String.Empty Then

                F12Button_Click(sender, New EventArgs())
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro PbmComboBox_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try
    End Sub
End Class
