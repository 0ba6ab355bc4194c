' Collects a salesperson code and a numeric authorization number, then sends a pre-authorization
' query by filling the shared PrevSaude request and opening FormPrevSaude as a modal dialog. Load
' opens the local connection held in _oComando and clears the previous confirmation state. Both
' permission checks reuse that connection. After the dialog closes, F12 reads
' PrevSaude._strRetorno and, on success, stores the salesperson as attendant before closing. F9
' only closes the form, and the F9/F12 keys mirror the buttons while they are enabled.
Imports Auxiliares.Auxiliar
Imports Conexao
Imports Conexao.Util
Imports Conexao.ADOSeven
Imports Almevik

Public Class FormPrevSaudeCapturaPreAutorizacao

    Private Sub F9Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles F9Button.Click
        '//-------------------------------------------------------------------------------------
        Try
            ' Both buttons are disabled before closing so a repeated press cannot fire another
            ' close or send. They are re-enabled only if Close throws.
            Me.F9Button.Enabled = False
            Me.F12Button.Enabled = False

            Me.Close()
        Catch objException As Exception
            Me.F9Button.Enabled = True
            Me.F12Button.Enabled = True
            MessageBox.Show(Me, "F9Button_Click - " & vbCr & objException.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        '//-------------------------------------------------------------------------------------
    End Sub

    Private Sub F12Button_Click(ByVal sender As Object, ByVal e As EventArgs) Handles F12Button.Click
        '//-------------------------------------------------------------------------------------
        Dim frmPreSaude As FormPrevSaude = Nothing
        Try
            Me.F9Button.Enabled = False
            Me.F12Button.Enabled = False

            ' A blank or whitespace-only code stops here. Exit Sub still runs the Finally block,
            ' so the buttons come back enabled.
            If VendedorTextBox.Text.Trim = String.Empty Then
                MessageBox.Show(Me, "Por Favor Informe um Vendedor.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                VendedorTextBox.Select()
                Exit Sub
            End If

            ' Permission 560 is checked for the current store on the connection opened in Load.
            If Not Conexao.Permissao.Autoriza_Modulo_Funcao(560, VendedorTextBox.Text.Trim, ProPublicas.sCodLoja, _oComando.Connection) Then
                MessageBox.Show(Me, "Usuário Informado Não é Um Vendedor Válido.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                VendedorTextBox.Select()
                VendedorTextBox.SelectAll()
                Exit Sub
            End If

            With PrevSaude._strEnvio
                ' The request is written into the shared PrevSaude structure, which FormPrevSaude
                ' receives implicitly rather than as an argument.
                .sIdeFuncao = CStr(4)
                ' Spaces left by the mask are stripped, so "12 34" is sent as "1234".
                .strConsulta.sNroAut = AutorizacaoMaskedTextBox.Text.Replace(" ", String.Empty).Trim
            End With


            frmPreSaude = New FormPrevSaude
            ' The flag is set before ShowDialog, which blocks until FormPrevSaude closes.
            frmPreSaude._bNAguardaOk = True
            frmPreSaude.ShowDialog(Me)

            ' The result is read from the shared return structure after the dialog closes. Only on
            ' success is the attendant recorded and this form closed through the F9 logic.
            If PrevSaude._strRetorno.bTrnOk Then
                PrevSaude._strConfirmacaoAutorizacao.strPrevSaude.sCodAtendente = VendedorTextBox.Text.Trim
                F9Button_Click(sender, e)
            End If

        Catch objException As Exception
            MessageBox.Show(Me, "F12Button_Click - " & vbCr & objException.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Me.F9Button.Enabled = True
            Me.F12Button.Enabled = True

            ' frmPreSaude stays Nothing when validation exits early, so it is disposed only if it
            ' was created.
            If Not frmPreSaude Is Nothing Then
                frmPreSaude.Dispose()
            End If

        End Try
        '//-------------------------------------------------------------------------------------
    End Sub

    Private _oAdo As New GenericSql
    ''' <summary>
    ''' Load fills this object's Connection, and both permission checks depend on it.
    ''' </summary>
    Private _oComando As New GenericCommand
    ''' <summary>
    ''' Passed to VerDadosInicial in Load.
    ''' </summary>
    Private _strDados As Conexao.Util.Server = Nothing

    Private Sub FormPrevSaudeCapturaPreAutorizacao_Load(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Load
        '//-------------------------------------------------------------------------------------
        Try
            ' If the local connection cannot be set up, the form is closed. The confirmation reset
            ' below still runs afterward.
            If Not ProPublicas.VerDadosInicial(Me, _strDados, _oComando.Connection, , , ProPublicas.sCodLoja) Then
                MessageBox.Show(Me, "Conexão Com o Base Local Fechada.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                F9Button_Click(sender, e)
            End If

            ' Clears any result left in the shared confirmation structure so nothing from an
            ' earlier pre-authorization carries over.
            PrevSaude._strConfirmacaoAutorizacao.bTrnOk = False
            PrevSaude._strConfirmacaoAutorizacao.sMsg = String.Empty

        Catch objException As Exception
            MessageBox.Show(Me, "FormPrevSaudeCapturaPreAutorizacao_Load - " & vbCr & objException.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        '//-------------------------------------------------------------------------------------
    End Sub


    Private Sub AutorizacaoMaskedTextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles AutorizacaoMaskedTextBox.KeyPress
        '//-------------------------------------------------------------------------------------
        Try

            ' Only digits and control keys such as Backspace get through. Any other character is
            ' discarded by marking the event handled.
            If Not (Char.IsDigit(e.KeyChar)) AndAlso Not (Char.IsControl(e.KeyChar)) Then
                e.Handled = True
            End If

        Catch objException As Exception
            MessageBox.Show(Me, "AutorizacaoTextBox_KeyPress" & vbCr & objException.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        '//-------------------------------------------------------------------------------------
    End Sub

    Private Sub FormPrevSaudeCapturaPreAutorizacao_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
        '//-------------------------------------------------------------------------------------
        Try
            ' Each shortcut checks Enabled first, so F9 or F12 are ignored while a send is in
            ' progress.
            Select Case e.KeyValue
                Case Keys.F9
                    If Me.F9Button.Enabled Then F9Button_Click(sender, New EventArgs)
                Case Keys.F12
                    If Me.F12Button.Enabled Then F12Button_Click(sender, New EventArgs)
            End Select
        Catch objException As Exception
            MessageBox.Show(Me, "FormPrevSaudeCapturaPreAutorizacao_KeyDown - " & vbCr & objException.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        '//-------------------------------------------------------------------------------------
    End Sub

    ''' <summary>
    ''' One handler serves both fields and tells them apart by control name, read late-bound from
    ''' sender. Renaming either control silently stops the Enter navigation. Enter moves focus from
    ''' salesperson to authorization, then to the F12 button.
    ''' </summary>
    Private Sub VendedorTextBox_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles AutorizacaoMaskedTextBox.KeyDown, VendedorTextBox.KeyDown
        '//-------------------------------------------------------------------------------------
        Select Case e.KeyCode
            Case Keys.Enter
                Select Case sender.name.ToUpper
                    Case "AUTORIZACAOMASKEDTEXTBOX"
                        F12Button.Select()
                    Case "VENDEDORTEXTBOX"
                        Me.AutorizacaoMaskedTextBox.Select()
                End Select
        End Select
        '//-------------------------------------------------------------------------------------
    End Sub

    Private Sub VendedorTextBox_Validated(sender As Object, e As EventArgs) Handles VendedorTextBox.Validated
        '//-------------------------------------------------------------------------------------
        Try

            If Not String.IsNullOrEmpty(VendedorTextBox.Text.Trim) Then
                ' This check runs only when focus leaves the field. On failure it refocuses the
                ' field but keeps the text, and F12 repeats the check before sending.
                If Not Conexao.Permissao.Autoriza_Modulo_Funcao(560, VendedorTextBox.Text.Trim, ProPublicas.sCodLoja, _oComando.Connection) Then
                    MessageBox.Show(Me, "Usuário Informado Não é Um Vendedor Válido.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    ' BeginInvoke defers the refocus until after the Validated event finishes, so
                    ' the focus change already under way cannot override it.
                    BeginInvoke(New MethodInvoker(AddressOf Me.VendedorTextBox.Select))
                    Me.VendedorTextBox.SelectAll()
                End If
            End If

        Catch objException As Exception
            MessageBox.Show(Me, "VendedorTextBox_Validated - " & vbCr & objException.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        '//-------------------------------------------------------------------------------------
    End Sub

End Class
