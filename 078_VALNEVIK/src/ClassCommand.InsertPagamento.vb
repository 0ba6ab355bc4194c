' Builds T-SQL command text for payment and product records and returns it as a string without
' running it, so the caller executes it. Each method first rewrites its inputs so that single
' quotes are doubled and values can be pasted between quotes, then concatenates one batch of IF
' EXISTS checks with INSERT or UPDATE statements. InsertPagamento picks the batch shape from the
' payment method code and the status. Both methods return an empty string if anything throws.
Partial Public Class ClassCommand
    Public Shared Function InsertPagamento(ByVal strPag As VALNEVIK.ClassEstrutura.TB_PAGAMENTOS) As String
        Dim strComando As String
        Try

            ' The customer code becomes either the unquoted word null or a quoted literal, so the
            ' statements below concatenate it without surrounding quotes; an empty or missing code
            ' stores SQL NULL rather than ''.
            If strPag.sCOD_CLIENTE Is Nothing OrElse strPag.sCOD_CLIENTE = String.Empty Then
                strPag.sCOD_CLIENTE = "null"
            Else
                strPag.sCOD_CLIENTE = "'" & Replace(strPag.sCOD_CLIENTE, "'", "''") & "'"
            End If

            If strPag.sCOD_CONSUMIDOR Is Nothing OrElse strPag.sCOD_CONSUMIDOR = String.Empty Then
                strPag.sCOD_CONSUMIDOR = "null"
            Else
                strPag.sCOD_CONSUMIDOR = "'" & Replace(strPag.sCOD_CONSUMIDOR, "'", "''") & "'"
            End If

            ' The remaining text fields are turned from Nothing into empty strings before
            ' escaping, so a missing value ends up as the literal '' in the statement.
            If strPag.sCOD_LOJA Is Nothing Then strPag.sCOD_LOJA = String.Empty
            If strPag.sCOD_MEIO_PAGAMENTO Is Nothing Then strPag.sCOD_MEIO_PAGAMENTO = String.Empty
            If strPag.sCOD_USUARIO_SISTEMA Is Nothing Then strPag.sCOD_USUARIO_SISTEMA = String.Empty
            If strPag.sDTA_HRA_MOVIMENTACAO Is Nothing Then strPag.sDTA_HRA_MOVIMENTACAO = String.Empty
            If strPag.sNRO_PAGAMENTO Is Nothing Then strPag.sNRO_PAGAMENTO = String.Empty
            If strPag.sSTS_PAGAMENTO Is Nothing Then strPag.sSTS_PAGAMENTO = String.Empty
            If strPag.sCOD_RELACIONADO Is Nothing Then strPag.sCOD_RELACIONADO = String.Empty
            If strPag.sFLG_RELACIONADO Is Nothing Then strPag.sFLG_RELACIONADO = String.Empty
            If strPag.sTEF_COD_TEF Is Nothing Then strPag.sTEF_COD_TEF = String.Empty
            If strPag.sTEF_FINALIZACAO Is Nothing Then strPag.sTEF_FINALIZACAO = String.Empty
            If strPag.sTEF_NOME_PRODUTO Is Nothing Then strPag.sTEF_NOME_PRODUTO = String.Empty
            If strPag.sTEF_NRO_AUTORIZACAO Is Nothing Then strPag.sTEF_NRO_AUTORIZACAO = String.Empty
            If strPag.sTEF_NRO_NSU Is Nothing Then strPag.sTEF_NRO_NSU = String.Empty

            ' Doubling each single quote keeps the value inside its quoted literal; for example
            ' O'Brien becomes O''Brien, which SQL Server reads back as O'Brien.
            strPag.sCOD_LOJA = Replace(strPag.sCOD_LOJA, "'", "''")
            strPag.sCOD_MEIO_PAGAMENTO = Replace(strPag.sCOD_MEIO_PAGAMENTO, "'", "''")
            strPag.sCOD_USUARIO_SISTEMA = Replace(strPag.sCOD_USUARIO_SISTEMA, "'", "''")
            strPag.sDTA_HRA_MOVIMENTACAO = Replace(strPag.sDTA_HRA_MOVIMENTACAO, "'", "''")
            strPag.sNRO_PAGAMENTO = Replace(strPag.sNRO_PAGAMENTO, "'", "''")
            strPag.sSTS_PAGAMENTO = Replace(strPag.sSTS_PAGAMENTO, "'", "''")
            strPag.sCOD_RELACIONADO = Replace(strPag.sCOD_RELACIONADO, "'", "''")
            strPag.sFLG_RELACIONADO = Replace(strPag.sFLG_RELACIONADO, "'", "''")
            strPag.sTEF_COD_TEF = Replace(strPag.sTEF_COD_TEF, "'", "''")
            strPag.sTEF_FINALIZACAO = Replace(strPag.sTEF_FINALIZACAO, "'", "''")
            strPag.sTEF_NOME_PRODUTO = Replace(strPag.sTEF_NOME_PRODUTO, "'", "''")
            strPag.sTEF_NRO_AUTORIZACAO = Replace(strPag.sTEF_NRO_AUTORIZACAO, "'", "''")
            strPag.sTEF_NRO_NSU = Replace(strPag.sTEF_NRO_NSU, "'", "''")


            ' If the method code is "0" and the status is anything other than "C", neither branch
            ' runs and the empty string is returned.
            strComando = String.Empty
            ' The test runs after escaping, which cannot change "0", and an empty method code
            ' counts as not "0", so it takes the insert path.
            If strPag.sCOD_MEIO_PAGAMENTO <> "0" Then
                ' The first block inserts the payment only when no row matches all four keys:
                ' number, store, movement date-time and IDE_SEQFIS. Decimal values go through
                ' ToString in the current culture, and the comma is replaced so that 12,50 becomes
                ' the SQL numeric literal 12.50.
                strComando = " IF NOT EXISTS(SELECT NRO_PAGAMENTO FROM TB_PAGAMENTOS (NOLOCK) 
								   WHERE  
								   NRO_PAGAMENTO = '" & strPag.sNRO_PAGAMENTO & "' AND  
								   COD_LOJA = '" & strPag.sCOD_LOJA & "' AND  
								   DTA_HRA_MOVIMENTACAO = '" & strPag.sDTA_HRA_MOVIMENTACAO & "' AND 
                          IDE_SEQFIS = " & strPag.iIDE_SEQFIS & " ) 
 BEGIN 
		INSERT INTO TB_PAGAMENTOS( 
					NRO_PAGAMENTO, 
					COD_LOJA, 
					DTA_HRA_MOVIMENTACAO, 
					IDE_SEQFIS, 
					COD_MEIO_PAGAMENTO, 
					COD_CLIENTE, 
					COD_CONSUMIDOR, 
					VLR_PAGAMENTO, 
					QTD_PARCELAS, 
					COD_USUARIO_SISTEMA, 
					STS_PAGAMENTO, 
              COD_RELACIONADO, 
              FLG_RELACIONADO, 
              TEF_COD_TEF,
              TEF_NOME_PRODUTO,
              TEF_NRO_NSU,
              TEF_FINALIZACAO,
              TEF_NRO_AUTORIZACAO) 
					VALUES( 
					'" & strPag.sNRO_PAGAMENTO & "', 
					'" & strPag.sCOD_LOJA & "', 
					'" & strPag.sDTA_HRA_MOVIMENTACAO & "', 
					" & strPag.iIDE_SEQFIS & ", 
					'" & strPag.sCOD_MEIO_PAGAMENTO & "', 
					" & strPag.sCOD_CLIENTE & ", 
					" & strPag.sCOD_CONSUMIDOR & ", 
					" & strPag.dVLR_PAGAMENTO.ToString.Replace(",", ".") & ", 
					" & strPag.iQTD_PARCELAS & ", 
					'" & strPag.sCOD_USUARIO_SISTEMA & "', 
					'" & strPag.sSTS_PAGAMENTO & "', 
              '" & strPag.sCOD_RELACIONADO & "',
              '" & strPag.sFLG_RELACIONADO & "',
              '" & strPag.sTEF_COD_TEF & "',
              '" & strPag.sTEF_NOME_PRODUTO & "',
              '" & strPag.sTEF_NRO_NSU & "',
              '" & strPag.sTEF_FINALIZACAO & "',
              '" & strPag.sTEF_NRO_AUTORIZACAO & "') 
 END 
