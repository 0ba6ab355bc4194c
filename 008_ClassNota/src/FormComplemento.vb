''' <summary>
''' Asks for the note's accessory expenses (despesas acessórias) before it is issued; the issuing
''' puts dDespesas on the first product. Escape or a blank value leaves it at zero.
''' </summary>
Public Class FormComplemento
    Public dDespesas As Decimal = 0

    Private Sub ButtonOK_Click(sender As Object, e As EventArgs) Handles ButtonOK.Click
        Decimal.TryParse(TEditDespesas.Text.Trim, Globalization.NumberStyles.Number, New Globalization.CultureInfo("pt-BR"), dDespesas)
        Me.DialogResult = DialogResult.OK
    End Sub

    Private Sub FormComplemento_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub
End Class
