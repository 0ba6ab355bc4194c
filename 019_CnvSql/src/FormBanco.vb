''' <summary>
''' A dialog collects a server address, database name, user and password and exposes the outcome
''' through public fields. Load resets the three flags and may clear prefilled boxes. F9, by button
''' or key, closes with _bSair set. F12 stores the trimmed texts, sets _bF12, and sets _bDados only
''' when all four are non-blank, then closes. Every close passes through FormClosing, which sets
''' _bSair unless F12 started it, while Enter moves focus through the boxes in a loop.
''' </summary>
Public Class FormBanco
    ''' <summary>
    ''' These four values are written only by F12, always trimmed. Load does not reset them, so they
    ''' keep whatever an earlier F12 stored.
    ''' </summary>
    Public _sIp As String = New String(String.Empty)
    Public _sBanco As String = New String(String.Empty)
    Public _sUsuario As String = New String(String.Empty)
    Public _sSenha As String = New String(String.Empty)

    ''' <summary>
    ''' _bSair ends True after F9 or after any close not started by F12. _bDados is True only after
    ''' an F12 with all four boxes filled.
    ''' </summary>
    Public _bSair As Boolean
    Public _bDados As Boolean
    ''' <summary>
    ''' Set before Close so that FormClosing leaves _bSair untouched.
    ''' </summary>
    Public _bF12 As Boolean

    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        Try
            If F9Button.Enabled = True Then
                ' Disabling the button while the handler runs blocks a second F9 from re-entering
                ' during the close.
                F9Button.Enabled = False

                _bSair = True

                Sair()

                F9Button.Enabled = True
            End If

        Catch ex As Exception
            MessageBox.Show(Me, "Erro F8Button_Click", ex.Message, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub F12Button_Click(sender As Object, e As EventArgs) Handles F12Button.Click

        Try
            If F9Button.Enabled = True Then
                F12Button.Enabled = False

                _bF12 = True

                ' Each box is checked after trimming. If the address is "   ", it counts as empty,
                ' so _bDados stays False, yet the values below are still stored and the form still
                ' closes.
                If Trim(IpTextBox.Text) <> String.Empty AndAlso Trim(BancoTextBox.Text) <> String.Empty AndAlso Trim(UsuarioTextBox.Text) <> String.Empty AndAlso Trim(SenhaTextBox.Text) <> String.Empty Then
                    _bDados = True
                End If

                ' Stored whether or not all fields were filled, so callers must check _bDados
                ' before using them.
                _sIp = Trim(IpTextBox.Text)
                _sBanco = Trim(BancoTextBox.Text)
                _sUsuario = Trim(UsuarioTextBox.Text)
                _sSenha = Trim(SenhaTextBox.Text)

                Sair()

                F12Button.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, "Erro F12Button_Click", ex.Message, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Private Sub FormBanco_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            ' While _bF12 is False, every close marks _bSair; a close started by F12 sets it True first.
            If _bF12 = False Then
                If _bSair = False Then
                    _bSair = True
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(Me, "Erro FormBanco_FormClosing", ex.Message, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub FormBanco_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' Only the flags are reset here, so each showing starts with no close reason recorded.
            _bSair = False
            _bDados = False
            _bF12 = False

            ' The question appears only when at least one box already holds non-blank text.
            ' Answering No keeps the text as is.
            If Trim(IpTextBox.Text) <> String.Empty OrElse Trim(BancoTextBox.Text) <> String.Empty OrElse Trim(UsuarioTextBox.Text) <> String.Empty OrElse Trim(SenhaTextBox.Text) <> String.Empty Then

                If MessageBox.Show(Me, "Deseja Limpar as Informações da Tela?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = DialogResult.Yes Then
                    LimpaTela()
                End If
            End If

            IpTextBox.Select()

        Catch ex As Exception
            MessageBox.Show(Me, "Erro FormBanco_Load", ex.Message, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Sub LimpaTela()

        Try
            IpTextBox.Text = String.Empty
            BancoTextBox.Text = String.Empty
            UsuarioTextBox.Text = String.Empty
            SenhaTextBox.Text = String.Empty
        Catch ex As Exception
            MessageBox.Show(Me, "Erro LimpaTela", ex.Message, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Sub Sair()

        Try
            ' Close raises FormClosing, where _bSair is settled before the form goes away.
            Me.Close()
        Catch ex As Exception
            MessageBox.Show(Me, "Erro Sair", ex.Message, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Private Sub Campos_KeyDown(sender As Object, e As KeyEventArgs) Handles IpTextBox.KeyDown, BancoTextBox.KeyDown, UsuarioTextBox.KeyDown, SenhaTextBox.KeyDown
        Try
            Dim iKey As Integer = e.KeyValue

            If iKey = Keys.Enter Then
                ' The name is read late-bound from sender. Enter in the password box wraps focus
                ' back to the address box.
                Select Case sender.name
                    Case "IpTextBox"
                        BancoTextBox.Select()
                    Case "BancoTextBox"
                        UsuarioTextBox.Select()
                    Case "UsuarioTextBox"
                        SenhaTextBox.Select()
                    Case "SenhaTextBox"
                        IpTextBox.Select()
                    Case Else
                End Select
            End If
        Catch ex As Exception
            MessageBox.Show(Me, "Erro Campos_KeyDown", ex.Message, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub FormBanco_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown

        Try

            Select Case e.KeyValue
                Case Keys.F9
                    ' The function keys reuse the button handlers with a fresh EventArgs, so the
                    ' Enabled guards apply the same way.
                    F9Button_Click(sender, New EventArgs())

                Case Keys.F12
                    F12Button_Click(sender, New EventArgs())

                Case Else
                    'Nada
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, "Erro FormBanco_KeyDown", ex.Message, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
End Class