"

                ' Reached only when a row with all four keys already exists. The status test
                ' compares two string literals inside SQL, so it is decided by sStatus alone. With
                ' status "C", this branch updates every row that matches number, store and
                ' date-time, whatever its IDE_SEQFIS.
                strComando += " ELSE IF EXISTS(SELECT NRO_PAGAMENTO FROM TB_PAGAMENTOS (NOLOCK) 
								   WHERE  
								   NRO_PAGAMENTO = '" & strPag.sNRO_PAGAMENTO & "' AND  
								   COD_LOJA = '" & strPag.sCOD_LOJA & "' AND  
								   DTA_HRA_MOVIMENTACAO = '" & strPag.sDTA_HRA_MOVIMENTACAO & "' AND 
                          '" & strPag.sSTS_PAGAMENTO & "' = 'C') 
 BEGIN 
"
                ' The status-C update also sets the installment count and the system user, but it
                ' leaves the payment method unchanged.
                strComando += "		UPDATE TB_PAGAMENTOS SET 
					COD_CLIENTE = " & strPag.sCOD_CLIENTE & ", 
					COD_CONSUMIDOR = " & strPag.sCOD_CONSUMIDOR & ", 
					VLR_PAGAMENTO = " & strPag.dVLR_PAGAMENTO.ToString.Replace(",", ".") & ", 
					QTD_PARCELAS = " & strPag.iQTD_PARCELAS & ", 
					COD_USUARIO_SISTEMA = '" & strPag.sCOD_USUARIO_SISTEMA & "', 
					STS_PAGAMENTO = '" & strPag.sSTS_PAGAMENTO & "', 
             COD_RELACIONADO = '" & strPag.sCOD_RELACIONADO & "', 
             FLG_RELACIONADO = '" & strPag.sFLG_RELACIONADO & "', 
             TEF_COD_TEF= '" & strPag.sTEF_COD_TEF & "',
             TEF_NOME_PRODUTO= '" & strPag.sTEF_NOME_PRODUTO & "',
             TEF_NRO_NSU = '" & strPag.sTEF_NRO_NSU & "',
             TEF_FINALIZACAO = '" & strPag.sTEF_FINALIZACAO & "',
             TEF_NRO_AUTORIZACAO = '" & strPag.sTEF_NRO_AUTORIZACAO & "'
					WHERE  
					NRO_PAGAMENTO = '" & strPag.sNRO_PAGAMENTO & "' AND  
					COD_LOJA = '" & strPag.sCOD_LOJA & "' AND  
					DTA_HRA_MOVIMENTACAO= '" & strPag.sDTA_HRA_MOVIMENTACAO & "'
