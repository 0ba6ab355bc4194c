' Shows a dialog where the user picks a company and types a beneficiary, then looks up that
' beneficiary's cards. F12 calls clsWSConvenio.XMLConsultarCartoes, lets the user choose a card in
' FormMConsultarCartoes, stores it in _oBeneficiario and closes with OK. F9 cancels. F5 fetches a
' token and opens the card-registration URL. Callers must set _oEmpresas before the form loads,
' because Load fills the combo from it. Minimizing this window hides the other open forms, saving
' their state in lstForms, and restoring it brings them back.
Imports Auxiliares.Publicas

Public Class FormMListarEmpresas

#Region "- Declarações -"

    ''' <summary>
    ''' System-command codes compared against the message WParam in WndProc.
    ''' </summary>
    Const SC_CLOSE = &HF060
    Const SC_MAXIMIZE = &HF030
    Const SC_MINIMIZE = &HF020
    Const SC_RESTORE = &HF120
    Const WM_SYSCOMMAND = &H112

    ''' <summary>
    ''' Snapshot of a form hidden on minimize, keeping its original ShowInTaskbar and WindowState so
    ''' RestaurarTodaAplicacao can put them back.
    ''' </summary>
    Public Class FormsCriados
        Public Property oForm As Form
        Public Property ShowInTaskbar As Boolean
        Public Property WindowState As FormWindowState
        Public Sub New(ByVal _oForm As Form, ByVal _ShowInTaskbar As Boolean, ByVal _WindowState As FormWindowState)
            Me.oForm = _oForm
            Me.ShowInTaskbar = _ShowInTaskbar
            Me.WindowState = _WindowState
        End Sub
    End Class

    ''' <summary>
    ''' When this is Nothing or empty, the next minimize takes a fresh snapshot of the open forms.
    ''' </summary>
    Private lstForms As List(Of FormsCriados)

    ''' <summary>
    ''' _oAguarde is passed to the card query, _oEmpresas fills the combo on Load, and
    ''' _oBeneficiario holds the chosen card once the form closes with OK.
    ''' </summary>
    Public _oAguarde As FormAguarde
    Public _oEmpresas() As M_LISTAR_EMPRESAS_RET.EMPRESA
    Public _oBeneficiario As M_CONSULTAR_CARTOES_RET.CARTAO

#End Region

