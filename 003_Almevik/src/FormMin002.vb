' Dialog where the user types a new minimum stock for the product and store held in _strSugestao,
' which the caller must fill before the form loads. F9 closes without recalculating and sets
' _bSair. F12 asks for confirmation, recalculates the suggestion into the same object and then
' closes. The form's KeyDown sends the F9 and F12 keys to the button handlers, and each handler
' disables its button while it runs so a second press cannot re-enter it.
Imports Auxiliares
Imports Auxiliares.Publicas

Public Class FormMin002

    ''' <summary>
    ''' Shared with the caller: Load reads it, and Recalc_Sugestao writes dCalcSug, dEstMin and
    ''' dSugestao back into it for the caller to read after the form closes.
    ''' </summary>
    Public _strSugestao As ProPublicas.CalcSugestao
    ''' <summary>
    ''' Only the F9 path sets this to True, so a close through F12 leaves it False.
    ''' </summary>
    Public _bSair As Boolean = False

    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        Try
            If F9Button.Enabled Then
                F9Button.Enabled = False
                _bSair = True
                Sair()
                F9Button.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Private Sub F12Button_Click(sender As Object, e As EventArgs) Handles F12Button.Click
        Try
            If F12Button.Enabled Then
                F12Button.Enabled = False

                ' When the typed minimum equals the previous minimum, nothing is recalculated and
                ' the form stays open.
                If Convert.ToDecimal(MinimoTextBox.Text) <> _strSugestao.dEstMinAnt Then
                    If MessageBox.Show(Me, "Confirma Alterações ? ", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = Windows.Forms.DialogResult.Yes Then
                        Recalc_Sugestao()
                    End If
                    ' The form closes even when the user answers No, in which case the suggestion
                    ' is left unchanged.
                    Sair()
                End If

                F12Button.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Private Sub FormMin001_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try

            CodigoTextBox.Text = _strSugestao.sCodProd
            LojaTextBox.Text = _strSugestao.sCodLoja
            MinTextBox.Text = objAUX.FormatDec(CStr(_strSugestao.dEstMinAnt), 3, True)

            DemandaTextBox.Text = objAUX.FormatDec(CStr(_strSugestao.dDemCalc), 3, True)
            ' The field starts at zero rather than at the previous minimum, so pressing F12
            ' without typing closes the form only when the previous minimum was not zero.
            MinimoTextBox.Text = "0,000"
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormMin001_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Private Sub Recalc_Sugestao()
        Try

            With _strSugestao
                .dCalcSug = 0
                .dEstMin = Convert.ToDecimal(MinimoTextBox.Text)

                ' Example: minimum 50 with stock 20 gives 30. A dDemCalc of 40 raises it to 40, a
                ' dDemInf of 35 leaves it at 40, and a package of 12 gives 3.333…, which is not
                ' rounded.
                .dSugestao = .dEstMin - .dEstoque

                If .dSugestao < .dDemCalc Then .dSugestao = .dDemCalc

                If .dSugestao < .dDemInf Then .dSugestao = .dDemInf

                If .dSugestao > 0 AndAlso .dEmbalagem > 0 Then
                    .dSugestao = .dSugestao / .dEmbalagem
                End If

                ' This only triggers when stock exceeds the new minimum and both demand floors are
                ' also below zero.
                If .dSugestao < 0 Then .dSugestao = 0
            End With

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Recalc_Sugestao", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Private Sub Sair()
        Try
            Close()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Recalc_Sugestao", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub FormMin001_KeyDown(sender As Object, e As KeyEventArgs) Handles MyBase.KeyDown
        Try
            ' Key codes 120 and 123 are F9 and F12. The handlers ignore sender, so passing the
            ' form instead of the button has no effect.
            Select Case e.KeyValue

                Case 120 'F9
                    F9Button_Click(sender, New EventArgs())

                Case 123 ' F12
                    F12Button_Click(sender, New EventArgs())

            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormMin001_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub MinimoTextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles MinimoTextBox.KeyPress
        Try
            ' The same helper also runs from Validated, with no key event. Both calls use
            ' iCasasVlr decimal places.
            FormatVal.Valor(e, CType(sender, TextBox), False, iCasasVlr)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro MinimoTextBox_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Private Sub MinimoTextBox_Validated(sender As Object, e As EventArgs) Handles MinimoTextBox.Validated
        Try
            FormatVal.Valor(Nothing, CType(sender, TextBox), True, iCasasVlr)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro MinimoTextBox_Validated", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
End Class