"
                strComando += " END 
"


                ' This condition repeats the negation of the first IF, so it holds whenever
                ' control reaches it. In practice it is the path for any status other than "C".
                strComando += " ELSE IF EXISTS(SELECT NRO_PAGAMENTO FROM TB_PAGAMENTOS (NOLOCK) 
								   WHERE  
								   NRO_PAGAMENTO = '" & strPag.sNRO_PAGAMENTO & "' AND  
								   COD_LOJA = '" & strPag.sCOD_LOJA & "' AND  
								   DTA_HRA_MOVIMENTACAO = '" & strPag.sDTA_HRA_MOVIMENTACAO & "' AND 
								   IDE_SEQFIS = " & strPag.iIDE_SEQFIS & " ) 
 BEGIN 
"
                ' Here the update is limited to the one row with the same IDE_SEQFIS. It sets the
                ' payment method, but not the installment count or the system user, which is the
                ' reverse of the status-C update.
                strComando += "		UPDATE TB_PAGAMENTOS SET 
					COD_CLIENTE = " & strPag.sCOD_CLIENTE & ", 
					COD_CONSUMIDOR = " & strPag.sCOD_CONSUMIDOR & ", 
					VLR_PAGAMENTO = " & strPag.dVLR_PAGAMENTO.ToString.Replace(",", ".") & ", 
					COD_MEIO_PAGAMENTO = '" & strPag.sCOD_MEIO_PAGAMENTO & "', 
             STS_PAGAMENTO = '" & strPag.sSTS_PAGAMENTO & "', 
             COD_RELACIONADO = '" & strPag.sCOD_RELACIONADO & "', 
             FLG_RELACIONADO = '" & strPag.sFLG_RELACIONADO & "', 
             TEF_COD_TEF= '" & strPag.sTEF_COD_TEF & "',
             TEF_NOME_PRODUTO= '" & strPag.sTEF_NOME_PRODUTO & "',
             TEF_NRO_NSU = '" & strPag.sTEF_NRO_NSU & "',
             TEF_FINALIZACAO = '" & strPag.sTEF_FINALIZACAO & "',
             TEF_NRO_AUTORIZACAO = '" & strPag.sTEF_NRO_AUTORIZACAO & "'
					WHERE  
					NRO_PAGAMENTO = '" & strPag.sNRO_PAGAMENTO & "' AND  
					COD_LOJA = '" & strPag.sCOD_LOJA & "' AND  
					DTA_HRA_MOVIMENTACAO = '" & strPag.sDTA_HRA_MOVIMENTACAO & "' AND 
             IDE_SEQFIS = " & strPag.iIDE_SEQFIS & " 
