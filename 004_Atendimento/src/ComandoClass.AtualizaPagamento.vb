' Builds the SQL text for changing how a recorded payment was made, touching financial titles,
' cash movements and payment rows. Each function only returns a parameterized UPDATE string, so
' the caller must supply every @ parameter when executing it. On an exception, a function returns
' an empty string instead of throwing.
Partial Public Class ComandoClass

#Region "Cartão"
    ''' <summary>
    ''' Sets bank code and card description on receivable titles (FLG_CTA 'R') not in status 'X'. A
    ''' non-empty sIdeSeq is added inline with its quotes doubled, so ab'c becomes 'ab''c'. An empty
    ''' sIdeSeq drops that filter and updates every matching title.
    ''' </summary>
    Public Shared Function UpdateCartao(ByVal sIdeSeq As String) As String
        Dim sSQL As String
        Try
            sSQL = String.Empty
            sSQL = "  UPDATE TB_TITULO_FINANCEIRO  SET " & vbCrLf
            sSQL &= "     COD_BANCO =@CODCARTAO, DSC_CARTAO=@DSCCARTAO" & vbCrLf
            sSQL &= "  WHERE" & vbCrLf
            sSQL &= "     NRO_PAGAMENTO = @NROPAGAMENTO AND " & vbCrLf
            sSQL &= "     COD_LOJA = @CODLOJA AND " & vbCrLf
            sSQL &= "     DTA_HRA_MOVIMENTACAO  = @DTAHRAMOVIMENTACAO AND" & vbCrLf
            sSQL &= "     VLR_TITULO = @VLRPAGAMENTO AND" & vbCrLf
            sSQL &= "     FLG_CTA ='R' AND" & vbCrLf
            sSQL &= "     FLG_SERVICO=@FLGSERVICO AND" & vbCrLf
            sSQL &= "     STS_TITULO_FINANCEIRO<>'X'" & vbCrLf
            If sIdeSeq <> String.Empty Then
                sSQL &= "  AND IDE_SEQFIS ='" & sIdeSeq.Replace("'", "''") & "' " & vbCrLf
            End If

        Catch ex As Exception
            sSQL = String.Empty
        End Try
        Return sSQL
    End Function
#End Region

#Region "UPDATE MOV CAIXA CARTAO"
    Public Shared Function UpdateMovCaixa() As String
        Dim sSQL As String
        Try
            sSQL = String.Empty
            sSQL &= " UPDATE TB_CAIXA SET " & vbCrLf
            sSQL &= "   COD_MEIO_PAGAMENTO=@CODMEIOPAGAMENTO FROM TB_CAIXA" & vbCrLf
            sSQL &= " WHERE COD_LOJA=@CODLOJA AND" & vbCrLf
            sSQL &= "       DTA_HRA_VENDA =@DTAHRAVENDA AND" & vbCrLf
            sSQL &= "       TIPO_MOVCAIXA =@TIPOMOVCAIXA AND" & vbCrLf
            sSQL &= "       COD_MEIO_PAGAMENTO=@CODMEIOPAGAMENTOANT" & vbCrLf
        Catch ex As Exception
            sSQL = String.Empty
        End Try
        Return sSQL
    End Function
#End Region


#Region "TB_PAGAMENTOS"
    Public Shared Function UpdatePagamento() As String
        Dim sSQL As String
        Try
            sSQL = String.Empty
            sSQL = "  UPDATE TB_PAGAMENTOS SET " & vbCrLf
            sSQL &= "     COD_MEIO_PAGAMENTO =@CODMEIOPAGAMENTO" & vbCrLf
            sSQL &= "  WHERE NRO_PAGAMENTO=@NROVENDA AND " & vbCrLf
            sSQL &= "        COD_LOJA=@CODLOJA AND " & vbCrLf
            sSQL &= "        DTA_HRA_MOVIMENTACAO=@DTAHRAVENDA AND " & vbCrLf
            sSQL &= "        IDE_SEQFIS=@IDESEQFIS AND" & vbCrLf
            sSQL &= "        COD_MEIO_PAGAMENTO=@CODMEIOPAGAMENTOANT" & vbCrLf
        Catch ex As Exception
            sSQL = String.Empty
        End Try
        Return sSQL
    End Function
#End Region

End Class
