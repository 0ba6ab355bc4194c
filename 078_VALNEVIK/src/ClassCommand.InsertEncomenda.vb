' Three shared builders on the partial ClassCommand each turn one ClassEstrutura record into a
' single T-SQL upsert batch, for TB_ENCOMENDAS, TB_ENTREGAS and TB_ITENS_COMISSAO. Each one works
' in the same order. It first rewrites the record's optional text fields into SQL literals: the
' bare keyword NULL for Nothing or an empty string, otherwise the SqlTexto result wrapped in
' single quotes. It then concatenates an IF NOT EXISTS test on the table's key columns, which
' picks an INSERT or an UPDATE of that same row. Nothing is executed here, and any exception makes
' the builder return String.Empty instead of SQL.
Imports System.Data.SqlClient

Partial Public Class ClassCommand

#Region "Encomendas"

#Region "Insert"


    ''' <summary>
    ''' Builds the upsert for one order, keyed on the four columns COD_CLIENTE, COD_PRODUTO,
    ''' COD_LOJA and DTA_ENCOMENDA. The fields of strEncomenda are reassigned with their literal
    ''' forms as the method goes. A field that already holds a quoted literal on entry is therefore
    ''' quoted again. The three quantities and VLR_VENDA are not reassigned. They are formatted
    ''' inline when the string is built.
    ''' </summary>
    Public Shared Function InsertEncomenda(ByVal strEncomenda As ClassEstrutura.TB_ENCOMENDA) As String

        Try


            ' Optional fields follow one rule. Nothing or "" becomes the unquoted word NULL, so
            ' the column gets SQL NULL. In the UPDATE branch this also clears any value already
            ' stored, because every optional column is in the SET list.
            If strEncomenda.sCOD_CONSUMIDOR Is Nothing OrElse strEncomenda.sCOD_CONSUMIDOR = String.Empty Then
                strEncomenda.sCOD_CONSUMIDOR = "NULL"
            Else
                ' The value goes through SqlTexto and is then wrapped in single quotes, so the
                ' batch receives it as a string literal and not as bare SQL text.
                strEncomenda.sCOD_CONSUMIDOR = "'" & SqlTexto(strEncomenda.sCOD_CONSUMIDOR) & "'"
            End If
            If strEncomenda.sCOD_DEPENDENTE Is Nothing OrElse strEncomenda.sCOD_DEPENDENTE = String.Empty Then
                strEncomenda.sCOD_DEPENDENTE = "NULL"
            Else
                ' The space after the closing quote only pads the generated SQL. It sits outside
                ' the literal, so it does not change the stored value.
                strEncomenda.sCOD_DEPENDENTE = "'" & SqlTexto(strEncomenda.sCOD_DEPENDENTE) & "' "
            End If
            If strEncomenda.sSTS_ENCOMENDA Is Nothing OrElse strEncomenda.sSTS_ENCOMENDA = String.Empty Then
                strEncomenda.sSTS_ENCOMENDA = "NULL"
            Else
                strEncomenda.sSTS_ENCOMENDA = "'" & SqlTexto(strEncomenda.sSTS_ENCOMENDA) & "' "
            End If
            If strEncomenda.sNRO_PEDIDO Is Nothing OrElse strEncomenda.sNRO_PEDIDO = String.Empty Then
                strEncomenda.sNRO_PEDIDO = "NULL"
            Else
                strEncomenda.sNRO_PEDIDO = "'" & SqlTexto(strEncomenda.sNRO_PEDIDO) & "' "
            End If
            If strEncomenda.sDSC_OBSERVACAO Is Nothing OrElse strEncomenda.sDSC_OBSERVACAO = String.Empty Then
                strEncomenda.sDSC_OBSERVACAO = "NULL"
            Else
                strEncomenda.sDSC_OBSERVACAO = "'" & SqlTexto(strEncomenda.sDSC_OBSERVACAO) & "' "
            End If
            If strEncomenda.sCOD_USUARIO Is Nothing OrElse strEncomenda.sCOD_USUARIO = String.Empty Then
                strEncomenda.sCOD_USUARIO = "NULL"
            Else
                strEncomenda.sCOD_USUARIO = "'" & SqlTexto(strEncomenda.sCOD_USUARIO) & "'"
            End If
            If strEncomenda.sNRO_VENDA Is Nothing OrElse strEncomenda.sNRO_VENDA = String.Empty Then
                strEncomenda.sNRO_VENDA = "NULL"
            Else
                strEncomenda.sNRO_VENDA = "'" & SqlTexto(strEncomenda.sNRO_VENDA) & "' "
            End If
            If strEncomenda.sDTA_PREVISTO Is Nothing OrElse strEncomenda.sDTA_PREVISTO = String.Empty Then
                strEncomenda.sDTA_PREVISTO = "NULL"
            Else
                strEncomenda.sDTA_PREVISTO = "'" & SqlTexto(strEncomenda.sDTA_PREVISTO) & "' "
            End If
            If strEncomenda.sDTA_EMISSAO Is Nothing OrElse strEncomenda.sDTA_EMISSAO = String.Empty Then
                strEncomenda.sDTA_EMISSAO = "NULL"
            Else
                strEncomenda.sDTA_EMISSAO = "'" & SqlTexto(strEncomenda.sDTA_EMISSAO) & "' "
            End If
            If strEncomenda.sDTA_ENTREGA Is Nothing OrElse strEncomenda.sDTA_ENTREGA = String.Empty Then
                strEncomenda.sDTA_ENTREGA = "NULL"
            Else
                strEncomenda.sDTA_ENTREGA = "'" & SqlTexto(strEncomenda.sDTA_ENTREGA) & "' "
            End If
            ' The four key fields are always quoted and never become NULL. An empty key is
            ' therefore sent as a quoted value rather than NULL, and the "=" comparisons in both
            ' the existence test and the UPDATE filter can still match it.
            strEncomenda.sCOD_CLIENTE = "'" & SqlTexto(strEncomenda.sCOD_CLIENTE) & "'"
            strEncomenda.sCOD_PRODUTO = "'" & SqlTexto(strEncomenda.sCOD_PRODUTO) & "'"
            strEncomenda.sCOD_LOJA = "'" & SqlTexto(strEncomenda.sCOD_LOJA) & "'"
            strEncomenda.sDTA_ENCOMENDA = "'" & SqlTexto(strEncomenda.sDTA_ENCOMENDA) & "'"

            ' The IF NOT EXISTS test and the UPDATE's WHERE clause use the same four key columns.
            ' If they differed, the UPDATE could miss or widen the row the test found. In the
            ' quantity and value fields, ToString followed by Replace turns a comma decimal
            ' separator into a period, so under a comma culture 2,5 is sent as 2.5.
            ' DTA_ULT_ALTERACAO always comes from the server's GETDATE().
            Return " IF NOT EXISTS(SELECT COD_PRODUTO FROM TB_ENCOMENDAS (NOLOCK) 
								 WHERE  
								 COD_CLIENTE = " & strEncomenda.sCOD_CLIENTE & "  AND  
								 COD_PRODUTO = " & strEncomenda.sCOD_PRODUTO & "AND  
								 COD_LOJA = " & strEncomenda.sCOD_LOJA & " AND  
								 DTA_ENCOMENDA = " & strEncomenda.sDTA_ENCOMENDA & ")  
 BEGIN 
		INSERT INTO TB_ENCOMENDAS( 
					COD_PRODUTO, 
					COD_CLIENTE, 
					COD_LOJA, 
					COD_DEPENDENTE, 
					COD_CONSUMIDOR, 
					QTD_ENCOMENDA, 
					DTA_ENCOMENDA, 
					STS_ENCOMENDA, 
					NRO_PEDIDO, 
					QTD_ATENDIDO, 
					DSC_OBSERVACAO, 
					QTD_ENTREGA, 
					COD_USUARIO, 
					NRO_VENDA, 
					VLR_VENDA, 
					DTA_PREVISTO, 
					DTA_EMISSAO, 
					DTA_ENTREGA, 
					DTA_ULT_ALTERACAO) 
					VALUES( 
					" & strEncomenda.sCOD_PRODUTO & ", 
					" & strEncomenda.sCOD_CLIENTE & ", 
					" & strEncomenda.sCOD_LOJA & ", 
					" & strEncomenda.sCOD_DEPENDENTE & ", 
					" & strEncomenda.sCOD_CONSUMIDOR & ", 
					" & CStr(strEncomenda.dQTD_ENCOMENDA.ToString.Replace(",", ".")) & ", 
					" & strEncomenda.sDTA_ENCOMENDA & ", 
					" & strEncomenda.sSTS_ENCOMENDA & ", 
					" & strEncomenda.sNRO_PEDIDO & ", 
					" & CStr(strEncomenda.dQTD_ATENDIDO.ToString.Replace(",", ".")) & ", 
					" & strEncomenda.sDSC_OBSERVACAO & ", 
					" & CStr(strEncomenda.dQTD_ENTREGA.ToString.Replace(",", ".")) & ", 
					" & strEncomenda.sCOD_USUARIO & ", 
					" & strEncomenda.sNRO_VENDA & ", 
					" & strEncomenda.dVLR_VENDA.ToString.Replace(",", ".") & ", 
					" & strEncomenda.sDTA_PREVISTO & ", 
					" & strEncomenda.sDTA_EMISSAO & ", 
					" & strEncomenda.sDTA_ENTREGA & ", 
					GETDATE()) 
 END 
 ELSE 
 BEGIN 
			UPDATE TB_ENCOMENDAS SET 
					COD_DEPENDENTE = " & strEncomenda.sCOD_DEPENDENTE & ", 
					COD_CONSUMIDOR = " & strEncomenda.sCOD_CONSUMIDOR & ", 
					QTD_ENCOMENDA = " & CStr(strEncomenda.dQTD_ENCOMENDA.ToString.Replace(",", ".")) & ", 
					NRO_PEDIDO = " & strEncomenda.sNRO_PEDIDO & ", 
					QTD_ATENDIDO = " & CStr(strEncomenda.dQTD_ATENDIDO.ToString.Replace(",", ".")) & ", 
					DSC_OBSERVACAO = " & strEncomenda.sDSC_OBSERVACAO & ", 
					QTD_ENTREGA = " & CStr(strEncomenda.dQTD_ENTREGA.ToString.Replace(",", ".")) & ", 
					COD_USUARIO = " & strEncomenda.sCOD_USUARIO & ", 
					NRO_VENDA = " & strEncomenda.sNRO_VENDA & ", 
					VLR_VENDA = " & CStr(strEncomenda.dVLR_VENDA.ToString.Replace(",", ".")) & ", 
					DTA_PREVISTO = " & strEncomenda.sDTA_PREVISTO & ", 
					DTA_EMISSAO = " & strEncomenda.sDTA_EMISSAO & ", 
					DTA_ENTREGA = " & strEncomenda.sDTA_ENTREGA & ", 
					STS_ENCOMENDA = " & strEncomenda.sSTS_ENCOMENDA & " , 
					DTA_ULT_ALTERACAO = GETDATE() 
					WHERE  
					COD_CLIENTE = " & strEncomenda.sCOD_CLIENTE & " And 
					COD_PRODUTO = " & strEncomenda.sCOD_PRODUTO & " AND  
					COD_LOJA = " & strEncomenda.sCOD_LOJA & " AND  
					DTA_ENCOMENDA = " & strEncomenda.sDTA_ENCOMENDA & " 
 END 
"

        Catch ex As Exception
            ' Any exception gives an empty string rather than partial SQL. Callers have to check
            ' for "" before executing, because the exception itself is dropped.
            Return String.Empty
        End Try

    End Function

#End Region

#End Region

#Region "Entregas"

    ''' <summary>
    ''' Builds the upsert for one delivery, keyed on COD_LOJA, DTA_ORCAMENTO and NRO_ORCAMENTO.
    ''' Unlike the other two builders, the existence test reads TB_ENTREGAS without a NOLOCK hint.
    ''' There are no numeric fields, so no decimal separator is rewritten here.
    ''' </summary>
    Public Shared Function InsertEntregas(ByVal strEntrega As ClassEstrutura.TB_ENTREGAS) As String
        Try
            Dim sSQL As String = String.Empty
            ' The key fields may become NULL here. The filters compare them with "=", which never
            ' matches NULL. An empty store, budget date or budget number therefore makes the
            ' existence test find nothing, and the INSERT branch runs.
            If strEntrega.sCOD_LOJA Is Nothing OrElse strEntrega.sCOD_LOJA = String.Empty Then
                strEntrega.sCOD_LOJA = "NULL"
            Else
                strEntrega.sCOD_LOJA = "'" & SqlTexto(strEntrega.sCOD_LOJA) & "'"
            End If
            If strEntrega.sDTA_ORCAMENTO Is Nothing OrElse strEntrega.sDTA_ORCAMENTO = String.Empty Then
                strEntrega.sDTA_ORCAMENTO = "NULL"
            Else
                strEntrega.sDTA_ORCAMENTO = "'" & SqlTexto(strEntrega.sDTA_ORCAMENTO) & "'"
            End If
            If strEntrega.sNRO_ORCAMENTO Is Nothing OrElse strEntrega.sNRO_ORCAMENTO = String.Empty Then
                strEntrega.sNRO_ORCAMENTO = "NULL"
            Else
                strEntrega.sNRO_ORCAMENTO = "'" & SqlTexto(strEntrega.sNRO_ORCAMENTO) & "'"
            End If
            If strEntrega.sDTA_ENTREGA Is Nothing OrElse strEntrega.sDTA_ENTREGA = String.Empty Then
                strEntrega.sDTA_ENTREGA = "NULL"
            Else
                strEntrega.sDTA_ENTREGA = "'" & SqlTexto(strEntrega.sDTA_ENTREGA) & "'"
            End If
            ' The address and contact fields are never turned into NULL. They are quoted inline,
            ' so an empty value is stored as a quoted value. The UPDATE rewrites all of them and
            ' DTA_ENTREGA, but not the three key columns.
            sSQL = " IF NOT EXISTS (SELECT NRO_ORCAMENTO FROM TB_ENTREGAS 
 WHERE  COD_LOJA=" & strEntrega.sCOD_LOJA & " AND 
 DTA_ORCAMENTO =" & strEntrega.sDTA_ORCAMENTO & " AND
 NRO_ORCAMENTO =" & strEntrega.sNRO_ORCAMENTO & ")
  BEGIN
        INSERT INTO TB_ENTREGAS( 
 DSC_VEICULO, 
 DSC_ENDERECO,
 NRO_IMOVEL, 
 DSC_COMPLEMENTO, 
 NRO_CEP, 
 DSC_BAIRRO, 
 NRO_DDD, 
 NRO_TELEFONE,
 DSC_MUNICIPIO, 
 UF,
 DSC_REFERENCIA, 
 COD_LOJA, 
 NRO_ORCAMENTO, 
 DTA_ORCAMENTO, 
 DTA_ENTREGA)
 VALUES( 
'" & SqlTexto(strEntrega.sDSC_VEICULO) & "', 
'" & SqlTexto(strEntrega.sDSC_ENDERECO) & "',
'" & SqlTexto(strEntrega.sNRO_IMOVEL) & "',
'" & SqlTexto(strEntrega.sDSC_COMPLEMENTO) & "',
'" & SqlTexto(strEntrega.sNRO_CEP) & "',
'" & SqlTexto(strEntrega.sDSC_BAIRRO) & "', 
'" & SqlTexto(strEntrega.sNRO_DDD) & "',
'" & SqlTexto(strEntrega.sNRO_TELEFONE) & "',
'" & SqlTexto(strEntrega.sDSC_MUNICIPIO) & "',
'" & SqlTexto(strEntrega.sUF) & "',
'" & SqlTexto(strEntrega.sDSC_REFERENCIA) & "',
" & strEntrega.sCOD_LOJA & ",
" & strEntrega.sNRO_ORCAMENTO & ",
" & strEntrega.sDTA_ORCAMENTO & ", 
" & strEntrega.sDTA_ENTREGA & ")
  END
  ELSE
  BEGIN
        UPDATE TB_ENTREGAS SET
 DSC_VEICULO='" & SqlTexto(strEntrega.sDSC_VEICULO) & "',
 DSC_ENDERECO='" & SqlTexto(strEntrega.sDSC_ENDERECO) & "',
 NRO_IMOVEL='" & SqlTexto(strEntrega.sNRO_IMOVEL) & "',
 DSC_COMPLEMENTO='" & SqlTexto(strEntrega.sDSC_COMPLEMENTO) & "',
 NRO_CEP='" & SqlTexto(strEntrega.sNRO_CEP) & "',
 DSC_BAIRRO='" & SqlTexto(strEntrega.sDSC_BAIRRO) & "',
 NRO_DDD='" & SqlTexto(strEntrega.sNRO_DDD) & "',
 NRO_TELEFONE='" & SqlTexto(strEntrega.sNRO_TELEFONE) & "',
 DSC_MUNICIPIO='" & SqlTexto(strEntrega.sDSC_MUNICIPIO) & "',
 UF='" & SqlTexto(strEntrega.sUF) & "',
 DSC_REFERENCIA='" & SqlTexto(strEntrega.sDSC_REFERENCIA) & "',
 DTA_ENTREGA = " & strEntrega.sDTA_ENTREGA & " 
 WHERE 
 COD_LOJA=" & strEntrega.sCOD_LOJA & " AND 
 DTA_ORCAMENTO =" & strEntrega.sDTA_ORCAMENTO & " AND 
 NRO_ORCAMENTO =" & strEntrega.sNRO_ORCAMENTO & "
  END
