' Builds SQL command text for a per-client, per-consumer tracking table of health readings, for
' copying an existing sale under a new date and time, for summing gift points and for changing
' sale status and a client's due date. Every shared function returns a string and runs no SQL
' itself; most texts use named parameters such as @CODCLI that the caller must bind before running
' them. Each function catches any exception and returns String.Empty, so an empty result means an
' unknown type code or a failure while building. The copy statements read rows stored at @DTA and
' write new ones stamped @DTAVENDA, so the source sale must already exist under the same number.
Imports System.Data.SqlClient
Imports Auxiliares
Imports Conexao
Imports Almevik

Partial Public Class ComandoTxt

    ''' <summary>
    ''' Picks one of two reads from TB_ACOMPANHAMENTO by type code. "A" returns rows for one client,
    ''' consumer and status together with names, and "B" returns the single newest active row.
    ''' </summary>
    Public Shared Function Acompanhamento(ByVal sTipo As String) As String
        Try 'Busca o acompanhamento gerado nas vendas
            ' ToUpper makes the code case-insensitive, so "b" selects the "B" query. A Nothing
            ' sTipo throws here, and the Catch turns that into an empty string.
            Select Case sTipo.ToUpper
                ' Both joins are LEFT OUTER, so a tracking row is still returned when no client or
                ' secondary-consumer row matches; NOME_FANTASIA and the consumer columns then come
                ' back NULL. The consumer join matches on client and consumer code together.
                Case "A"
                    Return " SELECT " & vbCrLf &
                        " TB_ACOMPANHAMENTO.*, " & vbCrLf &
                        " TB_CLIENTE.NOME_FANTASIA, " & vbCrLf &
                        " TB_CONSUMIDOR_SEC.NOME_CONSUMIDOR, " & vbCrLf &
                        " TB_CONSUMIDOR_SEC.COD_CONSUMIDOR_RELAC, " & vbCrLf &
                        " TB_CONSUMIDOR_SEC.COD_DEPENDENTE " & vbCrLf &
                        " FROM TB_ACOMPANHAMENTO " & vbCrLf &
                        " LEFT OUTER JOIN TB_CLIENTE ON " & vbCrLf &
                        " TB_ACOMPANHAMENTO.COD_CLIENTE = TB_CLIENTE.COD_CLIENTE " & vbCrLf &
                        " LEFT OUTER JOIN TB_CONSUMIDOR_SEC ON " & vbCrLf &
                        " TB_ACOMPANHAMENTO.COD_CLIENTE = TB_CONSUMIDOR_SEC.COD_CLIENTE AND " & vbCrLf &
                        " TB_ACOMPANHAMENTO.COD_CONSUMIDOR = TB_CONSUMIDOR_SEC.COD_CONSUMIDOR " & vbCrLf &
                        " WHERE " & vbCrLf &
                        " TB_ACOMPANHAMENTO.COD_CLIENTE = @CODCLI AND " & vbCrLf &
                        " STATUS_ACOMPANHAMENTO = @STATUS AND " & vbCrLf &
                        " TB_ACOMPANHAMENTO.COD_CONSUMIDOR = @CODCON "
                ' TOP 1 with ORDER BY DTA_ACOMPANHAMENTO DESC yields the most recent active row.
                ' ISNULL turns missing numbers into 0 and missing dates into a fixed default date
                ' literal, so readers get no DBNull in those columns. QTD_ACIDO, DSC_VISITA and
                ' DSC_RESPONSAVEL are not wrapped and can still be NULL.
                Case "B"
                    Return " SELECT TOP 1 " & vbCrLf &
                        " ISNULL(NRO_PRESSAO_DE,0) AS NRO_PRESSAO_DE , " & vbCrLf &
                        " ISNULL(NRO_PRESSAO_POR,0) AS NRO_PRESSAO_POR , " & vbCrLf &
                        " ISNULL(QTD_GLICEMIA,0) AS QTD_GLICEMIA , " & vbCrLf &
                        " ISNULL(QTD_COLESTEROL,0) AS QTD_COLESTEROL , " & vbCrLf &
                        " ISNULL(QTD_TRI,0) AS QTD_TRI , " & vbCrLf &
                        " ISNULL(QTD_PESO,0) AS QTD_PESO , " & vbCrLf &
                        " ISNULL(DTA_TRI, '19000101 00:00:00') AS DTA_TRI , " & vbCrLf &
                        " ISNULL(DTA_ACIDO, '19000101 00:00:00') AS DTA_ACIDO , " & vbCrLf &
                        " ISNULL(DTA_VISITA, '19000101 00:00:00') AS DTA_VISITA , " & vbCrLf &
                        " ISNULL(DTA_PRESSAO, '19000101 00:00:00') AS DTA_PRESSAO , " & vbCrLf &
                        " ISNULL(DTA_GLICEMIA, '19000101 00:00:00') AS DTA_GLICEMIA , " & vbCrLf &
                        " ISNULL(DTA_COLESTEROL, '19000101 00:00:00') AS DTA_COLESTEROL , " & vbCrLf &
                        " ISNULL(DTA_PESO, '19000101 00:00:00') AS DTA_PESO , " & vbCrLf &
                        " ISNULL(DTA_ACOMPANHAMENTO, '19000101 00:00:00') AS DTA_ACOMPANHAMENTO , " & vbCrLf &
                        " STATUS_ACOMPANHAMENTO , " & vbCrLf &
                        " COD_LOJA , " & vbCrLf &
                        " COD_CLIENTE , " & vbCrLf &
                        " COD_CONSUMIDOR , " & vbCrLf &
                        " ISNULL(NRO_HDL,0) AS NRO_HDL , " & vbCrLf &
                        " ISNULL(NRO_LDL,0) AS NRO_LDL , " & vbCrLf &
                        " ISNULL(NRO_VLDL,0) AS NRO_VLDL , " & vbCrLf &
                        " QTD_ACIDO , " & vbCrLf &
                        " DSC_VISITA , " & vbCrLf &
                        " DSC_RESPONSAVEL " & vbCrLf &
                        " FROM TB_ACOMPANHAMENTO " & vbCrLf &
                        " WHERE " & vbCrLf &
                        " COD_CLIENTE = @CODCLI AND " & vbCrLf &
                        " COD_CONSUMIDOR = @CODCON AND " & vbCrLf &
                        " STATUS_ACOMPANHAMENTO = 'A' " & vbCrLf &
                        " ORDER BY DTA_ACOMPANHAMENTO DESC"
                ' An unrecognised code returns an empty string, not an exception, so callers must
                ' test for String.Empty before running the text.
                Case Else
                    Return String.Empty
            End Select
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Lists dependent codes and names for a client and consumer. The COD_CONSUMIDOR =
    ''' COD_CONSUMIDOR_RELAC condition keeps only TB_CONSUMIDOR_SEC rows whose relation code equals
    ''' the consumer's own code.
    ''' </summary>
    Public Shared Function Acomp_Dependente() As String
        Try 'Retorna os dependentes do cliente
            Return " SELECT " & vbCrLf &
                " COD_DEPENDENTE, " & vbCrLf &
                " NOME_CONSUMIDOR " & vbCrLf &
                " FROM TB_CONSUMIDOR_SEC " & vbCrLf &
                " WHERE " & vbCrLf &
                " COD_CLIENTE = @CODCLI AND " & vbCrLf &
                " COD_CONSUMIDOR = @CODCON AND " & vbCrLf &
                " COD_CONSUMIDOR = COD_CONSUMIDOR_RELAC "
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Builds updates that find the row by matching every stored column against its old value, not
    ''' by a key. "A" changes only the status, and "B" rewrites the whole row. Any rows that hold
    ''' identical values are all updated together. Under SQL equality a column stored as NULL
    ''' matches no parameter, so such a row is not found.
    ''' </summary>
    Public Shared Function Atualiza_Acompanhamento(ByVal sTipo As String) As String
        Try 'Atualiza as informações de acompanhamento
            Select Case sTipo.ToUpper
                Case "A"
                    ' Every WHERE parameter must be bound even though only @STATUS changes.
                    ' @PRESAOPOR is spelled that way in the text, and the caller must bind it with
                    ' exactly that name.
                    Return " UPDATE TB_ACOMPANHAMENTO SET " & vbCrLf &
                        " STATUS_ACOMPANHAMENTO = @STATUS  " & vbCrLf &
                        " WHERE " & vbCrLf &
                        " COD_CLIENTE = @CODCLI AND COD_CONSUMIDOR=@CODCON AND " & vbCrLf &
                        " NRO_PRESSAO_DE = @PRESSAODE AND " & vbCrLf &
                        " NRO_PRESSAO_POR = @PRESAOPOR AND " & vbCrLf &
                        " QTD_GLICEMIA = @GLICEMIA AND " & vbCrLf &
                        " QTD_COLESTEROL = @COLESTEROL AND " & vbCrLf &
                        " QTD_TRI = @TRI AND " & vbCrLf &
                        " QTD_PESO = @PESO AND " & vbCrLf &
                        " DTA_TRI = @DTATRI AND " & vbCrLf &
                        " DTA_ACIDO = @DTAACIDO AND " & vbCrLf &
                        " DTA_VISITA = @DTAVISITA AND " & vbCrLf &
                        " DTA_PRESSAO = @DTAPRESSAO AND " & vbCrLf &
                        " DTA_GLICEMIA = @DTAGLICEMIA AND " & vbCrLf &
                        " DTA_COLESTEROL = @DTACOLESTEROL AND " & vbCrLf &
                        " DTA_PESO = @DTAPESO AND " & vbCrLf &
                        " DTA_ACOMPANHAMENTO = @DTAACOMP AND " & vbCrLf &
                        " COD_LOJA = @CODLOJA AND " & vbCrLf &
                        " NRO_HDL = @HDL AND " & vbCrLf &
                        " NRO_LDL = @LDL AND " & vbCrLf &
                        " NRO_VLDL = @VLDL AND " & vbCrLf &
                        " QTD_ACIDO = @ACIDO AND " & vbCrLf &
                        " DSC_VISITA = @VISITA AND " & vbCrLf &
                        " DSC_RESPONSAVEL = @RESPONSAVEL "
                ' SET values use the same names with a "1" suffix, so the old and new values are
                ' bound side by side. For example, @PESO = 80 finds the row and @PESO1 = 78 is
                ' written. Key columns COD_CLIENTE and COD_CONSUMIDOR can also change through
                ' @CODCLI1 and @CODCON1.
                Case "B"
                    Return " UPDATE TB_ACOMPANHAMENTO SET " & vbCrLf &
                        " NRO_PRESSAO_DE = @PRESSAODE1, " & vbCrLf &
                        " NRO_PRESSAO_POR = @PRESAOPOR1, " & vbCrLf &
                        " QTD_GLICEMIA = @GLICEMIA1, " & vbCrLf &
                        " QTD_COLESTEROL = @COLESTEROL1, " & vbCrLf &
                        " QTD_TRI = @TRI1, " & vbCrLf &
                        " QTD_PESO = @PESO1, " & vbCrLf &
                        " DTA_TRI = @DTATRI1, " & vbCrLf &
                        " DTA_ACIDO = @DTAACIDO1, " & vbCrLf &
                        " DTA_VISITA = @DTAVISITA1, " & vbCrLf &
                        " DTA_PRESSAO = @DTAPRESSAO1, " & vbCrLf &
                        " DTA_GLICEMIA = @DTAGLICEMIA1, " & vbCrLf &
                        " DTA_COLESTEROL = @DTACOLESTEROL1, " & vbCrLf &
                        " DTA_PESO = @DTAPESO1, " & vbCrLf &
                        " DTA_ACOMPANHAMENTO = @DTAACOMP1, " & vbCrLf &
                        " STATUS_ACOMPANHAMENTO = @STATUS1 , " & vbCrLf &
                        " COD_LOJA = @CODLOJA1, " & vbCrLf &
                        " COD_CLIENTE = @CODCLI1, " & vbCrLf &
                        " COD_CONSUMIDOR = @CODCON1, " & vbCrLf &
                        " NRO_HDL = @HDL1, " & vbCrLf &
                        " NRO_LDL = @LDL1, " & vbCrLf &
                        " NRO_VLDL = @VLDL1, " & vbCrLf &
                        " QTD_ACIDO = @ACIDO1, " & vbCrLf &
                        " DSC_VISITA = @VISITA1, " & vbCrLf &
                        " DSC_RESPONSAVEL = @RESPONSAVEL1 " & vbCrLf &
                        " WHERE COD_CLIENTE = @CODCLI AND COD_CONSUMIDOR=@CODCON AND " & vbCrLf &
                        " NRO_PRESSAO_DE = @PRESSAODE AND " & vbCrLf &
                        " NRO_PRESSAO_POR = @PRESAOPOR AND " & vbCrLf &
                        " QTD_GLICEMIA = @GLICEMIA AND " & vbCrLf &
                        " QTD_COLESTEROL = @COLESTEROL AND " & vbCrLf &
                        " QTD_TRI = @TRI AND " & vbCrLf &
                        " QTD_PESO = @PESO AND " & vbCrLf &
                        " DTA_TRI = @DTATRI AND " & vbCrLf &
                        " DTA_ACIDO = @DTAACIDO AND " & vbCrLf &
                        " DTA_VISITA = @DTAVISITA AND " & vbCrLf &
                        " DTA_PRESSAO = @DTAPRESSAO AND " & vbCrLf &
                        " DTA_GLICEMIA = @DTAGLICEMIA AND " & vbCrLf &
                        " DTA_COLESTEROL = @DTACOLESTEROL AND " & vbCrLf &
                        " DTA_PESO = @DTAPESO AND " & vbCrLf &
                        " DTA_ACOMPANHAMENTO = @DTAACOMP AND " & vbCrLf &
                        " COD_LOJA = @CODLOJA AND " & vbCrLf &
                        " NRO_HDL = @HDL AND " & vbCrLf &
                        " NRO_LDL = @LDL AND " & vbCrLf &
                        " NRO_VLDL = @VLDL AND " & vbCrLf &
                        " QTD_ACIDO = @ACIDO AND " & vbCrLf &
                        " DSC_VISITA = @VISITA AND " & vbCrLf &
                        " DSC_RESPONSAVEL = @RESPONSAVEL "
                Case Else
                    Return String.Empty
            End Select
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Inserts one tracking row with 24 columns and 24 parameters matched by position.
    ''' DTA_ACOMPANHAMENTO sits before DTA_VISITA in both lists, so any edit must keep the two lists
    ''' in the same order. The parameter names equal those in the WHERE clauses of
    ''' Atualiza_Acompanhamento, so one set of bound values can serve both.
    ''' </summary>
    Public Shared Function Inserir_Acompanhamento() As String
        Try 'Insere um acompanhamento caso esteja em branco
            Return " INSERT INTO TB_ACOMPANHAMENTO(" & vbCrLf &
                " NRO_PRESSAO_DE , " & vbCrLf &
                " NRO_PRESSAO_POR , " & vbCrLf &
                " QTD_GLICEMIA , " & vbCrLf &
                " QTD_COLESTEROL , " & vbCrLf &
                " QTD_TRI , " & vbCrLf &
                " QTD_PESO , " & vbCrLf &
                " DTA_TRI , " & vbCrLf &
                " DTA_ACIDO , " & vbCrLf &
                " DTA_ACOMPANHAMENTO , " & vbCrLf &
                " DTA_VISITA , " & vbCrLf &
                " DTA_PRESSAO , " & vbCrLf &
                " DTA_GLICEMIA , " & vbCrLf &
                " DTA_COLESTEROL , " & vbCrLf &
                " DTA_PESO , " & vbCrLf &
                " STATUS_ACOMPANHAMENTO , " & vbCrLf &
                " COD_LOJA , " & vbCrLf &
                " COD_CLIENTE , " & vbCrLf &
                " COD_CONSUMIDOR , " & vbCrLf &
                " NRO_HDL , " & vbCrLf &
                " NRO_LDL , " & vbCrLf &
                " NRO_VLDL , " & vbCrLf &
                " QTD_ACIDO , " & vbCrLf &
                " DSC_VISITA , " & vbCrLf &
                " DSC_RESPONSAVEL " & vbCrLf &
                " )Values( " & vbCrLf &
                " @PRESSAODE, " & vbCrLf &
                " @PRESAOPOR, " & vbCrLf &
                " @GLICEMIA, " & vbCrLf &
                " @COLESTEROL, " & vbCrLf &
                " @TRI, " & vbCrLf &
                " @PESO, " & vbCrLf &
                " @DTATRI, " & vbCrLf &
                " @DTAACIDO, " & vbCrLf &
                " @DTAACOMP, " & vbCrLf &
                " @DTAVISITA, " & vbCrLf &
                " @DTAPRESSAO, " & vbCrLf &
                " @DTAGLICEMIA, " & vbCrLf &
                " @DTACOLESTEROL, " & vbCrLf &
                " @DTAPESO, " & vbCrLf &
                " @STATUS, " & vbCrLf &
                " @CODLOJA, " & vbCrLf &
                " @CODCLI, " & vbCrLf &
                " @CODCON, " & vbCrLf &
                " @HDL, " & vbCrLf &
                " @LDL, " & vbCrLf &
                " @VLDL, " & vbCrLf &
                " @ACIDO, " & vbCrLf &
                " @VISITA, " & vbCrLf &
                " @RESPONSAVEL ) "
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Returns the same null-safe column list as type "B" of Acompanhamento, but with no TOP or
    ''' ORDER BY, so every matching row comes back in no fixed order. The function name is used as
    ''' the result variable, so the text built here is what returns, with the status filter appended
    ''' below.
    ''' </summary>
    Public Shared Function Pesquisa_Acompanhamento(ByVal bAtivo As Boolean) As String
        Try 'Pesquisa no banco as informações de acompanhamento, para atualizar nas vendas
            Pesquisa_Acompanhamento = "SELECT " & vbCrLf &
                " ISNULL(NRO_PRESSAO_DE,0) AS NRO_PRESSAO_DE , " & vbCrLf &
                " ISNULL(NRO_PRESSAO_POR,0) AS NRO_PRESSAO_POR , " & vbCrLf &
                " ISNULL(QTD_GLICEMIA,0) AS QTD_GLICEMIA , " & vbCrLf &
                " ISNULL(QTD_COLESTEROL,0) AS QTD_COLESTEROL , " & vbCrLf &
                " ISNULL(QTD_TRI,0) AS QTD_TRI , " & vbCrLf &
                " ISNULL(QTD_PESO,0) AS QTD_PESO , " & vbCrLf &
                " ISNULL(DTA_TRI, '19000101 00:00:00') AS DTA_TRI , " & vbCrLf &
                " ISNULL(DTA_ACIDO, '19000101 00:00:00') AS DTA_ACIDO , " & vbCrLf &
                " ISNULL(DTA_VISITA, '19000101 00:00:00') AS DTA_VISITA , " & vbCrLf &
                " ISNULL(DTA_PRESSAO, '19000101 00:00:00') AS DTA_PRESSAO , " & vbCrLf &
                " ISNULL(DTA_GLICEMIA, '19000101 00:00:00') AS DTA_GLICEMIA , " & vbCrLf &
                " ISNULL(DTA_COLESTEROL, '19000101 00:00:00') AS DTA_COLESTEROL , " & vbCrLf &
                " ISNULL(DTA_PESO, '19000101 00:00:00') AS DTA_PESO , " & vbCrLf &
                " ISNULL(DTA_ACOMPANHAMENTO, '19000101 00:00:00') AS DTA_ACOMPANHAMENTO , " & vbCrLf &
                " STATUS_ACOMPANHAMENTO , " & vbCrLf &
                " COD_LOJA , " & vbCrLf &
                " COD_CLIENTE , " & vbCrLf &
                " COD_CONSUMIDOR , " & vbCrLf &
                " ISNULL(NRO_HDL,0) AS NRO_HDL , " & vbCrLf &
                " ISNULL(NRO_LDL,0) AS NRO_LDL , " & vbCrLf &
                " ISNULL(NRO_VLDL,0) AS NRO_VLDL , " & vbCrLf &
                " QTD_ACIDO , " & vbCrLf &
                " DSC_VISITA , " & vbCrLf &
                " DSC_RESPONSAVEL " & vbCrLf &
                " FROM TB_ACOMPANHAMENTO " & vbCrLf &
                " WHERE " & vbCrLf &
                " COD_CLIENTE = @CODCLI AND " & vbCrLf &
                " COD_CONSUMIDOR = @CODCON "

            ' True filters on status 'A' and False on status 'E'. No value of bAtivo leaves the
            ' status unfiltered.
            If bAtivo = True Then
                Pesquisa_Acompanhamento = Pesquisa_Acompanhamento & " AND STATUS_ACOMPANHAMENTO = 'A' "
            Else
                Pesquisa_Acompanhamento = Pesquisa_Acompanhamento & " AND STATUS_ACOMPANHAMENTO = 'E' "
            End If

        Catch ex As Exception
            ' Any exception while building overrides the partly built text with an empty string.
            Return String.Empty
        End Try

    End Function

    Public Shared Function Atualiza_Valor_Venda(ByVal sTipo As String) As String
        Try
            Select Case sTipo.ToUpper
                Case "A"
                    Return " UPDATE TB_VENDAS SET " & vbCrLf &
                        " VLR_VENDA = @VALORVENDA " & vbCrLf &
                        " WHERE " & vbCrLf &
                        " NRO_VENDA = @NROVENDA AND " & vbCrLf &
                        " COD_LOJA = @CODLOJA AND " & vbCrLf &
                        " DTA_HRA_VENDA = @DTAVENDA "
                Case "B"
                    ' Divides the item value and each discount by @PARCELAS on the sale's 'V'
                    ' rows. For example, with @PARCELAS = 3 a VLR_ITEM of 90 becomes 30, and
                    ' running it again makes it 10, because it divides the current value. A
                    ' @PARCELAS of 0 makes SQL Server raise a divide-by-zero error when the
                    ' statement runs.
                    Return " UPDATE TB_ITENS_MOVIMENTACAO SET " & vbCrLf &
                        " VLR_ITEM = (VLR_ITEM / @PARCELAS), " & vbCrLf &
                        " VLR_DESC_CAIXA = (VLR_DESC_CAIXA / @PARCELAS), " & vbCrLf &
                        " VLR_DESC_1 = (VLR_DESC_1 / @PARCELAS), " & vbCrLf &
                        " VLR_DESC_2 = (VLR_DESC_2 / @PARCELAS), " & vbCrLf &
                        " VLR_DESC_3 = (VLR_DESC_3 / @PARCELAS) " & vbCrLf &
                        " WHERE " & vbCrLf &
                        " FLG_MOVIMENTACAO = 'V' AND " & vbCrLf &
                        " NRO_MOVIMENTACAO = @NROVENDA AND " & vbCrLf &
                        " COD_LOJA = @CODLOJA AND " & vbCrLf &
                        " DTA_MOVIMENTACAO = @DTAHRAVENDA "
                Case "C"
                    ' No sequence or payment-method filter is used, so every payment row of that
                    ' sale and time gets the same @VALORVENDA.
                    Return " UPDATE TB_PAGAMENTOS SET " & vbCrLf &
                        " VLR_PAGAMENTO = @VALORVENDA " & vbCrLf &
                        " WHERE " & vbCrLf &
                        " NRO_PAGAMENTO = @NROVENDA AND " & vbCrLf &
                        " COD_LOJA = @CODLOJA AND " & vbCrLf &
                        " DTA_HRA_MOVIMENTACAO = @DTAVENDA"
                Case Else
                    Return String.Empty
            End Select
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    Public Shared Function Dados_Venda() As String
        Try
            Return " SELECT  " & vbCrLf &
                " TB_DADOS_VENDAS.COD_CONSUMIDOR, " & vbCrLf &
                " TB_DADOS_VENDAS.COD_CLIENTE, " & vbCrLf &
                " TB_VENDAS.NRO_VENDA, " & vbCrLf &
                " TB_VENDAS.DTA_HRA_VENDA, " & vbCrLf &
                " TB_VENDAS.COD_LOJA, " & vbCrLf &
                " TB_VENDAS.FLG_COMISSAO, " & vbCrLf &
                " TB_VENDAS.COO, " & vbCrLf &
                " TB_VENDAS.CCF, " & vbCrLf &
                " TB_VENDAS.STS_VENDA, " & vbCrLf &
                " TB_VENDAS.PER_FATURA, " & vbCrLf &
                " TB_VENDAS.COD_CAIXA " & vbCrLf &
                " FROM TB_VENDAS " & vbCrLf &
                " LEFT OUTER JOIN TB_DADOS_VENDAS ON " & vbCrLf &
                " TB_DADOS_VENDAS.NRO_VENDA = TB_VENDAS.NRO_VENDA AND " & vbCrLf &
                " TB_DADOS_VENDAS.DTA_HRA_VENDA = TB_VENDAS.DTA_HRA_VENDA AND " & vbCrLf &
                " TB_DADOS_VENDAS.COD_LOJA = TB_VENDAS.COD_LOJA AND " & vbCrLf &
                " TB_DADOS_VENDAS.STS_VENDA = TB_VENDAS.STS_VENDA AND " & vbCrLf &
                " TB_DADOS_VENDAS.FLG_DADOS_VENDAS = 'I' " & vbCrLf &
                " WHERE " & vbCrLf &
                " TB_VENDAS.NRO_VENDA = @NROVENDA AND " & vbCrLf &
                " TB_VENDAS.COD_LOJA = @CODLOJA AND " & vbCrLf &
                " TB_DADOS_VENDAS.COD_CLIENTE = @CODCLIENTE AND " & vbCrLf &
                " TB_VENDAS.DTA_HRA_VENDA =@DTAVENDA "
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Inserts one title row linking the title number and its generation date to a client, a
    ''' consumer and the sale keyed by number, store and date-time. All seven values come from
    ''' parameters.
    ''' </summary>
    Public Shared Function Grava_Titulo_Venda() As String
        Try
            Return " INSERT INTO TB_TITULO_VENDA (" & vbCrLf &
                " COD_CONSUMIDOR, " & vbCrLf &
                " COD_CLIENTE, " & vbCrLf &
                " NRO_TITULO, " & vbCrLf &
                " DTA_GERACAO_TITULO, " & vbCrLf &
                " COD_LOJA, " & vbCrLf &
                " NRO_VENDA, " & vbCrLf &
                " DTA_HRA_VENDA " & vbCrLf &
                " ) VALUES ( " & vbCrLf &
                " @CODCONSUMIDOR, " & vbCrLf &
                " @CODCLIENTE, " & vbCrLf &
                " @NROTITULO, " & vbCrLf &
                " @DTAGERACAOTITULO, " & vbCrLf &
                " @CODLOJA, " & vbCrLf &
                " @NROVENDA, " & vbCrLf &
                " @DTAHRAVENDA  )"
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    Public Shared Function Inserir_Itens_Venda() As String
        Try
            ' NRO_MOVIMENTACAO and COD_LOJA are kept, so the new date-time alone tells the copied
            ' rows apart from the source rows.
            Return " INSERT INTO TB_ITENS_MOVIMENTACAO ( " & vbCrLf &
                " NRO_MOVIMENTACAO, " & vbCrLf &
                " DTA_MOVIMENTACAO, " & vbCrLf &
                " FLG_MOVIMENTACAO, " & vbCrLf &
                " COD_LOJA, " & vbCrLf &
                " COD_VENDEDOR, " & vbCrLf &
                " COD_PRODUTO, " & vbCrLf &
                " DSC_PRODUTO, " & vbCrLf &
                " NRO_CRM, " & vbCrLf &
                " VLR_DESC_CAIXA, " & vbCrLf &
                " VLR_DESC_1, " & vbCrLf &
                " VLR_DESC_2, " & vbCrLf &
                " VLR_DESC_3, " & vbCrLf &
                " QTD_PEDIDO, " & vbCrLf &
                " VLR_ITEM,  " & vbCrLf &
                " IDE_MAQUINA, " & vbCrLf &
                " IDE_SEQFIS, " & vbCrLf &
                " STS_ITEM_MOVIMENTACAO, " & vbCrLf &
                " DIA_DURACAO, " & vbCrLf &
                " DTA_DURACAO) " & vbCrLf &
                " (( " & vbCrLf &
                " SELECT " & vbCrLf &
                " NRO_MOVIMENTACAO, " & vbCrLf &
                " @DTAVENDA , " & vbCrLf &
                " FLG_MOVIMENTACAO, " & vbCrLf &
                " TB_ITENS_MOVIMENTACAO.COD_LOJA, " & vbCrLf &
                " COD_VENDEDOR, " & vbCrLf &
                " COD_PRODUTO, " & vbCrLf &
                " DSC_PRODUTO, " & vbCrLf &
                " NRO_CRM, " & vbCrLf &
                " VLR_DESC_CAIXA, " & vbCrLf &
                " VLR_DESC_1, " & vbCrLf &
                " VLR_DESC_2, " & vbCrLf &
                " VLR_DESC_3, " & vbCrLf &
                " QTD_PEDIDO, " & vbCrLf &
                " VLR_ITEM, " & vbCrLf &
                " IDE_MAQUINA, " & vbCrLf &
                " IDE_SEQFIS, " & vbCrLf &
                " STS_ITEM_MOVIMENTACAO, " & vbCrLf &
                " DIA_DURACAO, " & vbCrLf &
                " DTA_DURACAO " & vbCrLf &
                " FROM TB_ITENS_MOVIMENTACAO " & vbCrLf &
                " LEFT OUTER JOIN TB_DADOS_VENDAS ON " & vbCrLf &
                " TB_DADOS_VENDAS.NRO_VENDA = TB_ITENS_MOVIMENTACAO.NRO_MOVIMENTACAO AND " & vbCrLf &
                " TB_DADOS_VENDAS.DTA_HRA_VENDA = TB_ITENS_MOVIMENTACAO.DTA_MOVIMENTACAO AND " & vbCrLf &
                " TB_DADOS_VENDAS.COD_LOJA = TB_ITENS_MOVIMENTACAO.COD_LOJA " & vbCrLf &
                " WHERE " & vbCrLf &
                " TB_ITENS_MOVIMENTACAO.FLG_MOVIMENTACAO = 'V' AND " & vbCrLf &
                " TB_DADOS_VENDAS.COD_CLIENTE = @CODCLI AND " & vbCrLf &
                " TB_DADOS_VENDAS.NRO_VENDA = @NROVENDA AND " & vbCrLf &
                " TB_DADOS_VENDAS.DTA_HRA_VENDA =@DTA)) "
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    Public Shared Function Inserir_Formas_Pagamento() As String
        Try
            Return " INSERT INTO TB_PAGAMENTOS ( " & vbCrLf &
                        " COD_CONSUMIDOR, " & vbCrLf &
                        " COD_CLIENTE, " & vbCrLf &
                        " NRO_PAGAMENTO, " & vbCrLf &
                        " DTA_HRA_MOVIMENTACAO, " & vbCrLf &
                        " COD_LOJA, " & vbCrLf &
                        " IDE_SEQFIS, " & vbCrLf &
                        " COD_MEIO_PAGAMENTO, " & vbCrLf &
                        " VLR_PAGAMENTO) " & vbCrLf &
                        " (( " & vbCrLf &
                        " SELECT  " & vbCrLf &
                        " COD_CONSUMIDOR, " & vbCrLf &
                        " COD_CLIENTE, " & vbCrLf &
                        " NRO_PAGAMENTO, " & vbCrLf &
                        " @DTAVENDA, " & vbCrLf &
                        " COD_LOJA, " & vbCrLf &
                        " IDE_SEQFIS, " & vbCrLf &
                        " COD_MEIO_PAGAMENTO, " & vbCrLf &
                        " @VALORVENDA " & vbCrLf &
                        " FROM TB_PAGAMENTOS " & vbCrLf &
                        " WHERE " & vbCrLf &
                        " COD_CLIENTE = @CODCLI AND " & vbCrLf &
                        " NRO_PAGAMENTO = @NROVENDA AND " & vbCrLf &
                        " DTA_HRA_MOVIMENTACAO =@DTA))"
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    Public Shared Function Inserir_Venda() As String
        Try 'Insere as informações das vendas e das vendas informações
            ' Copies the sale found at @DTA under the same sale number, stamping it with
            ' @DTAVENDA and replacing its value with @VALORVENDA. The source is only found through a
            ' sale-data row flagged 'I' for the client @CODCLI.
            Inserir_Venda = " INSERT INTO TB_VENDAS ( " & vbCrLf &
                " NRO_VENDA, " & vbCrLf &
                " DTA_HRA_VENDA, " & vbCrLf &
                " VLR_VENDA, " & vbCrLf &
                " COD_LOJA, " & vbCrLf &
                " FLG_COMISSAO, " & vbCrLf &
                " COO, " & vbCrLf &
                " CCF, " & vbCrLf &
                " STS_VENDA, " & vbCrLf &
                " PER_FATURA, " & vbCrLf &
                " COD_CAIXA ) " & vbCrLf &
                " (( " & vbCrLf &
                " SELECT  " & vbCrLf &
                " TB_VENDAS.NRO_VENDA, " & vbCrLf &
                " @DTAVENDA, " & vbCrLf &
                " @VALORVENDA, " & vbCrLf &
                " TB_VENDAS.COD_LOJA, " & vbCrLf &
                " FLG_COMISSAO, " & vbCrLf &
                " COO, " & vbCrLf &
                " CCF, " & vbCrLf &
                " TB_VENDAS.STS_VENDA, " & vbCrLf &
                " PER_FATURA, " & vbCrLf &
                " COD_CAIXA " & vbCrLf &
                " FROM TB_VENDAS " & vbCrLf &
                " LEFT OUTER JOIN TB_DADOS_VENDAS ON " & vbCrLf &
                " TB_DADOS_VENDAS.NRO_VENDA = TB_VENDAS.NRO_VENDA AND " & vbCrLf &
                " TB_DADOS_VENDAS.DTA_HRA_VENDA = TB_VENDAS.DTA_HRA_VENDA AND " & vbCrLf &
                " TB_DADOS_VENDAS.COD_LOJA = TB_VENDAS.COD_LOJA AND " & vbCrLf &
                " TB_DADOS_VENDAS.STS_VENDA = TB_VENDAS.STS_VENDA AND " & vbCrLf &
                " TB_DADOS_VENDAS.FLG_DADOS_VENDAS = 'I' " & vbCrLf &
                " WHERE " & vbCrLf &
                " TB_VENDAS.NRO_VENDA = @NROVENDA AND " & vbCrLf &
                " TB_DADOS_VENDAS.COD_CLIENTE = @CODCLI AND " & vbCrLf &
                " TB_VENDAS.DTA_HRA_VENDA =@DTA)) "

            ' Unlike the first statement, this copy is not limited to rows flagged 'I'. Every
            ' TB_DADOS_VENDAS row for that number, client and date-time is copied with its flag
            ' and consumer, and only the date-time is changed to @DTAVENDA.
            Inserir_Venda = Inserir_Venda & " INSERT INTO TB_DADOS_VENDAS ( " & vbCrLf &
                " NRO_VENDA, " & vbCrLf &
                " DTA_HRA_VENDA, " & vbCrLf &
                " COD_LOJA, " & vbCrLf &
                " STS_VENDA, " & vbCrLf &
                " COD_CLIENTE, " & vbCrLf &
                " COD_CONSUMIDOR, " & vbCrLf &
                " FLG_DADOS_VENDAS ) " & vbCrLf &
                " ((SELECT " & vbCrLf &
                " NRO_VENDA, " & vbCrLf &
                " @DTAVENDA, " & vbCrLf &
                " COD_LOJA, " & vbCrLf &
                " STS_VENDA, " & vbCrLf &
                " COD_CLIENTE, " & vbCrLf &
                " COD_CONSUMIDOR, " & vbCrLf &
                " FLG_DADOS_VENDAS " & vbCrLf &
                " FROM TB_DADOS_VENDAS " & vbCrLf &
                " WHERE " & vbCrLf &
                " NRO_VENDA = @NROVENDA AND " & vbCrLf &
                " COD_CLIENTE = @CODCLI AND " & vbCrLf &
                " DTA_HRA_VENDA = @DTA))"

        Catch ex As Exception
            Return String.Empty
        End Try

    End Function

    ''' <summary>
    ''' Builds a total-points query, and ISNULL makes it return 0 when no row matches. The values
    ''' are put into the text as literals, with each single quote doubled, so O'Neil becomes
    ''' 'O''Neil'. When both arguments are empty, the sum covers the whole table.
    ''' </summary>
    Public Shared Function Brinde(ByVal sCliente As String, ByVal sConsumidor As String) As String
        Try 'Pesquisa na tabela de brindes
            Brinde = " SELECT " & vbCrLf &
                " ISNULL(SUM(QTD_PONTO),0) AS QTD_PONTO " & vbCrLf &
                " FROM TB_BRINDE "

            ' A VB string comparison treats Nothing like an empty string, so a Nothing client code
            ' adds no filter and is never passed to Replace.
            If sCliente <> String.Empty Then
                Brinde = Brinde & " WHERE " & vbCrLf &
                    " COD_CLIENTE = '" & Replace(sCliente, "'", "''") & "' "
            End If

            ' The consumer filter is appended with AND after the client filter above, or with
            ' WHERE when there is no client filter.
            If sConsumidor <> String.Empty Then
                Brinde = Brinde & If(sCliente <> String.Empty, " AND ", " WHERE ") & "COD_CONSUMIDOR = '" & Replace(sConsumidor, "'", "''") & "' "
            End If
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

#Region "VENDA CONFIANÇA"

    ''' <summary>
    ''' Sets a client's due date, store and user. DTA_ALTERACAO comes from the server clock through
    ''' GETDATE() and not from the application.
    ''' </summary>
    Public Shared Function Atualiza_Data_Fechamento() As String
        Try
            Return " UPDATE TB_CLIENTE SET " & vbCrLf &
                " DTA_VENCIMENTO=@DTAVENCIMENTO, " & vbCrLf &
                " COD_LOJA=@CODLOJA, " & vbCrLf &
                " COD_USER=@CODUSER, " & vbCrLf &
                " DTA_ALTERACAO=GETDATE() " & vbCrLf &
                " WHERE " & vbCrLf &
                " COD_CLIENTE=@CODCLIENTE"
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Reads the due date that Atualiza_Data_Fechamento writes, for one client.
    ''' </summary>
    Public Shared Function Data_Vencimento() As String
        Try
            Return " SELECT DTA_VENCIMENTO " & vbCrLf &
                " FROM TB_CLIENTE " & vbCrLf &
                " WHERE " & vbCrLf &
                " COD_CLIENTE=@CODCLIENTE "
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Lists a sale's payments for one client, consumer, number, date-time and store. ORDER BY
    ''' IDE_SEQFIS returns them in fiscal sequence order, the same order in which the sequence
    ''' numbers were stored.
    ''' </summary>
    Public Shared Function Formas_Pagamento() As String
        Try
            Return " SELECT " & vbCrLf &
                " VLR_PAGAMENTO, " & vbCrLf &
                " COD_MEIO_PAGAMENTO, " & vbCrLf &
                " IDE_SEQFIS " & vbCrLf &
                " FROM TB_PAGAMENTOS " & vbCrLf &
                " WHERE " & vbCrLf &
                " COD_CLIENTE = @CODCLIENTE AND " & vbCrLf &
                " COD_CONSUMIDOR = @CODCONSUMIDOR AND " & vbCrLf &
                " NRO_PAGAMENTO = @NROVENDA AND " & vbCrLf &
                " DTA_HRA_MOVIMENTACAO = @DTAHRAVENDA AND " & vbCrLf &
                " COD_LOJA = @CODLOJA " & vbCrLf &
                " ORDER BY IDE_SEQFIS"
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

#End Region

    ''' <summary>
    ''' Sets one sale status on both TB_VENDAS and TB_DADOS_VENDAS in a single two-statement batch,
    ''' keeping the two tables' STS_VENDA in step. The values are inlined as quoted literals, not
    ''' parameters, so sdtahravenda must be text that SQL Server can convert to the column's date
    ''' type.
    ''' </summary>
    Public Shared Function Atualiza_Vendas(ByVal sStatus As String, ByVal sNroVenda As String, ByVal scodloja As String, ByVal sdtahravenda As String, ByVal sDev As String) As String
        Try
            'Atualiza as informações de vendas para gerar os impressos, pois se algum for gerado não pode ser impresso novamente
            Atualiza_Vendas = " UPDATE TB_VENDAS SET " & vbCrLf &
                " STS_VENDA= '" & Replace(sStatus, "'", "''") & "' "

            ' STS_DEVOLUCAO is added only when sDev is "D" in any case. The original value is
            ' written, so "d" stays lowercase. Any other value, including empty, leaves that
            ' column unchanged.
            If sDev <> String.Empty Then
                If sDev.ToUpper = "D" Then
                    Atualiza_Vendas = Atualiza_Vendas & ",STS_DEVOLUCAO = '" & sDev & "' "
                End If
            End If

            ' The trailing vbCrLf separates this UPDATE from the second one appended below, so the
            ' batch holds two statements.
            Atualiza_Vendas = Atualiza_Vendas & " WHERE " & vbCrLf &
                " NRO_VENDA= '" & Replace(sNroVenda, "'", "''") & "' AND " & vbCrLf &
                " COD_LOJA= '" & Replace(scodloja, "'", "''") & "' AND " & vbCrLf &
                " DTA_HRA_VENDA = '" & Replace(sdtahravenda, "'", "''") & "' " & vbCrLf

            ' This update uses the same number, store and date-time as the first one, so both
            ' tables change the same sale. Unlike the first, it never touches the return status.
            Atualiza_Vendas = Atualiza_Vendas & " UPDATE TB_DADOS_VENDAS SET " & vbCrLf &
                " STS_VENDA ='" & Replace(sStatus, "'", "''") & "' " & vbCrLf &
                " WHERE " & vbCrLf &
                " NRO_VENDA='" & Replace(sNroVenda, "'", "''") & "' AND " & vbCrLf &
                " COD_LOJA= '" & Replace(scodloja, "'", "''") & "' AND " & vbCrLf &
                " DTA_HRA_VENDA ='" & Replace(sdtahravenda, "'", "''") & "' " & vbCrLf

        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

End Class