#Region "- Métodos -"

    Private Sub F9Button_Click(sender As System.Object, e As System.EventArgs) Handles F9Button.Click
        ' The Enabled check also covers the F9 key, which calls this handler directly even while
        ' the controls are disabled.
        If F9Button.Enabled Then
            Habilitar(False)
            Me.DialogResult = DialogResult.Cancel
        End If
    End Sub

    Private Sub F12Button_Click(sender As System.Object, e As System.EventArgs) Handles F12Button.Click
        If F12Button.Enabled Then
            Habilitar(False)
            Try
                If Beneficiario() Then
                    Me.DialogResult = DialogResult.OK
                End If
            Catch ex As Exception
                MessageBox.Show("F12Button_Click" & vbCr & ex.Message, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            Finally
                ' Any outcome but OK (blank input, no result, picker cancelled, or an exception
                ' rethrown by Beneficiario) re-enables the controls and selects the beneficiary
                ' text for another try.
                If Me.DialogResult <> DialogResult.OK Then
                    Habilitar(True)
                    TextBoxBeneficiario.Focus()
                    TextBoxBeneficiario.SelectAll()
                End If
            End Try
        End If
    End Sub

    Private Sub llblCadastrarCartao_LinkClicked(sender As System.Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles llblCadastrarCartao.LinkClicked
        If llblCadastrarCartao.Enabled Then CadastrarCartao()
    End Sub

    ''' <summary>
    ''' Returns True only when the text is non-blank, a company is selected, the service returns
    ''' data and the user confirms a card; clearing _oBeneficiario first leaves it Nothing on every
    ''' other path.
    ''' </summary>
    Private Function Beneficiario() As Boolean
        Dim sMsgServidor = "",
            bRetorno = False
        Dim _oRetornoCartoes As M_CONSULTAR_CARTOES_RET.clsCONSULTAR_CARTOES = Nothing
        Dim _oCartoes As FormMConsultarCartoes = Nothing

        _oBeneficiario = Nothing

        If (Not String.IsNullOrEmpty(TextBoxBeneficiario.Text.Trim) AndAlso _
            ComboBoxEmpresas.SelectedIndex <> -1) Then
            Try
                ' The company code comes from the combo item text, which PreencherCombo builds as
                ' ID & " - " & NOME.
                _oRetornoCartoes = clsWSConvenio.XMLConsultarCartoes(_oAguarde, TextBoxBeneficiario.Text.Trim, _
                                                                     objSTR.RetString(ComboBoxEmpresas.SelectedItem.ToString, " - ", 1).Trim, _
                                                                     sMsgServidor)
                Me.Hide()
                If (Not _oRetornoCartoes Is Nothing) Then
                    _oCartoes = New FormMConsultarCartoes

                    _oCartoes._oCARTOES = _oRetornoCartoes.CARTOES

                    If _oCartoes.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then

                        ' The card is picked by the picker combo's SelectedIndex, so that combo's
                        ' order must match the CARTOES array.
                        _oBeneficiario = _oRetornoCartoes.CARTOES(_oCartoes.ComboBoxConveniado.SelectedIndex)

                        bRetorno = True

                    Else
                        ' Clearing the result here makes the Finally block show this form again.
                        _oRetornoCartoes = Nothing
                    End If
                End If
            Catch ex As Exception
                _oRetornoCartoes = Nothing
                ' Rethrown so F12Button_Click displays the message; the Finally block still runs
                ' first.
                Throw
            Finally
                If _oCartoes IsNot Nothing Then _oCartoes.Dispose()
                ' The form stays hidden only on the confirmed-card path, because the dialog is
                ' about to close with OK.
                If _oRetornoCartoes Is Nothing Then Me.Show()
                Me.Refresh()
                ' Lets the repaint run before any server message is displayed.
                Application.DoEvents()

                If Not String.IsNullOrEmpty(sMsgServidor) Then clsWSConvenio.DisplayMsgPBM(Me, sMsgServidor, "")
            End Try
        End If

        Beneficiario = bRetorno

    End Function

    ''' <summary>
    ''' Builds the registration link from the operator, clerk, company, access code and an MD5
    ''' token, then hands it to Process.Start.
    ''' </summary>
    Private Sub CadastrarCartao()
        Dim sOperador = clsWSConvenio._sOperador
        Habilitar(False)
        Try
            ' If nothing is selected, this throws, and the Catch reports it as a token error.
            Dim sEmpresa = ComboBoxEmpresas.SelectedItem.ToString

            If Not String.IsNullOrEmpty(sEmpresa) Then
                sEmpresa = objSTR.RetString(sEmpresa, " - ", 1)
                ' "0" is the TODAS entry, which cannot be used for registration.
                If Not String.IsNullOrEmpty(sEmpresa) AndAlso sEmpresa <> "0" Then
                    Dim sTokenRetorno As String
                    Using oTokenConsulta As New System.Net.WebClient
                        ClassPBM.CriaLog("CAD CART (" & clsWSConvenio._oData.DToCT(DateTime.Now) & ")" & vbCrLf & "   URL TOKEN >> " & clsWSConvenio._strWSCfg.sURLToken, "Y", clsWSConvenio._sTerminal, "B")
                        sTokenRetorno = oTokenConsulta.DownloadString(clsWSConvenio._strWSCfg.sURLToken)
                    End Using
                    ' The token is the lowercase MD5 of the stored password followed by the string
                    ' the token URL returned.
                    Dim sToken As String = clsWSConvenio.GetMD5(clsWSConvenio._sSENHA & sTokenRetorno).ToLower
                    ClassPBM.CriaLog("   MD5 ## " & sToken & " (" & sTokenRetorno & ")", "Y", clsWSConvenio._sTerminal, "B")

                    ' Only the operator's first word is kept; for example, "JOAO SILVA" becomes
                    ' "JOAO".
                    If sOperador.IndexOf(" ") <> -1 Then sOperador = sOperador.Substring(0, sOperador.IndexOf(" ")).Trim.Replace(" ", "%20")

                    ' sToken is reused to hold the full link, with the MD5 value sent as parameter
                    ' p.
                    sToken = clsWSConvenio._strWSCfg.sURL & clsWSConvenio._strWSCfg.sCadCartoes & "?o=" & sOperador & "&b=" & clsWSConvenio._sBalconista & "&e=" & sEmpresa & "&c=" & clsWSConvenio._sCODACESSO & "&p=" & sToken

                    ClassPBM.CriaLog("   LINK CADASTRO >> " & sToken, "Y", clsWSConvenio._sTerminal, "B")
                    System.Diagnostics.Process.Start(sToken)
                Else
                    MessageBox.Show("Selecione uma Empresa", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show("Erro ao Pegar TOKEN" & vbCr & ex.Message, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
        Finally
            ' Runs on success and failure alike, so the controls never stay disabled.
            Habilitar(True)
        End Try
    End Sub

    Private Sub Habilitar(ByVal bHabilita As Boolean)
        llblCadastrarCartao.Enabled = bHabilita
        TextBoxBeneficiario.Enabled = bHabilita
        ComboBoxEmpresas.Enabled = bHabilita
        F12Button.Enabled = bHabilita
        F9Button.Enabled = bHabilita
    End Sub

    ''' <summary>
    ''' The first call with no snapshot hides every visible, minimizable form whose name differs
    ''' from this one's (compared case-insensitively) and records it. Later calls with a non-empty
    ''' list only minimize the recorded forms.
    ''' </summary>
    Private Sub MinimizarTodaAplicacao()
        Dim oForm As FormsCriados
        If (Not lstForms Is Nothing AndAlso lstForms.Count > 0) Then
            For Each oForm In lstForms
                oForm.oForm.WindowState = FormWindowState.Minimized
                oForm.oForm.ShowInTaskbar = False
            Next
        Else
            Dim openForms = Application.OpenForms()

            If lstForms Is Nothing Then lstForms = New List(Of FormsCriados)
            lstForms.Clear()
            For x = openForms.Count - 1 To 0 Step -1
                If openForms(x).Name.ToLower <> Me.Name.ToLower AndAlso openForms(x).Visible AndAlso openForms(x).MinimizeBox Then
                    lstForms.Add(New FormsCriados(openForms(x), openForms(x).ShowInTaskbar, openForms(x).WindowState))
                    openForms(x).Hide()
                    openForms(x).ShowInTaskbar = False
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' Index 0 is always "0 - TODAS", so each company's combo index is one above its index in
    ''' _oEmpresas.
    ''' </summary>
    Private Sub PreencherCombo()
        Dim oEMPRESA As M_LISTAR_EMPRESAS_RET.EMPRESA

        ComboBoxEmpresas.Items.Clear()
        ComboBoxEmpresas.Items.Add("0 - TODAS")
        For Each oEMPRESA In _oEmpresas
            ComboBoxEmpresas.Items.Add(oEMPRESA.EMPRES_ID & " - " & oEMPRESA.NOME)
        Next
    End Sub

    ''' <summary>
    ''' The list is walked from its last entry to its first, so forms reappear in OpenForms order.
    ''' It is not cleared, so later minimizes reuse it.
    ''' </summary>
    Private Sub RestaurarTodaAplicacao()
        If (Not lstForms Is Nothing AndAlso lstForms.Count > 0) Then
            For x = lstForms.Count - 1 To 0 Step -1
                lstForms(x).oForm.ShowInTaskbar = lstForms(x).ShowInTaskbar
                lstForms(x).oForm.WindowState = lstForms(x).WindowState
                lstForms(x).oForm.Show()
                lstForms(x).oForm.Refresh()
            Next
        End If
    End Sub

    ''' <summary>
    ''' On minimize, the base handler runs first so this window minimizes, then the other forms are
    ''' hidden; bMostrar stops a second base call. On restore, the other forms are restored before
    ''' the base handler runs.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        Dim bMostrar As Boolean = True
        If m.Msg = WM_SYSCOMMAND Then
            If m.WParam.ToInt32 = SC_MINIMIZE Then
                bMostrar = False
                MyBase.WndProc(m)
                'FUNÇÃO Q MINIMIZA TODAS OS FORMS ABERTOS
                MinimizarTodaAplicacao()
            ElseIf (m.WParam.ToInt32 = SC_RESTORE) Then
                RestaurarTodaAplicacao()
            End If
        End If
        If bMostrar Then
            MyBase.WndProc(m)
        End If
    End Sub

    Private Sub FormMListarEmpresas_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Me.KeyPreview = True
        ' Starting at None keeps the OK check in F12Button_Click meaningful.
        Me.DialogResult = System.Windows.Forms.DialogResult.None

        ComboBoxEmpresas.Font = New Font("Courier New", 10)
        ComboBoxEmpresas.DropDownStyle = ComboBoxStyle.DropDownList

        PreencherCombo()

        ' Selects TODAS by default; F12 accepts it, but registration refuses it.
        ComboBoxEmpresas.SelectedIndex = 0
    End Sub

    Private Sub FormMListarEmpresas_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' Only unmodified F5, F9 and F12 are handled; KeyPreview, set in Load, routes keys here
        ' before the focused control.
        If e.Modifiers = 0 Then
            Select Case e.KeyCode
                Case Keys.F5
                    ' Nothing is passed as the event args; the handlers never read them.
                    llblCadastrarCartao_LinkClicked(sender, Nothing)
                Case Keys.F9
                    F9Button_Click(sender, Nothing)
                Case Keys.F12
                    F12Button_Click(sender, Nothing)
                Case Else
                    'Nada
            End Select
        End If
    End Sub

#End Region

End Class
