' Edits one client's observation record, always of type "1", for the client held in
' publica.oCliDataRow. On load, TorneRia.Publicas.GetObsCli's Boolean result goes into bTemObs.
' F12 later uses that flag to choose between UpdateObsCli and InsertObsCli, then closes the form.
' F9 closes without saving. After the form is first shown, a timer makes one successful WinTop000
' call on the form's handle.
Imports System.Windows.Forms
Imports TorneRia
Imports Conexao
Imports Conexao.ADOSeven

Public Class FormObs

    Private oAdoSeven As New GenericSql
    ''' <summary>
    ''' A Boolean set to Nothing is False, so until Load changes it, saving takes the insert path.
    ''' </summary>
    Private bTemObs As Boolean = Nothing
    Private oFuncao As New SFuncoes

    Private Sub FormObs_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyData
            Case Keys.F9
                Call f9Button_Click(f9Button, New EventArgs())
                Return
            Case Keys.F12
                Call f12Button_Click(f12Button, New EventArgs())
                Return
        End Select
    End Sub

    Private Sub FormObs_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            Call PreencheForm()
            If Me.textObs.Text = String.Empty Then
                ' The lookup runs only when the box is empty, and its Boolean result, not the
                ' text, decides update versus insert on save.
                Me.bTemObs = TorneRia.Publicas.GetObsCli(publica.oCliDataRow.Item("COD_CLIENTE"), "1", textObs.Text)
            Else
                Me.bTemObs = True
            End If
            Me.textObs.Select(textObs.Text.Length, 0)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormObs_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub PreencheForm()
        Try
            ' Any exception while building the title is swallowed, so Load still goes on to the
            ' observation lookup.
            Me.Text = "Observações - Cliente : " & publica.oCliDataRow.Item("COD_CLIENTE") & " - " & publica.oCliDataRow.Item("NOME_FANTASIA")
        Catch ex As Exception
        End Try
    End Sub

    Private Sub f12Button_Click(sender As Object, e As EventArgs) Handles f12Button.Click
        Try
            If Me.bTemObs Then
                TorneRia.Publicas.UpdateObsCli(publica.oCliDataRow.Item("COD_CLIENTE"), "1", Me.textObs.Text, GenericCommand.GenericConnection)
            Else
                TorneRia.Publicas.InsertObsCli(publica.oCliDataRow.Item("COD_CLIENTE"), "1", Me.textObs.Text, GenericCommand.GenericConnection)
            End If
            ' The form closes only after a save that did not throw; on failure the error is shown
            ' and the form stays open.
            Call f9Button_Click(f9Button, New EventArgs())
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro f12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub f9Button_Click(sender As Object, e As EventArgs) Handles f9Button.Click
        Me.Close()
    End Sub

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        ' Disabling first limits each tick to one attempt; the timer is re-enabled only on an
        ' exception, so the call retries on later ticks until it succeeds.
        Timer1.Enabled = False
        Try
            Auxiliares.Publicas.objAUX.WinTop000(CInt(Me.Handle))
        Catch ex As Exception
            Timer1.Enabled = True
        End Try
    End Sub

    Private Sub FormObs_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ' Shown fires after the form is first displayed, so the timer's handle call happens once
        ' the window is visible.
        Me.Timer1.Enabled = True
    End Sub
End Class