"
            ' The batch is returned unexecuted, and the caller runs it.
            Return sSQL
        Catch ex As Exception
            ' As with the other builders, a failure yields String.Empty.
            Return String.Empty
        End Try
    End Function


#End Region

#Region "ITENS_COMISSAO"

    ''' <summary>
    ''' Builds the upsert for one commission item. The row is identified by six columns:
    ''' NRO_MOVIMENTACAO, DTA_MOVIMENTACAO, COD_PRODUTO, IDE_SEQFIS, FLG_MOVIMENTACAO and COD_LOJA.
    ''' IDE_SEQFIS and NRO_DIAS_CARTAO are integers written with CStr and no quotes.
    ''' </summary>
    Public Shared Function InsertItensComissao(ByVal strItem As ClassEstrutura.TB_ITENS_COMISSAO) As String

        Dim sSQL As String = String.Empty
        Try
            sSQL = String.Empty


            ' A NULL key field never matches "=" in the existence test, so an empty key always
            ' sends the batch down the INSERT branch.
            If strItem.sCOD_LOJA Is Nothing OrElse strItem.sCOD_LOJA = String.Empty Then
                strItem.sCOD_LOJA = "NULL"
            Else
                strItem.sCOD_LOJA = "'" & SqlTexto(strItem.sCOD_LOJA) & "'"
            End If
            If strItem.sCOD_PRODUTO Is Nothing OrElse strItem.sCOD_PRODUTO = String.Empty Then
                strItem.sCOD_PRODUTO = "NULL"
            Else
                strItem.sCOD_PRODUTO = "'" & SqlTexto(strItem.sCOD_PRODUTO) & "'"
            End If
            If strItem.sCOD_RESPONSAVEL Is Nothing OrElse strItem.sCOD_RESPONSAVEL = String.Empty Then
                strItem.sCOD_RESPONSAVEL = "NULL"
            Else
                strItem.sCOD_RESPONSAVEL = "'" & SqlTexto(strItem.sCOD_RESPONSAVEL) & "'"
            End If
            If strItem.sDSC_FORMA_PAGTO Is Nothing OrElse strItem.sDSC_FORMA_PAGTO = String.Empty Then
                strItem.sDSC_FORMA_PAGTO = "NULL"
            Else
                strItem.sDSC_FORMA_PAGTO = "'" & SqlTexto(strItem.sDSC_FORMA_PAGTO) & "'"
            End If


            If strItem.sDTA_MOVIMENTACAO Is Nothing OrElse strItem.sDTA_MOVIMENTACAO = String.Empty Then
                strItem.sDTA_MOVIMENTACAO = "NULL"
            Else
                strItem.sDTA_MOVIMENTACAO = "'" & SqlTexto(strItem.sDTA_MOVIMENTACAO) & "'"
            End If
            If strItem.sFLG_CARTAO Is Nothing OrElse strItem.sFLG_CARTAO = String.Empty Then
                strItem.sFLG_CARTAO = "NULL"
            Else
                strItem.sFLG_CARTAO = "'" & SqlTexto(strItem.sFLG_CARTAO) & "'"
            End If
            If strItem.sFLG_MOVIMENTACAO Is Nothing OrElse strItem.sFLG_MOVIMENTACAO = String.Empty Then
                strItem.sFLG_MOVIMENTACAO = "NULL"
            Else
                strItem.sFLG_MOVIMENTACAO = "'" & SqlTexto(strItem.sFLG_MOVIMENTACAO) & "'"
            End If
            If strItem.sFLG_PRODUTO_QUANTIDADE Is Nothing OrElse strItem.sFLG_PRODUTO_QUANTIDADE = String.Empty Then
                strItem.sFLG_PRODUTO_QUANTIDADE = "NULL"
            Else
                strItem.sFLG_PRODUTO_QUANTIDADE = "'" & SqlTexto(strItem.sFLG_PRODUTO_QUANTIDADE) & "'"
            End If
            If strItem.sFLG_SOBRE_PROMOCAO Is Nothing OrElse strItem.sFLG_SOBRE_PROMOCAO = String.Empty Then
                strItem.sFLG_SOBRE_PROMOCAO = "NULL"
            Else
                strItem.sFLG_SOBRE_PROMOCAO = "'" & SqlTexto(strItem.sFLG_SOBRE_PROMOCAO) & "'"
            End If
            If strItem.sFLG_TAXA_CARTAO Is Nothing OrElse strItem.sFLG_TAXA_CARTAO = String.Empty Then
                strItem.sFLG_TAXA_CARTAO = "NULL"
            Else
                strItem.sFLG_TAXA_CARTAO = "'" & SqlTexto(strItem.sFLG_TAXA_CARTAO) & "'"
            End If
            If strItem.sNRO_MOVIMENTACAO Is Nothing OrElse strItem.sNRO_MOVIMENTACAO = String.Empty Then
                strItem.sNRO_MOVIMENTACAO = "NULL"
            Else
                strItem.sNRO_MOVIMENTACAO = "'" & SqlTexto(strItem.sNRO_MOVIMENTACAO) & "'"
            End If
            ' This part opens the IF NOT EXISTS test and its BEGIN. The matching END is inside the
            ' text appended next, so the two pieces only form valid T-SQL together and in this
            ' order.
            sSQL = " IF NOT EXISTS(SELECT COD_PRODUTO FROM TB_ITENS_COMISSAO (NOLOCK) 
 WHERE  
 NRO_MOVIMENTACAO = " & strItem.sNRO_MOVIMENTACAO & " AND  
 DTA_MOVIMENTACAO = " & strItem.sDTA_MOVIMENTACAO & " AND  
 COD_PRODUTO = " & strItem.sCOD_PRODUTO & " AND  
 IDE_SEQFIS = " & CStr(strItem.iIDE_SEQFIS) & " AND  
 FLG_MOVIMENTACAO = " & strItem.sFLG_MOVIMENTACAO & " AND  
 COD_LOJA = " & strItem.sCOD_LOJA & ") 
 BEGIN 
"
            ' STS_COMISSAO is set to 'A' only when a row is inserted. The UPDATE branch never
            ' touches it, so an existing row keeps its status. The percentages use the same
            ' comma-to-period rewrite as the other builders, so under a comma culture 12,5 is sent
            ' as 12.5.
            sSQL = sSQL + "  INSERT INTO TB_ITENS_COMISSAO( 
     COD_LOJA,
     NRO_MOVIMENTACAO,
     DTA_MOVIMENTACAO,
     COD_PRODUTO,
     FLG_MOVIMENTACAO,
     IDE_SEQFIS,
     FLG_PRODUTO_QUANTIDADE,
     FLG_TAXA_CARTAO,
     FLG_CARTAO,
     NRO_DIAS_CARTAO,
     COD_RESPONSAVEL,
     PER_RESPONSAVEL,
     FLG_SOBRE_PROMOCAO,
     DSC_FORMA_PAGTO,
     PER_MARGEM,
     PER_DESCONTO,
     PER_ENDERECO,
     STS_COMISSAO,
     DTA_ULT_ALTERACAO) 
    VALUES( 
     " & strItem.sCOD_LOJA & ",
     " & strItem.sNRO_MOVIMENTACAO & ",
     " & strItem.sDTA_MOVIMENTACAO & ",
     " & strItem.sCOD_PRODUTO & ",
     " & strItem.sFLG_MOVIMENTACAO & ",
     " & CStr(strItem.iIDE_SEQFIS) & ",
     " & strItem.sFLG_PRODUTO_QUANTIDADE & ",
     " & strItem.sFLG_TAXA_CARTAO & ",
     " & strItem.sFLG_CARTAO & ",
     " & CStr(strItem.iNRO_DIAS_CARTAO) & ",
     " & strItem.sCOD_RESPONSAVEL & ",
     " & strItem.dPER_RESPONSAVEL.ToString.Replace(",", ".") & ",
     " & strItem.sFLG_SOBRE_PROMOCAO & ",
     " & strItem.sDSC_FORMA_PAGTO & ",
     " & strItem.dPER_MARGEM.ToString.Replace(",", ".") & ",
     " & strItem.dPER_DESCONTO.ToString.Replace(",", ".") & ",
     " & strItem.dPER_ENDERECO.ToString.Replace(",", ".") & ",
     'A',
     GETDATE()) 
  END 
 ELSE
  BEGIN 
     UPDATE TB_ITENS_COMISSAO SET 
        FLG_PRODUTO_QUANTIDADE=" & strItem.sFLG_PRODUTO_QUANTIDADE & ", 
        FLG_TAXA_CARTAO=" & strItem.sFLG_TAXA_CARTAO & ",
        FLG_CARTAO=" & strItem.sFLG_CARTAO & ",
        NRO_DIAS_CARTAO=" & CStr(strItem.iNRO_DIAS_CARTAO) & ",
        COD_RESPONSAVEL=" & strItem.sCOD_RESPONSAVEL & ",
        PER_RESPONSAVEL=" & strItem.dPER_RESPONSAVEL.ToString.Replace(",", ".") & ",
        FLG_SOBRE_PROMOCAO=" & strItem.sFLG_SOBRE_PROMOCAO & ",
        DSC_FORMA_PAGTO=" & strItem.sDSC_FORMA_PAGTO & ",
        PER_MARGEM=" & strItem.dPER_MARGEM.ToString.Replace(",", ".") & ",
        PER_DESCONTO=" & strItem.dPER_DESCONTO.ToString.Replace(",", ".") & ",
        PER_ENDERECO=" & strItem.dPER_ENDERECO.ToString.Replace(",", ".") & ",
        DTA_ULT_ALTERACAO=GETDATE()
     WHERE  
        NRO_MOVIMENTACAO = " & strItem.sNRO_MOVIMENTACAO & " AND  
        DTA_MOVIMENTACAO = " & strItem.sDTA_MOVIMENTACAO & " AND  
        COD_PRODUTO = " & strItem.sCOD_PRODUTO & " AND  
        IDE_SEQFIS = " & CStr(strItem.iIDE_SEQFIS) & " AND  
        FLG_MOVIMENTACAO = " & strItem.sFLG_MOVIMENTACAO & " AND  
        COD_LOJA = " & strItem.sCOD_LOJA & "
  END"

            ' Returns the whole IF/ELSE batch for the caller to execute.
            Return sSQL
        Catch ex As Exception
            ' sSQL may already hold part of the batch at this point, but only String.Empty is
            ' returned.
            Return String.Empty
        End Try
    End Function

#End Region


End Class
