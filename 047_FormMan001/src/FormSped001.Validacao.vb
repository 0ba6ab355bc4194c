' Enforces data-entry rules on the form's header fields and its product grid, reacting to
' keyboard, validation and cell-edit events. Three text boxes accept only digits, and several grid
' columns cannot be edited. Changing the tax status of a grid row sets that row's situation code
' according to drEmpresa("COD_REGIME"), and a confirmed CFOP is copied into every row. Leaving a
' monetary field reformats it and then calls CalcLiquido. The handlers share form state (_bSubs,
' _sSubs, _exitByF9, _bPrimeiro, iCasasVlr, iCasasQtd), and each one reports its own exceptions in
' a message box titled with the handler's name instead of letting them propagate.
Imports Conexao.conexao
Imports Almevik.ProPublicas
Imports Auxiliares.ClassDocProduto
Imports System.ComponentModel
Imports Auxiliares
Imports Auxiliares.FormatVal

Partial Public Class FormSped001
    Inherits System.Windows.Forms.Form

    'Exigido pelo Windows Form Designer


    Private Sub ModeloTextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ModeloTextBox.KeyPress, NumeroTextBox.KeyPress, QtdeTextBox.KeyPress
        Try
            ' Control characters are let through so that Backspace and similar keys still work;
            ' any other non-digit is dropped by marking the key press handled.
            If Not Char.IsDigit(e.KeyChar) AndAlso Not Char.IsControl(e.KeyChar) Then

                e.Handled = True

            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ModeloTextBox_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    Private Sub ProdutoNotaDataGridView_CellBeginEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles ProdutoNotaDataGridView.CellBeginEdit

        Try
            ' Edits to the code, description, received and order columns are cancelled before the
            ' editor opens, so these cells stay read-only even though the grid itself is editable.
            If e.ColumnIndex = Coluns.CODIGO OrElse e.ColumnIndex = Coluns.DESCRICAO OrElse e.ColumnIndex = Coluns.RECEBIDO OrElse e.ColumnIndex = Coluns.ORDEM Then
                e.Cancel = True
            ElseIf e.ColumnIndex = Coluns.TRIBUTADO Then
                ' Only the first tax-status edit is recorded; while _bSubs stays True, later edits
                ' leave _sSubs unchanged. For example, editing row 3 while it holds "ISENTO"
                ' stores "3;ISENTO;", which is the row index and the value from before the edit,
                ' each followed by a semicolon.
                If Not _bSubs Then
                    _sSubs = e.RowIndex.ToString & ";" & ProdutoNotaDataGridView.Rows(e.RowIndex).Cells("TRIBUTADO").Value & ";"
                    _bSubs = True
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ProdutoNotaDataGridView_CellBeginEdit", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    Private Sub ProdutoNotaDataGridView_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ProdutoNotaDataGridView.KeyPress
        Try
            ' Carriage-return key presses (Chr(13)) are marked handled, and all other characters
            ' reach the grid unchanged.
            If e.KeyChar = Chr(13) Then
                e.Handled = True
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ProdutoNotaDataGridView_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    Private Sub CnpjTextBox_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TaxIdBox.Validated

        Try
            ' Runs the CNPJ routine only after the tax id box has passed validation.
            Call CNPJ()

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro CnpjTextBox_Validated", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub

    ''' <summary>
    ''' e.Cancel is never set, so these checks only show messages and clear bad dates; focus still
    ''' leaves the field.
    ''' </summary>
    Private Sub Campos_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles CfopTextBox.Validating, EmissaoMaskedTextBox.Validating, DataMaskedTextBox.Validating
        Try
            ' Checks are skipped when the form is being left through F9 or its exit button has
            ' focus, so closing the form does not trigger fill-in prompts.
            If Not _exitByF9 Then
                If Not F9SairButton.Focused Then
                    ' Controls are identified by their uppercased Name at run time. The field
                    ' label is built from that name, so "CFOPTEXTBOX" is shown as "CFOP".
                    If sender.name.ToString.ToUpper <> "DATAMASKEDTEXTBOX" AndAlso Trim(sender.text) = String.Empty Then
                        MessageBox.Show("É Necessário Preencher o Campo " & sender.name.ToString.ToUpper.Replace("TEXTBOX", ""), "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    ElseIf sender.name.ToString.ToUpper = "DATAMASKEDTEXTBOX" AndAlso Trim(sender.text.Replace("/", "")) = String.Empty Then
                        MessageBox.Show("É Necessário Preencher o Campo " & sender.name.ToString.ToUpper.Replace("MASKEDTEXTBOX", ""), "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    ElseIf sender.name.ToString.ToUpper = "DATAMASKEDTEXTBOX" AndAlso Not objAUX.TestData(DataMaskedTextBox.Text) Then
                        MessageBox.Show("Data Inválida !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)

                        DataMaskedTextBox.Text = String.Empty

                    ElseIf sender.name.ToString.ToUpper = "EMISSAOMASKEDTEXTBOX" AndAlso Not objAUX.TestData(EmissaoMaskedTextBox.Text) Then
                        MessageBox.Show("Data de Emissão Inválida !", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        EmissaoMaskedTextBox.Text = String.Empty
                    ElseIf sender.name.ToString.ToUpper = "CFOPTEXTBOX" AndAlso sender.Text <> String.Empty AndAlso ProdutoNotaDataGridView.RowCount > 0 AndAlso Not _bPrimeiro AndAlso MessageBox.Show("Confirma Alteração de CFOP de Todos os Produtos Para  " & CfopTextBox.Text & "?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = System.Windows.Forms.DialogResult.Yes Then
                        For iRow As Integer = 0 To ProdutoNotaDataGridView.RowCount - 1
                            ' Overwrites every row's CFOP, including values that were set per row,
                            ' with the trimmed header value.
                            ProdutoNotaDataGridView.Rows(iRow).Cells("CFOP").Value = Trim(CfopTextBox.Text)
                        Next
                    End If
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Campos_Validating", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try

    End Sub

    Private Sub ProdutoNotaDataGridView_CellValidated(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles ProdutoNotaDataGridView.CellValidated
        Dim drCfopCortesia As New DataTable
        Try
            If e.ColumnIndex = Coluns.CFOP Then
                If _sTipoOper <> "R" Then
                    If ProdutoNotaDataGridView.CurrentRow.Cells("CFOP").Value <> String.Empty Then

                    End If
                End If
            ElseIf e.ColumnIndex = Coluns.TRIBUTADO Then
                ' COD_REGIME "1" selects the three-digit 1xx/4xx/5xx codes, and any other regime
                ' selects 000/040/060. For example, "ISENTO" gives "400" under regime "1" and
                ' "040" otherwise.
                If drEmpresa("COD_REGIME") <> "1" Then
                    ' "TRIBUTADO", "NÃO TRIBUTADO" and any unlisted text all produce the same
                    ' code. Only substitution and exempt also reset TRIBUTACAO to zero formatted
                    ' with 2 decimals.
                    Select Case ProdutoNotaDataGridView.CurrentRow.Cells(Coluns.TRIBUTADO).Value
                        Case "TRIBUTADO"
                            ProdutoNotaDataGridView.CurrentRow.Cells(Coluns.SITUACAO).Value = "000"
                        Case "NÃO TRIBUTADO"
                            ProdutoNotaDataGridView.CurrentRow.Cells(Coluns.SITUACAO).Value = "000"
                        Case "SUBSTITUIÇÃO - FONTE"
                            ProdutoNotaDataGridView.CurrentRow.Cells(Coluns.SITUACAO).Value = "060"
                            ProdutoNotaDataGridView.CurrentRow.Cells(Coluns.TRIBUTACAO).Value = objAUX.FormatDec("0", 2, True)

                        Case "ISENTO"
                            ProdutoNotaDataGridView.CurrentRow.Cells(Coluns.SITUACAO).Value = "040"
                            ProdutoNotaDataGridView.CurrentRow.Cells(Coluns.TRIBUTACAO).Value = objAUX.FormatDec("0", 2, True)

                        Case Else
                            ProdutoNotaDataGridView.CurrentRow.Cells(Coluns.SITUACAO).Value = "000"
                    End Select
                Else
                    Select Case ProdutoNotaDataGridView.CurrentRow.Cells(Coluns.TRIBUTADO).Value
                        Case "TRIBUTADO"
                            ProdutoNotaDataGridView.CurrentRow.Cells(Coluns.SITUACAO).Value = "102"
                        Case "NÃO TRIBUTADO"
                            ProdutoNotaDataGridView.CurrentRow.Cells(Coluns.SITUACAO).Value = "102"
                        Case "SUBSTITUIÇÃO - FONTE"
                            ProdutoNotaDataGridView.CurrentRow.Cells(Coluns.SITUACAO).Value = "500"
                            ProdutoNotaDataGridView.CurrentRow.Cells(Coluns.TRIBUTACAO).Value = objAUX.FormatDec("0", 2, True)

                        Case "ISENTO"
                            ProdutoNotaDataGridView.CurrentRow.Cells(Coluns.SITUACAO).Value = "400"
                            ProdutoNotaDataGridView.CurrentRow.Cells(Coluns.TRIBUTACAO).Value = objAUX.FormatDec("0", 2, True)

                        Case Else
                            ProdutoNotaDataGridView.CurrentRow.Cells(Coluns.SITUACAO).Value = "102"
                    End Select
                End If
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro ProdutoNotaDataGridView_CellValidated", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try


    End Sub


    ''' <summary>
    ''' Each case reformats only the control whose name matched, using iCasasVlr decimals for money,
    ''' iCasasQtd for weights and 0 for quantity.
    ''' </summary>
    Private Sub Validacao(ByVal sender As Object, ByVal e As System.EventArgs) Handles FreteNotaTextBox.Validated, VlrIPITextBox.Validated, VlrOutrosTextBox.Validated, VlrLiquidoTextBox.Validated, VlrRepasseTextBox.Validated, VlrBrutoTextBox.Validated, VlrSubsTextBox.Validated, DescGeralTextBox.Validated, RetidoTextBox.Validated, SubstituidoTextBox.Validated, VlrDescTextBox.Validated

        Dim bCalcLiq As Boolean = True
        Dim dt As New TextBox
        Try

            ' A name that matches no case skips formatting, but CalcLiquido below still runs.
            Select Case sender.name.ToUpper
                Case "DESCGERALTEXTBOX"
                    FormatVal.Valor(Nothing, DescGeralTextBox, True, iCasasVlr)
                Case "FRETENOTATEXTBOX"
                    FormatVal.Valor(Nothing, FreteNotaTextBox, True, iCasasVlr)
                Case "FRETETRANSTEXTBOX"
                    FormatVal.Valor(Nothing, FreteTransTextBox, True, iCasasVlr)
                Case "PESOBRUTOTEXTBOX"
                    FormatVal.Valor(Nothing, PesoBrutoTextBox, True, iCasasQtd)
                Case "PESOLIQUIDOTEXTBOX"
                    FormatVal.Valor(Nothing, PesoLiquidoTextBox, True, iCasasQtd)
                Case "QTDETEXTBOX"
                    FormatVal.Valor(Nothing, QtdeTextBox, True, 0)
                Case "RETIDOTEXTBOX"
                    FormatVal.Valor(Nothing, RetidoTextBox, True, iCasasVlr)
                Case "VLRBRUTOTEXTBOX"
                    FormatVal.Valor(Nothing, VlrBrutoTextBox, True, iCasasVlr)
                Case "VLRDESCTEXTBOX"
                    FormatVal.Valor(Nothing, VlrDescTextBox, True, iCasasVlr)
                Case "VLRREPASSETEXTBOX"
                    FormatVal.Valor(Nothing, VlrRepasseTextBox, True, iCasasVlr)
                Case "VLRLIQUIDOTEXTBOX"
                    FormatVal.Valor(Nothing, VlrLiquidoTextBox, True, iCasasVlr)
                Case "VLROUTROSTEXTBOX"
                    FormatVal.Valor(Nothing, VlrOutrosTextBox, True, iCasasVlr)
                Case "VLRIPITEXTBOX"
                    FormatVal.Valor(Nothing, VlrIPITextBox, True, iCasasVlr)
                Case "VLRSUBSTEXTBOX"
                    FormatVal.Valor(Nothing, VlrSubsTextBox, True, iCasasVlr)
                Case "SUBSTITUIDOTEXTBOX"
                    FormatVal.Valor(Nothing, SubstituidoTextBox, True, iCasasVlr)

            End Select

            ' CalcLiquido runs after the field has been reformatted, so the total is recalculated
            ' from the formatted value.
            If bCalcLiq Then
                Call CalcLiquido()
            End If

        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro Validação", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try

    End Sub

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes the base Dispose run even if disposing the component container
        ' throws.
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
