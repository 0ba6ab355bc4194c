' Builds SQL Server command text as strings for the end of a quote or sale and its financial side
' effects. It covers updating the quote header, marking or settling financial titles, adding
' amounts to a user's cash register totals, and checking whether a client or manufacturer code
' exists. Every method is Shared, touches no database and keeps no state; callers execute the
' returned text. String values are embedded as quoted literals with apostrophes doubled. Decimal
' values have a comma replaced by a dot so the SQL sees a dot decimal separator.
' UpdateOrcamentoFinaliza leaves three named parameters that the executing command must bind.
Partial Public Class ComandoClass

    Public Shared Function UpdateOrcamentoFinaliza(ByVal strOrc As Almevik.ClassEstrutura.TB_ORCAMENTOS) As String
        Try

            ' Same pattern for every string field below: Nothing or empty becomes the bare keyword
            ' NULL, and anything else is wrapped in apostrophes with inner apostrophes doubled.
            ' For example, a'b becomes 'a''b' and an empty string becomes NULL, not ''.
            If strOrc.sCOD_ATENDENTE Is Nothing OrElse strOrc.sCOD_ATENDENTE = String.Empty Then
                strOrc.sCOD_ATENDENTE = "NULL"
            Else
                strOrc.sCOD_ATENDENTE = "'" & Replace(strOrc.sCOD_ATENDENTE, "'", "''") & "'"
            End If

            If strOrc.sCOD_CLIENTE Is Nothing OrElse strOrc.sCOD_CLIENTE = String.Empty Then
                strOrc.sCOD_CLIENTE = "NULL"
            Else
                strOrc.sCOD_CLIENTE = "'" & Replace(strOrc.sCOD_CLIENTE, "'", "''") & "'"
            End If

            If strOrc.sCOD_DEPENDENTE Is Nothing OrElse strOrc.sCOD_DEPENDENTE = String.Empty Then
                strOrc.sCOD_DEPENDENTE = "NULL"
            Else
                strOrc.sCOD_DEPENDENTE = "'" & Replace(strOrc.sCOD_DEPENDENTE, "'", "''") & "'"
            End If

            If strOrc.sCOD_ENTREGADOR Is Nothing OrElse strOrc.sCOD_ENTREGADOR = String.Empty Then
                strOrc.sCOD_ENTREGADOR = "NULL"
            Else
                strOrc.sCOD_ENTREGADOR = "'" & Replace(strOrc.sCOD_ENTREGADOR, "'", "''") & "'"
            End If

            If strOrc.sCOD_PBM Is Nothing OrElse strOrc.sCOD_PBM = String.Empty Then
                strOrc.sCOD_PBM = "NULL"
            Else
                strOrc.sCOD_PBM = "'" & Replace(strOrc.sCOD_PBM, "'", "''") & "'"
            End If

            If strOrc.sCOD_TERMINAL Is Nothing OrElse strOrc.sCOD_TERMINAL = String.Empty Then
                strOrc.sCOD_TERMINAL = "NULL"
            Else
                strOrc.sCOD_TERMINAL = "'" & Replace(strOrc.sCOD_TERMINAL, "'", "''") & "'"
            End If

            If strOrc.sCOD_TIPO_DESCONTO Is Nothing OrElse strOrc.sCOD_TIPO_DESCONTO = String.Empty Then
                strOrc.sCOD_TIPO_DESCONTO = "NULL"
            Else
                strOrc.sCOD_TIPO_DESCONTO = "'" & Replace(strOrc.sCOD_TIPO_DESCONTO, "'", "''") & "'"
            End If

            If strOrc.sDSC_ARQUIVO Is Nothing OrElse strOrc.sDSC_ARQUIVO = String.Empty Then
                strOrc.sDSC_ARQUIVO = "NULL"
            Else
                strOrc.sDSC_ARQUIVO = "'" & Replace(strOrc.sDSC_ARQUIVO, "'", "''") & "'"
            End If

            If strOrc.sSTS_ORCAMENTO Is Nothing OrElse strOrc.sSTS_ORCAMENTO = String.Empty Then
                strOrc.sSTS_ORCAMENTO = "NULL"
            Else
                strOrc.sSTS_ORCAMENTO = "'" & Replace(strOrc.sSTS_ORCAMENTO, "'", "''") & "'"
            End If

            If strOrc.sTIP_PAGAMENTO Is Nothing OrElse strOrc.sTIP_PAGAMENTO = String.Empty Then
                strOrc.sTIP_PAGAMENTO = "NULL"
            Else
                strOrc.sTIP_PAGAMENTO = "'" & Replace(strOrc.sTIP_PAGAMENTO, "'", "''") & "'"
            End If

            ' The sale date and time is passed through as quoted text without reformatting, so SQL
            ' Server must be able to convert whatever text the caller supplies.
            If strOrc.sDTA_HRA_VENDA Is Nothing OrElse strOrc.sDTA_HRA_VENDA = String.Empty Then
                strOrc.sDTA_HRA_VENDA = "NULL"
            Else
                strOrc.sDTA_HRA_VENDA = "'" & Replace(strOrc.sDTA_HRA_VENDA, "'", "''") & "'"
            End If

            If strOrc.sDSC_OBSERVACAO Is Nothing OrElse strOrc.sDSC_OBSERVACAO = String.Empty Then
                strOrc.sDSC_OBSERVACAO = "NULL"
            Else
                strOrc.sDSC_OBSERVACAO = "'" & Replace(strOrc.sDSC_OBSERVACAO, "'", "''") & "'"
            End If

            If strOrc.sNRO_AUTORIZACAO Is Nothing OrElse strOrc.sNRO_AUTORIZACAO = String.Empty Then
                strOrc.sNRO_AUTORIZACAO = "NULL"
            Else
                strOrc.sNRO_AUTORIZACAO = "'" & Replace(strOrc.sNRO_AUTORIZACAO, "'", "''") & "'"
            End If

            If strOrc.sNRO_CARTAO Is Nothing OrElse strOrc.sNRO_CARTAO = String.Empty Then
                strOrc.sNRO_CARTAO = "NULL"
            Else
                strOrc.sNRO_CARTAO = "'" & Replace(strOrc.sNRO_CARTAO, "'", "''") & "'"
            End If

            ' The flag fields are quoted like the codes, so a one-character flag such as S is
            ' written as 'S', and a missing flag is written as NULL.
            If strOrc.sFLG_EXPEDICAO Is Nothing OrElse strOrc.sFLG_EXPEDICAO = String.Empty Then
                strOrc.sFLG_EXPEDICAO = "NULL"
            Else
                strOrc.sFLG_EXPEDICAO = "'" & Replace(strOrc.sFLG_EXPEDICAO, "'", "''") & "'"
            End If

            If strOrc.sFLG_TIPO_ACRESCIMO Is Nothing OrElse strOrc.sFLG_TIPO_ACRESCIMO = String.Empty Then
                strOrc.sFLG_TIPO_ACRESCIMO = "NULL"
            Else
                strOrc.sFLG_TIPO_ACRESCIMO = "'" & Replace(strOrc.sFLG_TIPO_ACRESCIMO, "'", "''") & "'"
            End If

            If strOrc.sCOD_TIPO_FRETE Is Nothing OrElse strOrc.sCOD_TIPO_FRETE = String.Empty Then
                strOrc.sCOD_TIPO_FRETE = "NULL"
            Else
                strOrc.sCOD_TIPO_FRETE = "'" & Replace(strOrc.sCOD_TIPO_FRETE, "'", "''") & "'"
            End If

            If strOrc.sFLG_USO Is Nothing OrElse strOrc.sFLG_USO = String.Empty Then
                strOrc.sFLG_USO = "NULL"
            Else
                strOrc.sFLG_USO = "'" & Replace(strOrc.sFLG_USO, "'", "''") & "'"
            End If

            If strOrc.sCOD_USO Is Nothing OrElse strOrc.sCOD_USO = String.Empty Then
                strOrc.sCOD_USO = "NULL"
            Else
                strOrc.sCOD_USO = "'" & Replace(strOrc.sCOD_USO, "'", "''") & "'"
            End If

            ' Decimal fields go through ToString and then a comma-to-dot replace, so 12,5 under a
            ' comma-decimal culture is written as 12.5. The integer day counts are concatenated
            ' bare. DTA_ULT_ALTERACAO is always set by the server with GETDATE(). The
            ' FLG_TIPO_SERVICO column receives the value of sFLG_TIPO_ACRESCIMO.
            Return "   UPDATE TB_ORCAMENTOS SET" & vbCrLf & _
                   "        COD_ATENDENTE =" & strOrc.sCOD_ATENDENTE & "," & vbCrLf & _
                   "        COD_CLIENTE=" & strOrc.sCOD_CLIENTE & "," & vbCrLf & _
                   "        COD_DEPENDENTE=" & strOrc.sCOD_DEPENDENTE & "," & vbCrLf & _
                   "        COD_ENTREGADOR=" & strOrc.sCOD_ENTREGADOR & "," & vbCrLf & _
                   "        COD_TERMINAL=" & strOrc.sCOD_TERMINAL & "," & vbCrLf & _
                   "        PER_DESCONTO=" & strOrc.dPER_DESCONTO.ToString.Replace(",", ".") & "," & vbCrLf & _
                   "        PER_SERVICO=" & strOrc.dPER_SERVICO.ToString.Replace(",", ".") & "," & vbCrLf & _
                   "        VLR_SERVICO=" & strOrc.dVLR_SERVICO.ToString.Replace(",", ".") & "," & vbCrLf & _
                   "        VLR_FRETE=" & strOrc.dVLR_FRETE.ToString.Replace(",", ".") & "," & vbCrLf & _
                   "        VLR_ORCAMENTO =" & strOrc.dVLR_ORCAMENTO.ToString.Replace(",", ".") & "," & vbCrLf & _
                   "        VLR_TROCA=" & strOrc.dVLR_TROCA.ToString.Replace(",", ".") & "," & vbCrLf & _
                   "        VLR_TROCO=" & strOrc.dVLR_TROCO.ToString.Replace(",", ".") & "," & vbCrLf & _
                   "        STS_ORCAMENTO =" & strOrc.sSTS_ORCAMENTO & "," & vbCrLf & _
                   "        TIP_PAGAMENTO=" & strOrc.sTIP_PAGAMENTO & "," & vbCrLf & _
                   "        DTA_ULT_ALTERACAO=  GETDATE()," & vbCrLf & _
                   "        COD_TIPO_DESCONTO=" & strOrc.sCOD_TIPO_DESCONTO & "," & vbCrLf & _
                   "        DSC_ARQUIVO=" & strOrc.sDSC_ARQUIVO & "," & vbCrLf & _
                   "        COD_PBM=" & strOrc.sCOD_PBM & "," & vbCrLf & _
                   "        NRO_AUTORIZACAO=" & strOrc.sNRO_AUTORIZACAO & "," & vbCrLf & _
                   "        NRO_CARTAO=" & strOrc.sNRO_CARTAO & "," & vbCrLf & _
                   "        DSC_OBSERVACAO=" & strOrc.sDSC_OBSERVACAO & "," & vbCrLf & _
                   "        FLG_EXPEDICAO =" & strOrc.sFLG_EXPEDICAO & "," & vbCrLf & _
                   "        FLG_TIPO_SERVICO =" & strOrc.sFLG_TIPO_ACRESCIMO & "," & vbCrLf & _
                   "        COD_TIPO_FRETE = " & strOrc.sCOD_TIPO_FRETE & "," & vbCrLf & _
                   "        NRO_DIAS_PRAZO = " & strOrc.iNRO_DIAS_PRAZO & "," & vbCrLf & _
                   "        NRO_DIAS_ENTREGA = " & strOrc.iNRO_DIAS_ENTREGA & "," & vbCrLf & _
                   "        FLG_USO = " & strOrc.sFLG_USO & "," & vbCrLf & _
                   "        COD_USO = " & strOrc.sCOD_USO & vbCrLf & _
                   "        WHERE " & vbCrLf & _
                   "        NRO_ORCAMENTO=@NROORCAMENTO AND " & vbCrLf & _
                   "        DTA_ORCAMENTO=@DTAORCAMENTO AND " & vbCrLf & _
                   "        COD_LOJA=@CODLOJA " & vbCrLf

        Catch ex As Exception
            ' Any exception while building the text yields an empty string instead of propagating,
            ' so callers must treat an empty result as failure before executing.
            Return String.Empty
        End Try

    End Function

    ''' <summary>
    ''' Returns a T-SQL batch that sets FLG_BOLETO on one financial title, but only when a title
    ''' matches the number, due date and exact value, with FLG_TITULO_FINANCEIRO 'C' and
    ''' STS_TITULO_FINANCEIRO 'A'. No Try block is used, so errors reach the caller.
    ''' </summary>
    Public Shared Function UpdateTituloBol(ByVal sNroTit As String, ByVal sDtVenc As String, ByVal dVlrTit As Decimal, ByVal sBoleto As String) As String
        ' The IF EXISTS guard repeats the same five conditions used by the UPDATE's WHERE. A title
        ' whose status is not 'A', or whose value differs even by a cent, leaves the batch as a
        ' no-op. sDtVenc is inserted as quoted text, so its format must be one SQL Server can
        ' compare with DTA_VENCIMENTO.
        Dim Cmd As String = " IF EXISTS (SELECT NRO_TITULO_FINANCEIRO FROM TB_TITULO_FINANCEIRO " & _
                            "WHERE  " & _
                            "FLG_TITULO_FINANCEIRO = 'C' AND  " & _
                            "NRO_TITULO_FINANCEIRO = '" & Replace(sNroTit, "'", "''") & "' AND  " & _
                            "DTA_VENCIMENTO = '" & Replace(sDtVenc, "'", "''") & "' AND  " & _
                            "STS_TITULO_FINANCEIRO = 'A' AND  " & _
                            "VLR_TITULO = " & dVlrTit.ToString.Replace(",", ".") & ") " & vbCrLf & _
                            " BEGIN " & vbCrLf

        ' The UPDATE is placed inside BEGIN … END, so it runs only when the guard finds a row. The
        ' decimal value uses the same comma-to-dot conversion as the guard, so 150,00 becomes
        ' 150.00 in both places.
        Cmd += " UPDATE TB_TITULO_FINANCEIRO SET " & vbCrLf & _
               " FLG_BOLETO = '" & Replace(sBoleto, "'", "''") & "' " & vbCrLf & _
               " WHERE " & vbCrLf & _
               " FLG_TITULO_FINANCEIRO = 'C' AND " & vbCrLf & _
               " NRO_TITULO_FINANCEIRO = '" & Replace(sNroTit, "'", "''") & "' AND " & vbCrLf & _
               " DTA_VENCIMENTO = '" & Replace(sDtVenc, "'", "''") & "' AND " & vbCrLf & _
               " STS_TITULO_FINANCEIRO = 'A' AND " & vbCrLf & _
               " VLR_TITULO = " & dVlrTit.ToString.Replace(",", ".") & " " & vbCrLf
        ' END closes the block opened after the IF. A maintainer who adds statements must keep
        ' them between BEGIN and this END if they should stay conditional.
        Cmd += " END " & vbCrLf

        Return Cmd
    End Function

    ''' <summary>
    ''' Builds an UPDATE that records a title's payment date, status and observation. The title is
    ''' identified by number, related code, store, title date and current installment. Unlike
    ''' UpdateOrcamentoFinaliza, no field is turned into NULL, and every string value is always
    ''' emitted quoted.
    ''' </summary>
    Public Shared Function UpdateTituloFinanceiro(ByVal strTitulo As Almevik.ClassEstrutura.TB_TITULO_FINANCEIRO) As String
        Try
            ' NRO_PARCELA_ATUAL is an integer, but it is wrapped in apostrophes, so installment 3
            ' is written as '3' and converted by SQL Server during the comparison. The date fields
            ' are quoted text as supplied.
            Return "UPDATE TB_TITULO_FINANCEIRO SET" & vbCrLf & _
                   " DTA_PAGAMENTO='" & Replace(strTitulo.sDTA_PAGAMENTO, "'", "''") & "'," & vbCrLf & _
                   " STS_TITULO_FINANCEIRO='" & Replace(strTitulo.sSTS_TITULO_FINANCEIRO, "'", "''") & "'," & vbCrLf & _
                   " DSC_OBSERVACAO='" & Replace(strTitulo.sDSC_OBSERVACAO, "'", "''") & "' " & vbCrLf & _
                   " WHERE NRO_TITULO_FINANCEIRO='" & Replace(strTitulo.sNRO_TITULO_FINANCEIRO, "'", "''") & "' AND" & vbCrLf & _
                   "    COD_RELACIONADO='" & Replace(strTitulo.sCOD_RELACIONADO, "'", "''") & "' AND" & vbCrLf & _
                   "    COD_LOJA='" & Replace(strTitulo.sCOD_LOJA, "'", "''") & "' AND " & vbCrLf & _
                   "    DTA_TITULO_FINANCEIRO='" & Replace(strTitulo.sDTA_TITULO_FINANCEIRO, "'", "''") & "' AND" & vbCrLf & _
                   "    NRO_PARCELA_ATUAL='" & strTitulo.iNRO_PARCELA_ATUAL & "'" & vbCrLf

        Catch ex As Exception
            ' As in UpdateOrcamentoFinaliza, a failure returns an empty string, which the caller
            ' has to check for.
            Return String.Empty
        End Try

    End Function

    ''' <summary>
    ''' Adds one movement to the running totals of a cash register row, chosen by store and system
    ''' user. sTipo picks the column group: V for sales, D for returns, E and Q for entries, S for
    ''' withdrawals. Each column is incremented relative to its current value rather than
    ''' overwritten, so executing the same text twice counts the movement twice.
    ''' </summary>
    Public Shared Function UpdateVlrCaixa(ByVal strVlrCaixa As Almevik.ClassEstrutura.TB_DADOS_CAIXA, ByVal sTipo As String) As String
        Try

            ' Store and user codes get the same NULL-or-quoted treatment as the quote fields.
            ' Because they end up in COD_LOJA=NULL in the WHERE, under the default ANSI_NULLS
            ' setting an empty code matches no row and nothing is updated.
            If strVlrCaixa.sCOD_LOJA Is Nothing OrElse strVlrCaixa.sCOD_LOJA = String.Empty Then
                strVlrCaixa.sCOD_LOJA = "NULL"
            Else
                strVlrCaixa.sCOD_LOJA = "'" & Replace(strVlrCaixa.sCOD_LOJA, "'", "''") & "'"
            End If

            If strVlrCaixa.sCOD_USUARIO_SISTEMA Is Nothing OrElse strVlrCaixa.sCOD_USUARIO_SISTEMA = String.Empty Then
                strVlrCaixa.sCOD_USUARIO_SISTEMA = "NULL"
            Else
                strVlrCaixa.sCOD_USUARIO_SISTEMA = "'" & Replace(strVlrCaixa.sCOD_USUARIO_SISTEMA, "'", "''") & "'"
            End If

            ' Every variant starts by stamping DTA_ULT_ALTERACAO with the server time. The
            ' type-specific SET items are then appended after that item's trailing comma.
            Dim sCmd As String = "     UPDATE TB_DADOS_CAIXA SET" & vbCrLf & _
                                 "           DTA_ULT_ALTERACAO=GETDATE(), " & vbCrLf

            ' The comparison is on the exact uppercase letter, because Select Case on strings
            ' follows the file's Option Compare setting, which is Binary by default.
            Select Case sTipo
                ' Sales add to each payment-method column and add dVLR_SALDO to the balance. Only
                ' the PIX column is wrapped in ISNULL(…,0), so a NULL PIX total starts from zero,
                ' while a NULL in the other columns stays NULL after the addition.
                Case "V"
                    sCmd += "           VLR_DINHEIRO_VENDAS= VLR_DINHEIRO_VENDAS +" & strVlrCaixa.dVLR_DINHEIRO_VENDAS.ToString.Replace(",", ".") & ", " & vbCrLf & _
                            "           VLR_CHEQUE_VENDAS=VLR_CHEQUE_VENDAS+ " & strVlrCaixa.dVLR_CHEQUE_VENDAS.ToString.Replace(",", ".") & ", " & vbCrLf & _
                            "           VLR_CARTAO_VENDAS=VLR_CARTAO_VENDAS+" & strVlrCaixa.dVLR_CARTAO_VENDAS.ToString.Replace(",", ".") & ", " & vbCrLf & _
                            "           VLR_CARTAOON_VENDAS=VLR_CARTAOON_VENDAS+" & strVlrCaixa.dVLR_CARTAOON_VENDAS.ToString.Replace(",", ".") & ", " & vbCrLf & _
                            "           VLR_CONVENIO_VENDAS=VLR_CONVENIO_VENDAS+" & strVlrCaixa.dVLR_CONVENIO_VENDAS.ToString.Replace(",", ".") & ", " & vbCrLf & _
                            "           VLR_CORRENTE_VENDAS= VLR_CORRENTE_VENDAS + " & strVlrCaixa.dVLR_CORRENTE_VENDAS.ToString.Replace(",", ".") & ", " & vbCrLf & _
                            "           VLR_CLIENTE_VENDAS= VLR_CLIENTE_VENDAS+" & strVlrCaixa.dVLR_CLIENTE_VENDAS.ToString.Replace(",", ".") & ", " & vbCrLf & _
                            "           VLR_OUTROS_VENDAS=VLR_OUTROS_VENDAS+" & strVlrCaixa.dVLR_OUTROS_VENDAS.ToString.Replace(",", ".") & ", " & vbCrLf & _
                            "           VLR_PIX_VENDAS=ISNULL(VLR_PIX_VENDAS,0) +" & strVlrCaixa.dVLR_PIX_VENDAS.ToString.Replace(",", ".") & ", " & vbCrLf & _
                            "           VLR_SALDO= VLR_SALDO +" & strVlrCaixa.dVLR_SALDO.ToString.Replace(",", ".") & vbCrLf
                ' Returns add to the *_DEVOLUCAO columns but subtract dVLR_SALDO from the balance.
                ' For example, with dVLR_SALDO 15,5 the line becomes VLR_SALDO= VLR_SALDO -15.5,
                ' so the caller passes a positive amount.
                Case "D"
                    sCmd += "           VLR_DINHEIRO_DEVOLUCAO=VLR_DINHEIRO_DEVOLUCAO +" & strVlrCaixa.dVLR_DINHEIRO_DEVOLUCAO.ToString.Replace(",", ".") & ", " & vbCrLf & _
                            "           VLR_CHEQUE_DEVOLUCAO= VLR_CHEQUE_DEVOLUCAO +" & strVlrCaixa.dVLR_CHEQUE_DEVOLUCAO.ToString.Replace(",", ".") & ", " & vbCrLf & _
                            "           VLR_CARTAO_DEVOLUCAO=VLR_CARTAO_DEVOLUCAO +" & strVlrCaixa.dVLR_CARTAO_DEVOLUCAO.ToString.Replace(",", ".") & ", " & vbCrLf & _
                            "           VLR_CARTAOON_DEVOLUCAO=VLR_CARTAOON_DEVOLUCAO+" & strVlrCaixa.dVLR_CARTAOON_DEVOLUCAO.ToString.Replace(",", ".") & ", " & vbCrLf & _
                            "           VLR_CONVENIO_DEVOLUCAO= VLR_CONVENIO_DEVOLUCAO+" & strVlrCaixa.dVLR_CONVENIO_DEVOLUCAO.ToString.Replace(",", ".") & ", " & vbCrLf & _
                            "           VLR_CORRENTE_DEVOLUCAO=VLR_CORRENTE_DEVOLUCAO +" & strVlrCaixa.dVLR_CORRENTE_DEVOLUCAO.ToString.Replace(",", ".") & ", " & vbCrLf & _
                            "           VLR_CLIENTE_DEVOLUCAO=VLR_CLIENTE_DEVOLUCAO+" & strVlrCaixa.dVLR_CLIENTE_DEVOLUCAO.ToString.Replace(",", ".") & ", " & vbCrLf & _
                            "           VLR_OUTROS_DEVOLUCAO= VLR_OUTROS_DEVOLUCAO+" & strVlrCaixa.dVLR_OUTROS_DEVOLUCAO.ToString.Replace(",", ".") & ", " & vbCrLf & _
                            "           VLR_PIX_DEVOLUCAO=ISNULL(VLR_PIX_DEVOLUCAO,0) +" & strVlrCaixa.dVLR_PIX_DEVOLUCAO.ToString.Replace(",", ".") & ", " & vbCrLf & _
                            "           VLR_SALDO= VLR_SALDO -" & strVlrCaixa.dVLR_SALDO.ToString.Replace(",", ".") & vbCrLf
                ' Entries add to the *_ENTRADA columns and raise the balance by dVLR_SALDO, just
                ' as sales do.
                Case "E"
                    sCmd += "          VLR_DINHEIRO_ENTRADA= VLR_DINHEIRO_ENTRADA +" & strVlrCaixa.dVLR_DINHEIRO_ENTRADA.ToString.Replace(",", ".") & ", " & vbCrLf & _
                            "          VLR_CHEQUE_ENTRADA=VLR_CHEQUE_ENTRADA + " & strVlrCaixa.dVLR_CHEQUE_ENTRADA.ToString.Replace(",", ".") & ", " & vbCrLf & _
                            "          VLR_CARTAO_ENTRADA=VLR_CARTAO_ENTRADA + " & strVlrCaixa.dVLR_CARTAO_ENTRADA.ToString.Replace(",", ".") & ", " & vbCrLf & _
                            "          VLR_CARTAOON_ENTRADA=VLR_CARTAOON_ENTRADA +" & strVlrCaixa.dVLR_CARTAOON_ENTRADA.ToString.Replace(",", ".") & ", " & vbCrLf & _
                            "          VLR_CONVENIO_ENTRADA=VLR_CONVENIO_ENTRADA +" & strVlrCaixa.dVLR_CONVENIO_ENTRADA.ToString.Replace(",", ".") & ", " & vbCrLf & _
                            "          VLR_CLIENTE_ENTRADA=VLR_CLIENTE_ENTRADA +" & strVlrCaixa.dVLR_CLIENTE_ENTRADA.ToString.Replace(",", ".") & ", " & vbCrLf & _
                            "          VLR_CORRENTE_ENTRADA= VLR_CORRENTE_ENTRADA + " & strVlrCaixa.dVLR_CORRENTE_ENTRADA.ToString.Replace(",", ".") & ", " & vbCrLf & _
                            "          VLR_OUTROS_ENTRADA=VLR_OUTROS_ENTRADA +" & strVlrCaixa.dVLR_OUTROS_ENTRADA.ToString.Replace(",", ".") & ", " & vbCrLf & _
                            "          VLR_PIX_ENTRADA=ISNULL(VLR_PIX_ENTRADA,0) +" & strVlrCaixa.dVLR_PIX_ENTRADA.ToString.Replace(",", ".") & ", " & vbCrLf & _
                            "          VLR_SALDO= VLR_SALDO +" & strVlrCaixa.dVLR_SALDO.ToString.Replace(",", ".") & vbCrLf
                ' Q produces exactly the same SET text as E, so both letters post to the entry
                ' columns and raise the balance.
                Case "Q"
                    sCmd += "          VLR_DINHEIRO_ENTRADA= VLR_DINHEIRO_ENTRADA +" & strVlrCaixa.dVLR_DINHEIRO_ENTRADA.ToString.Replace(",", ".") & ", " & vbCrLf & _
                            "          VLR_CHEQUE_ENTRADA=VLR_CHEQUE_ENTRADA + " & strVlrCaixa.dVLR_CHEQUE_ENTRADA.ToString.Replace(",", ".") & ", " & vbCrLf & _
                            "          VLR_CARTAO_ENTRADA=VLR_CARTAO_ENTRADA + " & strVlrCaixa.dVLR_CARTAO_ENTRADA.ToString.Replace(",", ".") & ", " & vbCrLf & _
                            "          VLR_CARTAOON_ENTRADA=VLR_CARTAOON_ENTRADA +" & strVlrCaixa.dVLR_CARTAOON_ENTRADA.ToString.Replace(",", ".") & ", " & vbCrLf & _
                            "          VLR_CONVENIO_ENTRADA=VLR_CONVENIO_ENTRADA +" & strVlrCaixa.dVLR_CONVENIO_ENTRADA.ToString.Replace(",", ".") & ", " & vbCrLf & _
                            "          VLR_CLIENTE_ENTRADA=VLR_CLIENTE_ENTRADA +" & strVlrCaixa.dVLR_CLIENTE_ENTRADA.ToString.Replace(",", ".") & ", " & vbCrLf & _
                            "          VLR_CORRENTE_ENTRADA= VLR_CORRENTE_ENTRADA + " & strVlrCaixa.dVLR_CORRENTE_ENTRADA.ToString.Replace(",", ".") & ", " & vbCrLf & _
                            "          VLR_OUTROS_ENTRADA=VLR_OUTROS_ENTRADA +" & strVlrCaixa.dVLR_OUTROS_ENTRADA.ToString.Replace(",", ".") & ", " & vbCrLf & _
                            "          VLR_PIX_ENTRADA=ISNULL(VLR_PIX_ENTRADA,0) +" & strVlrCaixa.dVLR_PIX_ENTRADA.ToString.Replace(",", ".") & ", " & vbCrLf & _
                            "          VLR_SALDO= VLR_SALDO +" & strVlrCaixa.dVLR_SALDO.ToString.Replace(",", ".") & vbCrLf
                ' Withdrawals add to the *_SAIDA columns and lower the balance. As with D, a
                ' positive dVLR_SALDO decreases VLR_SALDO.
                Case "S"
                    sCmd += "          VLR_DINHEIRO_SAIDA= VLR_DINHEIRO_SAIDA +" & strVlrCaixa.dVLR_DINHEIRO_SAIDA.ToString.Replace(",", ".") & ", " & vbCrLf & _
                            "          VLR_CHEQUE_SAIDA=VLR_CHEQUE_SAIDA + " & strVlrCaixa.dVLR_CHEQUE_SAIDA.ToString.Replace(",", ".") & ", " & vbCrLf & _
                            "          VLR_CARTAO_SAIDA=VLR_CARTAO_SAIDA + " & strVlrCaixa.dVLR_CARTAO_SAIDA.ToString.Replace(",", ".") & ", " & vbCrLf & _
                            "          VLR_CARTAOON_SAIDA=VLR_CARTAOON_SAIDA +" & strVlrCaixa.dVLR_CARTAOON_SAIDA.ToString.Replace(",", ".") & ", " & vbCrLf & _
                            "          VLR_CONVENIO_SAIDA=VLR_CONVENIO_SAIDA +" & strVlrCaixa.dVLR_CONVENIO_SAIDA.ToString.Replace(",", ".") & ", " & vbCrLf & _
                            "          VLR_CLIENTE_SAIDA=VLR_CLIENTE_SAIDA +" & strVlrCaixa.dVLR_CLIENTE_SAIDA.ToString.Replace(",", ".") & ", " & vbCrLf & _
                            "          VLR_CORRENTE_SAIDA= VLR_CORRENTE_SAIDA + " & strVlrCaixa.dVLR_CORRENTE_SAIDA.ToString.Replace(",", ".") & ", " & vbCrLf & _
                            "          VLR_OUTROS_SAIDA=VLR_OUTROS_SAIDA +" & strVlrCaixa.dVLR_OUTROS_SAIDA.ToString.Replace(",", ".") & ", " & vbCrLf & _
                            "          VLR_PIX_SAIDA=ISNULL(VLR_PIX_SAIDA,0) +" & strVlrCaixa.dVLR_PIX_SAIDA.ToString.Replace(",", ".") & ", " & vbCrLf & _
                            "           VLR_SALDO= VLR_SALDO -" & strVlrCaixa.dVLR_SALDO.ToString.Replace(",", ".") & vbCrLf
            End Select

            ' The WHERE uses the literals prepared at the top of the method, so the row is chosen
            ' by store plus user, with no date or session condition.
            sCmd += "        WHERE COD_LOJA=" & strVlrCaixa.sCOD_LOJA & " AND COD_USUARIO_SISTEMA=" & strVlrCaixa.sCOD_USUARIO_SISTEMA & vbCrLf

            Return sCmd
        Catch ex As Exception
            ' Unlike the other builders here, this one rethrows, prefixing the original message
            ' with the method name so the caller sees which builder failed.
            Throw New Exception("Erro UpdateVlrCaixa" & vbCrLf & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Returns a SELECT that yields a row only when the code exists: C checks COD_CLIENTE in
    ''' TB_CLIENTE, and F checks COD_FABRICANTE in TB_FABRICANTE. The caller tells existence by
    ''' whether any row comes back.
    ''' </summary>
    Public Shared Function VerificaCodigo(ByVal sCodigo As String, ByVal sTipo As String)
        Try
            Dim Cmd As String = String.Empty

            ' Any sTipo other than C or F matches no case, so Cmd keeps its initial empty string
            ' and that is what is returned.
            Select Case sTipo
                Case "C"
                    Cmd = " SELECT " & vbCrLf & _
                          " COD_CLIENTE " & vbCrLf & _
                          " FROM TB_CLIENTE " & vbCrLf & _
                          " WHERE " & vbCrLf & _
                          " COD_CLIENTE='" & Replace(sCodigo, "'", "''") & "' "
                Case "F"
                    Cmd = " SELECT " & vbCrLf & _
                          " COD_FABRICANTE " & vbCrLf & _
                          " FROM TB_FABRICANTE " & vbCrLf & _
                          " WHERE " & vbCrLf & _
                          " COD_FABRICANTE = '" & Replace(sCodigo, "'", "''") & "' "
            End Select

            ' The result is the built query or, for an unknown type or an exception, an empty
            ' string, so callers must not execute it without checking.
            Return Cmd
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

End Class
