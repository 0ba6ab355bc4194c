' Keyboard handling and lookup helpers for a form that edits a note's header fields and its
' product grid. Form-level KeyDown turns function keys into calls to the matching button handlers.
' Form-level KeyPress edits grid cells by running each keystroke through a hidden TextBox and
' FormatVal.Valor. It keeps caret position, selection and recalculation flags in form fields
' shared with the rest of the class. A separate KeyPress handler filters and reformats the numeric
' header boxes, deriving the percentage box from the base value and the product's TRIBUTACAO.
' VerificaNota builds a parameterized query from the note number, the related party or the stored
' note row, the party type and the store code, and reports whether any row came back.
Imports Auxiliares
Imports Almevik
Imports System.Data.SqlClient


Partial Public Class FormSped001
    Inherits System.Windows.Forms.Form

#Region "Variaveis da Nota"
    'Dados da Nota --'

    'diversas
    Private _bMudou As Boolean

    ''' <summary>
    ''' Row of the currently loaded note; VerificaNota falls back to its NRO_CNPJ and COD_RELACIONA
    ''' when _drRelacionado is Nothing.
    ''' </summary>
    Private _drNota As DataRow

#End Region

#Region "Funções de auxilio"

    ''' <summary>
    ''' Verifica se a nota existe para o cliente
    ''' </summary>
    Private Function VerificaNota() As Boolean
        Dim dt As New DataTable
        Dim codcliente As String = String.Empty

        Try
            VerificaNota = False
            ' _sTipoRel picks which key column of _drRelacionado supplies @CODRELACIONA: C reads
            ' COD_CLIENTE, F reads COD_FABRICANTE and L reads COD_LOJA.
            Select Case _sTipoRel
                Case "C"
                    codcliente = "COD_CLIENTE"
                Case "F"
                    codcliente = "COD_FABRICANTE"
                Case "L"
                    codcliente = "COD_LOJA"
            End Select

            _oComando.CommandText = StringConexao.Nota
            With _oComando.Parameters
                ' _oComando is a form field, so parameters left from an earlier use would
                ' otherwise remain alongside the ones added below.
                .Clear()
                'Numero da nota--'
                .AddWithValue("@NRONOTA", Trim(NotaTextBox.Text))
                ' The related party chosen on screen takes precedence over the stored note row;
                ' when both are Nothing, neither @NROCNPJ nor @CODRELACIONA is added.
                If _drRelacionado IsNot Nothing Then
                    'Cnpj do cliente--'
                    .AddWithValue("@NROCNPJ", Trim(_drRelacionado("NRO_CNPJ").ToString))
                    'Codigo do cliente--
                    .AddWithValue("@CODRELACIONA", _drRelacionado(codcliente))
                ElseIf _drNota Is Nothing = False Then
                    'Cnpj do cliente--'
                    .AddWithValue("@NROCNPJ", Trim(_drNota("NRO_CNPJ").ToString))
                    'Codigo do cliente--
                    .AddWithValue("@CODRELACIONA", _drNota("COD_RELACIONA").ToString)

                End If
                'tipo do relacionado(fornecedor ou Cliente)
                .AddWithValue("@FLAGRELACIONA", _sTipoRel)
                'Codigo da Loja--'
                .AddWithValue("@CODLOJA", _sCodLoja)
            End With

            ' Any returned row counts as a match; if GenericReadSql reports failure the result
            ' stays False.
            If _adoSql.GenericReadSql(dt, _oComando, True) Then
                VerificaNota = (dt.Rows.Count > 0)
            End If

        Catch ex As Exception
            ' Errors are shown to the user and then reported as False, the same answer as a note
            ' that was not found.
            MessageBox.Show(Me, ex.Message, "Erro VerificaNota", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
            VerificaNota = False
        Finally

        End Try
    End Function


    ''' <summary>
    ''' Verifica se existe uma digitação
    ''' </summary>
    Private Function VerificaPesquisa(sTexto As String)
        Dim bRet As Boolean = False 'valor default
        Try

            ' A Nothing sTexto also takes this branch, because the VB string = operator treats
            ' Nothing as equal to String.Empty. Only an explicit Yes lets an unfiltered search go
            ' ahead.
            If sTexto = String.Empty Then
                If MessageBox.Show(" Sem Informações a Pesquisa Pode Demorar, " & vbCrLf & " Continua Mesmo Assim ?", "Informação", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1) = DialogResult.Yes Then
                    bRet = True
                End If
            Else
                bRet = True
            End If
            Return bRet

        Catch ex As Exception
            VerificaPesquisa = False
            MessageBox.Show(Me, ex.Message, "Erro Verifica Pesquisa", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)

        End Try
    End Function

