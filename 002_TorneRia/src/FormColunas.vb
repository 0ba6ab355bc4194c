''' <summary>
''' Picks the columns of the PRA102 (totalled debts) report. F12 keeps the ticked columns in
''' strColunas; F9 closes and leaves it as it was.
''' </summary>
Public Class FormColunas
    Public strColunas As Publicas.DebitoTotalizado

    Private Sub f12Button_Click(sender As Object, e As EventArgs) Handles f12Button.Click
        With strColunas
            .bCodigo = CodigoCheckBox.Checked
            .bNome = NomeCheckBox.Checked
            .bValor = ValorCheckBox.Checked
            .bDesconto = DescontoCheckBox.Checked
            .bApagar = ApagarCheckBox.Checked
            .bSaldo = SaldoCheckBox.Checked
            .bLimite = LimiteCheckBox.Checked
        End With
        Me.Close()
    End Sub

    Private Sub f9Button_Click(sender As Object, e As EventArgs) Handles f9Button.Click
        Me.Close()
    End Sub

    Private Sub FormColunas_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Select Case e.KeyValue
            Case Keys.F9
                f9Button_Click(e, New EventArgs)
            Case Keys.F12
                f12Button_Click(e, New EventArgs)
        End Select
    End Sub
End Class
