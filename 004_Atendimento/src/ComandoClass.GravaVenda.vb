' Builds SQL Server command text as plain strings and leaves running it to the caller. Two
' builders produce an INSERT into TB_VENDAS from a TB_VENDAS record. They turn each text field
' into a quoted literal or NULL and each numeric field into a dot-decimal literal before splicing
' it in. The first leaves sale number, timestamp and store as parameters to bind, while the second
' inlines them. The other builders return queries: tax percentages for a state and product with
' named parameters, and open or label-ready budgets with the caller's values inlined after
' doubling single quotes. Builders wrapped in Try return an empty string on failure, so callers
' should treat an empty result as no command.
Imports Almevik.ClassEstrutura
Imports Almevik.ProPublicas

Partial Public Class ComandoClass
    Public Shared Function InsertVenda(ByVal strVenda As TB_VENDAS) As String
        Try


            ' Each text field follows one rule: Nothing or empty becomes the bare keyword NULL,
            ' and anything else is wrapped in single quotes after every embedded quote is doubled.
            ' For example A'B becomes 'A''B', which the server stores as A'B, and an empty value
            ' inserts NULL rather than an empty string.
            If strVenda.sSTS_VENDA Is Nothing OrElse strVenda.sSTS_VENDA = String.Empty Then strVenda.sSTS_VENDA = "NULL" Else strVenda.sSTS_VENDA = "'" & Replace(strVenda.sSTS_VENDA, "'", "''") & "'"
            ' COO and CCF are the exception: when empty they become an unquoted 0 instead of NULL,
            ' so those columns get zero for a record with no value. Non-empty values are still
            ' sent as quoted text.
            If strVenda.sCOO Is Nothing OrElse strVenda.sCOO = String.Empty Then strVenda.sCOO = "0" Else strVenda.sCOO = "'" & Replace(strVenda.sCOO, "'", "''") & "'"
            If strVenda.sCCF Is Nothing OrElse strVenda.sCCF = String.Empty Then strVenda.sCCF = "0" Else strVenda.sCCF = "'" & Replace(strVenda.sCCF, "'", "''") & "'"
            If strVenda.sCOD_CAIXA Is Nothing OrElse strVenda.sCOD_CAIXA = String.Empty Then strVenda.sCOD_CAIXA = "NULL" Else strVenda.sCOD_CAIXA = "'" & Replace(strVenda.sCOD_CAIXA, "'", "''") & "'"
            If strVenda.sFLG_COMISSAO Is Nothing OrElse strVenda.sFLG_COMISSAO = String.Empty Then strVenda.sFLG_COMISSAO = "NULL" Else strVenda.sFLG_COMISSAO = "'" & Replace(strVenda.sFLG_COMISSAO, "'", "''") & "'"
            If strVenda.sIDE_NOTA Is Nothing OrElse strVenda.sIDE_NOTA = String.Empty Then strVenda.sIDE_NOTA = "NULL" Else strVenda.sIDE_NOTA = "'" & Replace(strVenda.sIDE_NOTA, "'", "''") & "'"
            If strVenda.sFLG_NOTA Is Nothing OrElse strVenda.sFLG_NOTA = String.Empty Then strVenda.sFLG_NOTA = "NULL" Else strVenda.sFLG_NOTA = "'" & Replace(strVenda.sFLG_NOTA, "'", "''") & "'"
            If strVenda.sFLG_TIPO Is Nothing OrElse strVenda.sFLG_TIPO = String.Empty Then strVenda.sFLG_TIPO = "NULL" Else strVenda.sFLG_TIPO = "'" & Replace(strVenda.sFLG_TIPO, "'", "''") & "'"
            If strVenda.sSTS_DEVOLUCAO Is Nothing OrElse strVenda.sSTS_DEVOLUCAO = String.Empty Then strVenda.sSTS_DEVOLUCAO = "NULL" Else strVenda.sSTS_DEVOLUCAO = "'" & Replace(strVenda.sSTS_DEVOLUCAO, "'", "''") & "'"
            If strVenda.sDTA_LIBERADO Is Nothing OrElse strVenda.sDTA_LIBERADO = String.Empty Then strVenda.sDTA_LIBERADO = "NULL" Else strVenda.sDTA_LIBERADO = "'" & Replace(strVenda.sDTA_LIBERADO, "'", "''") & "'"
            If strVenda.sDTA_RECEBIDO Is Nothing OrElse strVenda.sDTA_RECEBIDO = String.Empty Then strVenda.sDTA_RECEBIDO = "NULL" Else strVenda.sDTA_RECEBIDO = "'" & Replace(strVenda.sDTA_RECEBIDO, "'", "''") & "'"
            If strVenda.sCOD_ENTREGADOR Is Nothing OrElse strVenda.sCOD_ENTREGADOR = String.Empty Then strVenda.sCOD_ENTREGADOR = "NULL" Else strVenda.sCOD_ENTREGADOR = "'" & Replace(strVenda.sCOD_ENTREGADOR, "'", "''") & "'"
            If strVenda.sCOD_TERMINAL Is Nothing OrElse strVenda.sCOD_TERMINAL = String.Empty Then strVenda.sCOD_TERMINAL = "NULL" Else strVenda.sCOD_TERMINAL = "'" & Replace(strVenda.sCOD_TERMINAL, "'", "''") & "'"
            If strVenda.sDTA_ORCAMENTO Is Nothing OrElse strVenda.sDTA_ORCAMENTO = String.Empty Then strVenda.sDTA_ORCAMENTO = "NULL" Else strVenda.sDTA_ORCAMENTO = "'" & Replace(strVenda.sDTA_ORCAMENTO, "'", "''") & "'"
            If strVenda.sNRO_ORCAMENTO Is Nothing OrElse strVenda.sNRO_ORCAMENTO = String.Empty Then strVenda.sNRO_ORCAMENTO = "NULL" Else strVenda.sNRO_ORCAMENTO = "'" & Replace(strVenda.sNRO_ORCAMENTO, "'", "''") & "'"


            ' Freight type and service type use the same NULL-or-quoted rule. They must be
            ' converted here, before the string below is built, because the concatenation reads
            ' the fields as already formatted literals.
            If strVenda.sCOD_TIPO_FRETE Is Nothing OrElse strVenda.sCOD_TIPO_FRETE = String.Empty Then strVenda.sCOD_TIPO_FRETE = "NULL" Else strVenda.sCOD_TIPO_FRETE = "'" & Replace(strVenda.sCOD_TIPO_FRETE, "'", "''") & "'"
            If strVenda.sFLG_TIPO_SERVICO Is Nothing OrElse strVenda.sFLG_TIPO_SERVICO = String.Empty Then strVenda.sFLG_TIPO_SERVICO = "NULL" Else strVenda.sFLG_TIPO_SERVICO = "'" & Replace(strVenda.sFLG_TIPO_SERVICO, "'", "''") & "'"

            ' Values appear in the same order as the column list, so adding or moving a column
            ' means editing both lists at the same position. Each numeric field goes through
            ' ToString and then has commas replaced by dots, so a culture that writes a decimal
            ' comma still yields a literal the server parses: 1234,5 becomes 1234.5. The two day
            ' counts are concatenated through implicit conversion. DTA_ULT_ALTERACAO takes the
            ' server's GETDATE() when the command runs, not a client value.
            InsertVenda = "" & _
            "   INSERT INTO TB_VENDAS (" & vbCrLf & _
            "        NRO_VENDA," & vbCrLf & _
            "        DTA_HRA_VENDA, " & vbCrLf & _
            "        COD_LOJA," & vbCrLf & _
            "        STS_VENDA, " & vbCrLf & _
            "        COD_CAIXA, " & vbCrLf & _
            "        VLR_VENDA, " & vbCrLf & _
            "        COO," & vbCrLf & _
            "        CCF, " & vbCrLf & _
            "        FLG_COMISSAO," & vbCrLf & _
            "        IDE_NOTA," & vbCrLf & _
            "        PER_FATURA," & vbCrLf & _
            "        PER_DSC_CAIXA, " & vbCrLf & _
            "        FLG_NOTA," & vbCrLf & _
            "        VLR_TROCA," & vbCrLf & _
            "        STS_DEVOLUCAO," & vbCrLf & _
            "        DTA_LIBERADO," & vbCrLf & _
            "        DTA_RECEBIDO," & vbCrLf & _
            "        VLR_TROCO," & vbCrLf & _
            "        FLG_TIPO," & vbCrLf & _
            "        COD_ENTREGADOR," & vbCrLf & _
            "        COD_TERMINAL, " & vbCrLf & _
            "        DTA_ORCAMENTO," & vbCrLf & _
            "        NRO_ORCAMENTO, " & vbCrLf & _
            "        COD_TIPO_FRETE, " & vbCrLf & _
            "        FLG_TIPO_SERVICO, " & vbCrLf & _
            "        VLR_FRETE, " & vbCrLf & _
            "        PER_SERVICO, " & vbCrLf & _
            "        VLR_SERVICO, " & vbCrLf & _
            "        NRO_DIAS_PRAZO, " & vbCrLf & _
            "        NRO_DIAS_ENTREGA, " & vbCrLf & _
            "        DTA_ULT_ALTERACAO, " & vbCrLf & _
            "        VLR_IMPOSTO)" & vbCrLf & _
            "     VALUES (" & vbCrLf & _
            "        @NROVENDA," & vbCrLf & _
            "        @DTAHRAVENDA, " & vbCrLf & _
            "        @CODLOJA," & vbCrLf & _
            "        " & strVenda.sSTS_VENDA & ", " & vbCrLf & _
            "        " & strVenda.sCOD_CAIXA & "," & vbCrLf & _
            "        " & strVenda.dVLR_VENDA.ToString.Replace(",", ".") & ", " & vbCrLf & _
            "        " & strVenda.sCOO & ", " & vbCrLf & _
            "        " & strVenda.sCCF & "," & vbCrLf & _
            "        " & strVenda.sFLG_COMISSAO & ", " & vbCrLf & _
            "        " & strVenda.sIDE_NOTA & "," & vbCrLf & _
            "        " & strVenda.dPER_FATURA.ToString.Replace(",", ".") & "," & vbCrLf & _
            "        " & strVenda.dPER_DSC_CAIXA.ToString.Replace(",", ".") & "," & vbCrLf & _
            "        " & strVenda.sFLG_NOTA & "," & vbCrLf & _
            "        " & strVenda.dVLR_TROCA.ToString.Replace(",", ".") & ", " & vbCrLf & _
            "        " & strVenda.sSTS_DEVOLUCAO & ", " & vbCrLf & _
            "        " & strVenda.sDTA_LIBERADO & ", " & vbCrLf & _
            "        " & strVenda.sDTA_RECEBIDO & ", " & vbCrLf & _
            "        " & strVenda.dVLR_TROCO.ToString.Replace(",", ".") & "," & vbCrLf & _
            "        " & strVenda.sFLG_TIPO & ", " & vbCrLf & _
            "        " & strVenda.sCOD_ENTREGADOR & ", " & vbCrLf & _
            "        " & strVenda.sCOD_TERMINAL & "," & vbCrLf & _
            "        " & strVenda.sDTA_ORCAMENTO & "," & vbCrLf & _
            "        " & strVenda.sNRO_ORCAMENTO & ", " & vbCrLf & _
            "        " & strVenda.sCOD_TIPO_FRETE & ", " & vbCrLf & _
            "        " & strVenda.sFLG_TIPO_SERVICO & "," & vbCrLf & _
            "        " & strVenda.dVLR_FRETE.ToString.Replace(",", ".") & "," & vbCrLf & _
            "        " & strVenda.dPER_SERVICO.ToString.Replace(",", ".") & "," & vbCrLf & _
            "        " & strVenda.dVLR_SERVICO.ToString.Replace(",", ".") & "," & vbCrLf & _
            "        " & strVenda.iNRO_DIAS_PRAZO & "," & vbCrLf & _
            "        " & strVenda.iNRO_DIAS_ENTREGA & ", " & vbCrLf & _
            "        GETDATE(), " & vbCrLf & _
            "        " & strVenda.dVLR_IMPOSTO.ToString.Replace(",", ".") & " )" & vbCrLf

        Catch ex As Exception
            ' Any exception while formatting or concatenating yields an empty string instead of
            ' propagating, so the caller must check for an empty result before executing it.
            InsertVenda = String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Builds the same kind of INSERT fully inlined, with nothing to bind: the sale number, sale
    ''' timestamp and store code are quoted like the other text fields. It writes 28 columns and
    ''' leaves out NRO_DIAS_PRAZO, NRO_DIAS_ENTREGA, DTA_ULT_ALTERACAO and VLR_IMPOSTO. Those
    ''' columns receive whatever the table definition supplies for an omitted column.
    ''' </summary>
    Public Shared Function InsertVenda2(ByVal strVenda As TB_VENDAS) As String
        Try

            ' Same NULL-or-quoted rule as InsertVenda, with COO and CCF again falling back to an
            ' unquoted 0 when empty.
            If strVenda.sSTS_VENDA Is Nothing OrElse strVenda.sSTS_VENDA = String.Empty Then strVenda.sSTS_VENDA = "NULL" Else strVenda.sSTS_VENDA = "'" & Replace(strVenda.sSTS_VENDA, "'", "''") & "'"
            If strVenda.sCOO Is Nothing OrElse strVenda.sCOO = String.Empty Then strVenda.sCOO = "0" Else strVenda.sCOO = "'" & Replace(strVenda.sCOO, "'", "''") & "'"
            If strVenda.sCCF Is Nothing OrElse strVenda.sCCF = String.Empty Then strVenda.sCCF = "0" Else strVenda.sCCF = "'" & Replace(strVenda.sCCF, "'", "''") & "'"
            If strVenda.sCOD_CAIXA Is Nothing OrElse strVenda.sCOD_CAIXA = String.Empty Then strVenda.sCOD_CAIXA = "NULL" Else strVenda.sCOD_CAIXA = "'" & Replace(strVenda.sCOD_CAIXA, "'", "''") & "'"
            If strVenda.sFLG_COMISSAO Is Nothing OrElse strVenda.sFLG_COMISSAO = String.Empty Then strVenda.sFLG_COMISSAO = "NULL" Else strVenda.sFLG_COMISSAO = "'" & Replace(strVenda.sFLG_COMISSAO, "'", "''") & "'"
            If strVenda.sIDE_NOTA Is Nothing OrElse strVenda.sIDE_NOTA = String.Empty Then strVenda.sIDE_NOTA = "NULL" Else strVenda.sIDE_NOTA = "'" & Replace(strVenda.sIDE_NOTA, "'", "''") & "'"
            If strVenda.sFLG_NOTA Is Nothing OrElse strVenda.sFLG_NOTA = String.Empty Then strVenda.sFLG_NOTA = "NULL" Else strVenda.sFLG_NOTA = "'" & Replace(strVenda.sFLG_NOTA, "'", "''") & "'"
            If strVenda.sFLG_TIPO Is Nothing OrElse strVenda.sFLG_TIPO = String.Empty Then strVenda.sFLG_TIPO = "NULL" Else strVenda.sFLG_TIPO = "'" & Replace(strVenda.sFLG_TIPO, "'", "''") & "'"
            If strVenda.sSTS_DEVOLUCAO Is Nothing OrElse strVenda.sSTS_DEVOLUCAO = String.Empty Then strVenda.sSTS_DEVOLUCAO = "NULL" Else strVenda.sSTS_DEVOLUCAO = "'" & Replace(strVenda.sSTS_DEVOLUCAO, "'", "''") & "'"
            If strVenda.sDTA_LIBERADO Is Nothing OrElse strVenda.sDTA_LIBERADO = String.Empty Then strVenda.sDTA_LIBERADO = "NULL" Else strVenda.sDTA_LIBERADO = "'" & Replace(strVenda.sDTA_LIBERADO, "'", "''") & "'"
            If strVenda.sDTA_RECEBIDO Is Nothing OrElse strVenda.sDTA_RECEBIDO = String.Empty Then strVenda.sDTA_RECEBIDO = "NULL" Else strVenda.sDTA_RECEBIDO = "'" & Replace(strVenda.sDTA_RECEBIDO, "'", "''") & "'"
            If strVenda.sCOD_ENTREGADOR Is Nothing OrElse strVenda.sCOD_ENTREGADOR = String.Empty Then strVenda.sCOD_ENTREGADOR = "NULL" Else strVenda.sCOD_ENTREGADOR = "'" & Replace(strVenda.sCOD_ENTREGADOR, "'", "''") & "'"
            If strVenda.sCOD_TERMINAL Is Nothing OrElse strVenda.sCOD_TERMINAL = String.Empty Then strVenda.sCOD_TERMINAL = "NULL" Else strVenda.sCOD_TERMINAL = "'" & Replace(strVenda.sCOD_TERMINAL, "'", "''") & "'"
            If strVenda.sDTA_ORCAMENTO Is Nothing OrElse strVenda.sDTA_ORCAMENTO = String.Empty Then strVenda.sDTA_ORCAMENTO = "NULL" Else strVenda.sDTA_ORCAMENTO = "'" & Replace(strVenda.sDTA_ORCAMENTO, "'", "''") & "'"
            If strVenda.sNRO_ORCAMENTO Is Nothing OrElse strVenda.sNRO_ORCAMENTO = String.Empty Then strVenda.sNRO_ORCAMENTO = "NULL" Else strVenda.sNRO_ORCAMENTO = "'" & Replace(strVenda.sNRO_ORCAMENTO, "'", "''") & "'"

            ' The three key fields are formatted here instead of being bound, so an empty sale
            ' number or store code becomes NULL in the insert. The timestamp is sent as a quoted
            ' string, so the server has to convert its text form to the column's type.
            If strVenda.sNRO_VENDA Is Nothing OrElse strVenda.sNRO_VENDA = String.Empty Then strVenda.sNRO_VENDA = "NULL" Else strVenda.sNRO_VENDA = "'" & Replace(strVenda.sNRO_VENDA, "'", "''") & "'"
            If strVenda.sDTA_HRA_VENDA Is Nothing OrElse strVenda.sDTA_HRA_VENDA = String.Empty Then strVenda.sDTA_HRA_VENDA = "NULL" Else strVenda.sDTA_HRA_VENDA = "'" & Replace(strVenda.sDTA_HRA_VENDA, "'", "''") & "'"
            If strVenda.sCOD_LOJA Is Nothing OrElse strVenda.sCOD_LOJA = String.Empty Then strVenda.sCOD_LOJA = "NULL" Else strVenda.sCOD_LOJA = "'" & Replace(strVenda.sCOD_LOJA, "'", "''") & "'"
            If strVenda.sCOD_TIPO_FRETE Is Nothing OrElse strVenda.sCOD_TIPO_FRETE = String.Empty Then strVenda.sCOD_TIPO_FRETE = "NULL" Else strVenda.sCOD_TIPO_FRETE = "'" & Replace(strVenda.sCOD_TIPO_FRETE, "'", "''") & "'"
            If strVenda.sFLG_TIPO_SERVICO Is Nothing OrElse strVenda.sFLG_TIPO_SERVICO = String.Empty Then strVenda.sFLG_TIPO_SERVICO = "NULL" Else strVenda.sFLG_TIPO_SERVICO = "'" & Replace(strVenda.sFLG_TIPO_SERVICO, "'", "''") & "'"

            ' Value order matches the column list one to one and ends at VLR_SERVICO. Numeric
            ' fields use the same comma-to-dot replacement as InsertVenda.
            InsertVenda2 = "" & _
            "   INSERT INTO TB_VENDAS (" & vbCrLf & _
            "        NRO_VENDA," & vbCrLf & _
            "        DTA_HRA_VENDA, " & vbCrLf & _
            "        COD_LOJA," & vbCrLf & _
            "        STS_VENDA, " & vbCrLf & _
            "        COD_CAIXA, " & vbCrLf & _
            "        VLR_VENDA, " & vbCrLf & _
            "        COO," & vbCrLf & _
            "        CCF, " & vbCrLf & _
            "        FLG_COMISSAO," & vbCrLf & _
            "        IDE_NOTA," & vbCrLf & _
            "        PER_FATURA," & vbCrLf & _
            "        PER_DSC_CAIXA, " & vbCrLf & _
            "        FLG_NOTA," & vbCrLf & _
            "        VLR_TROCA," & vbCrLf & _
            "        STS_DEVOLUCAO," & vbCrLf & _
            "        DTA_LIBERADO," & vbCrLf & _
            "        DTA_RECEBIDO," & vbCrLf & _
            "        VLR_TROCO," & vbCrLf & _
            "        FLG_TIPO," & vbCrLf & _
            "        COD_ENTREGADOR," & vbCrLf & _
            "        COD_TERMINAL, " & vbCrLf & _
            "        DTA_ORCAMENTO," & vbCrLf & _
            "        NRO_ORCAMENTO, " & vbCrLf & _
            "        COD_TIPO_FRETE, " & vbCrLf & _
            "        FLG_TIPO_SERVICO, " & vbCrLf & _
            "        VLR_FRETE, " & vbCrLf & _
            "        PER_SERVICO, " & vbCrLf & _
            "        VLR_SERVICO)" & vbCrLf & _
            "     VALUES (" & vbCrLf & _
            "        " & strVenda.sNRO_VENDA & "," & vbCrLf & _
            "        " & strVenda.sDTA_HRA_VENDA & ", " & vbCrLf & _
            "        " & strVenda.sCOD_LOJA & "," & vbCrLf & _
            "        " & strVenda.sSTS_VENDA & ", " & vbCrLf & _
            "        " & strVenda.sCOD_CAIXA & "," & vbCrLf & _
            "        " & strVenda.dVLR_VENDA.ToString.Replace(",", ".") & ", " & vbCrLf & _
            "        " & strVenda.sCOO & ", " & vbCrLf & _
            "        " & strVenda.sCCF & "," & vbCrLf & _
            "        " & strVenda.sFLG_COMISSAO & ", " & vbCrLf & _
            "        " & strVenda.sIDE_NOTA & "," & vbCrLf & _
            "        " & strVenda.dPER_FATURA.ToString.Replace(",", ".") & "," & vbCrLf & _
            "        " & strVenda.dPER_DSC_CAIXA.ToString.Replace(",", ".") & "," & vbCrLf & _
            "        " & strVenda.sFLG_NOTA & "," & vbCrLf & _
            "        " & strVenda.dVLR_TROCA.ToString.Replace(",", ".") & ", " & vbCrLf & _
            "        " & strVenda.sSTS_DEVOLUCAO & ", " & vbCrLf & _
            "        " & strVenda.sDTA_LIBERADO & ", " & vbCrLf & _
            "        " & strVenda.sDTA_RECEBIDO & ", " & vbCrLf & _
            "        " & strVenda.dVLR_TROCO.ToString.Replace(",", ".") & "," & vbCrLf & _
            "        " & strVenda.sFLG_TIPO & ", " & vbCrLf & _
            "        " & strVenda.sCOD_ENTREGADOR & ", " & vbCrLf & _
            "        " & strVenda.sCOD_TERMINAL & "," & vbCrLf & _
            "        " & strVenda.sDTA_ORCAMENTO & "," & vbCrLf & _
            "        " & strVenda.sNRO_ORCAMENTO & ", " & vbCrLf & _
            "        " & strVenda.sCOD_TIPO_FRETE & ", " & vbCrLf & _
            "        " & strVenda.sFLG_TIPO_SERVICO & "," & vbCrLf & _
            "        " & strVenda.dVLR_FRETE.ToString.Replace(",", ".") & "," & vbCrLf & _
            "        " & strVenda.dPER_SERVICO.ToString.Replace(",", ".") & "," & vbCrLf & _
            "        " & strVenda.dVLR_SERVICO.ToString.Replace(",", ".") & ")" & vbCrLf

        Catch ex As Exception
            ' Failure returns an empty string, as in InsertVenda.
            InsertVenda2 = String.Empty
        End Try
    End Function
    Public Shared Function InterEstadual() As String
        Try
            ' PER_IDESTINO and PER_IORIGEM depend on the server clock: from a fixed cutoff date
            ' onward they are always 100 and 0. Before it they come from the TB_ICMS row whose
            ' NRO_ANO equals the current year, taken as the first four characters of CONVERT style
            ' 112 (yyyymmdd). The TB_REDUCAO join tests only @UF, @CODLOJA and @CODPRODUTO and
            ' none of the ICMS row's columns. Several reduction rows for that key would therefore
            ' each repeat the ICMS row.
            InterEstadual = "" & _
           "SELECT " & vbCrLf & _
           "  ISNULL((SELECT TB_INTER_ESTADUAL.PER_ALIQUOTA " & vbCrLf & _
           "           FROM TB_INTER_ESTADUAL" & vbCrLf & _
           "           WHERE" & vbCrLf & _
           "           TB_INTER_ESTADUAL.FLAG_INTER_ESTADUAL = @FLGOPERACAO AND " & vbCrLf & _
           "           TB_INTER_ESTADUAL.COD_INTER_ESTADUAL = @UF AND " & vbCrLf & _
           "           TB_INTER_ESTADUAL.COD_LOJA = @CODLOJA ),0) AS PER_INTER ," & vbCrLf & _
           "  ISNULL(TB_ICMS_RELACIONADO.PER_ORIGEM,0) AS PER_ORIGEM, " & vbCrLf & _
           "  ISNULL(TB_ICMS_RELACIONADO.PER_DESTINO,0) AS PER_DESTINO, " & vbCrLf & _
           "  CASE WHEN GETDATE() >= '20200101' THEN 100 ELSE  " & vbCrLf & _
           "  ISNULL((SELECT PER_DESTINO FROM TB_ICMS " & vbCrLf & _
           "           WHERE" & vbCrLf & _
           "           NRO_ANO = SUBSTRING(CONVERT(VARCHAR,GETDATE(),112),1,4)),0) END AS PER_IDESTINO,  " & vbCrLf & _
           "  CASE WHEN GETDATE() >= '20200101' THEN 0 ELSE " & vbCrLf & _
           "  ISNULL((SELECT PER_ORIGEM FROM TB_ICMS " & vbCrLf & _
           "           WHERE" & vbCrLf & _
           "           NRO_ANO = SUBSTRING(CONVERT(VARCHAR,GETDATE(),112),1,4)),0) END AS PER_IORIGEM, " & vbCrLf & _
           "  ISNULL(TB_REDUCAO.PER_REDUCAO,0) AS PER_REDUCAO " & vbCrLf & _
           "  FROM TB_ICMS_RELACIONADO " & vbCrLf & _
           " LEFT OUTER JOIN TB_REDUCAO ON " & vbCrLf & _
           " TB_REDUCAO.UF = @UF AND " & vbCrLf & _
           " TB_REDUCAO.COD_LOJA = @CODLOJA AND " & vbCrLf & _
           " TB_REDUCAO.COD_PRODUTO = @CODPRODUTO " & vbCrLf & _
           "  WHERE" & vbCrLf & _
           "  TB_ICMS_RELACIONADO.COD_LOJA = @CODLOJA AND " & vbCrLf & _
           "  TB_ICMS_RELACIONADO.UF = @UF AND" & vbCrLf & _
           "  TB_ICMS_RELACIONADO.PER_ORIGEM=@PERORIGEM" & vbCrLf

        Catch ex As Exception
            ' An empty string signals failure, matching the other builders.
            InterEstadual = String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Returns a batch of two SELECT statements, so the reader receives two result sets in this
    ''' order. The first lists budgets for the store and attendant from sDtOrc onward, newest first.
    ''' It excludes statuses C, Q and D, the budget numbered sVdaAtual, and any with a value of 0 or
    ''' less. All four arguments are inlined as quoted literals with single quotes doubled. There is
    ''' no Try here, so an exception reaches the caller instead of becoming an empty string.
    ''' </summary>
    Public Shared Function OrcamentoAberto(ByVal sCodLoja As String, ByVal sDtOrc As String, ByVal sCodUser As String, ByVal sVdaAtual As String) As String
        OrcamentoAberto = " select " & vbCrLf & _
                          " * " & vbCrLf & _
                          " FROM TB_ORCAMENTOS " & vbCrLf & _
                          " where " & vbCrLf & _
                          " cod_loja = '" & Replace(sCodLoja, "'", "''") & "' and " & vbCrLf & _
                          " DTA_ORCAMENTO >= '" & Replace(sDtOrc, "'", "''") & "' AND " & vbCrLf & _
                          " COD_ATENDENTE = '" & Replace(sCodUser, "'", "''") & "' AND " & vbCrLf & _
                          " STS_ORCAMENTO NOT IN ('C','Q','D') AND " & vbCrLf & _
                          " NRO_ORCAMENTO <> '" & Replace(sVdaAtual, "'", "''") & "' AND " & vbCrLf & _
                          " VLR_ORCAMENTO > 0 " & vbCrLf & _
                          " ORDER BY DTA_ORCAMENTO DESC " & vbCrLf

        ' The second statement returns every item line for the store since sDtOrc, ordered by
        ' IDE_SEQFIS, without the attendant, status or value filters. It can therefore hold items
        ' of budgets missing from the first set, and the caller has to match items to budgets by
        ' their keys.
        OrcamentoAberto += " SELECT " & vbCrLf & _
                           " * " & vbCrLf & _
                           " FROM TB_ITENS_ORCAMENTO " & vbCrLf & _
                           " WHERE " & vbCrLf & _
                           " COD_LOJA = '" & Replace(sCodLoja, "'", "''") & "' AND   " & vbCrLf & _
                           " DTA_ORCAMENTO >= '" & Replace(sDtOrc, "'", "''") & "' " & vbCrLf & _
                           " ORDER BY IDE_SEQFIS " & vbCrLf
    End Function
    ''' <summary>
    ''' Returns one query for budget headers with client, consumer, attendant, loyalty-program and
    ''' invoice details. It always filters by store and optionally by budget number and date. Every
    ''' filter value is inlined as a quoted literal with single quotes doubled, and any exception
    ''' yields an empty string.
    ''' </summary>
    Public Shared Function OrcamentosEtq(ByVal sCodloja As String, ByVal sOrcamento As String, ByVal sDtOrcamento As String) As String
        Try
            ' DISTINCT matters because the join to TB_ITENS_ORCAMENTO yields one row per item
            ' while no item column is selected; without it each budget would repeat once per item.
            ' The decimal scale is read from ProPublicas.iCasasVlr when the string is built, so 2
            ' gives DECIMAL(10,2). HORAS joins style 103 (dd/mm/yyyy) with the first eight
            ' characters of style 114 (hh:mi:ss). Invoice columns are reached only through a
            ' TB_VENDAS row with the same number and store and either timestamp matching. A budget
            ' with no such sale gets the ISNULL defaults.
            OrcamentosEtq = " SELECT DISTINCT " & vbCrLf & _
                            " O.COD_LOJA, " & vbCrLf & _
                            " O.STS_ORCAMENTO, " & vbCrLf & _
                            " O.NRO_ORCAMENTO, " & vbCrLf & _
                            " O.COD_CLIENTE, " & vbCrLf & _
                            " C.NOME_FANTASIA, " & vbCrLf & _
                            " C.NRO_DDD AS DDD_CLIENTE, " & vbCrLf & _
                            " C.NRO_FONE AS FONE_CLIENTE," & vbCrLf & _
                            " ISNULL(C.MUNICIPIO, '') AS MUNICIPIO_CLIENTE," & vbCrLf & _
                            " ISNULL(C.NOME_LOGRADOURO,'') AS ENDERECO_CLIENTE, " & vbCrLf & _
                            " ISNULL(C.BAIRRO,'') AS BAIRRO_CLIENTE, " & vbCrLf & _
                            " ISNULL(C.NRO_CEP,'') AS CEP_CLIENTE," & vbCrLf & _
                            " ISNULL(C.UF, '') AS UF_CLIENTE," & vbCrLf & _
                            " O.COD_DEPENDENTE AS COD_CONSUMIDOR, " & vbCrLf & _
                            " ISNULL(D.NOME_CONSUMIDOR,'') AS NOME_CONSUMIDOR, " & vbCrLf & _
                            " O.COD_ATENDENTE AS COD_VENDEDOR, " & vbCrLf & _
                            " US.DSC_USUARIO_SISTEMA, " & vbCrLf & _
                            " O.DTA_ORCAMENTO, " & vbCrLf & _
                            " (CONVERT(VARCHAR,O.DTA_ORCAMENTO,103) + ' ' + CONVERT(CHAR(8),O.DTA_ORCAMENTO,114)) AS HORAS, " & vbCrLf & _
                            " CONVERT(CHAR(8),O.DTA_ORCAMENTO,114) AS HORAS1, " & vbCrLf & _
                            " CONVERT(DECIMAL(10," & Almevik.ProPublicas.iCasasVlr & "), " & vbCrLf & _
                            " ISNULL(O.VLR_ORCAMENTO,0)) AS VLR_VENDA, " & vbCrLf & _
                            " ISNULL(O.VLR_TROCA, 0) AS VLR_TROCA," & vbCrLf & _
                            " O.COD_TIPO_DESCONTO, " & vbCrLf & _
                            " O.DSC_OBSERVACAO, " & vbCrLf & _
                            " O.COD_ENTREGADOR, " & vbCrLf & _
                            " ISNULL(O.PER_DESCONTO,0) AS PER_DESCONTO," & vbCrLf & _
                            " O.COD_PBM," & vbCrLf & _
                            " O.NRO_AUTORIZACAO, " & vbCrLf & _
                            " O.NRO_CARTAO AS NRO_CARTAO_PBM, " & vbCrLf & _
                            " OP.FLG_FIDELIDADE, " & vbCrLf & _
                            " OP.FLG_PROGRAMA, " & vbCrLf & _
                            " OP.FLG_SENHA, " & vbCrLf & _
                            " OP.COD_CONVENIO, " & vbCrLf & _
                            " ISNULL(OP.QTD_PONTOS,0) AS QTD_PONTOS, " & vbCrLf & _
                            " ISNULL(O.FLG_EXPEDICAO, '') AS FLG_EXPEDICAO, " & vbCrLf & _
                            " ISNULL(O.FLG_IMPRESSAO, 'N') AS FLG_IMPRESSAO, " & vbCrLf & _
                            " ISNULL(TRA_QVOL, 0) AS TRA_QVOL, " & vbCrLf & _
                            " ISNULL(TRA_NVOL, '') AS TRA_NVOL, " & vbCrLf & _
                            " ISNULL(TRA_PESOL, 0) AS TRA_PESOL, " & vbCrLf & _
                            " ISNULL(TRA_PESOB, 0) AS TRA_PESOB, " & vbCrLf & _
                            " ISNULL(NTF.NRO_NOTA, '') AS NRO_NOTA, " & vbCrLf & _
                            " ISNULL(NTF.DSC_FANTASIA_TRANS, '') AS DSC_FANTASIA_TRANS, " & vbCrLf & _
                            " ISNULL(NTF.QTA_TRANS, 0) AS QTA_TRANS, " & vbCrLf & _
                            " ISNULL(NTF.IDE_NOTA, 0) AS IDE_NOTA, " & vbCrLf & _
                            " ISNULL(NTF.DTA_EMISSAO,'') AS DTA_EMISSAO" & vbCrLf & _
                            " FROM TB_ORCAMENTOS O " & vbCrLf & _
                            " LEFT OUTER JOIN TB_CLIENTE C On " & vbCrLf & _
                            " C.COD_CLIENTE = O.COD_CLIENTE " & vbCrLf & _
                            " LEFT OUTER JOIN TB_CONSUMIDOR_SEC D On " & vbCrLf & _
                            " D.COD_CLIENTE = C.COD_CLIENTE And " & vbCrLf & _
                            " D.COD_DEPENDENTE = O.COD_DEPENDENTE And " & vbCrLf & _
                            " D.COD_CONSUMIDOR = (Select TOP 1 COD_CONSUMIDOR FROM TB_CONSUMIDOR_SEC WHERE COD_CLIENTE = C.COD_CLIENTE And COD_DEPENDENTE = O.COD_DEPENDENTE)" & vbCrLf & _
                            " LEFT OUTER JOIN TB_USUARIO_SISTEMA US On " & vbCrLf & _
                            " US.COD_USUARIO_SISTEMA = O.COD_ATENDENTE " & vbCrLf & _
                            " LEFT OUTER JOIN TB_ITENS_ORCAMENTO I On " & vbCrLf & _
                            " I.NRO_ORCAMENTO = O.NRO_ORCAMENTO " & vbCrLf & _
                            " And I.DTA_ORCAMENTO = O.DTA_ORCAMENTO " & vbCrLf & _
                            " And I.COD_LOJA = O.COD_LOJA " & vbCrLf & _
                            " LEFT OUTER JOIN TB_VENDAS V On " & vbCrLf & _
                            " V.NRO_VENDA = O.NRO_ORCAMENTO " & vbCrLf & _
                            " And V.COD_LOJA = O.COD_LOJA " & vbCrLf & _
                            " And (V.DTA_HRA_VENDA = O.DTA_ULT_ALTERACAO Or V.DTA_ORCAMENTO = O.DTA_ORCAMENTO ) " & vbCrLf & _
                            " LEFT OUTER JOIN TB_NOTA NTF On" & vbCrLf & _
                            " V.COD_LOJA = NTF.COD_LOJA And " & vbCrLf & _
                            " V.IDE_NOTA = NTF.IDE_NOTA" & vbCrLf & _
                            " LEFT OUTER JOIN TB_ORCAMENTO_PBM OP On " & vbCrLf & _
                            " OP.NRO_ORCAMENTO = O.NRO_ORCAMENTO And " & vbCrLf & _
                            " OP.DTA_ORCAMENTO = O.DTA_ORCAMENTO And " & vbCrLf & _
                            " OP.COD_LOJA = O.COD_LOJA " & vbCrLf & _
                            " WHERE " & vbCrLf & _
                            " O.COD_LOJA= '" & Replace(sCodloja, "'", "''") & "' " & vbCrLf
            ' Each optional filter is skipped when its argument is empty, and because VB's <>
            ' treats Nothing as equal to String.Empty, Nothing skips it too. Both filters are
            ' appended before the ORDER BY, which must stay last for the statement to parse.
            If sOrcamento <> String.Empty Then OrcamentosEtq += " AND O.NRO_ORCAMENTO ='" & Replace(sOrcamento, "'", "''") & "'" & vbCrLf
            If sDtOrcamento <> String.Empty Then OrcamentosEtq += " AND O.DTA_ORCAMENTO ='" & Replace(sDtOrcamento, "'", "''") & "' " & vbCrLf
            OrcamentosEtq += " ORDER BY DTA_ORCAMENTO, NRO_ORCAMENTO"
        Catch ex As Exception
            ' Failure returns an empty string, as with the other builders.
            OrcamentosEtq = String.Empty
        End Try
    End Function

End Class
