' A dialog for entering a surcharge either as a percentage or as a fixed value, optionally with a
' number of people. The caller sets _dAcrescimo, _bPessoas and _bAutori before showing it, and
' Load reads the first two to fill and lay out the fields. The Enter key, F9 and the button all go
' through F9Button_Click, which validates, writes _dAcrescimo, _bValor and _iPessoas, and closes.
' The caller then reads those fields back.
Imports System.Windows.Forms
Imports Auxiliares

Public Class FormAcrescimoBKP
    ''' <summary>
    ''' Initial surcharge shown on Load, and afterwards the confirmed amount. It is written only
    ''' when F9Button_Click passes validation.
    ''' </summary>
    Public _dAcrescimo As Decimal = 0
    Public _iPessoas As Integer
    ''' <summary>
    ''' Must be set before the form loads, because Load uses it to show or hide the people field and
    ''' F9Button_Click uses it to decide whether _iPessoas is written.
    ''' </summary>
    Public _bPessoas As Boolean
    Public _bValor As Boolean
    ''' <summary>
    ''' When False, both key press handlers swallow every key, so neither field can be typed into.
    ''' </summary>
    Public _bAutori As Boolean

    Private Sub F9Button_Click(sender As Object, e As EventArgs) Handles F9Button.Click
        Try
            If Trim(AcrescimoTextBox.Text) = String.Empty Then
                ' A blank box becomes a formatted zero, so the CDec below always gets a number.
                AcrescimoTextBox.Text = objAUX.FormatDec(CStr(0), 2, True)
            End If

            Dim dAcrescimo As Decimal = CDec(objAUX.FormatDec(AcrescimoTextBox.Text, 2, True))

            ' Checked before the fields are set, so a rejected entry leaves the caller's values.
            'Validar acréscimo superior a 100%
            If PorcentagemRadioButton.Checked AndAlso Convert.ToDouble(dAcrescimo) > 99.99 Then
                AcrescimoTextBox.Text = objAUX.FormatDec(CStr(0), 2, True)
                Return
            End If
            _dAcrescimo = dAcrescimo
            _bValor = ValorRadioButton.Checked

            If _bPessoas Then
                ' An empty box or zero becomes 1 person. Text that Convert.ToInt32 cannot parse
                ' throws; the Catch shows the message and the form is not closed.
                If PessoasTextBox.Text = String.Empty OrElse Convert.ToInt32(PessoasTextBox.Text) = 0 Then
                    _iPessoas = 1
                Else
                    _iPessoas = Convert.ToInt32(PessoasTextBox.Text)
                End If
            End If
            Sair()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro F9Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Handles both radio buttons, so switching modes runs it for each one. The percent sign
    ''' follows the percentage mode, and the surcharge text is selected for retyping.
    ''' </summary>
    Private Sub PorcentagemRadioButton_CheckedChanged(sender As Object, e As EventArgs) Handles PorcentagemRadioButton.CheckedChanged, ValorRadioButton.CheckedChanged
        Try
            PorcentoLabel.Visible = PorcentagemRadioButton.Checked

            'Acrescimo
            AcrescimoTextBox.Select()
            AcrescimoTextBox.Focus()
            AcrescimoTextBox.SelectAll()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro PorcentagemRadioButton_CheckedChanged", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub FormAcrescimo_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' Shows the caller's starting amount with two decimal places.
            AcrescimoTextBox.Text = objAUX.FormatDec(CStr(_dAcrescimo), 2, True)

            If Not _bPessoas Then
                PessoasTextBox.Enabled = False
                PessoasTextBox.Visible = False
                PessoasLabel.Visible = False
            Else
                PessoasTextBox.Enabled = True
                PessoasTextBox.Visible = True
                PessoasLabel.Visible = True
                ' Defaults to one person each time the form loads.
                PessoasTextBox.Text = "1"
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormAcrescimo_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Private Sub Sair()
        Try
            Me.Close()
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Sair", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub AcrescimoTextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles AcrescimoTextBox.KeyPress
        Try
            If _bAutori = False Then
                e.Handled = True
                Exit Sub
            End If

            ' Amount field passes 2 as the decimal count, while the people field passes 0.
            FormatVal.Valor(e, sender, False, 2)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro AcrescimoTextBox_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub Campos_KeyDown(sender As Object, e As KeyEventArgs) Handles AcrescimoTextBox.KeyDown, PessoasTextBox.KeyDown
        Try

            ' Enter moves from the amount to the people field when that field is in use. Otherwise
            ' it confirms, and Enter in the people field always confirms.
            If e.KeyValue = Keys.Enter Then
                Select Case sender.name
                    Case "AcrescimoTextBox"

                        If PessoasTextBox.Visible AndAlso PessoasTextBox.Enabled Then
                            PessoasTextBox.Select()

                        Else
                            F9Button_Click(sender, New EventArgs)

                        End If


                    Case "PessoasTextBox"
                        F9Button_Click(sender, New EventArgs)
                End Select

            ElseIf sender.name = "AcrescimoTextBox" Then ' Cancelar o evento KeyPress
                e.Handled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Campos_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub FormAcrescimo_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        Try
            Select Case e.KeyData
                Case Keys.F9
                    ' F9 takes the same confirmation path as the button.
                    F9Button_Click(sender, New EventArgs)
            End Select
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormAcrescimo_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub PessoasTextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles PessoasTextBox.KeyPress
        Try
            If _bAutori = False Then
                e.Handled = True
                Exit Sub
            End If

            FormatVal.Valor(e, sender, False, 0)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro PessoasTextBox_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub AcrescimoTextBox_LostFocus(sender As Object, e As EventArgs) Handles AcrescimoTextBox.LostFocus
        Try
            ' Called with no key event and the flag True, unlike the key press handlers, when
            ' focus leaves the amount.
            FormatVal.Valor(Nothing, sender, True, 2)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro AcrescimoTextBox_LostFocus", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
End Class
