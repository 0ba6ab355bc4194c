''' <summary>
''' Shows three amounts (base, value and substitution) that the caller assigns to dBase, dValor and
''' dSubs before showing the form. Load writes them into the text boxes, and the user edits them
''' with per-keystroke and on-leave formatting. Enter steps focus from box to box and closes the
''' form from the last one. On close, each dDif field receives the original amount minus the typed
''' one, so the caller reads them only after the form has closed.
''' </summary>
Public Class FormInfIcms
    Public dBase As Decimal = 0
    Public dValor As Decimal = 0
    Public dSubs As Decimal = 0
    Public dDifBase As Decimal = 0
    Public dDifValor As Decimal = 0
    Public dDifSubs As Decimal = 0

    Private Sub FormInfIcms_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Try
            ' Val reads only a period as the decimal separator, hence the comma swap; for example,
            ' dBase 100 and text "80,500" becomes 80.5, leaving dDifBase 19.5.
            dDifBase = CType(dBase, Double) - Val(BaseTextBox.Text.Replace(",", "."))
            dDifValor = CType(dValor, Double) - Val(ValorTextBox.Text.Replace(",", "."))
            dDifSubs = CType(dSubs, Double) - Val(SubstituicaoTextBox.Text.Replace(",", "."))
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Closed", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    Private Sub FormInfIcms_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            ' Load runs before the form appears, so the boxes start from the caller's amounts; all
            ' three handlers pass the same 3, keeping the boxes consistent.
            BaseTextBox.Text = Auxiliares.Publicas.objAUX.FormatDec(CStr(dBase), 3, True)
            ValorTextBox.Text = Auxiliares.Publicas.objAUX.FormatDec(CStr(dValor), 3, True)
            SubstituicaoTextBox.Text = Auxiliares.Publicas.objAUX.FormatDec(CStr(dSubs), 3, True)
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Load", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    Private Sub Enter_KeyDown(sender As Object, e As KeyEventArgs) Handles BaseTextBox.KeyDown, ValorTextBox.KeyDown, SubstituicaoTextBox.KeyDown
        Try
            If e.KeyCode = Keys.Enter Then
                ' Dispatch is by the late-bound control name, so renaming a text box in the
                ' designer silently drops it from this Select.
                Select Case sender.name
                    Case "BaseTextBox"
                        ValorTextBox.Select()
                    Case "ValorTextBox"
                        SubstituicaoTextBox.Select()
                    Case "SubstituicaoTextBox"
                        ' Closing raises FormClosed, which computes the differences from whatever
                        ' the boxes hold at that moment.
                        Me.Close()
                End Select
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    Private Sub Valor_KeyPress(sender As Object, e As KeyPressEventArgs) Handles BaseTextBox.KeyPress, ValorTextBox.KeyPress, SubstituicaoTextBox.KeyPress
        Try
            Select Case sender.name
                Case "BaseTextBox"
                    ' KeyPress and Validated make the same call and differ only in the Boolean
                    ' flag, False here and True on leave.
                    Auxiliares.FormatVal.Valor(e, BaseTextBox, False, 3)
                Case "ValorTextBox"
                    Auxiliares.FormatVal.Valor(e, ValorTextBox, False, 3)
                Case "SubstituicaoTextBox"
                    Auxiliares.FormatVal.Valor(e, SubstituicaoTextBox, False, 3)
            End Select
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    Private Sub Valor_Validated(sender As Object, e As EventArgs) Handles BaseTextBox.Validated, ValorTextBox.Validated, SubstituicaoTextBox.Validated
        Try
            Select Case sender.name
                Case "BaseTextBox"
                    Auxiliares.FormatVal.Valor(e, BaseTextBox, True, 3)
                Case "ValorTextBox"
                    Auxiliares.FormatVal.Valor(e, ValorTextBox, True, 3)
                Case "SubstituicaoTextBox"
                    Auxiliares.FormatVal.Valor(e, SubstituicaoTextBox, True, 3)
            End Select
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Validated", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub
End Class
