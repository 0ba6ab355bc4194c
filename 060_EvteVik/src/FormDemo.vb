''' <summary>
''' A Windows form that builds a results statement from revenue, discount, returns, cost, tax, and
''' fixed and variable expenses. It reads these from public fields, which must be set before Load
''' because Calcula(True) reads them there. Calcula(True) copies tax and the two expenses into
''' editable boxes and derives the tax percentage. After that, each edit of the four boxes is
''' reformatted on Validated, keeps tax value and tax percentage in step, and calls Calcula(False)
''' to refresh every derived label. Enter moves focus around the four boxes, and F12 or its button
''' closes the form.
''' </summary>
Public Class FormDemo

    'Description: Formulário Desenvolvido para Calcular o Demonstrativo

    Public _dLiquido As Decimal = 0.0
    Public _dDesc As Decimal = 0.0
    ''' <summary>
    ''' Gross revenue; every base below subtracts _dDevol from it, and most also subtract _dDesc.
    ''' </summary>
    Public _dBruto As Decimal = 0.0
    Public _dDevol As Decimal = 0.0
    ''' <summary>
    ''' Only read when Calcula runs with bInicio True; after load the tax value lives in
    ''' ImpostoTextBox.Text and is read from there.
    ''' </summary>
    Public _dImposto As Decimal = 0.0
    Public _dFixa As Decimal = 0.0
    Public _dVariavel As Decimal = 0.0
    Public _dCusto As Decimal = 0.0

    Private Sub F12Button_Click(sender As Object, e As EventArgs) Handles F12Button.Click

        Try

            ' Disabling the button while closing blocks a repeated click or F12 press; the Catch
            ' re-enables it if Sair throws.
            If Me.F12Button.Enabled = True Then

                F12Button.Enabled = False
                'fecha o formulário
                Sair()
                F12Button.Enabled = True

            End If

        Catch ex As Exception

            MessageBox.Show(Me, ex.Message, "Erro F12Button_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
            F12Button.Enabled = True

        End Try

    End Sub

    ''' <summary>
    ''' With bInicio True the editable boxes are loaded from the fields; with False they keep the
    ''' user's values. The labels are recalculated in both cases from the fields plus the tax and
    ''' expense boxes.
    ''' </summary>
    Private Sub Calcula(bInicio As Boolean)

        Dim dPerImp As Decimal

        Try

            If bInicio Then

                ImpostoTextBox.Text = Auxiliares.Publicas.objAUX.FormatDec(_dImposto, Almevik.ProPublicas.iCasasVlr, True)
                DfixaTextBox.Text = Auxiliares.Publicas.objAUX.FormatDec(_dFixa, Almevik.ProPublicas.iCasasVlr, True)
                DvariaveisTextBox.Text = Auxiliares.Publicas.objAUX.FormatDec(_dVariavel, Almevik.ProPublicas.iCasasVlr, True)

                'acerta perIMP
                dPerImp = _dImposto
                ' On load the tax percentage uses revenue net of discount and returns as its base, as
                ' the edit handlers do; a zero base is replaced by 1 to avoid dividing by zero.
                dPerImp = (dPerImp * 100) / IIf(_dBruto - _dDesc - _dDevol = 0, 1, _dBruto - _dDesc - _dDevol)
                PerImpTextBox.Text = Auxiliares.Publicas.objAUX.FormatDec(dPerImp, 2, True)

            End If

            ReceitaTotalLabel.Text = Auxiliares.Publicas.objAUX.FormatDec(_dBruto - _dDevol, Almevik.ProPublicas.iCasasVlr, True)
            ' The discount is formatted with 2 decimals here rather than iCasasVlr.
            DescLabel.Text = Auxiliares.Publicas.objAUX.FormatDec(_dDesc, 2, True)

            ' Discount as a percent of gross minus returns: bruto 1000, devol 100, desc 90 gives
            ' 90*100/900 = 10.00.
            dPerImp = (_dDesc) * 100 / IIf(_dBruto - _dDevol = 0, 1, _dBruto - _dDevol)
            PerDescLabel.Text = Auxiliares.Publicas.objAUX.FormatDec(dPerImp, 2, True)

            ReceitaLabel.Text = Auxiliares.Publicas.objAUX.FormatDec((_dBruto - _dDevol) - _dDesc, Almevik.ProPublicas.iCasasVlr, True)
            ' Tax comes from the box text, so Convert.ToDecimal throws if that text does not parse
            ' as a decimal; the Catch rethrows it with context.
            ReceitaLiqLabel.Text = Auxiliares.Publicas.objAUX.FormatDec((_dBruto - _dDesc - _dDevol) - Convert.ToDecimal(ImpostoTextBox.Text), Almevik.ProPublicas.iCasasVlr, True)
            CMVLabel1.Text = Auxiliares.Publicas.objAUX.FormatDec(_dCusto, Almevik.ProPublicas.iCasasVlr, True)

            dPerImp = ((_dBruto - _dDevol) - _dDesc)
            ' Cost as a percent of net revenue: net 810 and custo 405 give 50.00; a zero net
            ' divides by 1 instead.
            dPerImp = (_dCusto / IIf(dPerImp = 0, 1, dPerImp)) * 100
            PercmvLabel.Text = Auxiliares.Publicas.objAUX.FormatDec(dPerImp, 2, True)

            dPerImp = ((_dBruto - _dDesc - _dDevol) - _dCusto) - Convert.ToDecimal(ImpostoTextBox.Text)
            LucroLabel.Text = Auxiliares.Publicas.objAUX.FormatDec(dPerImp, Almevik.ProPublicas.iCasasVlr, True)

            dPerImp = ((_dBruto - _dDesc - _dDevol) - _dCusto) - Convert.ToDecimal(ImpostoTextBox.Text)
            ' Profit is taken as a percent of revenue after tax, not of gross: 810 net, 81 tax,
            ' 405 cost gives 324*100/729 ≈ 44.44.
            dPerImp = (dPerImp * 100) / IIf(((_dBruto - _dDesc - _dDevol) - Convert.ToDecimal(ImpostoTextBox.Text)) = 0, 1, (_dBruto - _dDesc - _dDevol) - Convert.ToDecimal(ImpostoTextBox.Text))
            PerLucroLabel.Text = Auxiliares.Publicas.objAUX.FormatDec(dPerImp, 2, True)

            'busca margem valor
            dPerImp = Convert.ToDecimal(PerLucroLabel.Text) / 100
            ' The margin is read back from the rounded percent label, so the 2-decimal rounding
            ' carries into the break-even value.
            MargemLabel.Text = Auxiliares.Publicas.objAUX.FormatDec(dPerImp, 5, True)

            'calcula ponto de equilibrio
            dPerImp = Convert.ToDecimal(DfixaTextBox.Text)
            ' Break-even is fixed expenses divided by the margin: fixed 200 and margin 0.25 give
            ' 800. A zero margin divides by 1, so the point then equals the fixed expenses.
            dPerImp = dPerImp / IIf(Convert.ToDecimal(MargemLabel.Text) = 0, 1, Convert.ToDecimal(MargemLabel.Text))
            PontoLabel.Text = Auxiliares.Publicas.objAUX.FormatDec(dPerImp, Almevik.ProPublicas.iCasasVlr, True)

            'calcula prejuizo
            dPerImp = ((_dBruto - _dDesc - _dDevol) - _dCusto)
            dPerImp = dPerImp - Convert.ToDecimal(ImpostoTextBox.Text)
            dPerImp = dPerImp - Convert.ToDecimal(DfixaTextBox.Text)
            ' What remains after cost, tax and both expenses; a negative value is a loss.
            dPerImp = dPerImp - Convert.ToDecimal(DvariaveisTextBox.Text)
            PrejuizoLabel.Text = Auxiliares.Publicas.objAUX.FormatDec(dPerImp, Almevik.ProPublicas.iCasasVlr, True)

        Catch ex As Exception

            ' Rethrowing lets each caller show the error in its own message box.
            Throw New Exception("Erro Calcula" & vbCrLf & ex.Message)

        End Try

    End Sub

    Private Sub FormDemo_Load(sender As Object, e As EventArgs) Handles Me.Load

        Try

            Calcula(True)

        Catch ex As Exception

            MessageBox.Show(Me, ex.Message, "Erro FormDemo_Load", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

    End Sub

    Private Sub Sair()

        Me.Close()

    End Sub

    Private Sub Enter_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles PerImpTextBox.KeyDown, ImpostoTextBox.KeyDown, DvariaveisTextBox.KeyDown, DfixaTextBox.KeyDown
        Try

            If e.KeyValue = Keys.Enter Then

                ' Late-bound Name lookup on sender; it works for any of the four boxes wired to
                ' this handler.
                Dim objCaller = sender.name

                ' Enter cycles focus Dfixa → Dvariaveis → Imposto → PerImp and back to Dfixa.
                If objCaller = "DfixaTextBox" Then

                    Me.DvariaveisTextBox.Select()
                    Me.DvariaveisTextBox.SelectAll()

                ElseIf objCaller = "DvariaveisTextBox" Then

                    Me.ImpostoTextBox.Select()
                    Me.ImpostoTextBox.SelectAll()


                ElseIf objCaller = "ImpostoTextBox" Then

                    Me.PerImpTextBox.Select()
                    Me.PerImpTextBox.SelectAll()


                ElseIf objCaller = "PerImpTextBox" Then

                    Me.DfixaTextBox.Select()
                    Me.DfixaTextBox.SelectAll()

                End If

            End If

        Catch ex As Exception

            MessageBox.Show(Me, ex.Message, "Erro Enter_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

    End Sub

    Private Sub FormDemo_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        Try

            Select Case e.KeyValue
                Case Keys.F12

                    ' Routing through the button handler means F12 is ignored while the button is
                    ' disabled.
                    F12Button_Click(sender, New EventArgs)

            End Select

        Catch ex As Exception

            MessageBox.Show(Me, ex.Message, "Erro FormDemo_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

    End Sub

    Private Sub ImpostoTextBox_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles ImpostoTextBox.KeyPress, PerImpTextBox.KeyPress, DvariaveisTextBox.KeyPress, DfixaTextBox.KeyPress

        Try

            Call Auxiliares.FormatVal.Valor(e, sender, False, 2)

        Catch ex As Exception

            MessageBox.Show(Me, ex.Message, "Erro ImpostoTextBox_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

    End Sub

    Private Sub ImpostoTextBox_Validated(sender As Object, e As System.EventArgs) Handles ImpostoTextBox.Validated, PerImpTextBox.Validated, DvariaveisTextBox.Validated, DfixaTextBox.Validated

        Dim dImp As Decimal

        Try

            ' The formatting pass with True runs before the text is read, so the conversions below
            ' see the formatted value.
            Call Auxiliares.FormatVal.Valor(Nothing, sender, True, 2)

            Dim objCaller = sender.name

            If objCaller = "ImpostoTextBox" Then

                ' Tax value is turned into a percent of net revenue: 81 on 1000−90−100 = 810 gives
                ' 10.00.
                dImp = Convert.ToDecimal(ImpostoTextBox.Text)

                'BUSCA VALOR PERCENTUAL DO IMPOSTO
                dImp = (dImp * 100) / IIf(_dBruto - _dDesc - _dDevol = 0, 1, _dBruto - _dDesc - _dDevol)
                PerImpTextBox.Text = Auxiliares.Publicas.objAUX.FormatDec(dImp, 2, True)

            ElseIf objCaller = "PerImpTextBox" Then

                'CALCULA O VALOR DO IMPOSTO
                dImp = (_dBruto - _dDesc - _dDevol)
                ' The reverse direction: 10 percent of 810 gives 81.00, written back with 2
                ' decimals rather than iCasasVlr.
                dImp = (dImp * Convert.ToDecimal(PerImpTextBox.Text)) / 100
                ImpostoTextBox.Text = Auxiliares.Publicas.objAUX.FormatDec(dImp, 2, True)

            End If

            'recalcula para atualizar a tela
            Call Calcula(False)

        Catch ex As Exception

            MessageBox.Show(Me, ex.Message, "Erro ImpostoTextBox_Validated", MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try

    End Sub

End Class
