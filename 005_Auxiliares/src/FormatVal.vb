''' <summary>
''' Key-press formatter for value boxes that keep casas places after a comma. Only the comma,
''' digits, Backspace, Chr(127), space and "-" are taken. With bfocus set (leaving the box, e is
''' Nothing) the decimal part is completed to casas places.
''' </summary>
Public Class FormatVal

    ''' <summary>
    ''' Edits the box's Text and caret directly for the pressed key and then sets e.Handled, so the
    ''' control never inserts the key itself. With e Nothing and bfocus True, only the completion on
    ''' leaving runs.
    ''' </summary>
    Public Shared Sub Valor(ByRef e As System.Windows.Forms.KeyPressEventArgs, ByRef ValorTextBox As System.Windows.Forms.TextBox, Optional ByVal bfocus As Boolean = False, Optional ByVal casas As Integer = 2)

        Dim sInicio As String = String.Empty
        Dim sFinal As String = String.Empty
        Dim sTemp As String = String.Empty
        Dim lPosicao As Integer = 0
        Dim lPosicaoVirgula As Integer = 0

        Try
            If Not e Is Nothing Then
                ' A refused key is marked handled, and Exit Try skips every later step, so the
                ' text stays as it was.
                If e.KeyChar <> "," AndAlso Not Char.IsNumber(e.KeyChar) AndAlso e.KeyChar <> Chr(Keys.Back) AndAlso _
                       e.KeyChar <> Chr(127) AndAlso e.KeyChar <> " " AndAlso e.KeyChar <> "-" Then
                    e.Handled = True

                    Exit Try
                End If
            End If

            ' Space resets the value to "0". Otherwise a lone "0" is cleared so that the next
            ' digit replaces it instead of following it ("0" then 5 gives "5").
            If Not e Is Nothing AndAlso e.KeyChar = " " Then
                ValorTextBox.Text = "0"
            ElseIf ValorTextBox.Text = "0" Then
                ValorTextBox.Text = String.Empty
            End If

            ' "-" flips the sign of the current value, parsed with Convert.ToDecimal under the
            ' current culture; an empty or zero value becomes "0".
            If Not e Is Nothing AndAlso e.KeyChar = "-" Then
                If Not ValorTextBox.Text.Trim = String.Empty AndAlso Not Convert.ToDecimal(ValorTextBox.Text) = 0 Then : ValorTextBox.Text = Convert.ToDecimal(ValorTextBox.Text) * -1
                Else
                    ValorTextBox.Text = "0"
                End If
            End If


            ValorTextBox.Text = Trim(ValorTextBox.Text)

            ' When the whole text is selected, including an empty box where both lengths are 0,
            ' typing replaces it. A digit clears the box and is appended further down, and any
            ' other key leaves "0".
            If Not bfocus AndAlso ValorTextBox.SelectionLength = ValorTextBox.Text.Length Then

                If Not Char.IsDigit(e.KeyChar) Then

                    ValorTextBox.Text = "0"
                Else
                    ValorTextBox.Text = String.Empty
                End If
            ElseIf bfocus AndAlso ValorTextBox.Text = String.Empty Then
                ValorTextBox.Text = "0"
            Else
                ' The selection is collapsed. Without a comma the caret goes to the end; with one,
                ' a caret at position 0 is moved just past the comma. This keeps the later
                ' lPosicao - 1 from going below zero.
                ValorTextBox.SelectionLength = 0
                If ValorTextBox.Text.IndexOf(",") < 0 Then
                    ValorTextBox.SelectionStart = ValorTextBox.Text.Length
                Else
                    lPosicaoVirgula = ValorTextBox.Text.IndexOf(",") + 1
                    If ValorTextBox.SelectionStart = 0 Then : ValorTextBox.SelectionStart = lPosicaoVirgula
                    End If
                End If
                sTemp = String.Empty

            End If

            lPosicao = 0
            lPosicao = ValorTextBox.SelectionStart

            ' A comma is added only once. PadLeft(1, "0"c) turns an empty text into "0", so a
            ' comma typed first gives "0,", with the caret after it.
            If Not e Is Nothing AndAlso e.KeyChar = "," AndAlso casas > 0 Then
                ' The decimals are typed after the comma, and completed to casas places when the box is left.
                If ValorTextBox.Text.IndexOf(",") < 0 Then
                    ValorTextBox.Text = ValorTextBox.Text.PadLeft(1, "0"c) & ","
                    ValorTextBox.SelectionStart = ValorTextBox.Text.IndexOf(",") + 1
                End If
            ElseIf Not e Is Nothing AndAlso Char.IsNumber(e.KeyChar) Then

                If ValorTextBox.Text.IndexOf(",") >= 0 Then
                    ' The text is split at the comma into the integer part sInicio and the decimal
                    ' part sFinal, which are edited apart and joined again below.
                    sInicio = ValorTextBox.Text.Substring(0, ValorTextBox.Text.IndexOf(","))
                    sFinal = ValorTextBox.Text.Substring(ValorTextBox.Text.IndexOf(",") + 1, ValorTextBox.Text.Length - (ValorTextBox.Text.IndexOf(",") + 1))

                    ' With the caret in the decimals, lPosicao becomes the offset past the comma.
                    ' Inside the digits the key overwrites the digit at the caret; at the end it
                    ' is appended while under casas, else it replaces the last decimal. Example:
                    ' "1,50" with the caret after the comma (offset 0) and key 7 gives sFinal
                    ' "70", so "1,70".
                    If lPosicao >= ValorTextBox.Text.IndexOf(",") + 1 Then
                        lPosicao = ValorTextBox.SelectionStart - (ValorTextBox.Text.IndexOf(",") + 1)
                        If ValorTextBox.SelectionStart < ValorTextBox.Text.Length Then
                            sFinal = sFinal.Substring(0, lPosicao) & e.KeyChar & sFinal.Substring(lPosicao + 1, sFinal.Length - (lPosicao + 1))
                        ElseIf sFinal.Length < casas Then
                            sFinal &= e.KeyChar
                        Else
                            sFinal = sFinal.Substring(0, sFinal.Length - 1) & e.KeyChar
                        End If
                    Else
                        ' With the caret in the integer part, the character just before the caret
                        ' is replaced by the key. For "12,50" with the caret at 2, this gives "1"
                        ' & key & "".
                        sInicio = sInicio.Substring(0, lPosicao - 1) & e.KeyChar & sInicio.Substring(lPosicao, sInicio.Length - lPosicao)
                    End If


                    ValorTextBox.Text = sInicio & "," & sFinal

                    ' For the decimal case this puts the caret just after the digit that was
                    ' written. In "1,70", offset 0 + 2 + 1 = 3. It is clamped to the text length.
                    lPosicao = lPosicao + (ValorTextBox.Text.IndexOf(",") + 1) + 1 'ADICIONAR NA POSICAO +1 POR SER VIRGULA E QUERER O PROXIMO CARACTER PARA MUDAR SEU VALOR
                    If lPosicao > ValorTextBox.Text.Length - 1 Then : lPosicao = ValorTextBox.Text.Length
                    End If
                    ValorTextBox.SelectionStart = lPosicao
                Else

                    ' Without a comma the digit goes to the end. A MaxLength of 0 counts as no
                    ' limit; at the limit the last digit is replaced rather than the text growing.
                    If ValorTextBox.Text.Length < ValorTextBox.MaxLength OrElse ValorTextBox.MaxLength = 0 Then
                        ValorTextBox.Text &= e.KeyChar
                    Else
                        ValorTextBox.Text = ValorTextBox.Text.Substring(0, ValorTextBox.Text.Length - 1)
                        ValorTextBox.Text &= e.KeyChar
                    End If

                    ValorTextBox.SelectionStart = ValorTextBox.Text.Length
                End If
            Else

                ' Backspace and Delete (Chr(127)) are handled alike. Without a comma, the last
                ' character is removed whatever the caret position.
                If Not e Is Nothing AndAlso (Char.IsControl(e.KeyChar)) AndAlso (e.KeyChar = Chr(Keys.Back) OrElse e.KeyChar = Chr(127)) Then

                    If Trim(ValorTextBox.Text) <> String.Empty Then
                        If ValorTextBox.Text.IndexOf(",") < 0 Then
                            ValorTextBox.Text = ValorTextBox.Text.Substring(0, ValorTextBox.Text.Length - 1)
                            If ValorTextBox.SelectionStart > 0 Then
                                ValorTextBox.SelectionStart = ValorTextBox.SelectionStart - 1
                            End If
                        Else
                            lPosicaoVirgula = ValorTextBox.Text.IndexOf(",")
                            lPosicao = ValorTextBox.SelectionStart

                            ' When the comma is the last character and the caret sits on it ("12,"
                            ' with the caret at 2), only the comma is dropped, leaving "12".
                            If ValorTextBox.SelectionStart = lPosicaoVirgula AndAlso ValorTextBox.Text.Length = ValorTextBox.Text.Substring(0, lPosicaoVirgula + 1).Length Then
                                ValorTextBox.Text = ValorTextBox.Text.Substring(0, ValorTextBox.Text.Length - 1)
                                If ValorTextBox.SelectionStart > 0 Then
                                    ValorTextBox.SelectionStart = ValorTextBox.SelectionStart - 1
                                End If
                            ElseIf lPosicao > lPosicaoVirgula + 1 Then
                                sTemp = ValorTextBox.Text.Substring(0, lPosicao - 1) & "0"
                                If lPosicao < ValorTextBox.Text.Length Then
                                    ValorTextBox.Text = sTemp & ValorTextBox.Text.Substring(lPosicao, ValorTextBox.Text.Length - lPosicao)
                                Else
                                    ValorTextBox.Text = sTemp
                                End If
                                If ValorTextBox.SelectionStart > 0 Then
                                    ValorTextBox.SelectionStart = ValorTextBox.SelectionStart - 1
                                End If
                            Else
                                ' With the caret at or just after the comma, the decimals are
                                ' dropped and the integer part is kept whole. A one-character
                                ' integer part is turned into "0".
                                sInicio = ValorTextBox.Text.Substring(0, lPosicaoVirgula)
                                If sInicio.Length > 1 Then
                                    sInicio = sInicio.Substring(0, sInicio.Length)
                                Else
                                    sInicio = "0"
                                End If
                                ValorTextBox.Text = sInicio

                                ValorTextBox.SelectionStart = sInicio.Length - 1

                            End If
                        End If
                        If Trim(ValorTextBox.Text = String.Empty) Then
                            ValorTextBox.Text = "0"
                        End If
                    End If

                ElseIf bfocus AndAlso casas > 0 Then

                    If Trim(ValorTextBox.Text) <> String.Empty Then
                        If ValorTextBox.Text.IndexOf(",") < 0 AndAlso casas > 0 Then
                            ' On leaving a box that has no comma, a text one short of MaxLength
                            ' takes its last casas digits as decimals. With MaxLength 8, "1234567"
                            ' gives "12345,67". In the other cases ",00" (for casas 2) is
                            ' appended.
                            If ValorTextBox.Text.Length = ValorTextBox.MaxLength - 1 Then

                                ValorTextBox.Text = ValorTextBox.Text.Substring(0, ValorTextBox.Text.Length - casas) & "," & ValorTextBox.Text.Substring(ValorTextBox.Text.Length - casas, casas)
                            ElseIf ValorTextBox.Text.Length = ValorTextBox.MaxLength - (casas + 1) OrElse ValorTextBox.Text.Length + (casas + 1) < ValorTextBox.MaxLength Then
                                ValorTextBox.Text &= ","
                                For i As Integer = 0 To casas - 1
                                    ValorTextBox.Text &= "0"
                                Next
                            ElseIf ValorTextBox.Text.Length = 0 Then
                                ValorTextBox.Text = 0
                                For i As Integer = 0 To casas - 1
                                    ValorTextBox.Text &= "0"
                                Next
                            Else
                                ValorTextBox.Text &= ","
                                For i As Integer = 0 To casas - 1
                                    ValorTextBox.Text &= "0"
                                Next
                            End If


                        ElseIf ValorTextBox.Text.IndexOf(",") >= 0 Then


                            ' On leaving a box with a comma, the decimals are padded with zeros or
                            ' cut, not rounded, to casas places: "3,5" gives "3,50" and "3,567"
                            ' gives "3,56".
                            lPosicao = ValorTextBox.Text.IndexOf(",") + 1

                            sInicio = ValorTextBox.Text.Substring(0, ValorTextBox.Text.IndexOf(","))
                            sFinal = ValorTextBox.Text.Substring(ValorTextBox.Text.IndexOf(",") + 1, ValorTextBox.Text.Length - (ValorTextBox.Text.IndexOf(",") + 1))

                            'Se a quantidade de casas compactas le digitar incompletas colocando zeros á direita,
                            ' para isso cortamos as casas excedentes
                            If sFinal.Length < casas Then
                                For i As Integer = 0 To casas - sFinal.Length - 1
                                    sFinal = sFinal & "0"
                                Next
                            ElseIf sFinal.Length > casas Then
                                sFinal = sFinal.Substring(0, casas)
                            End If

                            ValorTextBox.Text = sInicio & "," & sFinal

                        End If
                    Else
                        ' An empty box is completed to zero with casas places, "0,00" for 2.
                        ValorTextBox.Text = "0"
                        ValorTextBox.Text &= ","
                        For i As Integer = 0 To casas - 1
                            ValorTextBox.Text &= "0"
                        Next
                    End If
                ElseIf bfocus AndAlso casas = 0 AndAlso Trim(ValorTextBox.Text) = String.Empty Then
                    ValorTextBox.Text = "0"

                ElseIf bfocus AndAlso casas = 0 AndAlso lPosicaoVirgula > 0 Then
                    ' With no decimal places allowed, the comma and the decimals are cut off
                    ' ("12,5" gives "12"). lPosicaoVirgula is comma index + 1 here, which is set
                    ' only when the caret step above ran.
                    ValorTextBox.Text = ValorTextBox.Text.Substring(0, lPosicaoVirgula - 1)

                End If


            End If

            ' An empty or zero result is shown as a formatted zero, for example "0,00" for 2
            ' places; a zero being typed ("0", "0,") stays as typed.
            If Trim(ValorTextBox.Text) = String.Empty OrElse (Val(ValorTextBox.Text.Replace(",", ".")) = 0 AndAlso (e Is Nothing OrElse Not (Char.IsDigit(e.KeyChar) OrElse e.KeyChar = ","))) Then
                ValorTextBox.Text = objAUX.FormatDec("0", casas)
            End If

            ' Every accepted key is marked handled, because Text already holds the result.
            If Not e Is Nothing Then e.Handled = True


        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' The same on a text kept outside a text box, which the caller writes back. A key edits it as on a till,
    ''' as 002's SFuncoes.Valor of the same arguments does: each digit enters at the right and pushes the others
    ''' left ("0,00" then 1, 0, 5, 0 gives 0,01, 0,10, 1,05, 10,50), up to iTamanho digits (0: no limit);
    ''' Backspace takes the last digit off; other characters are refused. With no key (e Nothing) the text is
    ''' completed as on leaving the box.
    ''' </summary>
    Public Shared Sub Valor(ByRef e As System.Windows.Forms.KeyPressEventArgs, ByRef sValor As String, Optional ByVal iTamanho As Integer = 0, Optional ByVal casas As Integer = 2)
        ' With no key, a throwaway TextBox runs the first overload with bfocus True, so completion
        ' follows the same rules. That box has the default MaxLength, and the Using block disposes
        ' of it.
        If e Is Nothing Then
            Using oTexto As New System.Windows.Forms.TextBox With {.Text = sValor}
                Valor(e, oTexto, True, casas)
                sValor = oTexto.Text
            End Using
            Return
        End If
        ' Concatenating with "" turns Nothing into an empty text before it is trimmed.
        Dim sTexto As String = ("" & sValor).Trim
        Dim iVirgula As Integer = sTexto.IndexOf(Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator)
        ' Decimals beyond casas are cut before the digits are gathered. Otherwise the extra digit
        ' would shift the value: "1,505" with casas 2 is read as "1,50".
        If iVirgula >= 0 AndAlso sTexto.Length - iVirgula - 1 > casas Then sTexto = sTexto.Substring(0, iVirgula + 1 + Math.Max(casas, 0))
        ' Only the digits are kept, so a sign and group separators fall away. Leading zeros are
        ' trimmed, so "0,05" yields "5", and iTamanho counts significant digits only.
        Dim sDigitos As String = New String(sTexto.Where(Function(c) Char.IsDigit(c)).ToArray).TrimStart("0"c)
        If Char.IsDigit(e.KeyChar) AndAlso (iTamanho <= 0 OrElse sDigitos.Length < iTamanho) Then sDigitos &= e.KeyChar
        If e.KeyChar = ControlChars.Back AndAlso sDigitos <> String.Empty Then sDigitos = sDigitos.Remove(sDigitos.Length - 1)
        ' The digits are divided by 10^casas and formatted with "N" and casas places under the
        ' current culture, which adds group separators. With comma decimals, "105" gives "1,05",
        ' "123456" gives "1.234,56", and no digits give "0,00".
        sValor = (CDec("0" & sDigitos) / CDec(10 ^ Math.Max(casas, 0))).ToString("N" & Math.Max(casas, 0))
        ' The key is marked handled, since the caller writes sValor back to its own control.
        e.Handled = True
    End Sub

End Class
