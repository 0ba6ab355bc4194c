''' <summary>
''' A menu form that opens client-related dialogs, with each action gated by its own permission
''' check. Each button handler calls Conexao.Permissao.Autoriza_Modulo_Funcao with a function code
''' (420 or 421) plus the current user and store; a refusal only shows a message. When allowed, the
''' handler opens child forms modally, calling Tela(True, Me) before the main child and Tela(False,
''' Me) afterwards. Keyboard shortcuts are routed through the same handlers, so the same checks
''' apply.
''' </summary>
Public Class FormCliente

    ''' <summary>
    ''' Public so callers can set it before showing the form; copied into FormQui001._bTotal when
    ''' the closing dialog opens.
    ''' </summary>
    Public _bTotal As Boolean

    Private Sub bt_Cobranca_Click(sender As Object, e As EventArgs) Handles bt_CobrancaRedim.Click
        Try
            If Conexao.Permissao.Autoriza_Modulo_Funcao(421, Almevik.ProPublicas.sUser, Almevik.ProPublicas.sCodLoja, Conexao.GenericCommand.GenericConnection, False) = True Then
                Dim Clientes_Cobranca As New Clientes_Cobranca.FormEscolha
                ' Gives the chooser a reference back to this form through its _oTela field.
                Clientes_Cobranca._oTela = Me
                Clientes_Cobranca.ShowDialog(Me)
            Else
                MessageBox.Show("Usuário Não Autorizado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro bt_Cobranca_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub ClienteButton_Click(sender As Object, e As EventArgs) Handles ClienteButtonRedim.Click
        ' Both forms are created before the Try so that the Finally block can dispose them on
        ' every path, including denial or an exception.
        Dim FormCli001 As New Formcli001.FormCli001
        Dim Formrelcli As New TorneRia.Formrelcli
        Try
            If Conexao.Permissao.Autoriza_Modulo_Funcao(420, Almevik.ProPublicas.sUser, Almevik.ProPublicas.sCodLoja, Conexao.GenericCommand.GenericConnection, False) = True Then
                Formrelcli.ShowDialog()
                ' The client form opens only if Formrelcli finished with bF9 False; Tela(False,
                ' Me) below runs in either case.
                If Formrelcli.bF9 = False Then
                    FormCli001.sCdUser = Almevik.ProPublicas.sUser
                    FormCli001.TopMost = True
                    Tela(True, Me)
                    FormCli001.ShowDialog()

                End If
                Tela(False, Me)

            Else
                MessageBox.Show("Usuário Não Autorizado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro ClienteButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' Makes this form visible again when a failure interrupts the flow partway.
            Me.Visible = True
        Finally
            Formrelcli.Dispose()
            FormCli001.Dispose()
        End Try
    End Sub

    Private Sub FechamentoButton_Click(sender As Object, e As EventArgs) Handles FechamentoButtonRedim.Click
        Dim FormQui001 As New Quitacao.FormQui001
        Dim FormSl003 As New Quitacao.FormSl003
        Try
            ' Uses the same function code, 421, as the collection button.
            If Conexao.Permissao.Autoriza_Modulo_Funcao(421, Almevik.ProPublicas.sUser, Almevik.ProPublicas.sCodLoja, Conexao.GenericCommand.GenericConnection, False) = True Then
                ' Only an OK result continues, and the trimmed store text becomes
                ' FormQui001.sLoja.
                If FormSl003.ShowDialog() = DialogResult.OK Then
                    FormQui001.sLoja = Trim(FormSl003.LojaTextBox.Text)
                    FormQui001._bTotal = _bTotal
                    Tela(True, Me)
                    FormQui001.ShowDialog(Me)
                    Tela(False, Me)
                End If
            Else
                MessageBox.Show("Usuário Não Autorizado !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro BancoButton_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.Visible = True
        Finally
            FormSl003.Dispose()
            FormQui001.Dispose()
        End Try
    End Sub

    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        Try
            ' Any exception raised while closing is swallowed.
            Me.Close()
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Any setup error is ignored silently, leaving the form partly initialised.
    ''' </summary>
    Private Sub FormCadastro_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            IniciarTelaPadrao(Me, _lstButtons)
            Tela(False, Me)
            ClienteButtonRedim.Select()
            VersaoLabel.Text = String.Empty
            VersaoLabel.Text = "VERSÃO 2.0 01/04/2024"
        Catch ex As Exception

        End Try
    End Sub

    Private Sub FormCliente_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        ' Re-lays out the buttons in _lstButtons on every resize, using Label5Redim's left edge as
        ' the reference.
        FormResize(_lstButtons, Label5Redim.Left, 10, 10)
    End Sub

    Private Sub FormCadastro_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try
            ' KeyValue 67 is the C key, which opens the client flow; 120 is F9, which closes the
            ' form.
            Select Case e.KeyValue
                Case 67
                    ClienteButton_Click(sender, New EventArgs)
                Case 120
                    F9Button_Click(sender, New EventArgs)
            End Select
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro FormCadastro_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
End Class
