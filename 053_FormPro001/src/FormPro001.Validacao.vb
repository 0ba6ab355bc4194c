' Validation, formatting and focus handlers for the FormPro001 input boxes, plus two structures
' and the regime_Base enum kept in this part of the partial class. WinForms raises Validating
' before Validated, so Formata_Validating reformats and range-checks a box before that box's own
' Validated handler runs. The Validated handlers for purchase price, packaging, margin and sale
' price then call Venda with different flag pairs to recompute the other price fields. The
' percentage and amount discount boxes enable and reset each other, so only one kind of discount
' is in effect at a time. Almost every handler catches its own exceptions and shows them in a
' message box, so a failure never stops focus from moving on.
Imports System.Data.OleDb
Imports Auxiliares
Imports Auxiliares.Publicas
Imports Almevik.ProPublicas
Imports TorneRia.AuxProPadrao
Imports Sel001
Imports FormControl001
Imports FormTab001
Imports FormFabricante
Imports System.ComponentModel
Partial Public Class FormPro001
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Groups one product's purchase, packaging, margin and sale values, its code, description and
    ''' sNcm text, plus a list of alternative codes.
    ''' </summary>
    Public Structure CadastroRecepcao
        Dim dCompra As Decimal
        Dim dEmbalagem As Decimal
        Dim dMargem As Decimal
        Dim dVenda As Decimal
        Dim sCodPrd As String
        Dim sDscPrd As String
        Dim sNcm As String
        'para produtos/alternativo
        Dim lsAlt As List(Of RecepcaoAlternativo)
    End Structure

    Public Structure RecepcaoAlternativo
        Dim sCodAlt As String
        Dim sCodFor As String
    End Structure

    ''' <summary>
    ''' Integer-backed with explicit values 1 to 3, so numbers stored elsewhere convert straight to
    ''' these members.
    ''' </summary>
    Public Enum regime_Base As Integer
        Simples_Nacional = 1
        Lucro_Presumido = 2
        Lucro_real = 3
    End Enum

    Private Sub DcalculadaTextBox_Validated(sender As Object, e As System.EventArgs) Handles DcalculadaTextBox.Validated
        Try

            ' Only reformats the box through FormatVal.Valor with 4 as the last argument. No price
            ' is recomputed here.
            FormatVal.Valor(Nothing, Me.DcalculadaTextBox, False, 4)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro DcalculadaTextBox_Validated", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    Private Sub DescontoTextBox_Validated(sender As Object, e As System.EventArgs) Handles DescontoTextBox.Validated
        Dim NewRes As String = String.Empty
        Dim Result As Decimal = 0

        Try
            FormatVal.Valor(Nothing, Me.DescontoTextBox, True, iCasasVlr)

            ' Val needs a dot as its decimal mark, so the comma is swapped first: "12,50" becomes
            ' "12.50" and gives 12.5. Only values strictly between 0 and 100 count as a percentage
            ' discount.
            If Val(Me.DescontoTextBox.Text.Replace(",", ".")) > 0 AndAlso Val(Me.DescontoTextBox.Text.Replace(",", ".")) < 100 Then
                ' Net price is the sale price minus the percentage. For example, sale 200 with
                ' discount 10 gives 200 - 200 * 10 / 100 = 180.
                Result = Val(PrecoVendaTextBox.Text.Replace(",", ".")) - (Val(PrecoVendaTextBox.Text.Replace(",", ".")) * Val(DescontoTextBox.Text.Replace(",", ".")) / 100)

                NewRes = Result.ToString

                FormatVal.Valor(Nothing, NewRes, 5, 2)
                Me.VdescontoLabel.Text = NewRes
                ' A percentage discount excludes an amount discount, so the amount box is zeroed
                ' and locked, and focus skips ahead if it is sitting there.
                Me.ValorDescontoTextBox.Text = "0,00"
                Me.ValorDescontoTextBox.Enabled = False
                If Me.ActiveControl Is Me.ValorDescontoTextBox Then
                    Me.SelectNextControl(Me.ActiveControl, True, True, True, True)
                End If
            Else
                ' Zero, negative or 100-and-above percentages are cleared. The amount box is
                ' unlocked so a fixed discount can be typed instead.
                Me.DescontoTextBox.Text = "0,00"
                Me.VdescontoLabel.Text = "0,00"
                Me.ValorDescontoTextBox.Enabled = True
                If Me.ActiveControl Is Me.ValidoTEditData Then
                    Me.ValorDescontoTextBox.Select()
                    Me.ValorDescontoTextBox.Focus()
                End If
            End If
            ' The label is re-run through FormatDec on both branches, so it always shows the same
            ' number of places as the price boxes.
            Me.VdescontoLabel.Text = objAUX.FormatDec(Me.VdescontoLabel.Text, iCasasVlr, True)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro DescontoTextBox_Validated", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    Private Sub DescricaoTextBox_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles DescricaoTextBox.KeyPress, TecnicaTextBox.KeyPress
        Try
            ' Shared by the description and technical boxes. Each typed letter is replaced by what
            ' objAUX.TiraAcento returns for it, and other keys pass through unchanged.
            If Char.IsLetter(e.KeyChar) = True Then
                e.KeyChar = objAUX.TiraAcento(e.KeyChar)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "DescricaoTextBox_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub DescricaoTextBox_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles DescricaoTextBox.Validating
        Try
            ' Copies the trimmed description into the technical box only while the technical box
            ' is blank, so text already there is never overwritten.
            If Trim(Me.DescricaoTextBox.Text) <> String.Empty AndAlso Trim(Me.TecnicaTextBox.Text) = String.Empty Then
                Me.TecnicaTextBox.Text = Trim(Me.DescricaoTextBox.Text)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro DescricaoTextBox_Validating", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub DimenssaoTextBox_Validated(sender As Object, e As EventArgs) Handles _
        ComplTextBox.Validated, LarguraTextBox.Validated, AlturaTextBox.Validated, ComprimentoTextBox.Validated

        Try
            ' One handler serves all four dimension boxes, so the sender is passed to the
            ' formatter instead of a named control.
            FormatVal.Valor(Nothing, sender, True, 3)

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro DimensaoTextBox_Validated", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    Private Sub embalagemTextBox_Validated(sender As Object, e As System.EventArgs) Handles EmbalagemTextBox.Validated
        Try
            FormatVal.Valor(Nothing, Me.EmbalagemTextBox, True, iCasasQtd)
            ' Runs after Formata_Validating has formatted the packaging box. The Venda call then
            ' recomputes the prices from the new packaging.
            Me.Venda(True, False)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message)
        End Try
    End Sub

    Private Sub FabricanteTextBox_Validated(sender As Object, e As System.EventArgs) Handles FabricanteTextBox.Validated
        Try

            ' Skips the manufacturer check until a manufacturer row has been loaded into
            ' _drFabricante.
            If _drFabricante IsNot Nothing Then
                VerificaFabricante(Nothing)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FabricanteTextBox_Validated", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    Private Sub Formata_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles _
        PrecocompraTextBox.Validating, IpiTextBox.Validating, TributacaoTextBox.Validating,
        EstoqueTextBox.Validating, SituacaoTextBox.Validating, ValorDescontoTextBox.Validating,
        MinimoTextBox.Validating, DescontoTextBox.Validating, PrecoVendaTextBox.Validating,
        MaximoTextBox.Validating, EmbalagemTextBox.Validating, DinformadaTextBox.Validating,
        DcalculadaTextBox.Validating

        Dim res As String = New String(String.Empty)

        Try
            ' Dispatches on the control's Name. Money boxes use iCasasVlr, percentage-like and tax
            ' boxes use 2, the D-boxes and minimum use 4, and any other box falls to iCasasQtd.
            If sender.name = "PrecocompraTextBox" OrElse sender.name = "ValorDescontoTextBox" OrElse sender.name = "PrecoVendaTextBox" Then
                FormatVal.Valor(Nothing, sender, True, iCasasVlr)

                ' The text was just reformatted, so Convert.ToDecimal can read it. A negative
                ' value triggers a warning naming the field, is reset to zero and is reselected.
                ' e.Cancel is not set, so focus still leaves the box.
                If Convert.ToDecimal(sender.text) < 0 Then
                    Select Case sender.name
                        Case "PrecocompraTextBox"

                            res = "Valor de Compra"

                        Case "PrecoVendaTextBox"

                            res = "Valor de Venda"

                        Case "ValorDescontoTextBox"

                            res = "Valor de Desconto"
                    End Select

                    res += " Não Pode Ser Menor Que Zero!"
                    MessageBox.Show(Me, res, "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)

                    sender.text = objAUX.FormatDec("0", iCasasVlr, True)
                    sender.select()
                    sender.selectall()
                End If
            ElseIf sender.name = "DescontoTextBox" OrElse sender.name = "FatorTextBox" OrElse sender.name = "IpiTextBox" OrElse sender.name = "TributacaoTextBox" OrElse sender.name = "SituacaoTextBox" _
                    OrElse sender.name = "FatorTextBox" Then

                FormatVal.Valor(Nothing, sender, True, 2)
            ElseIf sender.name = "DinformadaTextBox" OrElse sender.name = "DcalculadaTextBox" OrElse sender.name = "MinimoTextBox" Then
                FormatVal.Valor(Nothing, sender, True, 4)
            ElseIf sender.name = "MaximoTextBox" Then
                FormatVal.Valor(Nothing, sender, True, 2)
                ' For non-kit products the Yes/No question is asked on every validation of the
                ' maximum box. The S or N answer is stored in MaxSimNaoLabel, shown in red for S
                ' and black for N.
                If Me.KitCheckBox.Checked = False Then
                    If MessageBox.Show(Me, "Permitir Desconto na Venda ?", "Atenção",
                       MessageBoxButtons.YesNo, MessageBoxIcon.Information) = DialogResult.Yes Then
                        Me.MaxSimNaoLabel.Text = "S"
                        Me.MaxSimNaoLabel.ForeColor = Color.Red
                    Else
                        Me.MaxSimNaoLabel.Text = "N"
                        Me.MaxSimNaoLabel.ForeColor = Color.Black
                    End If
                    Me.MaxSimNaoLabel.Refresh()
                End If
            Else
                FormatVal.Valor(Nothing, sender, True, iCasasQtd)
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Campos_Validating " & sender.name, MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    Private Sub MargemTextBox_Validated(sender As Object, e As System.EventArgs) Handles MargemTextBox.Validated
        Try

            FormatVal.Valor(Nothing, Me.MargemTextBox, True, 4)
            ' The flag pair passed here differs from the purchase and packaging handlers, which
            ' pass (True, False), and from the sale-price handler, which passes (False, False).
            Me.Venda(True, True)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro MargemTextBox_Validated", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    Private Sub OperacaoComboBox_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles OperacaoComboBox.SelectedIndexChanged
        Try
            ' Fiscal data is refilled only when an operation is chosen, the choice is not
            ' "ADICIONAR" in any letter case, and a classification row is loaded.
            If Trim(Me.OperacaoComboBox.Text) <> String.Empty AndAlso Trim(Me.OperacaoComboBox.Text).ToUpper <> "ADICIONAR" AndAlso _drClasfis IsNot Nothing Then
                PreencheFiscais()
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro OperacaoComboBox_SelectedIndexChanged", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub PrecocompraTextBox_Validated(sender As Object, e As System.EventArgs) Handles PrecocompraTextBox.Validated
        Try
            FormatVal.Valor(Nothing, Me.PrecocompraTextBox, True, iCasasVlr)
            Me.Venda(True, False)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro PrecocompraTextBox_Validated", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    Private Sub PrecoVendaTextBox_Validated(sender As Object, e As System.EventArgs) Handles PrecoVendaTextBox.Validated
        Try

            FormatVal.Valor(Nothing, Me.PrecoVendaTextBox, True, iCasasVlr)
            Me.Venda(False, False)
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro PrecoVendaTextBox_Validated", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    Private Sub ProdutoTabControl_SelectedIndexChanged(sender As System.Object, e As System.EventArgs) Handles ProdutoTabControl.SelectedIndexChanged
        Try

            ' Tabs are matched by Name. Opening the product or fiscal tab moves focus to that
            ' tab's first field, and any other tab leaves focus alone.
            If Me.ProdutoTabControl.SelectedTab.Name = Me.ProdutoTabPage.Name Then
                Me.ProdutoTabPage.Capture = True
                Me.DescricaoTextBox.Capture = True
                Me.DescricaoTextBox.Select()
                Me.DescricaoTextBox.Focus()
            ElseIf Me.ProdutoTabControl.SelectedTab.Name = Me.FiscalTabPage.Name Then
                Me.FiscalTabPage.Capture = True
                Me.ClassificacaoTextBox.Capture = True
                Me.ClassificacaoTextBox.Select()
                Me.ClassificacaoTextBox.Focus()

            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ProdutoTabControl_SelectedIndexChanged", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub ValidoMaskedTextBox_Validated(sender As Object, e As System.EventArgs) Handles ValidoTEditData.Validated
        Try

            ' Stripping the mask's "/" and "_" shows whether anything was typed, so an untouched
            ' mask is accepted as no date. Select is queued with BeginInvoke so it runs after the
            ' current focus change ends.
            If Trim(ValidoTEditData.Text.Replace("/", "").Replace("_", "")) <> String.Empty AndAlso Not objAUX.TestData(ValidoTEditData.Text) Then
                MessageBox.Show(Me, "Data de Validade Inválida.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1)
                ValidoTEditData.Clear()
                BeginInvoke(New MethodInvoker(AddressOf ValidoTEditData.Select))
            ElseIf Trim(ValidoTEditData.Text.Replace("/", "").Replace("_", "")) <> String.Empty AndAlso _oData.CToD(ValidoTEditData.Text) < drEmpresa("DTA_FATURAMENTO") Then
                If MessageBox.Show(Me, "Data de Validade Menor que Data Atual.Continuar Mesmo Assim?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1) = DialogResult.No Then
                    ValidoTEditData.Clear()
                    BeginInvoke(New MethodInvoker(AddressOf ValidoTEditData.Select))
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ValidoMaskedTextBox_Validated", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    Private Sub ValorDescontoTextBox_Validated(sender As Object, e As System.EventArgs) Handles ValorDescontoTextBox.Validated
        Try
            FormatVal.Valor(Nothing, Me.ValorDescontoTextBox, True, iCasasVlr)
            ' An amount discount is kept only when it is below the sale price. For example, with
            ' sale 200, an amount of 30 zeroes and locks the percentage box, while 250 is reset to
            ' "0,00" and the percentage box is unlocked.
            If Val(ValorDescontoTextBox.Text.Replace(",", ".")) > 0 Then
                If Val(ValorDescontoTextBox.Text.Replace(",", ".")) < Val(PrecoVendaTextBox.Text.Replace(",", ".")) Then
                    DescontoTextBox.Enabled = False
                    DescontoTextBox.Text = "0,00"
                Else
                    ValorDescontoTextBox.Text = "0,00"
                    DescontoTextBox.Enabled = True
                End If
            Else
                DescontoTextBox.Enabled = True
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ValorDescontoTextBox_Validated", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    Private Sub AlteraTimer_Tick(sender As System.Object, e As System.EventArgs) Handles AlteraTimer.Tick
        Try
            ' Repaints the form and pumps pending messages on each tick. Errors are swallowed so
            ' the timer never shows a dialog.
            Me.Refresh()
            Windows.Forms.Application.DoEvents()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub EntradaTextBox_Validated(sender As Object, e As EventArgs) Handles EntradaTextBox.Validated
        Try
            ' A blank entry box is filled with "X", so the field is never left empty after
            ' validation.
            If EntradaTextBox.Text.Trim = String.Empty Then
                EntradaTextBox.Text = "X"
            End If
        Catch ex As Exception
        End Try
    End Sub


End Class
