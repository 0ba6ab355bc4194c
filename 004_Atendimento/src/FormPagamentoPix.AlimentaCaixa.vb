' Handles clicks on the payment-method fields, decides whether the payment screen may be left, and
' adds payment amounts into cash-register totals. A click maps the clicked control's name to a
' numeric payment type, hands it to AtualizaCampo, then fills the field with the outstanding
' amount _dFalta and selects it. Abandonar only adds checks for operation type 3, where it weighs
' pending TEF transactions and existing payment rows. The three AlimentaCx routines share one
' pattern: each adds a value to the sales, settlement or return bucket of a TB_DADOS_CAIXA for the
' given payment method, taking change off cash or "Outros" depending on the company's FLG_TROCO
' flag.
Imports Auxiliares.Publicas
Imports System.Data.SqlClient
Imports Almevik.ClassEstrutura
Imports Almevik.ClassConstantes

Partial Public Class FormPagamentoPix
    Inherits System.Windows.Forms.Form

#Region "Definição dos Controles"
    Private Sub Campos_Click(sender As Object, e As EventArgs) Handles CartaoTextBox.Click, DinheiroTextBox.Click,
                                                                        ChequeTextBox.Click, PrazoTextBox.Click,
                                                                       OutrosTextBox.Click, CartaoOnTextBox.Click,
                                                                     PixTextBox.Click
        ' Stays -1 when the sender's Name matches none of the cases below, and is passed to
        ' AtualizaCampo as is.
        Dim iTipoPgt As Integer = -1
        Try
            ' Name is read late-bound from the Object sender and upper-cased, so the match ignores
            ' the case of the control names.
            Select Case sender.NAME.ToString.ToUpper
                Case "DINHEIROTEXTBOX"
                    iTipoPgt = 1
                Case "CARTAOONTEXTBOX"
                    iTipoPgt = 6
                Case "CARTAOTEXTBOX"
                    iTipoPgt = 3
                Case "CHEQUETEXTBOX"
                    iTipoPgt = 2
                Case "PRAZOTEXTBOX"
                    iTipoPgt = 4
                Case "OUTROSTEXTBOX"
                    iTipoPgt = 5
                Case "PIXTEXTBOX"
                    iTipoPgt = 12
            End Select

            ' AtualizaCampo runs before the field is overwritten, so the _dFalta written next is
            ' read after it returns.
            AtualizaCampo(sender, iTipoPgt)

            ' Offers the outstanding amount with two decimals; SelectAll means the operator's
            ' typing replaces that suggestion rather than appending to it.
            sender.text = objAUX.FormatDec(CStr(_dFalta), 2, True)
            sender.SelectAll()

        Catch ex As Exception
            ' Errors are only shown to the operator, not rethrown, so the click leaves the form
            ' open.
            MessageBox.Show(Me, ex.Message, "Erro Campos_Click", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    ''' <summary>
    ''' Returns True when leaving is allowed; for any operation type other than 3 it stays True, and
    ''' any exception makes it False.
    ''' </summary>
    Private Function Abandonar() As Boolean
        Dim bAbandona As Boolean = True
        Try
            If _strPgto.iTipoOpe = 3 Then
                ' A non-Nothing TEF return list means card transactions were already made through
                ' TEF for this sale.
                If FormCheckOut._lstTEFRET IsNot Nothing Then
                    ' Under ECF the TEF transactions cannot be undone here, so leaving is refused
                    ' and the operator is pointed to other payment methods or administrative
                    ' functions.
                    If _bEcf = True Then
                        MessageBox.Show(Me, "Não é Possível Desfazer as Transações de TEF em ECF." & Chr(13) & "(Finalize a Venda em Outras Formas de Pagamentos)" & Chr(13) & _
                            "Caso deseje Cancelar a Venda, Utilize Funções Administrativas", "Atenção", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        bAbandona = False
                    Else
                        ' Button2 (No) is the default, so pressing Enter keeps the TEF
                        ' transactions and blocks leaving.
                        If MessageBox.Show(Me, "Existe(m) Transação(ões) de TEF Pendente(s)" & Chr(13) & "Cancelar Transação(ões) ?", "Atenção", _
                                MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button2) = Windows.Forms.DialogResult.Yes Then
                            ' Only when the pending-TEF check for this terminal succeeds is the
                            ' TEF list cleared and leaving allowed; otherwise the form stays open.
                            If Administracao.FuncaoClass.VerTEFPendente(Me, CStr(_drCaixa("COD_TERMINAL")), _drCaixa) Then
                                FormCheckOut._lstTEFRET = Nothing
                            Else
                                bAbandona = False
                            End If
                        Else
                            bAbandona = False
                        End If
                    End If
                ElseIf _dtPagto.Rows.Count > 0 Then
                    InicializaPagto()
                    bAbandona = _bF9
                End If
            End If
        Catch ex As Exception
            bAbandona = False
        End Try

        Return bAbandona
    End Function

    ''' <summary>
    ''' sMeioPgt is compared with CStr of MeioPagamento members, which yields the numeric code as
    ''' text, so a method name would match nothing; unmatched methods add nothing. Values accumulate
    ''' with +=, so repeated calls sum into the same totals.
    ''' </summary>
    Private Sub AlimentaCxDevolucao(ByVal sMeioPgt As String, ByVal dValor As Decimal, ByRef strVlrCaixa As TB_DADOS_CAIXA)
        Try
            Select Case sMeioPgt
                Case CStr(MeioPagamento.Cartao)
                    strVlrCaixa.dVLR_CARTAO_DEVOLUCAO += dValor
                Case CStr(MeioPagamento.Cheque)
                    strVlrCaixa.dVLR_CHEQUE_DEVOLUCAO += dValor
                Case CStr(MeioPagamento.ContaCorrente)
                    strVlrCaixa.dVLR_CORRENTE_DEVOLUCAO += dValor
                Case CStr(MeioPagamento.Convenio)
                    strVlrCaixa.dVLR_CONVENIO_DEVOLUCAO += dValor
                Case CStr(MeioPagamento.Dinheiro)
                    ' Change goes against cash when FLG_TROCO is not "O", e.g. dValor 50 with
                    ' dTroco 8 records 42; with "O" the full 50 is recorded and the change is
                    ' taken off "Outros" instead.
                    If drEmpresa("FLG_TROCO").ToString <> "O" Then
                        strVlrCaixa.dVLR_DINHEIRO_DEVOLUCAO += dValor - _strPgto.dTroco
                    Else
                        strVlrCaixa.dVLR_DINHEIRO_DEVOLUCAO += dValor
                    End If
                Case CStr(MeioPagamento.Outros)
                    If drEmpresa("FLG_TROCO").ToString = "O" Then
                        strVlrCaixa.dVLR_OUTROS_DEVOLUCAO += dValor - _strPgto.dTroco
                    Else
                        strVlrCaixa.dVLR_OUTROS_DEVOLUCAO += dValor
                    End If
                ' Prazo and Crediario both land in the client bucket.
                Case CStr(MeioPagamento.Prazo), CStr(MeioPagamento.Crediario)
                    strVlrCaixa.dVLR_CLIENTE_DEVOLUCAO += dValor
                Case CStr(MeioPagamento.TEF)
                    strVlrCaixa.dVLR_CARTAOON_DEVOLUCAO += dValor
                Case CStr(MeioPagamento.PIX)
                    strVlrCaixa.dVLR_PIX_DEVOLUCAO += dValor
            End Select
        Catch ex As Exception
            ' The caller receives the failure with this routine's name prefixed to the original
            ' message.
            Throw New Exception("Erro AlimentaCxDevolucao" & vbCrLf & ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Same routing and change rules as AlimentaCxDevolucao, but into the _ENTRADA totals.
    ''' </summary>
    Private Sub AlimentaCxQuitacao(ByVal sMeioPgt As String, ByVal dValor As Decimal, ByRef strVlrCaixa As TB_DADOS_CAIXA)
        Try
            Select Case sMeioPgt
                Case CStr(MeioPagamento.Cartao)
                    strVlrCaixa.dVLR_CARTAO_ENTRADA += dValor
                Case CStr(MeioPagamento.Cheque)
                    strVlrCaixa.dVLR_CHEQUE_ENTRADA += dValor
                Case CStr(MeioPagamento.ContaCorrente)
                    strVlrCaixa.dVLR_CORRENTE_ENTRADA += dValor
                Case CStr(MeioPagamento.Convenio)
                    strVlrCaixa.dVLR_CONVENIO_ENTRADA += dValor
                Case CStr(MeioPagamento.Dinheiro)
                    If drEmpresa("FLG_TROCO").ToString <> "O" Then
                        strVlrCaixa.dVLR_DINHEIRO_ENTRADA += dValor - _strPgto.dTroco
                    Else
                        strVlrCaixa.dVLR_DINHEIRO_ENTRADA += dValor
                    End If
                Case CStr(MeioPagamento.Outros)
                    ' Only under FLG_TROCO "O" is the change subtracted here, the reverse of the
                    ' cash case above.
                    If drEmpresa("FLG_TROCO").ToString = "O" Then
                        strVlrCaixa.dVLR_OUTROS_ENTRADA += dValor - _strPgto.dTroco
                    Else
                        strVlrCaixa.dVLR_OUTROS_ENTRADA += dValor
                    End If
                Case CStr(MeioPagamento.Prazo), CStr(MeioPagamento.Crediario)
                    strVlrCaixa.dVLR_CLIENTE_ENTRADA += dValor
                Case CStr(MeioPagamento.TEF)
                    strVlrCaixa.dVLR_CARTAOON_ENTRADA += dValor
                Case CStr(MeioPagamento.PIX)
                    strVlrCaixa.dVLR_PIX_ENTRADA += dValor
            End Select
        Catch ex As Exception
            Throw New Exception("Erro AlimentaCxQuitacao" & vbCrLf & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Same routing and change rules, but into the _VENDAS totals.
    ''' </summary>
    Private Sub AlimentaCxVenda(ByVal sMeioPgt As String, ByVal dValor As Decimal, ByRef strVlrCaixa As TB_DADOS_CAIXA)
        Try
            Select Case sMeioPgt
                Case CStr(MeioPagamento.Cartao)
                    strVlrCaixa.dVLR_CARTAO_VENDAS += dValor
                Case CStr(MeioPagamento.Cheque)
                    strVlrCaixa.dVLR_CHEQUE_VENDAS += dValor
                Case CStr(MeioPagamento.ContaCorrente)
                    strVlrCaixa.dVLR_CORRENTE_VENDAS += dValor
                Case CStr(MeioPagamento.Convenio)
                    strVlrCaixa.dVLR_CONVENIO_VENDAS += dValor
                Case CStr(MeioPagamento.Dinheiro)
                    If drEmpresa("FLG_TROCO").ToString <> "O" Then
                        strVlrCaixa.dVLR_DINHEIRO_VENDAS += dValor - _strPgto.dTroco
                    Else
                        strVlrCaixa.dVLR_DINHEIRO_VENDAS += dValor
                    End If
                Case CStr(MeioPagamento.Outros)
                    ' As with cash, dTroco is subtracted under exactly one FLG_TROCO setting, so
                    ' across the cash and "Outros" totals the change is deducted once.
                    If drEmpresa("FLG_TROCO").ToString = "O" Then
                        strVlrCaixa.dVLR_OUTROS_VENDAS += dValor - _strPgto.dTroco
                    Else
                        strVlrCaixa.dVLR_OUTROS_VENDAS += dValor
                    End If
                Case CStr(MeioPagamento.Prazo), CStr(MeioPagamento.Crediario)
                    strVlrCaixa.dVLR_CLIENTE_VENDAS += dValor
                Case CStr(MeioPagamento.TEF)
                    strVlrCaixa.dVLR_CARTAOON_VENDAS += dValor
                Case CStr(MeioPagamento.PIX)
                    strVlrCaixa.dVLR_PIX_VENDAS += dValor
            End Select
        Catch ex As Exception
            Throw New Exception("Erro AlimentaCxVenda" & vbCrLf & ex.Message)
        End Try
    End Sub

#End Region

End Class
