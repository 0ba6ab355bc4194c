' Turns one quote record into a single T-SQL batch for TB_ORCAMENTOS. The batch inserts the quote
' when no row has the same number, calendar day and store, and updates that row otherwise. Before
' building the text, the method rewrites each text field of the record in place into a literal
' ready to splice in, and the batch then reads those rewritten fields, so the formatting blocks
' must all run first. Decimals are written with a dot separator, and DTA_ULT_ALTERACAO is set by
' the server with GETDATE().
Partial Public Class CommandSql

    ''' <summary>
    ''' Takes the same record type as InsertOrcamentosRemoto, but this batch targets TB_ORCAMENTOS
    ''' and leaves out COD_LOJA_ORIGEM, which is neither formatted nor written. Nothing is executed
    ''' here; the caller runs the returned string.
    ''' </summary>
    Public Shared Function InsertOrcamentos(ByVal strOrc As Almevik.ClassEstrutura.TB_ORCAMENTOS_REMOTA) As String

        ' Each block below replaces a field with its SQL form. Nothing or an empty string becomes
        ' the bare keyword NULL; any other value is wrapped in single quotes with each embedded
        ' quote doubled, so it's becomes 'it''s'.
        If strOrc.sCOD_ATENDENTE = Nothing OrElse strOrc.sCOD_ATENDENTE = String.Empty Then
            strOrc.sCOD_ATENDENTE = "NULL"
        Else
            strOrc.sCOD_ATENDENTE = "'" & strOrc.sCOD_ATENDENTE.Replace("'", "''") & "'"
        End If

        ' Here apostrophes are deleted rather than doubled, so a customer code A'12 is written as
        ' 'A12'.
        If strOrc.sCOD_CLIENTE = Nothing OrElse strOrc.sCOD_CLIENTE = String.Empty Then
            strOrc.sCOD_CLIENTE = "NULL"
        Else
            strOrc.sCOD_CLIENTE = "'" & strOrc.sCOD_CLIENTE.Replace("'", "") & "'"
        End If

        If strOrc.sCOD_DEPENDENTE = Nothing OrElse strOrc.sCOD_DEPENDENTE = String.Empty Then
            strOrc.sCOD_DEPENDENTE = "NULL"
        Else
            strOrc.sCOD_DEPENDENTE = "'" & strOrc.sCOD_DEPENDENTE.Replace("'", "''") & "'"
        End If

        If strOrc.sCOD_ENTREGADOR = Nothing OrElse strOrc.sCOD_ENTREGADOR = String.Empty Then
            strOrc.sCOD_ENTREGADOR = "NULL"
        Else
            strOrc.sCOD_ENTREGADOR = "'" & strOrc.sCOD_ENTREGADOR.Replace("'", "''") & "'"
        End If

        ' The store code is one of the three lookup keys. If it is empty it becomes NULL, and
        ' COD_LOJA = NULL is not true under the default ANSI_NULLS ON setting, so the existence
        ' test finds nothing and the INSERT branch runs.
        If strOrc.sCOD_LOJA = Nothing OrElse strOrc.sCOD_LOJA = String.Empty Then
            strOrc.sCOD_LOJA = "NULL"
        Else
            strOrc.sCOD_LOJA = "'" & strOrc.sCOD_LOJA.Replace("'", "''") & "'"
        End If

        If strOrc.sCOD_TERMINAL = Nothing OrElse strOrc.sCOD_TERMINAL = String.Empty Then
            strOrc.sCOD_TERMINAL = "NULL"
        Else
            strOrc.sCOD_TERMINAL = "'" & strOrc.sCOD_TERMINAL.Replace("'", "''") & "'"
        End If

        ' The date must be filled in and start with a yyyyMMdd day, because the batch takes its
        ' first eight characters as the lookup key. An empty date turns into the four-letter NULL,
        ' and Substring(0, 8) on that throws ArgumentOutOfRangeException before any SQL is
        ' returned.
        If strOrc.sDTA_ORCAMENTO = Nothing OrElse strOrc.sDTA_ORCAMENTO = String.Empty Then
            strOrc.sDTA_ORCAMENTO = "NULL"
        Else
            strOrc.sDTA_ORCAMENTO = "'" & strOrc.sDTA_ORCAMENTO.Replace("'", "''") & "'"
        End If

        ' As with the store, an empty quote number becomes NULL and can never match an existing
        ' row, so every such call takes the INSERT path.
        If strOrc.sNRO_ORCAMENTO = Nothing OrElse strOrc.sNRO_ORCAMENTO = String.Empty Then
            strOrc.sNRO_ORCAMENTO = "NULL"
        Else
            strOrc.sNRO_ORCAMENTO = "'" & strOrc.sNRO_ORCAMENTO.Replace("'", "''") & "'"
        End If

        If strOrc.sSTS_ORCAMENTO = Nothing OrElse strOrc.sSTS_ORCAMENTO = String.Empty Then
            strOrc.sSTS_ORCAMENTO = "NULL"
        Else
            strOrc.sSTS_ORCAMENTO = "'" & strOrc.sSTS_ORCAMENTO.Replace("'", "''") & "'"
        End If

        If strOrc.sTIP_PAGAMENTO = Nothing OrElse strOrc.sTIP_PAGAMENTO = String.Empty Then
            strOrc.sTIP_PAGAMENTO = "NULL"
        Else
            strOrc.sTIP_PAGAMENTO = "'" & strOrc.sTIP_PAGAMENTO.Replace("'", "''") & "'"
        End If

        If strOrc.sCOD_TIPO_DESCONTO = Nothing OrElse strOrc.sCOD_TIPO_DESCONTO = String.Empty Then
            strOrc.sCOD_TIPO_DESCONTO = "NULL"
        Else
            strOrc.sCOD_TIPO_DESCONTO = "'" & strOrc.sCOD_TIPO_DESCONTO.Replace("'", "''") & "'"
        End If

        ' Like the customer code, the file description has its quotes removed instead of doubled.
        If strOrc.sDSC_ARQUIVO = Nothing OrElse strOrc.sDSC_ARQUIVO = String.Empty Then
            strOrc.sDSC_ARQUIVO = "NULL"
        Else
            strOrc.sDSC_ARQUIVO = "'" & strOrc.sDSC_ARQUIVO.Replace("'", "") & "'"
        End If

        If strOrc.sNRO_PEDIDO = Nothing OrElse strOrc.sNRO_PEDIDO = String.Empty Then
            strOrc.sNRO_PEDIDO = "NULL"
        Else
            strOrc.sNRO_PEDIDO = "'" & strOrc.sNRO_PEDIDO.Replace("'", "''") & "'"
        End If

        If strOrc.sCOD_PBM = Nothing OrElse strOrc.sCOD_PBM = String.Empty Then
            strOrc.sCOD_PBM = "NULL"
        Else
            strOrc.sCOD_PBM = "'" & strOrc.sCOD_PBM.Replace("'", "''") & "'"
        End If

        If strOrc.sDSC_COMPROVANTE = Nothing OrElse strOrc.sDSC_COMPROVANTE = String.Empty Then
            strOrc.sDSC_COMPROVANTE = "NULL"
        Else
            strOrc.sDSC_COMPROVANTE = "'" & strOrc.sDSC_COMPROVANTE.Replace("'", "''") & "'"
        End If

        If strOrc.sDSC_MAQUINA = Nothing OrElse strOrc.sDSC_MAQUINA = String.Empty Then
            strOrc.sDSC_MAQUINA = "NULL"
        Else
            strOrc.sDSC_MAQUINA = "'" & strOrc.sDSC_MAQUINA.Replace("'", "''") & "'"
        End If

        If strOrc.sDSC_OBSERVACAO = Nothing OrElse strOrc.sDSC_OBSERVACAO = String.Empty Then
            strOrc.sDSC_OBSERVACAO = "NULL"
        Else
            strOrc.sDSC_OBSERVACAO = "'" & strOrc.sDSC_OBSERVACAO.Replace("'", "''") & "'"
        End If

        If strOrc.sDSC_REFERENCIA = Nothing OrElse strOrc.sDSC_REFERENCIA = String.Empty Then
            strOrc.sDSC_REFERENCIA = "NULL"
        Else
            strOrc.sDSC_REFERENCIA = "'" & strOrc.sDSC_REFERENCIA.Replace("'", "''") & "'"
        End If

        If strOrc.sDSC_VEICULO = Nothing OrElse strOrc.sDSC_VEICULO = String.Empty Then
            strOrc.sDSC_VEICULO = "NULL"
        Else
            strOrc.sDSC_VEICULO = "'" & strOrc.sDSC_VEICULO.Replace("'", "''") & "'"
        End If

        ' DTA_DOWN is passed as quoted text exactly as supplied. No date format is applied here,
        ' so the server's conversion of that text decides how it is read.
        If strOrc.sDTA_DOWN = Nothing OrElse strOrc.sDTA_DOWN = String.Empty Then
            strOrc.sDTA_DOWN = "NULL"
        Else
            strOrc.sDTA_DOWN = "'" & strOrc.sDTA_DOWN.Replace("'", "''") & "'"
        End If

        If strOrc.sFLG_EXPEDICAO = Nothing OrElse strOrc.sFLG_EXPEDICAO = String.Empty Then
            strOrc.sFLG_EXPEDICAO = "NULL"
        Else
            strOrc.sFLG_EXPEDICAO = "'" & strOrc.sFLG_EXPEDICAO.Replace("'", "''") & "'"
        End If

        If strOrc.sFLG_IMPRESSAO = Nothing OrElse strOrc.sFLG_IMPRESSAO = String.Empty Then
            strOrc.sFLG_IMPRESSAO = "NULL"
        Else
            strOrc.sFLG_IMPRESSAO = "'" & strOrc.sFLG_IMPRESSAO.Replace("'", "''") & "'"
        End If

        If strOrc.sNRO_AUTORIZACAO = Nothing OrElse strOrc.sNRO_AUTORIZACAO = String.Empty Then
            strOrc.sNRO_AUTORIZACAO = "NULL"
        Else
            strOrc.sNRO_AUTORIZACAO = "'" & strOrc.sNRO_AUTORIZACAO.Replace("'", "''") & "'"
        End If

        If strOrc.sNRO_CARTAO = Nothing OrElse strOrc.sNRO_CARTAO = String.Empty Then
            strOrc.sNRO_CARTAO = "NULL"
        Else
            strOrc.sNRO_CARTAO = "'" & strOrc.sNRO_CARTAO.Replace("'", "''") & "'"
        End If

        If strOrc.sNRO_DAV = Nothing OrElse strOrc.sNRO_DAV = String.Empty Then
            strOrc.sNRO_DAV = "NULL"
        Else
            strOrc.sNRO_DAV = "'" & strOrc.sNRO_DAV.Replace("'", "''") & "'"
        End If

        If strOrc.sNRO_GERADO = Nothing OrElse strOrc.sNRO_GERADO = String.Empty Then
            strOrc.sNRO_GERADO = "NULL"
        Else
            strOrc.sNRO_GERADO = "'" & strOrc.sNRO_GERADO.Replace("'", "''") & "'"
        End If

        ' This is the last text field formatted. COD_LOJA_ORIGEM from the same record is not
        ' touched.
        If strOrc.sPBM_AUX1 = Nothing OrElse strOrc.sPBM_AUX1 = String.Empty Then
            strOrc.sPBM_AUX1 = "NULL"
        Else
            strOrc.sPBM_AUX1 = "'" & strOrc.sPBM_AUX1.Replace("'", "''") & "'"
        End If

        If strOrc.sPBM_AUX2 = Nothing OrElse strOrc.sPBM_AUX2 = String.Empty Then
            strOrc.sPBM_AUX2 = "NULL"
        Else
            strOrc.sPBM_AUX2 = "'" & strOrc.sPBM_AUX2.Replace("'", "''") & "'"
        End If

        ' Trace of the key: a date of 20230705 08:00 is quoted above, then unquoted again here and
        ' cut to 20230705, which is compared with CONVERT style 112 of the stored column. Any two
        ' calls with the same number, store and day therefore hit one row, and the second call
        ' updates it. The UPDATE never changes NRO_ORCAMENTO, DTA_ORCAMENTO or COD_LOJA, so the
        ' stored time of day stays as first inserted. A decimal of 1234,56 under a comma culture
        ' becomes 1234.56, and under a dot culture it is unchanged. Integer fields such as iCOO
        ' and iNRO_DIAS_PRAZO are appended as plain digits.
        Dim strBuider As String = " IF NOT EXISTS(SELECT NRO_ORCAMENTO FROM TB_ORCAMENTOS (NOLOCK) 
 								   WHERE  
 								   NRO_ORCAMENTO = " & strOrc.sNRO_ORCAMENTO & " AND  
 								   CONVERT(VARCHAR,DTA_ORCAMENTO,112) = '" & strOrc.sDTA_ORCAMENTO.Replace("'", "").Substring(0, 8) & "' AND  
 								   COD_LOJA = " & strOrc.sCOD_LOJA & ") 
 BEGIN 
 INSERT INTO TB_ORCAMENTOS(
 NRO_ORCAMENTO,
 DTA_ORCAMENTO,
 COD_LOJA,
 STS_ORCAMENTO,
 COD_ATENDENTE,
 VLR_ORCAMENTO,
 VLR_TROCA,
 PER_DESCONTO,
 PER_SERVICO,
 VLR_SERVICO,
 DTA_ULT_ALTERACAO,
 VLR_TROCO,
 COD_ENTREGADOR,
 COD_TERMINAL,
 TIP_PAGAMENTO,
 COD_CLIENTE,
 COD_DEPENDENTE,
 DTA_DOWN,
 COD_TIPO_DESCONTO,
 DSC_REFERENCIA,
 DSC_OBSERVACAO,
 DSC_ARQUIVO,
 NRO_PEDIDO,
 COD_PBM,
 NRO_AUTORIZACAO,
 NRO_GERADO,
 DSC_COMPROVANTE,
 DSC_MAQUINA,
 NRO_DAV,
 COO,
 CCF,
 FLG_IMPRESSAO,
 NRO_CARTAO,
 PBM_AUX1,
 PBM_AUX2,
 FLG_EXPEDICAO,
 DSC_VEICULO, 
 NRO_DIAS_PRAZO, 
 NRO_DIAS_ENTREGA)
 VALUES(
 " & strOrc.sNRO_ORCAMENTO & ",
 " & strOrc.sDTA_ORCAMENTO & ",
 " & strOrc.sCOD_LOJA & ",
 " & strOrc.sSTS_ORCAMENTO & ",
 " & strOrc.sCOD_ATENDENTE & ",
 " & strOrc.dVLR_ORCAMENTO.ToString().Replace(",", ".") & ",
 " & strOrc.dVLR_TROCA.ToString().Replace(",", ".") & ", 
 " & strOrc.dPER_DESCONTO.ToString().Replace(",", ".") & ",
 " & strOrc.dPER_SERVICO.ToString().Replace(",", ".") & ",
 " & strOrc.dVLR_SERVICO.ToString().Replace(",", ".") & ",
 GETDATE(),
 " & strOrc.dVLR_TROCO.ToString().Replace(",", ".") & ",
 " & strOrc.sCOD_ENTREGADOR & ",
 " & strOrc.sCOD_TERMINAL & ",
 " & strOrc.sTIP_PAGAMENTO & ",
 " & strOrc.sCOD_CLIENTE & ",
 " & strOrc.sCOD_DEPENDENTE & ",
 " & strOrc.sDTA_DOWN & ",
 " & strOrc.sCOD_TIPO_DESCONTO & ",
 " & strOrc.sDSC_REFERENCIA & ",
 " & strOrc.sDSC_OBSERVACAO & ",
 " & strOrc.sDSC_ARQUIVO & ",
 " & strOrc.sNRO_PEDIDO & ",
 " & strOrc.sCOD_PBM & ",
 " & strOrc.sNRO_AUTORIZACAO & ",
 " & strOrc.sNRO_GERADO & ",
 " & strOrc.sDSC_COMPROVANTE & ",
 " & strOrc.sDSC_MAQUINA & ",
 " & strOrc.sNRO_DAV & ",
 " & strOrc.iCOO & ",
 " & strOrc.iCCF & ",
 " & strOrc.sFLG_IMPRESSAO & ",
 " & strOrc.sNRO_CARTAO & ",
 " & strOrc.sPBM_AUX1 & ",
 " & strOrc.sPBM_AUX2 & ",
 " & strOrc.sFLG_EXPEDICAO & ",
 " & strOrc.sDSC_VEICULO & ", 
 " & strOrc.iNRO_DIAS_PRAZO & ", 
 " & strOrc.iNRO_DIAS_ENTREGA & ")
 END 
 ELSE 
 BEGIN 
 		UPDATE TB_ORCAMENTOS SET 
 STS_ORCAMENTO =  " & strOrc.sSTS_ORCAMENTO & ",
 COD_ATENDENTE =  " & strOrc.sCOD_ATENDENTE & ",
 VLR_ORCAMENTO =  " & strOrc.dVLR_ORCAMENTO.ToString().Replace(",", ".") & ",
 VLR_TROCA =  " & strOrc.dVLR_TROCA.ToString().Replace(",", ".") & ",
 PER_DESCONTO =  " & strOrc.dPER_DESCONTO.ToString().Replace(",", ".") & ",
 PER_SERVICO =  " & strOrc.dPER_SERVICO.ToString().Replace(",", ".") & ",
 VLR_SERVICO =  " & strOrc.dVLR_SERVICO.ToString().Replace(",", ".") & ",
 DTA_ULT_ALTERACAO = GETDATE() ,
 VLR_TROCO =  " & strOrc.dVLR_TROCO.ToString().Replace(",", ".") & ",
 COD_ENTREGADOR =  " & strOrc.sCOD_ENTREGADOR & ",
 COD_TERMINAL =  " & strOrc.sCOD_TERMINAL & ",
 TIP_PAGAMENTO =  " & strOrc.sTIP_PAGAMENTO & ",
 COD_CLIENTE =  " & strOrc.sCOD_CLIENTE & ",
 COD_DEPENDENTE =  " & strOrc.sCOD_DEPENDENTE & ",
 DTA_DOWN =  " & strOrc.sDTA_DOWN & ",
 COD_TIPO_DESCONTO =  " & strOrc.sCOD_TIPO_DESCONTO & ",
 DSC_REFERENCIA =  " & strOrc.sDSC_REFERENCIA & ",
 DSC_OBSERVACAO =  " & strOrc.sDSC_OBSERVACAO & ",
 DSC_ARQUIVO =  " & strOrc.sDSC_ARQUIVO & ",
 NRO_PEDIDO =  " & strOrc.sNRO_PEDIDO & ",
 COD_PBM =  " & strOrc.sCOD_PBM & ",
 NRO_AUTORIZACAO =  " & strOrc.sNRO_AUTORIZACAO & ",
 NRO_GERADO =  " & strOrc.sNRO_GERADO & ",
 DSC_COMPROVANTE =  " & strOrc.sDSC_COMPROVANTE & ",
 DSC_MAQUINA =  " & strOrc.sDSC_MAQUINA & ",
 NRO_DAV =  " & strOrc.sNRO_DAV & ",
 COO =  " & strOrc.iCOO & ",
 CCF =  " & strOrc.iCCF & ",
 FLG_IMPRESSAO =  " & strOrc.sFLG_IMPRESSAO & ",
 NRO_CARTAO =  " & strOrc.sNRO_CARTAO & ",
 PBM_AUX1 = " & strOrc.sPBM_AUX1 & ",
 PBM_AUX2 =  " & strOrc.sPBM_AUX2 & ",
 FLG_EXPEDICAO =  " & strOrc.sFLG_EXPEDICAO & ",
 DSC_VEICULO= " & strOrc.sDSC_VEICULO & ", 
 NRO_DIAS_PRAZO = " & strOrc.iNRO_DIAS_PRAZO & ", 
 NRO_DIAS_ENTREGA = " & strOrc.iNRO_DIAS_ENTREGA & " 
 WHERE  
 NRO_ORCAMENTO = " & strOrc.sNRO_ORCAMENTO & " And  
 CONVERT(VARCHAR,DTA_ORCAMENTO,112) = '" & strOrc.sDTA_ORCAMENTO.Replace("'", "").Substring(0, 8) & "' AND  
 COD_LOJA = " & strOrc.sCOD_LOJA & " 
 END 
"

        ' There is no Try block in this method, so an exception from the date key reaches the
        ' caller instead of producing an empty string.
        Return strBuider
    End Function


End Class
