' Validates the ECF reduction entry fields in a fixed order and returns True only if every check
' passes. At the first failing check it shows a warning, moves focus to the related field where
' the code does so, and returns False. The reduction date is checked against DTA_FATURAMENTO from
' Publicas.drEmpresa. A blank emission time is filled with 00:00:00 instead of being rejected.
' Exceptions from parsing the time or COO numbers are caught and reported.
Imports Auxiliares
Imports System.Convert

Partial Public Class FormEcf
    Inherits System.Windows.Forms.Form

    Private Function VerificaCampos() As Boolean

        ' PROCESSO AUXILIAR PARA VERIFICAR O PREENCHIMENTO OU NÃO DE ALGUNS CAMPOS TEXTBOXs
        Try

            ' False is set first so that every Exit Function below returns False, and only the
            ' final Return True reports success.
            VerificaCampos = False

            ' While F9Button has focus, the function returns False at once and shows no message.
            If F9Button.Focused Then

                ' SE O F9Button ESTIVER COM FOCO SAI FORA
                Exit Function

            End If

            If TerminalComboBox.Text.Trim = String.Empty Then

                MessageBox.Show(Me, "Terminal Inválido, Por Favor Verifique .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Function

            End If

            If ReducaoMaskedTextBox.Text.Replace("/", "").Trim = String.Empty Then

                MessageBox.Show(Me, "Data da Redução Inválida, Por Favor Verifique .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)

                ' DEIXA O FOCO
                ReducaoMaskedTextBox.Focus()

                ' SELECIONA TODOS OS CARACTARES DO DATA DA REDUÇÃO
                ReducaoMaskedTextBox.SelectAll()

                ReducaoMaskedTextBox.Select(0, ReducaoMaskedTextBox.TextLength)

                Exit Function

            End If

            ' The reduction date is rejected when the value that _oData produces from the typed
            ' text is greater than its value for the company's billing date.
            If _oData.CToS(ReducaoMaskedTextBox.Text.Trim) > _oData.DToS(CDate(Publicas.drEmpresa.Item("DTA_FATURAMENTO"))) Then

                MessageBox.Show(Me, "Data da Redução Deve Ser Menor/Igual a Data de Faturamento da Loja, Por Favor Verifique .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)

                ' DEIXA O FOCO
                ReducaoMaskedTextBox.Focus()

                ' SELECIONA TODOS OS CARACTARES DO DATA DA REDUÇÃO
                ReducaoMaskedTextBox.SelectAll()

                ReducaoMaskedTextBox.Select(0, ReducaoMaskedTextBox.TextLength)

                Exit Function

            End If

            If NumSerieTextBox.Text.Trim = String.Empty Then

                MessageBox.Show(Me, "Informe o Número de Série da ECF !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)

                NumSerieTextBox.Select()

                Exit Function

            End If

            If HoraEmissaoMaskedTextBox.Text.Trim.Replace(":", "") <> String.Empty Then

                ' Each part that RetString returns for positions 1 to 3 is checked against 23, 59
                ' and 59, so "24:10:00" is rejected, while a non-numeric part makes CDbl throw
                ' into the Catch.
                If CDbl(Publicas.objSTR.RetString(HoraEmissaoMaskedTextBox.Text.Trim, ":", 1)) > 23 OrElse _
                    CDbl(Publicas.objSTR.RetString(HoraEmissaoMaskedTextBox.Text.Trim, ":", 2)) > 59 OrElse _
                    CDbl(Publicas.objSTR.RetString(HoraEmissaoMaskedTextBox.Text.Trim, ":", 3)) > 59 Then

                    MessageBox.Show(Me, "Horário Inválido, Por favor Verifique .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)

                    HoraEmissaoMaskedTextBox.Select()

                    Exit Function

                End If

            Else

                ' An empty time is replaced with midnight here, so this field never blocks a True
                ' result.
                HoraEmissaoMaskedTextBox.Text = "00:00:00"

            End If

            ' The COO checks run only when both the initial and final boxes are filled, and an
            ' empty CooReducaoZTextBox then makes ToInt64 throw.
            If CooInicialTextBox.Text.Trim <> String.Empty AndAlso CooFinalTextBox.Text.Trim <> String.Empty Then

                ' For example, an initial value of 150 with a final value of 120 is rejected.
                If ToInt64(CooInicialTextBox.Text.Trim) > ToInt64(CooFinalTextBox.Text.Trim) Then

                    MessageBox.Show(Me, "Coo Inicial Maior Que Coo Final, Por favor Verifique .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)

                    CooInicialTextBox.Select()

                    Exit Function

                End If

                If ToInt64(CooInicialTextBox.Text.Trim) > ToInt64(CooReducaoZTextBox.Text.Trim) Then

                    MessageBox.Show(Me, "Coo Inicial Maior Que Coo Redução, Por favor Verifique .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Warning)

                    ' Focus goes to the reduction COO box here, not to the initial one.
                    CooReducaoZTextBox.Select()

                    Exit Function

                End If

            End If

            Return True

        Catch ex As Exception

            ' The exception message is shown, and the function then returns False.
            MessageBox.Show(Me, ex.Message, "Erro VerificaCampos", MessageBoxButtons.OK, MessageBoxIcon.Error)

            VerificaCampos = False

        End Try

    End Function

End Class