"

                strComando += " END 
"

            ElseIf strPag.sCOD_MEIO_PAGAMENTO = "0" AndAlso strPag.sSTS_PAGAMENTO = "C" Then
                ' With method "0" and status "C", a single UPDATE runs with no existence check and
                ' no IDE_SEQFIS filter. It changes every row for that number, store and date-time,
                ' and does nothing if there are none.
                strComando = "		UPDATE TB_PAGAMENTOS SET 
					COD_CLIENTE = " & strPag.sCOD_CLIENTE & ", 
					COD_CONSUMIDOR = " & strPag.sCOD_CONSUMIDOR & ", 
					VLR_PAGAMENTO = " & strPag.dVLR_PAGAMENTO.ToString.Replace(",", ".") & ", 
					QTD_PARCELAS = " & strPag.iQTD_PARCELAS & ", 
					COD_USUARIO_SISTEMA = '" & strPag.sCOD_USUARIO_SISTEMA & "', 
					STS_PAGAMENTO = '" & strPag.sSTS_PAGAMENTO & "', 
              COD_RELACIONADO = '" & strPag.sCOD_RELACIONADO & "', 
              FLG_RELACIONADO = '" & strPag.sFLG_RELACIONADO & "', 
             TEF_COD_TEF= '" & strPag.sTEF_COD_TEF & "',
             TEF_NOME_PRODUTO= '" & strPag.sTEF_NOME_PRODUTO & "',
             TEF_NRO_NSU = '" & strPag.sTEF_NRO_NSU & "',
             TEF_FINALIZACAO = '" & strPag.sTEF_FINALIZACAO & "',
             TEF_NRO_AUTORIZACAO = '" & strPag.sTEF_NRO_AUTORIZACAO & "'
					WHERE  
					NRO_PAGAMENTO = '" & strPag.sNRO_PAGAMENTO & "' AND  
					COD_LOJA = '" & strPag.sCOD_LOJA & "' AND  
					DTA_HRA_MOVIMENTACAO = '" & strPag.sDTA_HRA_MOVIMENTACAO & "' 
