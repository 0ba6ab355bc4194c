' Builds T-SQL command text as strings for a caller to run against SQL Server; nothing here opens
' a connection or executes anything. One method composes a complete transaction that reads,
' advances or creates a sequence counter in TB_NUMERO_SEQ, keyed by store, terminal and sequence
' type, and returns its new value, with the caller's values embedded as literals. The other
' methods return fixed text with @-named parameters that the caller must bind before executing:
' two counts of stock products by tax code, and sales and purchase totals over four consecutive
' date windows. Each method catches exceptions and returns an empty string instead, so an empty
' result means the text could not be built.
Partial Public Class StringConexao


    ''' <summary>
    ''' Returns a script whose final SELECT yields the counter after this call. Traced: with no
    ''' matching row, MAX gives NULL, ISNULL turns it into -1, and a row is inserted with 1; a
    ''' stored 41 is not above the limit, so it becomes 42; a stored 10000 is above 9999, so it
    ''' resets to 1. A stored 9999 therefore advances once to 10000 before wrapping. The UPDLOCK
    ''' read inside BEGIN/COMMIT keeps the matched row locked until commit, so two callers running
    ''' the script for the same key do not read the same value.
    ''' </summary>
    Public Shared Function SelectNroSequencial(ByVal sTerminal As String, ByVal sCodLoja As String, ByVal sCodSeq As String) As String
        'ZERA O TERMINAL
        Dim varcodTerminal As String = New [String](CType(String.Empty, Char()))

        Try

            ' Every branch, Case Else included, sets the limit to "9999", so the wrap point is the
            ' same whatever sCodSeq holds.
            Select Case sCodSeq
                Case "E", "4"
                    varcodTerminal = "9999"
                Case "O"
                    varcodTerminal = "9999"
                Case "V"
                    varcodTerminal = "9999"
                Case Else
                    varcodTerminal = "9999"
            End Select

            ' Doubling single quotes lets values containing an apostrophe sit inside the quoted
            ' T-SQL literals below without ending them early.
            sTerminal = Replace(sTerminal, "'", "''")
            sCodLoja = Replace(sCodLoja, "'", "''")
            sCodSeq = Replace(sCodSeq, "'", "''")

            ' The limit is embedded as a quoted string and compared with a NUMERIC(13,0) variable;
            ' SQL Server converts the string to numeric, so the test is numeric (10000 > 9999)
            ' rather than textual. The reset and increment UPDATEs repeat the same three-column
            ' WHERE as the locked read, so they change the row that was just read.
            Return " BEGIN TRANSACTION " & vbCrLf _
                    & "    DECLARE @NROSEQUENCIA NUMERIC(13,0) " & vbCrLf _
                    & " " & vbCrLf _
                    & "    SELECT @NROSEQUENCIA = " & vbCrLf _
                    & "       (SELECT ISNULL(MAX(NRO_SEQUENCIAL),-1) AS NRO_SEQUENCIAL " & vbCrLf _
                    & "          FROM TB_NUMERO_SEQ WITH (UPDLOCK) " & vbCrLf _
                    & "          WHERE COD_LOJA ='" & sCodLoja & "' AND COD_TERMINAL='" & sTerminal & "'" & vbCrLf _
                    & "          AND COD_TIPO_SEQUENCIAL='" & sCodSeq & "')" & vbCrLf _
                    & " " & vbCrLf _
                    & "    IF (@NROSEQUENCIA > '" & varcodTerminal & "')" & vbCrLf _
                    & "    BEGIN" & vbCrLf _
                    & "       UPDATE TB_NUMERO_SEQ SET " & vbCrLf _
                    & "          NRO_SEQUENCIAL='1', DTA_ULT_ALTERACAO = GETDATE()" & vbCrLf _
                    & "       WHERE" & vbTab & "COD_LOJA ='" & sCodLoja & "' AND COD_TERMINAL='" & sTerminal & "' " & vbCrLf _
                    & "          AND COD_TIPO_SEQUENCIAL='" & sCodSeq & "'" & vbCrLf _
        & "    END" & _
                "" & vbCrLf _
      & "    ELSE" & vbCrLf _
      & "    BEGIN" & vbCrLf _
      & "       IF (@NROSEQUENCIA <0) " & vbCrLf _
      & "       BEGIN" & vbCrLf _
      & "          INSERT INTO TB_NUMERO_SEQ " & vbCrLf _
                & "             (NRO_SEQUENCIAL, COD_TERMINAL, COD_LOJA, DTA_ULT_ALTERACAO, COD_TIPO_SEQUENCIAL)" & vbCrLf _
                & "          VALUES" & vbCrLf _
                & "             ('1','" & sTerminal & "','" & sCodLoja & "',GETDATE(), '" & sCodSeq & "')" & vbCrLf _
                & "       END" & vbCrLf _
                & "       ELSE" & vbCrLf _
                & "       BEGIN" & vbCrLf _
                & "          UPDATE TB_NUMERO_SEQ SET " & vbCrLf _
                & "             NRO_SEQUENCIAL=@NROSEQUENCIA+1," & vbCrLf _
                & "             DTA_ULT_ALTERACAO = GETDATE()" & vbCrLf _
                & "          WHERE" & vbCrLf _
                & "             COD_LOJA ='" & sCodLoja & "' AND COD_TERMINAL='" & sTerminal & "'" & vbCrLf _
                & "             AND COD_TIPO_SEQUENCIAL='" & sCodSeq & "'" & vbCrLf _
                & "       END" & vbCrLf _
                & "    END" & vbCrLf _
                & "    SELECT " & vbCrLf _
                & "          ISNULL(MAX(NRO_SEQUENCIAL),0) AS NRO_SEQUENCIAL " & vbCrLf _
                & "       FROM " & vbCrLf _
                & "          TB_NUMERO_SEQ " & vbCrLf _
                & "       WHERE " & vbCrLf _
                & "          COD_LOJA ='" & sCodLoja & "' " & vbCrLf _
                & "          AND COD_TERMINAL='" & sTerminal & "' " & vbCrLf _
                & "          AND COD_TIPO_SEQUENCIAL='" & sCodSeq & "' " & vbCrLf _
                & " COMMIT TRANSACTION " & vbCrLf _
                & " " & vbCrLf


        Catch ex As Exception
            ' Any exception while building the text yields an empty string, so callers must test
            ' for it rather than send it to the server.
            Return String.Empty
        End Try
    End Function

    Public Shared Function QTDCOFINS() As String

        Try
            Return " SELECT " & vbCrLf _
                  & " COUNT(*) " & vbCrLf _
                  & " FROM TB_PRODUTO_ESTOQUE " & vbCrLf _
                  & " WHERE " & vbCrLf _
                  & " COD_COFINS = @CODFINS"
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    Public Shared Function QTDPIS() As String

        Try
            Return " SELECT " & vbCrLf _
                  & " COUNT(*) " & vbCrLf _
                  & " FROM TB_PRODUTO_ESTOQUE " & vbCrLf _
                  & " WHERE " & vbCrLf _
                  & " COD_PIS = @CODPIS"
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    Public Shared Function Quinzena() As String
        Try

            ' Venda columns take QTD_PEDIDO of 'V' movements whose status is neither C nor D and
            ' subtract QTD_PEDIDO of 'V' movements with status D: 10 units sold and 3 with status
            ' D give 7. Compra columns sum QTD_PEDIDO * QTD_EMBALAGEM of 'R' movements, so 2
            ' orders of a 12-unit package count 24. ISNULL turns an empty window into 0, which
            ' keeps the subtraction from becoming NULL.
            Return "select " & vbCrLf & _
                    "(isnull((select sum(QTD_PEDIDO) from  TB_ITENS_MOVIMENTACAO " & vbCrLf & _
                    "         where " & vbCrLf & _
                    "				 COD_LOJA = @codloja and  " & vbCrLf & _
                    "				 DTA_MOVIMENTACAO > @dtsegunda and  " & vbCrLf & _
                    "				 DTA_MOVIMENTACAO <= @dtprimeira and " & vbCrLf & _
                    "				 FLG_MOVIMENTACAO = 'V' and " & vbCrLf & _
                    "				 COD_PRODUTO = @codproduto and STS_ITEM_MOVIMENTACAO NOT IN ('C','D') ),0) - " & vbCrLf & _
                    " isnull((select sum(QTD_PEDIDO) from  TB_ITENS_MOVIMENTACAO " & vbCrLf & _
                    "         where " & vbCrLf & _
                    "				 COD_LOJA = @codloja and  " & vbCrLf & _
                    "				 DTA_MOVIMENTACAO > @dtsegunda and  " & vbCrLf & _
                    "				 DTA_MOVIMENTACAO <= @dtprimeira and " & vbCrLf & _
                    "				 FLG_MOVIMENTACAO = 'V' and " & vbCrLf & _
                    "				 COD_PRODUTO = @codproduto and STS_ITEM_MOVIMENTACAO = 'd' ),0)) primeira_venda, " & vbCrLf & _
                    "isnull((select sum(QTD_PEDIDO * QTD_EMBALAGEM) from  TB_ITENS_MOVIMENTACAO  " & vbCrLf & _
                    "         where " & vbCrLf & _
                    "				 COD_LOJA = @codloja and  " & vbCrLf & _
                    "				 DTA_MOVIMENTACAO > @dtsegunda and  " & vbCrLf & _
                    "				 DTA_MOVIMENTACAO <= @dtprimeira and " & vbCrLf & _
                    "				 FLG_MOVIMENTACAO = 'R'and " & vbCrLf & _
                    "				 COD_PRODUTO = @codproduto ),0) primeira_compra, " & vbCrLf & _
                    "(isnull((select sum(QTD_PEDIDO) from  TB_ITENS_MOVIMENTACAO  " & vbCrLf & _
                    "         where " & vbCrLf & _
                    "				 COD_LOJA = @codloja and  " & vbCrLf & _
                    "				 DTA_MOVIMENTACAO > @dtTERCEIRA and  " & vbCrLf & _
                    "				 DTA_MOVIMENTACAO <= @dtSEGUNDA and " & vbCrLf & _
                    "				 FLG_MOVIMENTACAO = 'V'and " & vbCrLf & _
                    "				 COD_PRODUTO = @codproduto and STS_ITEM_MOVIMENTACAO  NOT IN ('C','D') ),0) - " & vbCrLf & _
                    "             isnull((select sum(QTD_PEDIDO) from  TB_ITENS_MOVIMENTACAO  " & vbCrLf & _
                    "             where " & vbCrLf & _
                    "				 COD_LOJA = @codloja and  " & vbCrLf & _
                    "				 DTA_MOVIMENTACAO > @dtTERCEIRA and  " & vbCrLf & _
                    "				 DTA_MOVIMENTACAO <= @dtSEGUNDA and " & vbCrLf & _
                    "				 FLG_MOVIMENTACAO = 'V'and " & vbCrLf & _
                    "				 COD_PRODUTO = @codproduto and STS_ITEM_MOVIMENTACAO = 'D' ),0)) segunda_venda, " & vbCrLf & _
                    "isnull((select sum(QTD_PEDIDO * QTD_EMBALAGEM) from  TB_ITENS_MOVIMENTACAO  " & vbCrLf & _
                    "         where " & vbCrLf & _
                    "				 COD_LOJA = @codloja and  " & vbCrLf & _
                    "				 DTA_MOVIMENTACAO > @dtTERCEIRA and  " & vbCrLf & _
                    "				 DTA_MOVIMENTACAO <= @dtSEGUNDA and " & vbCrLf & _
                    "				 FLG_MOVIMENTACAO = 'R'and " & vbCrLf & _
                    "				 COD_PRODUTO = @codproduto),0) segunda_compra, " & vbCrLf & _
                    "(isnull((select sum(QTD_PEDIDO) from  TB_ITENS_MOVIMENTACAO  " & vbCrLf & _
                    "         where " & vbCrLf & _
                    "				 COD_LOJA = @codloja and  " & vbCrLf & _
                    "				 DTA_MOVIMENTACAO > @dtquarta and  " & vbCrLf & _
                    "				 DTA_MOVIMENTACAO <= @dtterceira and " & vbCrLf & _
                    "				 FLG_MOVIMENTACAO = 'V'and " & vbCrLf & _
                    "				 COD_PRODUTO = @codproduto and STS_ITEM_MOVIMENTACAO  NOT IN ('C','D')),0) -  " & vbCrLf & _
                    "             isnull((select sum(QTD_PEDIDO) from  TB_ITENS_MOVIMENTACAO  " & vbCrLf & _
                    "             where " & vbCrLf & _
                   "				 COD_LOJA = @codloja and  " & vbCrLf & _
                   "				 DTA_MOVIMENTACAO > @dtquarta and  " & vbCrLf & _
                   "				 DTA_MOVIMENTACAO <= @dtterceira and " & vbCrLf & _
                    "				 FLG_MOVIMENTACAO = 'V'and " & vbCrLf & _
                    "				 COD_PRODUTO = @codproduto and STS_ITEM_MOVIMENTACAO = 'D'),0))  terceira_venda, " & vbCrLf & _
                    "isnull((select sum(QTD_PEDIDO * QTD_EMBALAGEM) from  TB_ITENS_MOVIMENTACAO  " & vbCrLf & _
                    "         where " & vbCrLf & _
                    "				 COD_LOJA = @codloja and  " & vbCrLf & _
                    "				 DTA_MOVIMENTACAO > @dtquarta and  " & vbCrLf & _
                    "				 DTA_MOVIMENTACAO <= @dtterceira and " & vbCrLf & _
                    "				 FLG_MOVIMENTACAO = 'R'and " & vbCrLf & _
                    "				 COD_PRODUTO = @codproduto),0) terceira_compra, " & vbCrLf & _
                    "(isnull((select sum(QTD_PEDIDO) from  TB_ITENS_MOVIMENTACAO  " & vbCrLf & _
                    "         where " & vbCrLf & _
                    "				 COD_LOJA = @codloja and  " & vbCrLf & _
                    "				 DTA_MOVIMENTACAO > @dtqUINTA and  " & vbCrLf & _
                    "				 DTA_MOVIMENTACAO <= @dtquarta and " & vbCrLf & _
                    "				 FLG_MOVIMENTACAO = 'V'and " & vbCrLf & _
                    "				 COD_PRODUTO = @codproduto and STS_ITEM_MOVIMENTACAO NOT IN ('C','D')),0) - " & vbCrLf & _
                    "             isnull((select sum(QTD_PEDIDO) from  TB_ITENS_MOVIMENTACAO  " & vbCrLf & _
                    "             where " & vbCrLf & _
                    "				 COD_LOJA = @codloja and  " & vbCrLf & _
                    "				 DTA_MOVIMENTACAO > @dtqUINTA and  " & vbCrLf & _
                    "				 DTA_MOVIMENTACAO <= @dtquarta and " & vbCrLf & _
                    "				 FLG_MOVIMENTACAO = 'V'and " & vbCrLf & _
                    "				 COD_PRODUTO = @codproduto and STS_ITEM_MOVIMENTACAO = 'D'),0)) quarta_venda, " & vbCrLf & _
                    "isnull((select sum(QTD_PEDIDO * QTD_EMBALAGEM) from  TB_ITENS_MOVIMENTACAO  " & vbCrLf & _
                    "         where " & vbCrLf & _
                    "				 COD_LOJA = @codloja and  " & vbCrLf & _
                    "				 DTA_MOVIMENTACAO > @dtqUINTA and  " & vbCrLf & _
                    "				 DTA_MOVIMENTACAO <= @dtquarta and " & vbCrLf & _
                    "				 FLG_MOVIMENTACAO = 'R'and " & vbCrLf & _
                    "				 COD_PRODUTO = @codproduto),0) quarta_compra " & vbCrLf

        Catch ex As Exception
            ' As in the other builders here, a failure returns an empty string instead of raising.
            Return String.Empty
        End Try
    End Function


End Class
