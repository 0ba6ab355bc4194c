' Controls how the selection form's filter fields behave while being filled in: Enter-key focus
' chaining, blocking letters in the day fields, reformatting numeric fields once editing ends, and
' a focus highlight. The numeric fields are reformatted through FormatVal.Valor, using decimal
' counts from ProPublicas or fixed ones. Entering a field paints it CornflowerBlue and selects its
' text. Typing or validating restores white, so the highlight lasts only until the user edits or
' leaves. When the ending date is filled in for sales with sTipo "A", a FormPBM dialog supplies
' oSelecionado.sPbm. Handler errors appear in message boxes titled with the handler name, except
' in the focus handlers, which silently ignore them.
Imports System.ComponentModel
Imports Conexao
Imports Auxiliares
Imports Almevik

Partial Public Class FrmSel001
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Enter moves focus to the first enabled field in the chain price from, price to, stock from,
    ''' stock to, Menor, Maior, date from, date to, so disabled filters are skipped. For example,
    ''' with both price fields disabled, focus lands on EstoquedeTextBox. If none is enabled, focus
    ''' stays put.
    ''' </summary>
    Private Sub ValorateTextBox_KeyDown(sender As Object, e As KeyEventArgs) Handles ValorateTextBox.KeyDown
        Select Case e.KeyValue
            Case Windows.Forms.Keys.Enter
                If PrecodeTextBox.Enabled Then
                    PrecodeTextBox.Select()
                ElseIf PrecoateTextBox.Enabled Then
                    PrecoateTextBox.Select()
                ElseIf EstoquedeTextBox.Enabled Then
                    EstoquedeTextBox.Select()
                ElseIf EstoqueateTextBox.Enabled Then
                    EstoqueateTextBox.Select()
                ElseIf MenorTextBox.Enabled Then
                    MenorTextBox.Select()
                ElseIf MaiorTextBox.Enabled Then
                    MaiorTextBox.Select()
                ElseIf DatadeMaskedTextBox.Enabled Then
                    DatadeMaskedTextBox.Select()
                ElseIf DataAteMaskedTextBox.Enabled Then
                    DataAteMaskedTextBox.Select()
                End If
                ' This runs whether or not a target field was found, so the Enter never reaches
                ' the text box as a keypress.
                e.SuppressKeyPress = True
        End Select
    End Sub

    Private Sub ValorIpiTextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles ValorIpiTextBox.KeyPress
        Try
            ' This is the typing-time call, taking the key event, False and the value decimal
            ' count. The Validated handler below reformats the same field with Nothing and True
            ' once editing ends.
            FormatVal.Valor(e, ValorIpiTextBox, False, ProPublicas.iCasasVlr)

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ValorIpiTextBox_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub
    Private Sub AteMaskedTextBox_Validated(sender As Object, e As EventArgs) Handles AteMaskedTextBox.Validated
        Dim cFormPBM As New FormPBM
        Try

            'so passa caso seja vendas e o campo não seja vazio e pra fabricante chama a tela de selecao de percentuais
            If Not AteMaskedTextBox.Text = "  /  /" AndAlso sTipo = "A" AndAlso VendasRadioButton.Checked Then
                cFormPBM.ShowDialog()
                ' The code is copied from the dialog after it closes, without checking how it was
                ' closed.
                oSelecionado.sPbm = cFormPBM._sCodPbm
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro AteMaskedTextBox_MarginChanged", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            ' The dialog is disposed in Finally, so it is released even when ShowDialog or the
            ' assignment throws.
            cFormPBM.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Only letters are rejected. Digits, punctuation and control keys such as Backspace still
    ''' pass. DiasNVdaTextBox shares this rule.
    ''' </summary>
    Private Sub DiaTextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles DiaTextBox.KeyPress, DiasNVdaTextBox.KeyPress
        Try
            If Char.IsLetter(e.KeyChar) Then
                e.Handled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro DiaTextBox_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub EmbalagemTextBox_Validated(sender As Object, e As EventArgs) Handles EmbalagemTextBox.Validated
        Try
            ' Embalagem, like Minimo, is formatted with zero decimal places.
            FormatVal.Valor(Nothing, EmbalagemTextBox, True, 0)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro EmbalagemTextBox_Validated", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub EstoqueateTextBox_Validated(sender As Object, e As EventArgs) Handles EstoqueateTextBox.Validated
        Try
            ' A blank stock bound is left blank instead of being formatted. The price and IPI
            ' handlers format even an empty field.
            If Not EstoqueateTextBox.Text = String.Empty Then
                FormatVal.Valor(Nothing, EstoqueateTextBox, True, ProPublicas.iCasasQtd)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro EstoqueateTextBox_Validated", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub EstoquedeTextBox_Validated(sender As Object, e As EventArgs) Handles EstoquedeTextBox.Validated
        Try
            If Not EstoquedeTextBox.Text = String.Empty Then
                FormatVal.Valor(Nothing, EstoquedeTextBox, True, ProPublicas.iCasasQtd)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro EstoquedeTextBox_Validated", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub FabricanteTextBox_Validated(sender As Object, e As EventArgs) Handles FabricanteTextBox.Validated

    End Sub

    ''' <summary>
    ''' Minimo and Embalagem are also wired to TipoTextBox_GotFocus, so both handlers run on focus
    ''' for them. Any failure of the late-bound call is ignored.
    ''' </summary>
    Private Sub MinimoTextBox_GotFocus(sender As Object, e As EventArgs) Handles MinimoTextBox.GotFocus, EmbalagemTextBox.GotFocus
        Try
            sender.selectall()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub MinimoTextBox_Validated(sender As Object, e As EventArgs) Handles MinimoTextBox.Validated
        Try
            FormatVal.Valor(Nothing, MinimoTextBox, True, 0)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro MinimoTextBox_Validated", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub PrecoateTextBox_Validated(sender As Object, e As EventArgs) Handles PrecoateTextBox.Validated
        Try
            FormatVal.Valor(Nothing, PrecoateTextBox, True, ProPublicas.iCasasVlr)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro PrecoateTextBox_Validated", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub PrecodeTextBox_Validated(sender As Object, e As EventArgs) Handles PrecodeTextBox.Validated
        Try
            FormatVal.Valor(Nothing, PrecodeTextBox, True, ProPublicas.iCasasVlr)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro PrecodeTextBox_Validated", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub TributacaoTextBox_Validated(sender As Object, e As EventArgs) Handles TributacaoTextBox.Validated
        Try
            ' Tributacao uses a fixed 2 decimal places rather than a ProPublicas setting.
            FormatVal.Valor(Nothing, TributacaoTextBox, True, 2)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro TributacaoTextBox_Validated", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub ValorIpiTextBox_Validated(sender As Object, e As EventArgs) Handles ValorIpiTextBox.Validated
        Try
            FormatVal.Valor(Nothing, ValorIpiTextBox, True, ProPublicas.iCasasVlr)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ValorIpiTextBox_Validated", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' sender is used late-bound, so each control listed must expose BackColor and SelectAll. Any
    ''' failure is ignored, leaving that field without the highlight.
    ''' </summary>
    Private Sub TipoTextBox_GotFocus(sender As Object, e As EventArgs) Handles TipoTextBox.GotFocus, MinimoTextBox.GotFocus, EmbalagemTextBox.GotFocus, DiaTextBox.GotFocus, AteMaskedTextBox.GotFocus, VendasMaskedTextBox.GotFocus, DescricaodeTextBox.GotFocus, descricaoateTextBox.GotFocus, FabricanteTextBox.GotFocus, TributacaoTextBox.GotFocus, VencimentoMaskedTextBox.GotFocus, RankingdeTextBox.GotFocus, RankingAteTextBox.GotFocus, ValorateTextBox.GotFocus, ValordeTextBox.GotFocus, PrecoateTextBox.GotFocus, PrecodeTextBox.GotFocus, EstoqueateTextBox.GotFocus, EstoquedeTextBox.GotFocus, MenorTextBox.GotFocus, MaiorTextBox.GotFocus, SubstanciaTextBox.GotFocus
        Try
            sender.BackColor() = Color.CornflowerBlue
            sender.SelectAll()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Leaving a field resets its highlight before its Validated formatting runs. There is no Try
    ''' here, so a failure of the late-bound write would propagate to the caller.
    ''' </summary>
    Private Sub TipoTextBox_Validating(sender As Object, e As CancelEventArgs) Handles TipoTextBox.Validating, MinimoTextBox.Validating, EmbalagemTextBox.Validating, DiaTextBox.Validating, AteMaskedTextBox.Validating, VendasMaskedTextBox.Validating, DescricaodeTextBox.Validating, descricaoateTextBox.Validating, FabricanteTextBox.Validating, TributacaoTextBox.Validating, VencimentoMaskedTextBox.Validating, RankingdeTextBox.Validating, RankingAteTextBox.Validating, ValorateTextBox.Validating, ValordeTextBox.Validating, PrecoateTextBox.Validating, PrecodeTextBox.Validating, EstoqueateTextBox.Validating, EstoquedeTextBox.Validating, MenorTextBox.Validating, MaiorTextBox.Validating, SubstanciaTextBox.Validating

        sender.BackColor() = Color.White
    End Sub


    Private Sub Campos_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TipoTextBox.KeyPress, MinimoTextBox.KeyPress, EmbalagemTextBox.KeyPress, DiaTextBox.KeyPress, AteMaskedTextBox.KeyPress, VendasMaskedTextBox.KeyPress, DescricaodeTextBox.KeyPress, descricaoateTextBox.KeyPress, FabricanteTextBox.KeyPress, TributacaoTextBox.KeyPress, VencimentoMaskedTextBox.KeyPress, RankingdeTextBox.KeyPress, RankingAteTextBox.KeyPress, ValorateTextBox.KeyPress, ValordeTextBox.KeyPress, PrecoateTextBox.KeyPress, PrecodeTextBox.KeyPress, EstoqueateTextBox.KeyPress, EstoquedeTextBox.KeyPress, MenorTextBox.KeyPress, MaiorTextBox.KeyPress, SubstanciaTextBox.KeyPress
        ' sender is Object, so BackColor is converted to Color before comparing. The write happens
        ' only on the first keypress after focus, not on every key.
        If CType(sender.BackColor, Color) <> Color.White Then
            sender.BackColor() = Color.White
        End If
    End Sub

End Class
