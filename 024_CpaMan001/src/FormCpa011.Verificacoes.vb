' Holds the checks and key handlers of the purchase note entry form: a manufacturer lookup by
' CNPJ/CPF, detection of a product and CFOP pair already in the item grid, a reconciliation of the
' grid's item totals against the note header total, a confirmation before an unfiltered search, an
' authorization step for controlled items and a prompt to reload a pending saved entry. The
' form-level KeyPress handler edits numeric grid cells one keystroke at a time through a scratch
' TextBox. It keeps the caret position and several flags (bMudou, bCalc, bRec, _isNetValue,
' _hasSelection) in form fields shared with the rest of the class. Most methods catch their own
' errors and show them in a message box instead of raising them, so a caller only sees the
' method's return value.
Imports Conexao.ADOSeven
Imports System.IO
Imports Auxiliares

Partial Public Class FormCpa011
    Inherits System.Windows.Forms.Form

    'Vars Custos

    Private Sub VerFabricante(ByRef dtaux As DataTable)
        Try
            ' _cnpj is cleared here and not set again in this method, so it is empty after every
            ' call, whatever the lookup returns.
            _cnpj = String.Empty

            ' The trimmed CNPJ/CPF text is the query's only parameter; Clear() drops parameters
            ' that earlier queries left on the shared oComando.
            oComando.CommandText = CommandManutencao.Fabricante(False) & vbNewLine
            With oComando.Parameters
                .Clear()
                .AddWithValue("@CNPJCPF", CnpjTextBox.Text.Trim)
            End With

            ' dtaux is ByRef, so the caller gets this new table: filled with the rows read, or
            ' empty when the read fails.
            dtaux = New DataTable
            If _adoSql.GenericReadSql(dtaux, oComando, "Fabricante") Then

                With dtaux

                    If .Rows.Count > 0 Then
                        InscricaoTextBox.Text = String.Empty
                        ' Only the first row counts. bPedido is raised when the manufacturer code
                        ' differs from the order's COD_RELACIONA, and it is never reset to False
                        ' here.
                        _relatedCode = dtaux.Rows(0).Item("COD_FABRICANTE").ToString.Trim
                        If _relatedCode <> drPedido("COD_RELACIONA").ToString Then
                            bPedido = True
                        End If


                    Else
                        ' No row means the CNPJ/CPF matched no manufacturer. _relatedCode and
                        ' bPedido keep whatever values they had before.
                        MessageBox.Show("Verifique Dados Do Fabricante.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    End If

                End With
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro VerFabricante", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Sub
    ''' <summary>
    ''' Verifica se o produto já foi informado com o mesmo Cfop
    ''' </summary>
    Private Function VerificaCfopB(ByVal sCodProd As String, ByVal sCfop As String, Optional ByVal iRow As Integer = -1) As Boolean
        Dim bexist As Boolean
        Dim bVerRow As Boolean
        ' A row index of zero or more means an existing grid row is being checked, so that row is
        ' skipped as a match. With the default -1 every row counts. Example: product 100 with CFOP
        ' 1102 in rows 0 and 3; checking from row 3 finds row 0 and returns True, but if only row
        ' 3 holds the pair the result is False.
        bVerRow = (iRow >= 0)


        Try
            bexist = False

            For Z As Integer = 0 To ProdutoNotaDataGridView.Rows.Count - 1

                If bVerRow Then

                    If Trim(sCodProd) = Trim(ProdutoNotaDataGridView.Rows(Z).Cells("CODIGO").Value) Then

                        If Trim(sCfop) = Trim(ProdutoNotaDataGridView.Rows(Z).Cells("CFOP").Value) Then
                            If iRow <> Z Then
                                bexist = True
                                Exit For
                            End If

                        End If

                    End If
                Else

                    If Trim(sCodProd) = Trim(ProdutoNotaDataGridView.Rows(Z).Cells("CODIGO").Value) Then

                        If Trim(sCfop) = Trim(ProdutoNotaDataGridView.Rows(Z).Cells("CFOP").Value) Then

                            bexist = True
                            Exit For


                        End If

                    End If
                End If
            Next

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro VerificaCfop", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try

        Return bexist

    End Function

    ''' <summary>
    ''' Runs the same search as VerificaCfopB but returns the index of the first other row holding
    ''' the same product and CFOP, or -1 when there is none or the search fails.
    ''' </summary>
    Private Function VerificaCfopI(ByVal sCodProd As String, ByVal sCfop As String, Optional ByVal iRow As Integer = -1) As Integer
        Dim iExist As Integer
        Dim bVerRow As Boolean
        bVerRow = (iRow >= 0)

        Try

            iExist = -1

            For Z As Integer = 0 To ProdutoNotaDataGridView.Rows.Count - 1

                If bVerRow Then

                    If Trim(sCodProd) = Trim(ProdutoNotaDataGridView.Rows(Z).Cells("CODIGO").Value) Then

                        If Trim(sCfop) = Trim(ProdutoNotaDataGridView.Rows(Z).Cells("CFOP").Value) Then
                            If iRow <> Z Then
                                iExist = Z
                                Exit For
                            End If

                        End If

                    End If
                Else

                    If Trim(sCodProd) = Trim(ProdutoNotaDataGridView.Rows(Z).Cells("CODIGO").Value) Then

                        If Trim(sCfop) = Trim(ProdutoNotaDataGridView.Rows(Z).Cells("CFOP").Value) Then

                            iExist = Z
                            Exit For


                        End If

                    End If
                End If
            Next

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro VerificaCfop Integer", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try

        Return iExist

    End Function

    ''' <summary>
    ''' Adds up the item grid, compares it with the note header total and shows the result in a
    ''' three-button dialog (Acerta, OK, Cancela). The dialog's result is returned to the caller,
    ''' which decides whether to adjust, accept or cancel.
    ''' </summary>
    Private Function VerificaInformacao() As DialogResult

        Dim dCusMe As Decimal = 0
        Dim dIcmsSub As Decimal = 0
        Dim dTotLiq As Decimal = 0
        Dim dICMSn As Decimal = 0
        Dim dDifN As Decimal = 0
        Dim dIpi As Decimal = 0

        Dim sMsg1 As String = New String(String.Empty)
        'Verificação diferença Entrada e itens.

        Try

            ' LIQUIDO, ICMS and IPI are summed over every row. SUBSTITUICAO is added only for rows
            ' whose TRIBUTADO value maps to "F" through the TRIBUTACAO table.
            For I As Integer = 0 To ProdutoNotaDataGridView.Rows.Count - 1

                dTotLiq += ProdutoNotaDataGridView.Rows(I).Cells("LIQUIDO").Value

                If Trim(Almevik.ProPublicas.GetCodTab(CStr(ProdutoNotaDataGridView.Rows(I).Cells("TRIBUTADO").Value), "TRIBUTACAO", "", Nothing)) = "F" Then
                    dIcmsSub += ProdutoNotaDataGridView.Rows(I).Cells("SUBSTITUICAO").Value
                End If
                dICMSn += ProdutoNotaDataGridView.Rows(I).Cells("ICMS").Value
                dIpi += ProdutoNotaDataGridView.Rows(I).Cells("IPI").Value
            Next

            ' With a positive note total and a positive header substitution, the header figure
            ' replaces the items' substitution sum, both in the calculation and in the message.
            ' With a positive total and zero header substitution, the items' sum is used.
            ' Otherwise only items and substitution are added, with no IPI, outros or frete.
            ' dCusMe stays 0 in every case.
            If strNota.dTotal > 0 AndAlso strNota.dSubstituicao > 0 Then

                dDifN = dTotLiq + dCusMe + dIpi + strNota.dSubstituicao + strNota.dOutros + strNota.dFrete

                dIcmsSub = strNota.dSubstituicao
            ElseIf strNota.dTotal > 0 AndAlso strNota.dSubstituicao = 0 Then
                dDifN = dTotLiq + dCusMe + dIpi + dIcmsSub + strNota.dOutros + strNota.dFrete
            Else
                dDifN = dTotLiq + dCusMe + dIcmsSub
            End If

            ' A positive difference means the note total exceeds the composed sum. Example: total
            ' 1100, items 1000, IPI 50, header substitution 30, outros 10, frete 10 gives 1100 -
            ' 1100 = 0.
            dDifN = strNota.dTotal - dDifN

            ' The amount shown in the message always includes IPI, outros and frete, even in the
            ' third case above.
            sMsg1 = "Nota R$" & objAUX.FormatDec(strNota.dTotal, 2, True) & ", Produto + Substituição/Ipi/Outros R$"
            sMsg1 &= objAUX.FormatDec(dTotLiq + dIcmsSub + dIpi + dCusMe + strNota.dOutros + strNota.dFrete, 2, True)

            sMsg1 &= vbNewLine & " Diferença R$" & objAUX.FormatDec(dDifN, 2, True) & " - icms " & objAUX.FormatDec(dICMSn, 2, True)

            Return oAlerta.SvMsgBox("Atenção", sMsg1, MessageBoxIcon.Information, "3;1;2;", "Acerta" & ";OK" & ";Cancela", Me, DialogResult.None, ContentAlignment.MiddleCenter)

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro Verifica Informação", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try

    End Function

    ''' <summary>
    ''' Non-empty text returns True at once. Empty text returns True only when the user answers Yes
    ''' to the slow-search warning. No return type is declared, so the result is an Object holding a
    ''' Boolean.
    ''' </summary>
    Private Function VerificaPesquisa(ByVal sTexto As String)
        Dim bRet As Boolean = False
        Try

            If sTexto = String.Empty Then
                If MessageBox.Show("Se Não Digitar Algo, Sua Pesquisa Pode Demorar um Pouco." _
                                   & vbNewLine & "Deseja Continuar mesmo assim?", "Informação" _
                                   , MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1) = Windows.Forms.DialogResult.Yes Then
                    bRet = True
                End If
            Else
                bRet = True
            End If

            Return bRet
        Catch ex As Exception
            VerificaPesquisa = False
            MessageBox.Show(ex.Message, "Erro Verifica Pesquisa", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
        End Try
    End Function

    ''' <summary>
    ''' Starts at True, so the note passes when no row is flagged PSICO "S" or when the company's UF
    ''' is not SP.
    ''' </summary>
    Private Function VerificaPsico(ByVal sOperacao As String) As Boolean
        Dim bRet As Boolean

        Dim sUser As String = String.Empty
        Try
            bRet = True
            For I As Integer = 0 To ProdutoNotaDataGridView.RowCount - 1

                With ProdutoNotaDataGridView.Rows(I)

                    If .Cells("PSICO").Value IsNot Nothing Then

                        ' Like with a plain pattern and no wildcards acts as an equality test
                        ' here.
                        If CStr(.Cells("PSICO").Value.ToString.ToUpper) Like "S" _
                            AndAlso CStr(drEmpresa("UF").ToString.ToUpper) Like "SP" Then

                            ' Only the first flagged row triggers authorization. The loop exits
                            ' after it whatever the answer, so that one decision stands for the
                            ' whole note.
                            bRet = Almevik.ProPublicas.Farmaceutico(487, CStr(drEmpresa("COD_LOJA")), sUser, sOperacao, Conexao.GenericCommand.GenericConnection)

                            If bRet Then
                                ' The log entry records who authorized, the note number, emission
                                ' date, manufacturer, note date converted by CToS, store code and
                                ' the product code of that first flagged row.
                                Conexao.Util.Registra_Ocor("Usuário " & sUser & _
                                                           " Autorizou entrada de psicotropico na Nota: " & _
                                                           Me.NotaTextBox.Text & " Data de Emissão: " & _
                                                           Me.EmissaoMaskedTextBox.Text & " Fabricante: " & _
                                                           Me.FabricanteTextBox.Text, _
                                                           _oData.CToS(Me.DataMaskedTextBox.Text), _
                                                           drEmpresa("COD_LOJA"), "I", .Cells("CODIGO").Value.ToString, Almevik.ProPublicas.sUser)
                            End If

                            Exit For
                        End If

                    End If

                End With
            Next


        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro VerificaPsico")
        End Try

        Return bRet

    End Function
    ''' <summary>
    ''' Returns True only when the pending restore file exists and the user chooses Yes. On No, the
    ''' per-user .rst file is deleted. Any error yields False without a message.
    ''' </summary>
    Private Function VerificaRestore() As Boolean
        Dim bRet As Boolean
        Try
            If File.Exists(sRestore) Then
                If MessageBox.Show("Existe Arquivo De Compras Pendente. Deseja Carregar as Informções?", "Atenção", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button1) _
                    <> Windows.Forms.DialogResult.Yes Then
                    File.Delete(Almevik.ProPublicas.sPathArq & "MAN" & Almevik.ProPublicas.sUser & ".rst")
                Else
                    bRet = True
                End If
            End If

        Catch ex As Exception
            bRet = False

        End Try

        Return bRet

    End Function

    ''' <summary>
    ''' Turns keystrokes into edits of the current grid cell. Numeric columns are formatted through
    ''' FormatVal.Valor, the CFOP column refuses letters, and every other selected column except
    ''' ALTERNATIVO refuses typing.
    ''' </summary>
    Private Sub FormRec001_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress

        ' A new scratch TextBox lets FormatVal.Valor apply the keystroke to the cell text as if it
        ' were typed into a text box. Because it is created anew on every key, the caret has to be
        ' carried in iPosicao.
        Dim sTexto As New TextBox
        Dim I As Integer = -1
        Dim iRow As Integer = -1


        Try

            ' In the RECEBIDO column, controlled rows (PSICO "S") take no typing. With no current
            ' cell the handler does nothing.
            If ProdutoNotaDataGridView.Enabled Then
                If ProdutoNotaDataGridView.CurrentCell IsNot Nothing Then
                    If ProdutoNotaDataGridView.CurrentCell.ColumnIndex = Coluns.RECEBIDO Then
                        If ProdutoNotaDataGridView.CurrentRow.Cells("PSICO").Value = "S" Then
                            e.Handled = True
                            Return
                        End If
                    End If
                Else
                    Return
                End If

            End If

            ' Numeric editing applies only when the current row already has RECEBIDO above zero,
            ' the column is one of the eight value columns, and the cell is selected.
            If ProdutoNotaDataGridView.Enabled AndAlso ProdutoNotaDataGridView.Rows(ProdutoNotaDataGridView.CurrentRow.Index).Cells("RECEBIDO").Value > 0 _
               AndAlso (ProdutoNotaDataGridView.CurrentCell.ColumnIndex = Coluns.RECEBIDO OrElse ProdutoNotaDataGridView.CurrentCell.ColumnIndex = Coluns.DESCONTO _
               OrElse ProdutoNotaDataGridView.CurrentCell.ColumnIndex = Coluns.UNITARIO OrElse ProdutoNotaDataGridView.CurrentCell.ColumnIndex = Coluns.LIQUIDO _
               OrElse ProdutoNotaDataGridView.CurrentCell.ColumnIndex = Coluns.ICMS OrElse ProdutoNotaDataGridView.CurrentCell.ColumnIndex = Coluns.IPI _
               OrElse ProdutoNotaDataGridView.CurrentCell.ColumnIndex = Coluns.TRIBUTACAO OrElse ProdutoNotaDataGridView.CurrentCell.ColumnIndex = Coluns.SUBSTITUICAO) _
               AndAlso ProdutoNotaDataGridView.CurrentRow.Cells(ProdutoNotaDataGridView.CurrentCell.ColumnIndex).Selected Then

                ' On the first keystroke into LIQUIDO, the original net value is saved in
                ' _auxLiquid before it changes. _isNetValue stops later keystrokes from
                ' overwriting it.
                If ProdutoNotaDataGridView.CurrentCell.ColumnIndex = Coluns.LIQUIDO AndAlso Not _isNetValue Then
                    _auxLiquid = CDec(ProdutoNotaDataGridView.CurrentRow.Cells(ProdutoNotaDataGridView.CurrentCell.ColumnIndex).Value)
                    _isNetValue = True
                End If

                bMudou = True
                I = ProdutoNotaDataGridView.CurrentCell.ColumnIndex
                sTexto.Text = CStr(ProdutoNotaDataGridView.CurrentRow.Cells(ProdutoNotaDataGridView.CurrentCell.ColumnIndex).Value)
                sTexto.SelectionStart = iPosicao
                iRow = ProdutoNotaDataGridView.CurrentRow.Index

                ' FLAGPROD "A" marks the row as altered, but only when no flag has been set yet.
                If ProdutoNotaDataGridView.Rows(iRow).Cells("FLAGPROD").Value Is Nothing Then
                    ProdutoNotaDataGridView.Rows(iRow).Cells("FLAGPROD").Value = "A"
                End If

                ' When the cell was just selected or the caret is at the start, the whole text is
                ' selected so the first key replaces the value.
                If _hasSelection OrElse iPosicao = 0 Then
                    If ProdutoNotaDataGridView.CurrentRow.Cells(I).Value IsNot Nothing Then
                        sTexto.SelectAll()
                    End If
                End If

                ' RECEBIDO uses the quantity decimal places. On its first edit, bRec ensures the
                ' old quantity is subtracted from dItens only once. Digits and control keys set
                ' bCalc.
                If ProdutoNotaDataGridView.CurrentCell.ColumnIndex = Coluns.RECEBIDO Then
                    FormatVal.Valor(e, sTexto, False, Almevik.ProPublicas.iCasasQtd)
                    If Not bRec Then
                        dItens -= ProdutoNotaDataGridView.CurrentRow.Cells(ProdutoNotaDataGridView.CurrentCell.ColumnIndex).Value
                        bRec = True
                    End If
                    If Char.IsDigit(e.KeyChar) OrElse Char.IsControl(e.KeyChar) Then
                        bCalc = True
                    End If
                ElseIf ProdutoNotaDataGridView.CurrentCell.ColumnIndex = Coluns.DESCONTO OrElse ProdutoNotaDataGridView.CurrentCell.ColumnIndex = Coluns.TRIBUTACAO Then
                    ' DESCONTO and TRIBUTACAO both use two decimals, but only DESCONTO sets bCalc.
                    FormatVal.Valor(e, sTexto, False, 2)
                    If ProdutoNotaDataGridView.CurrentCell.ColumnIndex = Coluns.DESCONTO AndAlso (Char.IsDigit(e.KeyChar) OrElse Char.IsControl(e.KeyChar)) Then
                        bCalc = True
                    End If
                ElseIf ProdutoNotaDataGridView.CurrentCell.ColumnIndex = Coluns.UNITARIO Then
                    FormatVal.Valor(e, sTexto, False, Almevik.ProPublicas.iCasasVlr)
                    If Char.IsDigit(e.KeyChar) OrElse Char.IsControl(e.KeyChar) Then
                        bCalc = True
                    End If
                Else
                    ' LIQUIDO, ICMS, IPI and SUBSTITUICAO use the value decimal places and never
                    ' set bCalc.
                    FormatVal.Valor(e, sTexto, False, Almevik.ProPublicas.iCasasVlr)
                End If

                ' The formatted text goes back into the cell, and RefreshEdit shows it in the
                ' active editing control.
                ProdutoNotaDataGridView.CurrentRow.Cells(ProdutoNotaDataGridView.CurrentCell.ColumnIndex).Value = sTexto.Text
                ProdutoNotaDataGridView.RefreshEdit()
                _hasSelection = False

                ' Backspace moves the caret left; a digit or comma moves it right; it is then held
                ' at 0 or above. Example: iPosicao 1 followed by two backspaces gives 0, not -1.
                If e.KeyChar = ChrW(8) Then 'o valor 8 é backspace
                    iPosicao -= 1
                ElseIf Char.IsNumber(e.KeyChar) OrElse e.KeyChar = ","c Then
                    iPosicao += 1
                End If

                If iPosicao < 0 Then
                    iPosicao = 0
                End If

            ElseIf ProdutoNotaDataGridView.Enabled AndAlso ProdutoNotaDataGridView.CurrentCell.ColumnIndex = Coluns.CFOP _
               AndAlso ProdutoNotaDataGridView.CurrentRow.Cells(ProdutoNotaDataGridView.CurrentCell.ColumnIndex).Selected Then
                ' Any non-letter key stores the CFOP value from before the edit in sCfop and sets
                ' bGridCfop.
                If Char.IsLetter(e.KeyChar) Then
                    e.Handled = True

                Else
                    sCfop = CType(ProdutoNotaDataGridView.CurrentRow.Cells(ProdutoNotaDataGridView.CurrentCell.ColumnIndex).Value, String)
                    bGridCfop = True

                End If

            ElseIf ProdutoNotaDataGridView.Enabled AndAlso ProdutoNotaDataGridView.CurrentCell.ColumnIndex <> Coluns.ALTERNATIVO _
               AndAlso ProdutoNotaDataGridView.CurrentRow.Cells(ProdutoNotaDataGridView.CurrentCell.ColumnIndex).Selected Then

                e.Handled = True

            End If


        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro FormRec001_Keypress", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)

        End Try

    End Sub

    ''' <summary>
    ''' Wired only to CnpjTextBox, whose name leads to the empty branch, so for that box only the
    ''' character filter has any effect. The remaining cases choose their formatting by the sender's
    ''' name.
    ''' </summary>
    Private Sub CnpjTextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles CnpjTextBox.KeyPress
        'Verifica se a Bases e percentual estão de acordo com o %ICMS cadastrados
        Dim dAliquota As Decimal = 0
        Try
            ' Only digits, control characters and comma (Chr(44)) get through; Enter (Chr(13)) is
            ' already a control character.
            If Not Char.IsDigit(e.KeyChar) AndAlso Not Char.IsControl(e.KeyChar) AndAlso e.KeyChar <> Chr(13) AndAlso e.KeyChar <> Chr(44) Then


                e.Handled = True

            ElseIf sender.name.ToString.ToUpper = "CFOPTEXTBOX" OrElse sender.name.ToString.ToUpper = "CNPJTEXTBOX" OrElse sender.name.ToString.ToUpper = "NOTATEXTBOX" Then

            Else

                Select Case sender.name.toupper

                    ' Removing thousand dots and turning the comma into a dot lets Val read
                    ' "1.234,56" as 1234.56. After formatting, PercTextBox becomes base × product
                    ' TRIBUTACAO / 100 with three decimals, in both branches. Example: base 100
                    ' and TRIBUTACAO 18 give 18,000.
                    Case "BASETEXTBOX" 'sender Is BaseTextBox

                        'Verifica Se Sender é Menor Que o Valor Original
                        dAliquota = Val(BaseTextBox.Text.Replace(".", "").Replace(",", "."))

                        FormatVal.Valor(e, CType(sender, TextBox), 10, 3)


                        If Val(BaseTextBox.Text.Replace(".", "").Replace(",", ".")) > dAliquota Then

                            'Verifica Se Sender é Maior Que o Valor Original

                            PercTextBox.Text = objAUX.FormatDec(Val(BaseTextBox.Text.Replace(".", "").Replace(",", ".")) * _
                                               drProduto("TRIBUTACAO") / 100, 3, True)

                        Else
                            PercTextBox.Text = objAUX.FormatDec(Val(BaseTextBox.Text.Replace(".", "").Replace(",", ".")) * _
                                               drProduto("TRIBUTACAO") / 100, 3, True)

                        End If


                    ' The value before the keystroke is kept in dAliquota. After formatting, the
                    ' change is applied a second time. Example: 10 typed up to 12 becomes 12 + 2 =
                    ' 14, and 10 typed down to 8 becomes 8 - 2 = 6. FormatVal.Valor then reformats
                    ' the box with no keystroke.
                    Case "IPITEXTBOX" 'sender Is IpiTextBox
                        'Verifica Se Sender é Menor Que o Valor Original
                        dAliquota = Val(IPITextBox.Text.Replace(".", "").Replace(",", "."))

                        FormatVal.Valor(e, CType(sender, TextBox), 10, 3)


                        If Val(IPITextBox.Text.Replace(".", "").Replace(",", ".")) > dAliquota Then
                            'Verifica Se Sender é Maior Que o Valor Original
                            IPITextBox.Text = objAUX.FormatDec(Val(IPITextBox.Text.Replace(".", "").Replace(",", ".")) + _
                                              (Val(IPITextBox.Text.Replace(".", "").Replace(",", ".")) - dAliquota), 3, True)


                        Else


                            IPITextBox.Text = objAUX.FormatDec(Val(IPITextBox.Text.Replace(".", "").Replace(",", ".")) - _
                                              (dAliquota - Val(IPITextBox.Text.Replace(".", "").Replace(",", "."))), 3, True)

                        End If
                        FormatVal.Valor(Nothing, IPITextBox, True, 3)

                    Case "RECEBIDOTEXTBOX"

                        ' RECEBIDOTEXTBOX is formatted to three decimals with False as the flag
                        ' argument; every other name passes True.
                        FormatVal.Valor(e, CType(sender, TextBox), False, 3)

                    Case Else
                        FormatVal.Valor(e, CType(sender, TextBox), True, 3)
                End Select
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Erro CnpjTextBox_KeyPress", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)

        End Try
    End Sub

End Class
