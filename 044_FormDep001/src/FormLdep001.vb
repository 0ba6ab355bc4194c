''' <summary>
''' Offers three scopes for TorneRia.SFuncoes.LimpezaDependente: one dependent of one client, every
''' dependent of one client, or all clients. The caller fills CodCli, CodCon and sUser before
''' showing the form. F12 runs the call behind a wait alert and then closes the form, and a timer
''' passes the window handle to WinTop000.
''' </summary>
Public Class FormLdep001
    Public CodCli As String = String.Empty
    Public CodCon As String = String.Empty
    Public sUser As String = String.Empty
    Private oLimpeza As New TorneRia.SFuncoes
    Private oMsg As New Auxiliares.FrmShowAlert
    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        Me.Close()
    End Sub
    Private Sub FormLdep001_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' Starts on the narrowest scope.
            Me.SomenteRadioButton.Checked = True
            Me.TodosClienteRadioButton.Checked = False
            Me.TodosClienteRadioButton.Checked = False
        Catch ex As Exception
        End Try
    End Sub
    Private Sub F12Button_Click(sender As Object, e As EventArgs) Handles F12Button.Click


        Try
            oMsg.lblMSG.Text = "Aguarde..."
            oMsg.Show(Me)
            oMsg.Refresh()
            ' Only this branch checks the result, and False is reported as the dependent still
            ' having data in the database. The other branches pass an empty dependent code, and
            ' the last also passes an empty client with the flag True.
            If SomenteRadioButton.Checked Then
                If Me.CodCon IsNot String.Empty AndAlso Me.CodCli IsNot String.Empty Then
                    If oLimpeza.LimpezaDependente(CodCli, sUser, CodCon, False) = False Then
                        MessageBox.Show(Me, "Dependente Possui Informações no Banco de Dados !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                    End If
                Else
                    ' Exit Sub still runs Finally, so the alert and the form close even when
                    ' nothing was done.
                    Exit Sub
                End If
            ElseIf TodosClienteRadioButton.Checked Then
                If Me.CodCli IsNot String.Empty Then
                    oLimpeza.LimpezaDependente(CodCli, sUser, "", False)
                Else
                    Exit Sub
                End If
            ElseIf TodosRadioButton.Checked Then
                oLimpeza.LimpezaDependente("", sUser, "", True)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        Finally
            ' This runs on success, error and early exit alike, so one F12 press always ends the
            ' form.
            Auxiliares.Auxiliar.FechaShow(oMsg)

            F9Button_Click(sender, New EventArgs)

        End Try

    End Sub

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        Try
            ' Disabled first so the call runs once. A failure re-enables the timer to retry on the
            ' next tick.
            Timer1.Enabled = False
            Auxiliares.Publicas.objAUX.WinTop000(Me.Handle)
        Catch ex As Exception
            Timer1.Enabled = True
        End Try
    End Sub
    
End Class
