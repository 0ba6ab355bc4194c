' Handles the payment form's steps after an amount is entered. It moves focus to the next enabled
' payment box, filled with _dFalta, and it caps a payment at a percentage of a value. It also
' turns the PBM value in _strPbm into a card row in _dtPbm and an Outros row in _dtPagamento.
' VerificaFocus walks the shared oTextBoxes list and wraps at both ends, while VerificaFocusDown
' follows a fixed priority order for each payment type. VerificaPbm reads and writes the bank
' table over a remote connection before it changes the form, and it finishes by calling
' AtualizaCampo. Every method rethrows errors with its own name as a prefix.
Imports System.Data.SqlClient

Imports Conexao.ADOSeven
Imports Conexao

Imports Auxiliares
Imports Almevik
Imports ClassNota
Partial Public Class FormPagamentoPix
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Moves focus from sender to the next enabled box in oTextBoxes when sFuncao is "D", or to the
    ''' previous one for any other value, and writes _dFalta into that box. iPos is the sender's
    ''' index, or a negative value to have it looked up. Nothing moves when _dFalta, passed through
    ''' objAUX.FormatDec with two places, is zero or less, or when the sender is not in oTextBoxes.
    ''' </summary>
    Private Sub VerificaFocus(sender As TextBox, sFuncao As String, iPos As Integer)
        Dim dFalta As Decimal
        Dim oText As TextBox

        oText = Nothing

        Try
            ' Only a positive amount moves focus; at zero or below the method only writes to the
            ' log.
            dFalta = objAUX.FormatDec(_dFalta, 2, True)
            If dFalta > 0 Then

                If iPos < 0 Then
                    iPos = oTextBoxes2.FindIndex(Function(f) f.oText Is sender)
                    ' The sender's position in oTextBoxes decides the start; it is -1 when the
                    ' sender is not in that list, and then the move below is skipped.
                    iPos = oTextBoxes.FindIndex(Function(f) f Is sender)
                End If

                If iPos > -1 Then
                    ' The loop steps once before it tests, so the sender itself is picked only
                    ' after a full lap finds no other enabled box. The loop ends only once some
                    ' box in oTextBoxes is enabled.
                    Do While oText Is Nothing
                        ' Each pass moves one slot, +1 for "D" and -1 otherwise. With the sender
                        ' at index 1 of four boxes and "D", it tries 2, then 3, then 0.
                        iPos = iPos + If(sFuncao = "D", 1, -1)
                        ' Wrap-around: with four boxes, stepping back from 0 gives 3 and stepping
                        ' forward from 3 gives 0.
                        If iPos < 0 Then
                            iPos = oTextBoxes.Count - 1
                        ElseIf iPos > oTextBoxes.Count - 1 Then
                            iPos = 0
                        End If
                        ' Disabled boxes are skipped, so a payment type that is switched off never
                        ' receives the amount.
                        If oTextBoxes(iPos).Enabled Then
                            oText = oTextBoxes(iPos)
                        End If

                    Loop
                    ' The Decimal becomes text through VB's implicit conversion, so the decimal
                    ' separator follows the current culture.
                    oText.Text = dFalta
                    oText.Focus()
                    ' Selecting the whole text lets the user type over the suggested amount at
                    ' once.
                    oText.SelectAll()
                End If
            End If
            ' This is logged whether or not focus actually moved.
            _sLog &= "FOCUS PARA O PROXIMO" & vbNewLine
        Catch ex As Exception
            ' Rewraps the error with the method name and keeps the original as the inner
            ' exception.
            Throw New Exception("VerificaFocus" & vbNewLine & ex.Message, ex)
        End Try

    End Sub

    ''' <summary>
    ''' Caps dPagamento, passed ByRef, at dPerFatura percent of dValor, rounded through FormatDec to
    ''' ProPublicas.iCasasVlr places. A percentage of 100 or more leaves it untouched. Example:
    ''' dValor 200 and dPerFatura 30 give a cap of 60, so a payment of 80 becomes 60 and a payment
    ''' of 50 stays 50.
    ''' </summary>
    Private Sub VerificaFaturamento(ByRef dPagamento As Decimal, dValor As Decimal, dPerFatura As Decimal)
        Dim dFatura As Decimal

        dFatura = 0

        Try

            If dPerFatura < 100 Then
                dFatura = objAUX.FormatDec(dValor * dPerFatura / 100, ProPublicas.iCasasVlr, True)

                If dPagamento > dFatura Then
                    dPagamento = dFatura
                End If
            End If

        Catch ex As Exception
            ' Only the message is carried into the new exception; the original is not attached as
            ' inner.
            Throw New Exception("VerificaFaturamento" & vbNewLine & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Runs only when _strPbm.dValorPbm is numeric and positive. It finds a bank code for the PBM,
    ''' writes the bank record through InsertUpdateBanco, reads it back and stores one card row in
    ''' _dtPbm. When that works, it also puts the value in OutrosTextBox and in _dtPagamento as an
    ''' Outros payment.
    ''' </summary>
    Private Sub VerificaPbm()
        Dim sSql As New ADOSeven.GenericSql
        Dim sSql2 As New ADOSeven.GenericSql
        Dim oCon As New GenericCommand
        Dim dt As New DataTable
        Dim sCodBanco As New String(String.Empty)
        Dim bCriacao As Boolean

        ' Set only once the card row has been added; at the end it chooses between the error
        ' message and filling the form.
        bCriacao = False

        Try

            If objAUX.TestNumero(_strPbm.dValorPbm) Then

                If _strPbm.dValorPbm > 0 Then
                    ' _dtPbm is replaced before connecting, so any later failure leaves it an
                    ' empty table with these eleven columns. The row added below must keep this
                    ' column order.
                    _dtPbm = New DataTable
                    With _dtPbm
                        .Columns.Add("COD_CARTAO")
                        .Columns.Add("DSC_CARTAO")
                        .Columns.Add("NRO_CARTAO")
                        .Columns.Add("QTD_PARCELA")
                        .Columns.Add("DTA_CARTAO")
                        .Columns.Add("NRO_AUTORIZA")
                        .Columns.Add("VLR_CARTAO")
                        .Columns.Add("VLR_DESCONTO")
                        .Columns.Add("NRO_DIAPRC")
                        .Columns.Add("IDE_TRANSACAO")
                        .Columns.Add("NRO_CGCPF")
                    End With

                    ' Without the remote connection the form closes through Sair, and nothing is
                    ' added to _dtPbm or _dtPagamento.
                    If Not ConectarRemoto(oCon, True) Then
                        MessageBox.Show(Me, "Conexão Com a Base Fechada .", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Call Sair()
                        Exit Sub
                    End If

                    ' The code lookup falls through three queries: SelectCartaoPbm with True, then
                    ' with False, then SelectCodigoCartaoPbm. The last one returns the code in a
                    ' CODIGO column instead of COD_BANCO, and the first query that returns a row
                    ' decides the code.
                    oCon.CommandText = ComandoClass.SelectCartaoPbm(_strPbm.sDscPbm, True)
                    If sSql.GenericReadSql(dt, oCon, "TB_BANCO") AndAlso dt.Rows.Count > 0 Then
                        sCodBanco = dt.Rows(0).Item("COD_BANCO")
                    Else
                        oCon.CommandText = ComandoClass.SelectCartaoPbm(_strPbm.sDscPbm, False)
                        If sSql.GenericReadSql(dt, oCon, "TB_BANCO") AndAlso dt.Rows.Count > 0 Then
                            sCodBanco = dt.Rows(0).Item("COD_BANCO")
                        Else
                            oCon.CommandText = ComandoClass.SelectCodigoCartaoPbm()
                            ' A fresh table here means the CODIGO column read below comes from
                            ' this query alone.
                            dt = New DataTable()
                            If sSql.GenericReadSql(dt, oCon, "TB_BANCO") AndAlso dt.Rows.Count > 0 Then
                                sCodBanco = dt.Rows(0).Item("CODIGO")
                            End If
                        End If
                    End If

                    ' An empty code means none of the three queries returned a row; bCriacao then
                    ' stays False and the error message is shown.
                    If sCodBanco <> String.Empty Then

                        ' Clearing first makes this exact set the only parameters sent with
                        ' InsertUpdateBanco. The description is CARTAO- followed by the PBM name
                        ' in upper case, with zero days and both flags set to A.
                        With oCon.Parameters
                            .Clear()
                            .AddWithValue("@CODBANCO", sCodBanco)
                            .AddWithValue("@DSCBANCO", "CARTAO-" & _strPbm.sDscPbm.ToUpper)
                            .AddWithValue("@NRODIAPRC", 0)
                            .AddWithValue("@IDETRANSACAO", "0")
                            .AddWithValue("@NROCGCPF", String.Empty)
                            .AddWithValue("@NRODIAS", 0)
                            .AddWithValue("@FLGTIPO", "A")
                            .AddWithValue("@STSBANCO", "A")
                        End With
                        oCon.CommandText = ComandoClass.InsertUpdateBanco
                        ' The card row is built only from what SelectCartao reads back after a
                        ' successful write, not from the values just sent.
                        If sSql2.GenericExecSqlNonQuery(oCon) Then
                            dt = New DataTable
                            oCon.CommandText = ComandoClass.SelectCartao(sCodBanco)
                            If sSql.GenericReadSql(dt, oCon, "TB_BANCO") AndAlso dt.Rows.Count > 0 Then

                                With dt.Rows(0)

                                    ' The values follow the eleven columns above: an empty card
                                    ' number, one installment, the due date, the authorization
                                    ' from _strPbm, the PBM value and a zero discount. The date is
                                    ' DTA_FATURAMENTO from drEmpresa plus NRO_DIAS days, formatted
                                    ' by _oData.DToS. With NRO_DIAS 0 the billing date is kept,
                                    ' and with 30 it moves thirty days on.
                                    _dtPbm.Rows.Add(.Item("COD_BANCO"), .Item("DSC_BANCO"), String.Empty, "1",
                                                    _oData.DToS(DateAdd(DateInterval.Day, CDbl(.Item("NRO_DIAS")), CDate(drEmpresa.Item("DTA_FATURAMENTO")))),
                                                    _strPbm.sAutorizacao, _strPbm.dValorPbm, 0, .Item("NRO_DIAPRC"),
                                                    .Item("IDE_TRANSACAO"), .Item("NRO_CGCPF"))

                                End With

                                bCriacao = True

                            End If

                        End If

                    End If

                    ' The message also covers a failed write and an empty read-back, not only a
                    ' missing code.
                    If Not bCriacao Then
                        MessageBox.Show(Me, "Não Foi Possível Carregar Dados Do Cartão." & vbNewLine & "Por Favor Verifique Cadastro de Bancos.", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Else
                        ' The PBM value goes into OutrosTextBox and into _dtPagamento as an Outros
                        ' payment with type Q and 0,00 in its sixth field. AtualizaCampo then runs
                        ' with that box.
                        OutrosTextBox.Text = objAUX.FormatDec(_strPbm.dValorPbm)
                        _dtPagamento.Rows.Add(MeioPagamento.Outros.GetHashCode, objAUX.FormatDec(_strPbm.dValorPbm, ProPublicas.iCasasVlr), "Q", String.Empty,
                                              String.Empty, "0,00", String.Empty, String.Empty, String.Empty,
                                              String.Empty, String.Empty)
                        Call AtualizaCampo(OutrosTextBox, MeioPagamento.Outros)

                    End If

                End If

            End If

        Catch ex As Exception
            ' Prefixes the method name; the original exception is not passed on as inner.
            Throw New Exception("VerificaPbm - " & vbNewLine & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Fills the next enabled payment box with _dFalta after the box for iPgto, following a fixed
    ''' priority for each payment type. Most cases continue around the order Dinheiro, Cheque,
    ''' Cartao, CartaoOn, Prazo, Outros, Pix and skip the current type. Only Dinheiro has an
    ''' unconditional fallback, to its own box. In the other cases nothing is filled when no listed
    ''' box is enabled, and any other iPgto value only writes to the log.
    ''' </summary>
    Private Sub VerificaFocusDown(iPgto As MeioPagamento)
        Dim ddFalta As Decimal

        ddFalta = 0

        Try

            ddFalta = objAUX.FormatDec(_dFalta, 2, True)

            Select Case iPgto

                Case MeioPagamento.Dinheiro
                    ' A zero or negative amount leaves focus where it is.
                    If ddFalta > 0 Then
                        If ChequeTextBox.Enabled Then
                            ChequeTextBox.Text = ddFalta
                            ChequeTextBox.Select()
                            ChequeTextBox.SelectAll()
                        ElseIf CartaoTextBox.Enabled Then
                            CartaoTextBox.Text = ddFalta
                            CartaoTextBox.Select()
                            CartaoTextBox.SelectAll()
                        ElseIf CartaoOnTextBox.Enabled Then
                            CartaoOnTextBox.Text = ddFalta
                            CartaoOnTextBox.Select()
                            CartaoOnTextBox.SelectAll()
                        ElseIf PrazoTextBox.Enabled Then
                            PrazoTextBox.Text = ddFalta
                            PrazoTextBox.Select()
                            PrazoTextBox.SelectAll()
                        ElseIf OutrosTextBox.Enabled Then
                            OutrosTextBox.Text = ddFalta
                            OutrosTextBox.Select()
                            OutrosTextBox.SelectAll()
                        ElseIf PixTextBox.Enabled Then
                            PixTextBox.Text = ddFalta
                            PixTextBox.Select()
                            PixTextBox.SelectAll()
                        Else
                            DinheiroTextBox.Text = ddFalta.ToString
                            DinheiroTextBox.Select()
                            DinheiroTextBox.SelectAll()
                        End If
                    End If

                Case MeioPagamento.Cheque
                    ddFalta = objAUX.FormatDec(_dFalta, 2, True)

                    If ddFalta > 0 Then
                        If CartaoTextBox.Enabled Then
                            CartaoTextBox.Text = ddFalta
                            CartaoTextBox.Select()
                            CartaoTextBox.SelectAll()
                        ElseIf CartaoOnTextBox.Enabled Then
                            CartaoOnTextBox.Text = ddFalta
                            CartaoOnTextBox.Select()
                            CartaoOnTextBox.SelectAll()
                        ElseIf PrazoTextBox.Enabled Then
                            PrazoTextBox.Text = ddFalta
                            PrazoTextBox.Select()
                            PrazoTextBox.SelectAll()
                        ElseIf OutrosTextBox.Enabled Then
                            OutrosTextBox.Text = ddFalta
                            OutrosTextBox.Select()
                            OutrosTextBox.SelectAll()
                        ElseIf PixTextBox.Enabled Then
                            PixTextBox.Text = ddFalta
                            PixTextBox.Select()
                            PixTextBox.SelectAll()
                        ElseIf DinheiroTextBox.Enabled Then
                            DinheiroTextBox.Text = ddFalta
                            DinheiroTextBox.Select()
                            DinheiroTextBox.SelectAll()
                        End If
                    End If

                ' TEF has no box of its own here. It starts at Prazo and can reach all seven
                ' boxes, including both card boxes.
                Case MeioPagamento.TEF
                    ddFalta = objAUX.FormatDec(_dFalta, 2, True)

                    If ddFalta > 0 Then
                        If PrazoTextBox.Enabled Then
                            PrazoTextBox.Text = ddFalta
                            PrazoTextBox.Select()
                            PrazoTextBox.SelectAll()
                        ElseIf OutrosTextBox.Enabled Then
                            OutrosTextBox.Text = ddFalta
                            OutrosTextBox.Select()
                            OutrosTextBox.SelectAll()
                        ElseIf PixTextBox.Enabled Then
                            PixTextBox.Text = ddFalta
                            PixTextBox.Select()
                            PixTextBox.SelectAll()
                        ElseIf DinheiroTextBox.Enabled Then
                            DinheiroTextBox.Text = ddFalta
                            DinheiroTextBox.Select()
                            DinheiroTextBox.SelectAll()
                        ElseIf ChequeTextBox.Enabled Then
                            ChequeTextBox.Text = ddFalta
                            ChequeTextBox.Select()
                            ChequeTextBox.SelectAll()
                        ElseIf CartaoTextBox.Enabled Then
                            CartaoTextBox.Text = ddFalta
                            CartaoTextBox.Select()
                            CartaoTextBox.SelectAll()
                        ElseIf CartaoOnTextBox.Enabled Then
                            CartaoOnTextBox.Text = ddFalta
                            CartaoOnTextBox.Select()
                            CartaoOnTextBox.SelectAll()
                        End If
                    End If

                ' For Cartao, CartaoOn is tried first and Cartao itself is never a target.
                Case MeioPagamento.Cartao

                    ddFalta = objAUX.FormatDec(_dFalta, 2, True)

                    If ddFalta > 0 Then
                        If CartaoOnTextBox.Enabled Then
                            CartaoOnTextBox.Text = ddFalta
                            CartaoOnTextBox.Select()
                            CartaoOnTextBox.SelectAll()
                        ElseIf PrazoTextBox.Enabled Then
                            PrazoTextBox.Text = ddFalta
                            PrazoTextBox.Select()
                            PrazoTextBox.SelectAll()
                        ElseIf OutrosTextBox.Enabled Then
                            OutrosTextBox.Text = ddFalta
                            OutrosTextBox.Select()
                            OutrosTextBox.SelectAll()
                        ElseIf PixTextBox.Enabled Then
                            PixTextBox.Text = ddFalta
                            PixTextBox.Select()
                            PixTextBox.SelectAll()
                        ElseIf DinheiroTextBox.Enabled Then
                            DinheiroTextBox.Text = ddFalta
                            DinheiroTextBox.Select()
                            DinheiroTextBox.SelectAll()
                        ElseIf ChequeTextBox.Enabled Then
                            ChequeTextBox.Text = ddFalta
                            ChequeTextBox.Select()
                            ChequeTextBox.SelectAll()
                        End If
                    End If

                Case MeioPagamento.Prazo

                    ddFalta = objAUX.FormatDec(_dFalta, 2, True)

                    If ddFalta > 0 Then
                        If OutrosTextBox.Enabled Then
                            OutrosTextBox.Text = ddFalta
                            OutrosTextBox.Select()
                            OutrosTextBox.SelectAll()
                        ElseIf PixTextBox.Enabled Then
                            PixTextBox.Text = ddFalta
                            PixTextBox.Select()
                            PixTextBox.SelectAll()
                        ElseIf DinheiroTextBox.Enabled Then
                            DinheiroTextBox.Text = ddFalta
                            DinheiroTextBox.Select()
                            DinheiroTextBox.SelectAll()
                        ElseIf ChequeTextBox.Enabled Then
                            ChequeTextBox.Text = ddFalta
                            ChequeTextBox.Select()
                            ChequeTextBox.SelectAll()
                        ElseIf CartaoTextBox.Enabled Then
                            CartaoTextBox.Text = ddFalta
                            CartaoTextBox.Select()
                            CartaoTextBox.SelectAll()
                        ElseIf CartaoOnTextBox.Enabled Then
                            CartaoOnTextBox.Text = ddFalta
                            CartaoOnTextBox.Select()
                            CartaoOnTextBox.SelectAll()
                        End If
                    End If


                Case MeioPagamento.Outros

                    ddFalta = objAUX.FormatDec(_dFalta, 2, True)

                    If ddFalta > 0 Then
                        If PixTextBox.Enabled Then
                            PixTextBox.Text = ddFalta
                            PixTextBox.Select()
                            PixTextBox.SelectAll()
                        ElseIf DinheiroTextBox.Enabled Then
                            DinheiroTextBox.Text = ddFalta
                            DinheiroTextBox.Select()
                            DinheiroTextBox.SelectAll()
                        ElseIf ChequeTextBox.Enabled Then
                            ChequeTextBox.Text = ddFalta
                            ChequeTextBox.Select()
                            ChequeTextBox.SelectAll()
                        ElseIf CartaoTextBox.Enabled Then
                            CartaoTextBox.Text = ddFalta
                            CartaoTextBox.Select()
                            CartaoTextBox.SelectAll()
                        ElseIf CartaoOnTextBox.Enabled Then
                            CartaoOnTextBox.Text = ddFalta
                            CartaoOnTextBox.Select()
                            CartaoOnTextBox.SelectAll()
                        ElseIf PrazoTextBox.Enabled Then
                            PrazoTextBox.Text = ddFalta
                            PrazoTextBox.Select()
                            PrazoTextBox.SelectAll()
                        End If
                    End If

                ' PIX wraps back to the start of the order, so Dinheiro is tried first and Outros
                ' last.
                Case MeioPagamento.PIX
                    ddFalta = objAUX.FormatDec(_dFalta, 2, True)

                    If ddFalta > 0 Then
                        If DinheiroTextBox.Enabled Then
                            DinheiroTextBox.Text = ddFalta
                            DinheiroTextBox.Select()
                            DinheiroTextBox.SelectAll()
                        ElseIf ChequeTextBox.Enabled Then
                            ChequeTextBox.Text = ddFalta
                            ChequeTextBox.Select()
                            ChequeTextBox.SelectAll()
                        ElseIf CartaoTextBox.Enabled Then
                            CartaoTextBox.Text = ddFalta
                            CartaoTextBox.Select()
                            CartaoTextBox.SelectAll()
                        ElseIf CartaoOnTextBox.Enabled Then
                            CartaoOnTextBox.Text = ddFalta
                            CartaoOnTextBox.Select()
                            CartaoOnTextBox.SelectAll()
                        ElseIf PrazoTextBox.Enabled Then
                            PrazoTextBox.Text = ddFalta
                            PrazoTextBox.Select()
                            PrazoTextBox.SelectAll()
                        ElseIf OutrosTextBox.Enabled Then
                            OutrosTextBox.Text = ddFalta
                            OutrosTextBox.Select()
                            OutrosTextBox.SelectAll()
                        End If
                    End If


            End Select

            ' Logged even when nothing was filled.
            _sLog &= "FOCUS PARA O PROXIMO" & vbNewLine
        Catch ex As Exception
            ' Keeps the original exception as inner, like VerificaFocus.
            Throw New Exception("VerificaFocusDown" & vbNewLine & ex.Message, ex)
        End Try
    End Sub

End Class
