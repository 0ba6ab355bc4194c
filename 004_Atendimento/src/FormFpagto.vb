''' <summary>
''' A payment-term picker whose public fields carry the result in and out. Load fills the list with
''' fixed terms and preselects the item that exactly matches a preset _sPagto. F12, by button or
''' key, stores the trimmed combo text in _sPagto and closes. F9 sets _bF9 and closes without
''' touching _sPagto.
''' </summary>
Public Class FormFpagto

    ''' <summary>
    ''' Only the F9 path sets this to True, and nothing in this form clears it.
    ''' </summary>
    Public _bF9 As Boolean
    ''' <summary>
    ''' A value preset here is matched against the list on load. F12 overwrites it, possibly with an
    ''' empty string.
    ''' </summary>
    Public _sPagto As String = String.Empty

    Private Sub F9Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles F9Button.Click
        Try
            If F9Button.Enabled Then

                ' Disabling the button makes the Enabled check above turn a repeated click or key
                ' press into a no-op while the form closes.
                F9Button.Enabled = False
                _bF9 = True
                Sair()
                F9Button.Enabled = True
            End If
        Catch ex As Exception
            F9Button.Enabled = True
            MessageBox.Show(Me, ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub F12Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles F12Button.Click
        Try
            If F12Button.Enabled Then

                F12Button.Enabled = False
                _sPagto = PagamentoComboBox.Text.Trim

                Sair()
                F12Button.Enabled = True

            End If

        Catch ex As Exception
            F12Button.Enabled = True
            MessageBox.Show(Me, ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub CarregaPagamento()
        Try
            ' The blank first item lets the user pick no term; F12 then stores an empty string.
            PagamentoComboBox.Items.Add("")
            PagamentoComboBox.Items.Add("A Vista")
            PagamentoComboBox.Items.Add("07 Dias")
            PagamentoComboBox.Items.Add("15 Dias")
            PagamentoComboBox.Items.Add("21 Dias")
            PagamentoComboBox.Items.Add("28 Dias")
            PagamentoComboBox.Items.Add("30 Dias")
            PagamentoComboBox.Items.Add("35 Dias")
            PagamentoComboBox.Items.Add("45 Dias")
            PagamentoComboBox.Items.Add("60 Dias")
            PagamentoComboBox.Items.Add("75 Dias")
            PagamentoComboBox.Items.Add("90 Dias")

        Catch ex As Exception
            Throw New Exception("Erro CarregaPagamento" & vbNewLine & ex.Message)
        End Try
    End Sub

    Private Sub FormFpagto_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            CarregaPagamento()

            If Not _sPagto = String.Empty Then
                ' IndexOf needs an exact string match, so "30 Dias" is preselected but "30 dias"
                ' leaves the combo unset.
                If PagamentoComboBox.Items.IndexOf(_sPagto) >= 0 Then
                    PagamentoComboBox.Text = _sPagto
                End If
            End If
            ' Focusing the combo lets the user pick a term with the keyboard right away.
            PagamentoComboBox.Select()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormFpagto_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub Sair()
        Try
            Me.Close()
        Catch ex As Exception
            ' The rethrow lets the calling button handler show the message and re-enable its
            ' button.
            Throw New Exception("Erro Sair" & vbNewLine & ex.Message)
        End Try
    End Sub

    Private Sub FormFpagto_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try
            ' Keys go through the same handlers as the buttons, so the Enabled guard also blocks
            ' repeated key presses.
            Select Case e.KeyValue

                Case Keys.F9
                    F9Button_Click(sender, New System.EventArgs)

                Case Keys.F12
                    F12Button_Click(sender, New System.EventArgs)

            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormFpagto_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
End Class