"
            End If


        Catch ex As Exception
            ' A failure gives the same empty string as the no-op case above, so the caller cannot
            ' tell the two apart.
            strComando = String.Empty

        End Try

        Return strComando

    End Function

    ''' <summary>
    ''' Produces two batches joined back to back: the first ensures the product exists in the base
    ''' table, and the second inserts or overwrites its stock row for the given store.
    ''' </summary>
    Public Shared Function InsertProduto(ByVal sCodProd As String, ByVal sDscProd As String, ByVal sCodLoja As String,
                                         ByVal dEstoque As Decimal, ByVal dPmu As Decimal, ByVal dCompra As Decimal,
                                         ByVal dVenda As Decimal, ByVal dEmbalagem As Decimal) As String

        Dim strComando As String
        Try
            ' Only the three text parameters need quote doubling. The decimals are written as
            ' unquoted numeric literals.
            sCodProd = Replace(sCodProd, "'", "''")
            sDscProd = Replace(sDscProd, "'", "''")
            sCodLoja = Replace(sCodLoja, "'", "''")

            ' The base row is created only once per product code, with GETDATE() as its change
            ' date. An existing description is never updated here.
            strComando = " IF NOT EXISTS(SELECT COD_PRODUTO FROM TB_PRODUTO_BASICO (NOLOCK) WHERE COD_PRODUTO = '" & sCodProd & "') 
 BEGIN 
      INSERT INTO TB_PRODUTO_BASICO( 
                   COD_PRODUTO, 
                   DSC_PRODUTO, 
                   DTA_ULT_ALTERACAO) 
                   VALUES( 
                   '" & sCodProd & "', 
                   '" & sDscProd & "', 
                   GETDATE()) 
 END 
"
            ' Stock is keyed by product and store. If a row already exists, all five quantities
            ' and prices are overwritten, so the values passed must be the full current state. The
            ' column lists place sale before purchase, and the arguments follow the same order.
            strComando += " IF NOT EXISTS(SELECT COD_PRODUTO FROM TB_PRODUTO_ESTOQUE (NOLOCK)  WHERE  COD_PRODUTO = '" & sCodProd & "' AND  COD_LOJA = '" & sCodLoja & "') 
 BEGIN 
 INSERT INTO TB_PRODUTO_ESTOQUE(  COD_PRODUTO,  COD_LOJA,  QTA_ESTOQUE,  VALOR_PMU,  VALOR_VENDA,  VALOR_COMPRA,  QTA_EMBALAGEM)  VALUES( '" & sCodProd & "', '" & sCodLoja & "', " & dEstoque.ToString.Replace(",", ".") & ", " & dPmu.ToString.Replace(",", ".") & ", " & dVenda.ToString.Replace(",", ".") & ", " & dCompra.ToString.Replace(",", ".") & ", " & dEmbalagem.ToString.Replace(",", ".") & ") 
 END 
 ELSE 
 BEGIN 
 UPDATE TB_PRODUTO_ESTOQUE SET  QTA_ESTOQUE = " & dEstoque.ToString.Replace(",", ".") & ",  VALOR_PMU = " & dPmu.ToString.Replace(",", ".") & ",  VALOR_VENDA = " & dVenda.ToString.Replace(",", ".") & ",  VALOR_COMPRA = " & dCompra.ToString.Replace(",", ".") & ",  QTA_EMBALAGEM = " & dEmbalagem.ToString.Replace(",", ".") & " WHERE  COD_PRODUTO = '" & sCodProd & "' AND  COD_LOJA = '" & sCodLoja & "' 
 END 
"

        Catch ex As Exception
            ' As in InsertPagamento, any exception gives an empty command string instead of being
            ' rethrown.
            strComando = String.Empty
        End Try
        Return strComando
    End Function

End Class