#End Region


#Region "Botões funções"




#End Region

#Region "Funções de Entradas no formulario Mestre"

    ''' <summary>
    ''' Shared KeyPress for the header numeric boxes: it filters keys first, then lets
    ''' FormatVal.Valor apply the keystroke to the box's text.
    ''' </summary>
    Private Sub CnpjTextBox_KeyPress(sender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles CnpjCpfTransTextBox.KeyPress, IPITextBox.KeyPress, BaseTextBox.KeyPress, RecebidoTextBox.KeyPress
        Dim dNovoValor As Decimal = 0
        Try

            ' Only digits, control keys, Enter and the comma decimal separator get through;
            ' anything else is swallowed before any formatting.
            If Char.IsDigit(e.KeyChar) = False AndAlso Char.IsControl(e.KeyChar) = False AndAlso e.KeyChar <> ChrW(Keys.Enter) AndAlso e.KeyChar <> "," Then
                e.Handled = True
            ElseIf sender.name.ToString.ToUpper <> "CFOPTEXTBOX" AndAlso sender.name.ToString.ToUpper <> "CNPJTEXTBOX" AndAlso sender.name.ToString.ToUpper <> "CNPJCPFTRANSTEXTBOX" AndAlso sender.name.ToString.ToUpper <> "NOTATEXTBOX" Then
                Select Case sender.name.toupper
                    Case "BASETEXTBOX"
                        ' Values are in comma-decimal style, so dots are stripped and the comma
                        ' becomes a dot before Val; for example "1.500,25" becomes 1500.25. The
                        ' value before the keystroke is kept for the comparison below.
                        dNovoValor = Val(BaseTextBox.Text.Replace(".", "").Replace(",", "."))
                        Dim Perc As Decimal = Val(PercTextBox.Text.Replace(".", "").Replace(",", "."))
                        FormatVal.Valor(e, CType(sender, TextBox), 10, 3)
                        If Val(BaseTextBox.Text.Replace(".", "").Replace(",", ".")) > dNovoValor Then
                            ' Either branch sets the percentage box to base times the product's
                            ' TRIBUTACAO over 100 at three decimals; base 1500 with TRIBUTACAO 12
                            ' gives 180.
                            PercTextBox.Text = Publicas.objAUX.FormatDec(Val(BaseTextBox.Text.Replace(".", "").Replace(",", ".")) * _drProduto("TRIBUTACAO") / 100, 3, True)
                        Else
                            'calcula Valor
                            PercTextBox.Text = Publicas.objAUX.FormatDec(Val(BaseTextBox.Text.Replace(".", "").Replace(",", ".")) * _drProduto("TRIBUTACAO") / 100, 3, True)
                        End If
                    Case "IPITEXTBOX"
                        'CASAS FIXAS (10,3)
                        '500 X 100 / 1500 =33,33333
                        ' quando o valor não for digitado no total de X
                        dNovoValor = Val(IPITextBox.Text.Replace(".", "").Replace(",", "."))
                        FormatVal.Valor(e, CType(sender, TextBox), 10, 3)
                        ' The change made by the keystroke is applied a second time: going from 10
                        ' to 15 leaves 20, and going from 15 to 10 leaves 5.
                        If Val(IPITextBox.Text.Replace(".", "").Replace(",", ".")) > dNovoValor Then
                            IPITextBox.Text = Publicas.objAUX.FormatDec(Val(IPITextBox.Text.Replace(".", "").Replace(",", ".")) + _
                                                                     ((Val(IPITextBox.Text.Replace(".", "").Replace(",", ".")) - dNovoValor)), 3, True)
                        Else
                            'quando for digitado na menor
                            'para subir deve-se calcular
                            IPITextBox.Text = Publicas.objAUX.FormatDec(Val(IPITextBox.Text.Replace(".", "").Replace(",", ".")) - _
                                                                    ((dNovoValor - Val(IPITextBox.Text.Replace(".", "").Replace(",", ".")))), 3, True)
                        End If
                        ' Reformats the adjusted total without a keystroke, passing Nothing for
                        ' the event args.
                        FormatVal.Valor(Nothing, IPITextBox, True, 3)

                    Case "RECEBIDOTEXTBOX"
                        FormatVal.Valor(e, sender, False, 3)

                    Case Else
                        FormatVal.Valor(e, sender, True, 3)

                End Select
            End If

        Catch ex As Exception

            MessageBox.Show(Me, ex.Message, "Erro CnpjTextBox_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)

        Finally

        End Try
    End Sub

#End Region

#Region "Funções de Entradas no formulario Grid"

    ''' <summary>
    ''' Monitora Saidas dos teclados
    ''' </summary>
    Private Sub FormSped001_KeyDown(sender As System.Object, e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown

        Try
            ' Each handled function key calls the matching button handler directly, with the form
            ' as sender and empty EventArgs; F1, F5, F10 and F11 fall through unhandled.
            Select Case e.KeyValue()
                Case Keys.F2              ' Alterar

                    F2AlternaButton_Click(sender, New System.EventArgs)

                Case Keys.F3              ' Pesquisar

                    F3PesquisaButton_Click(sender, New System.EventArgs)

                Case Keys.F4              ' Novo

                    F4Button_click(sender, New System.EventArgs)

                Case Keys.F6              ' simulador


                    F6Button_Click(sender, New System.EventArgs)
                Case Keys.F7
                    F7DadosButton_Click(sender, New System.EventArgs)


                Case Keys.F8              ' estoque

                    F8AlteraButton_Click(sender, New System.EventArgs)

                Case Keys.F9              ' Fechar

                    F9SairButton_Click(sender, New System.EventArgs)

                Case Keys.F12              ' Confirma

                    F12ConfirmaButton_Click(sender, New System.EventArgs)

            End Select

        Catch ex As Exception

            MessageBox.Show(Me, ex.Message, "Erro FormSped001_KeyDown", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)

        Finally

        End Try
    End Sub

    ''' <summary>
    ''' Pressionamento do Teclado
    ''' </summary>
    Private Sub FormSped001_KeyPress(sender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
        ' The hidden TextBox lets FormatVal.Valor apply the keystroke to the cell's text as if it
        ' were typed into a box; _iPosicao carries its caret position between keystrokes.
        Dim oTextBox As New TextBox
        Dim iColuna = -1

        Try
            ' With no current cell the key is ignored entirely; in RECEBIDO, rows whose PSICO is
            ' "S" cannot have their quantity typed.
            If ProdutoNotaDataGridView.Enabled = True Then
                If ProdutoNotaDataGridView.CurrentCell IsNot Nothing Then
                    If ProdutoNotaDataGridView.CurrentCell.ColumnIndex = Coluns.RECEBIDO Then
                        If ProdutoNotaDataGridView.CurrentRow.Cells("PSICO").Value = "S" Then
                            e.Handled = True
                            Exit Sub
                        End If
                    End If
                Else
                    Exit Sub
                End If
            End If

            If ProdutoNotaDataGridView.Enabled = True Then
                ' Typing into the numeric columns is only processed on rows whose RECEBIDO is
                ' above zero, and RECEBIDO itself only when _bNovo is set.
                If ProdutoNotaDataGridView.Rows(ProdutoNotaDataGridView.CurrentRow.Index).Cells("RECEBIDO").Value > 0 Then
                    If (ProdutoNotaDataGridView.CurrentCell.ColumnIndex = Coluns.RECEBIDO AndAlso _bNovo = True) OrElse (ProdutoNotaDataGridView.CurrentCell.ColumnIndex = Coluns.DESCONTO OrElse _
                     ProdutoNotaDataGridView.CurrentCell.ColumnIndex = Coluns.UNITARIO OrElse ProdutoNotaDataGridView.CurrentCell.ColumnIndex = Coluns.LIQUIDO OrElse ProdutoNotaDataGridView.CurrentCell.ColumnIndex = Coluns.ICMS _
                      OrElse ProdutoNotaDataGridView.CurrentCell.ColumnIndex = Coluns.IPI OrElse ProdutoNotaDataGridView.CurrentCell.ColumnIndex = Coluns.TRIBUTACAO OrElse ProdutoNotaDataGridView.CurrentCell.ColumnIndex = Coluns.SUBSTITUICAO OrElse ProdutoNotaDataGridView.CurrentCell.ColumnIndex = Coluns.REDUCAO) Then
                        If ProdutoNotaDataGridView.CurrentRow.Cells(ProdutoNotaDataGridView.CurrentCell.ColumnIndex).Selected = True Then
                            'apenas grava valor TOTAL se não houver falor liquido anterior
                            If ProdutoNotaDataGridView.CurrentCell.ColumnIndex = Coluns.LIQUIDO AndAlso _liquidAdjusted = False Then
                                _auxLiquid = ProdutoNotaDataGridView.CurrentRow.Cells(ProdutoNotaDataGridView.CurrentCell.ColumnIndex).Value
                                _liquidAdjusted = True
                            End If
                            ' Marks that grid values have changed.
                            _bMudou = True
                            iColuna = ProdutoNotaDataGridView.CurrentCell.ColumnIndex
                            oTextBox.Text = ProdutoNotaDataGridView.CurrentRow.Cells(ProdutoNotaDataGridView.CurrentCell.ColumnIndex).Value
                            oTextBox.SelectionStart = _iPosicao
                            Dim iLinha As Integer = ProdutoNotaDataGridView.CurrentRow.Index


                            ' With a pending selection or the caret at the start, selecting all
                            ' lets the keystroke replace the whole value instead of being inserted
                            ' into it.
                            If _hasSelection = True OrElse _iPosicao = 0 Then
                                If ProdutoNotaDataGridView.CurrentRow.Cells(iColuna).Value IsNot Nothing Then

                                    oTextBox.SelectAll()
                                End If
                            End If
                            ' Decimal places per column: RECEBIDO uses the quantity setting,
                            ' DESCONTO and TRIBUTACAO two, UNITARIO the value setting, REDUCAO
                            ' four, and LIQUIDO, ICMS, IPI and SUBSTITUICAO the value setting.
                            If ProdutoNotaDataGridView.CurrentCell.ColumnIndex = Coluns.RECEBIDO Then
                                FormatVal.Valor(e, oTextBox, False, ProPublicas.iCasasQtd)
                                ' On the first keystroke in RECEBIDO the cell's old quantity is
                                ' taken out of the running _quantity; _bRec ensures it is
                                ' subtracted only once.
                                If _bRec = False Then
                                    _quantity -= ProdutoNotaDataGridView.CurrentRow.Cells(ProdutoNotaDataGridView.CurrentCell.ColumnIndex).Value
                                    _bRec = True
                                End If
                                ' _bCalc flags that the row needs recalculating; only RECEBIDO,
                                ' DESCONTO and UNITARIO set it, and only for digits or control
                                ' keys.
                                If Char.IsDigit(e.KeyChar) OrElse Char.IsControl(e.KeyChar) Then
                                    _bCalc = True

                                End If
                            ElseIf ProdutoNotaDataGridView.CurrentCell.ColumnIndex = Coluns.DESCONTO OrElse ProdutoNotaDataGridView.CurrentCell.ColumnIndex = Coluns.TRIBUTACAO Then
                                FormatVal.Valor(e, oTextBox, False, 2)

                                If ProdutoNotaDataGridView.CurrentCell.ColumnIndex = Coluns.DESCONTO Then
                                    If Char.IsDigit(e.KeyChar) OrElse Char.IsControl(e.KeyChar) Then
                                        _bCalc = True

                                    End If
                                End If
                            ElseIf ProdutoNotaDataGridView.CurrentCell.ColumnIndex = Coluns.UNITARIO Then
                                FormatVal.Valor(e, oTextBox, False, ProPublicas.iCasasVlr)
                                If Char.IsDigit(e.KeyChar) OrElse Char.IsControl(e.KeyChar) Then
                                    _bCalc = True

                                End If
                            ElseIf ProdutoNotaDataGridView.CurrentCell.ColumnIndex = Coluns.REDUCAO Then
                                FormatVal.Valor(e, oTextBox, False, 4)
                            Else
                                FormatVal.Valor(e, oTextBox, False, ProPublicas.iCasasVlr)

                            End If


                            ' The formatted text goes back into the cell, and RefreshEdit pushes
                            ' it to any open editing control.
                            ProdutoNotaDataGridView.CurrentRow.Cells(ProdutoNotaDataGridView.CurrentCell.ColumnIndex).Value = oTextBox.Text
                            ProdutoNotaDataGridView.RefreshEdit()
                            _hasSelection = False

                            ' Backspace moves the tracked caret left, and a digit or comma moves
                            ' it right; it is then clamped at zero, so Backspace at 0 leaves 0.
                            If e.KeyChar = ChrW(Keys.Back) Then           ' apaga
                                _iPosicao -= 1
                            ElseIf Char.IsNumber(e.KeyChar) OrElse e.KeyChar = "," Then
                                _iPosicao += 1
                            End If

                            If _iPosicao < 0 Then
                                _iPosicao = 0
                            End If
                            ' Leaving here keeps the CFOP and blocking rules below from acting on
                            ' this key.
                            Exit Sub
                        End If
                    End If
                End If
            End If


            ' In CFOP, letters are swallowed; any other key records the cell's current value in
            ' _sCfop and sets _bGridCfop.
            If ProdutoNotaDataGridView.Enabled = True AndAlso ProdutoNotaDataGridView.CurrentCell.ColumnIndex = Coluns.CFOP Then
                If ProdutoNotaDataGridView.CurrentRow.Cells(ProdutoNotaDataGridView.CurrentCell.ColumnIndex).Selected = True Then
                    If Char.IsLetter(e.KeyChar) Then

                        e.Handled = True
                    Else

                        _sCfop = ProdutoNotaDataGridView.CurrentRow.Cells(ProdutoNotaDataGridView.CurrentCell.ColumnIndex).Value
                        _bGridCfop = True

                    End If
                End If
            ElseIf ProdutoNotaDataGridView.Enabled = True AndAlso ProdutoNotaDataGridView.CurrentCell.ColumnIndex <> Coluns.ALTERNATIVO AndAlso ProdutoNotaDataGridView.CurrentCell.ColumnIndex <> Coluns.SITUACAO AndAlso ProdutoNotaDataGridView.CurrentRow.Cells(ProdutoNotaDataGridView.CurrentCell.ColumnIndex).Selected = True Then
                ' Any other selected cell, except in ALTERNATIVO and SITUACAO, drops the key,
                ' including numeric columns on rows whose RECEBIDO is not above zero.
                e.Handled = True

            End If
        Catch ex As Exception
            MessageBox.Show(Me, ex.Message, "Erro FormSped001_Keypress", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)

        Finally
        End Try
    End Sub

#End Region

End Class
