' These functions build T-SQL text for inserting payment, order, order-product and settlement
' records; they return the script as a string rather than running it. Each one reads a structure,
' turns its text fields into quoted literals through EscapeQuotes (or into NULL where a branch
' allows it), and writes numbers with any comma replaced by a dot. InsertPedido guards its insert
' with IF NOT EXISTS. InsertPedidoProduto finds its parent order through a subquery, so the order
' script must run first; if the product row already exists, it updates that row instead. Failures
' are handled differently: two methods rethrow with their name as a prefix, InsertPedidoProduto
' returns an empty string, and InsertPedido has no handler.
Imports System.Data.SqlClient

Partial Public Class ClassCommand

    ''' <summary>
    ''' Returns one INSERT statement for TB_PAGAMENTOS. Before building the text it rewrites the
    ''' client and consumer codes into ready SQL literals and replaces Nothing in the other text
    ''' fields with empty strings. When TB_PAGAMENTOS is a reference type, the caller's object keeps
    ''' these rewritten values afterwards.
    ''' </summary>
    Public Shared Function InserirPagamento(ByVal strPag As ClassEstrutura.TB_PAGAMENTOS) As String

        Try

            ' Client and consumer are the only payment fields that can become SQL NULL. Nothing or
            ' "" yields the bare word null, and a code such as 123 becomes the quoted literal
            ' '123' after passing through EscapeQuotes. VB's = already treats Nothing as equal to
            ' String.Empty.
            If IsNothing(strPag.sCOD_CLIENTE) OrElse strPag.sCOD_CLIENTE = String.Empty Then
                strPag.sCOD_CLIENTE = "null"
            Else
                strPag.sCOD_CLIENTE = "'" & EscapeQuotes(strPag.sCOD_CLIENTE) & "'"
            End If

            If IsNothing(strPag.sCOD_CONSUMIDOR) OrElse strPag.sCOD_CONSUMIDOR = String.Empty Then
                strPag.sCOD_CONSUMIDOR = "null"
            Else
                strPag.sCOD_CONSUMIDOR = "'" & EscapeQuotes(strPag.sCOD_CONSUMIDOR) & "'"
            End If

            ' These six fields never become NULL. Nothing is turned into "" here, so the VALUES
            ' list later writes an empty quoted literal '' for them.
            If IsNothing(strPag.sCOD_LOJA) Then strPag.sCOD_LOJA = String.Empty
            If IsNothing(strPag.sCOD_MEIO_PAGAMENTO) Then strPag.sCOD_MEIO_PAGAMENTO = String.Empty
            If IsNothing(strPag.sCOD_USUARIO_SISTEMA) Then strPag.sCOD_USUARIO_SISTEMA = String.Empty
            If IsNothing(strPag.sDTA_HRA_MOVIMENTACAO) Then strPag.sDTA_HRA_MOVIMENTACAO = String.Empty
            If IsNothing(strPag.sNRO_PAGAMENTO) Then strPag.sNRO_PAGAMENTO = String.Empty
            If IsNothing(strPag.sSTS_PAGAMENTO) Then strPag.sSTS_PAGAMENTO = String.Empty

            ' The eleven columns and the eleven VALUES entries are matched by position, so any
            ' added column must go into both lists in the same place. Client and consumer are
            ' concatenated without quotes because they are already literals. IDE_SEQFIS and
            ' QTD_PARCELAS go in as bare numbers through implicit string conversion. VLR_PAGAMENTO
            ' uses the current culture's ToString and then swaps a comma for a dot, so 1234,56
            ' under a comma-decimal culture becomes 1234.56.
            Return "		INSERT INTO TB_PAGAMENTOS( " & _
            vbNewLine & "					NRO_PAGAMENTO, " & _
            vbNewLine & "					COD_LOJA, " & _
            vbNewLine & "					DTA_HRA_MOVIMENTACAO, " & _
            vbNewLine & "					IDE_SEQFIS, " & _
            vbNewLine & "					COD_MEIO_PAGAMENTO, " & _
            vbNewLine & "					COD_CLIENTE, " & _
            vbNewLine & "					COD_CONSUMIDOR, " & _
            vbNewLine & "					VLR_PAGAMENTO, " & _
            vbNewLine & "					QTD_PARCELAS, " & _
            vbNewLine & "					COD_USUARIO_SISTEMA, " & _
            vbNewLine & "					STS_PAGAMENTO) " & _
            vbNewLine & "					VALUES( " & _
            vbNewLine & "					'" & EscapeQuotes(strPag.sNRO_PAGAMENTO) & "', " & _
            vbNewLine & "					'" & EscapeQuotes(strPag.sCOD_LOJA) & "', " & _
            vbNewLine & "					'" & EscapeQuotes(strPag.sDTA_HRA_MOVIMENTACAO) & "', " & _
            vbNewLine & "					" & strPag.iIDE_SEQFIS & ", " & _
            vbNewLine & "					'" & EscapeQuotes(strPag.sCOD_MEIO_PAGAMENTO) & "', " & _
            vbNewLine & "					" & strPag.sCOD_CLIENTE & ", " & _
            vbNewLine & "					" & strPag.sCOD_CONSUMIDOR & ", " & _
            vbNewLine & "					" & strPag.dVLR_PAGAMENTO.ToString.Replace(",", ".") & ", " & _
            vbNewLine & "					" & strPag.iQTD_PARCELAS & ", " & _
            vbNewLine & "					'" & EscapeQuotes(strPag.sCOD_USUARIO_SISTEMA) & "', " & _
            vbNewLine & "					'" & EscapeQuotes(strPag.sSTS_PAGAMENTO) & "') " & _
            vbNewLine

        Catch ex As Exception
            ' Only the message is carried over, prefixed with the method name and a line break;
            ' the original exception is not attached as InnerException.
            Throw New Exception("InserirPagamento - " & vbNewLine & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Builds an IF NOT EXISTS ... BEGIN INSERT ... END batch for TB_PEDIDO. Every text field is
    ''' rewritten in place as either NULL or a quoted literal. There is no Try block, so any
    ''' exception reaches the caller unchanged.
    ''' </summary>
    Public Shared Function InsertPedido(ByVal strPed As Pedido) As String
        ' The guard, the INSERT and the closing END are appended to this string in three steps.
        Dim sScript As String

        ' This pattern repeats for every text field below. Empty or Nothing becomes the unquoted
        ' word NULL, and any other value is escaped and wrapped in single quotes. From here on,
        ' each field holds SQL text rather than raw data.
        If strPed.sNROPEDIDO = String.Empty OrElse IsNothing(strPed.sNROPEDIDO) Then
            strPed.sNROPEDIDO = "NULL"
        Else
            strPed.sNROPEDIDO = "'" & EscapeQuotes(strPed.sNROPEDIDO) & "'"
        End If

        If strPed.sCODRELACIONA = String.Empty OrElse IsNothing(strPed.sCODRELACIONA) Then
            strPed.sCODRELACIONA = "NULL"
        Else
            strPed.sCODRELACIONA = "'" & EscapeQuotes(strPed.sCODRELACIONA) & "'"
        End If

        If strPed.sCODUSER = String.Empty OrElse IsNothing(strPed.sCODUSER) Then
            strPed.sCODUSER = "NULL"
        Else
            strPed.sCODUSER = "'" & EscapeQuotes(strPed.sCODUSER) & "'"
        End If

        ' IssueDate is quoted as plain text, so the database converts it when comparing it with
        ' DTA_EMISSAO and inserting it. It must arrive in a format the server accepts.
        ' InsertPedidoProduto must receive the same value as sDtEmis.
        If strPed.IssueDate = String.Empty OrElse IsNothing(strPed.IssueDate) Then
            strPed.IssueDate = "NULL"
        Else
            strPed.IssueDate = "'" & EscapeQuotes(strPed.IssueDate) & "'"
        End If

        If strPed.sDSCCABECARIO = String.Empty OrElse IsNothing(strPed.sDSCCABECARIO) Then
            strPed.sDSCCABECARIO = "NULL"
        Else
            strPed.sDSCCABECARIO = "'" & EscapeQuotes(strPed.sDSCCABECARIO) & "'"
        End If

        If strPed.sDTAENTREGA = String.Empty OrElse IsNothing(strPed.sDTAENTREGA) Then
            strPed.sDTAENTREGA = "NULL"
        Else
            strPed.sDTAENTREGA = "'" & EscapeQuotes(strPed.sDTAENTREGA) & "'"
        End If

        If strPed.sFLAGTAB = String.Empty OrElse IsNothing(strPed.sFLAGTAB) Then
            strPed.sFLAGTAB = "NULL"
        Else
            strPed.sFLAGTAB = "'" & EscapeQuotes(strPed.sFLAGTAB) & "'"
        End If


        If strPed.sSTATUSPEDIDO = String.Empty OrElse IsNothing(strPed.sSTATUSPEDIDO) Then
            strPed.sSTATUSPEDIDO = "NULL"
        Else
            strPed.sSTATUSPEDIDO = "'" & EscapeQuotes(strPed.sSTATUSPEDIDO) & "'"
        End If

        If strPed.sFLAGPEDIDO = String.Empty OrElse IsNothing(strPed.sFLAGPEDIDO) Then
            strPed.sFLAGPEDIDO = "NULL"
        Else
            strPed.sFLAGPEDIDO = "'" & EscapeQuotes(strPed.sFLAGPEDIDO) & "'"
        End If

        If strPed.sFLAGRELACIONA = String.Empty OrElse IsNothing(strPed.sFLAGRELACIONA) Then
            strPed.sFLAGRELACIONA = "NULL"
        Else
            strPed.sFLAGRELACIONA = "'" & EscapeQuotes(strPed.sFLAGRELACIONA) & "'"
        End If

        ' COD_LOJA belongs to the duplicate key below and to the parent lookup in
        ' InsertPedidoProduto, so it has to be quoted here, before the guard text is built.
        If strPed.sCODLOJA = String.Empty OrElse IsNothing(strPed.sCODLOJA) Then
            strPed.sCODLOJA = "NULL"
        Else
            strPed.sCODLOJA = "'" & EscapeQuotes(strPed.sCODLOJA) & "'"
        End If


        ' The duplicate test covers NRO_PEDIDO, COD_RELACIONA, DTA_EMISSAO and COD_LOJA. The same
        ' order number for another store with the same relation and date is inserted as a
        ' separate order. With ANSI_NULLS on, a key that became NULL never matches, so such an order is
        ' inserted every time.
        sScript = " IF NOT EXISTS (SELECT NRO_PEDIDO FROM TB_PEDIDO " & _
                        " WHERE " & _
                        " NRO_PEDIDO = " & strPed.sNROPEDIDO & " AND " & _
                        " COD_RELACIONA = " & strPed.sCODRELACIONA & " AND " & _
                        " DTA_EMISSAO = " & strPed.IssueDate & " AND " & _
                        " COD_LOJA = " & strPed.sCODLOJA & ") " & vbNewLine & _
                        " BEGIN " & vbNewLine

        ' The 27 columns and 27 values are matched by position. Several columns take values from
        ' differently named members: VLR_BRUTO gets GrossValue, VLR_LIQUIDO gets NetValue, VLR_IPI
        ' gets IpiValue, and VLR_DESF gets DiscountValueFinal. Every decimal uses the same
        ' comma-to-dot swap, so 10,5 becomes 10.5.
        sScript &= " INSERT INTO TB_PEDIDO( " & vbNewLine & _
                        " NRO_PEDIDO, " & vbNewLine & _
                        " COD_RELACIONA, " & vbNewLine & _
                        " COD_USER, " & vbNewLine & _
                        " DTA_EMISSAO, " & vbNewLine & _
                        " DSC_CABECARIO, " & vbNewLine & _
                        " DTA_ENTREGA, " & vbNewLine & _
                        " FLAG_TAB, " & vbNewLine & _
                        " STATUS_PEDIDO, " & vbNewLine & _
                        " PER_DESF, " & vbNewLine & _
                        " PER_DES1, " & vbNewLine & _
                        " PER_DES2, " & vbNewLine & _
                        " PER_DES3, " & vbNewLine & _
                        " VLR_FRETE, " & vbNewLine & _
                        " VLR_RETIDO, " & vbNewLine & _
                        " VLR_OUTROS, " & vbNewLine & _
                        " VLR_SUBSTITUICAO, " & vbNewLine & _
                        " VLR_BRUTO, " & vbNewLine & _
                        " VLR_LIQUIDO, " & vbNewLine & _
                        " VLR_IPI, " & vbNewLine & _
                        " VLR_REPASSE, " & vbNewLine & _
                        " VLR_DESF, " & vbNewLine & _
                        " VLR_DES1, " & vbNewLine & _
                        " VLR_DES2, " & vbNewLine & _
                        " VLR_DES3, " & vbNewLine & _
                        " FLAG_PEDIDO, " & vbNewLine & _
                        " FLAG_RELACIONA, " & vbNewLine & _
                        " COD_LOJA ) " & vbNewLine & _
                        " VALUES ( " & vbNewLine & _
                        strPed.sNROPEDIDO & ", " & vbNewLine & _
                        strPed.sCODRELACIONA & ", " & vbNewLine & _
                        strPed.sCODUSER & ", " & vbNewLine & _
                        strPed.IssueDate & ", " & vbNewLine & _
                        strPed.sDSCCABECARIO & ", " & vbNewLine & _
                        strPed.sDTAENTREGA & ", " & vbNewLine & _
                        strPed.sFLAGTAB & ", " & vbNewLine & _
                        strPed.sSTATUSPEDIDO & ", " & vbNewLine & _
                        strPed.dPERDESF.ToString.Replace(",", ".") & ", " & vbNewLine & _
                        strPed.dPERDES1.ToString.Replace(",", ".") & ", " & vbNewLine & _
                        strPed.dPERDES2.ToString.Replace(",", ".") & ", " & vbNewLine & _
                        strPed.dPERDES3.ToString.Replace(",", ".") & ", " & vbNewLine & _
                        strPed.dVLRFRETE.ToString.Replace(",", ".") & ", " & vbNewLine & _
                        strPed.dVLRRETIDO.ToString.Replace(",", ".") & ", " & vbNewLine & _
                        strPed.dVLROUTROS.ToString.Replace(",", ".") & ", " & vbNewLine & _
                        strPed.dVLRSUBSTITUICAO.ToString.Replace(",", ".") & ", " & vbNewLine & _
                        strPed.GrossValue.ToString.Replace(",", ".") & ", " & vbNewLine & _
                        strPed.NetValue.ToString.Replace(",", ".") & ", " & vbNewLine & _
                        strPed.IpiValue.ToString.Replace(",", ".") & ", " & vbNewLine & _
                        strPed.dVLRREPASSE.ToString.Replace(",", ".") & ", " & vbNewLine & _
                        strPed.DiscountValueFinal.ToString.Replace(",", ".") & ", " & vbNewLine & _
                        strPed.dVLRDES1.ToString.Replace(",", ".") & ", " & vbNewLine & _
                        strPed.dVLRDES2.ToString.Replace(",", ".") & ", " & vbNewLine & _
                        strPed.dVLRDES3.ToString.Replace(",", ".") & ", " & vbNewLine & _
                        strPed.sFLAGPEDIDO & ", " & vbNewLine & _
                        strPed.sFLAGRELACIONA & ", " & vbNewLine & _
                        strPed.sCODLOJA & " ) "

        ' END closes the BEGIN opened by the guard. There is no ELSE branch, so when the order
        ' already exists the batch does nothing and the stored row keeps its old values.
        sScript &= "END " & vbNewLine

        ' The batch has no terminating semicolon or GO, so the caller decides how to run it or
        ' combine it with other scripts.
        Return sScript

    End Function

    ''' <summary>
    ''' Builds an upsert for one order line. sDtEmis and sCodFor, together with the line's order
    ''' number and store, locate the parent TB_PEDIDO row. They must equal the IssueDate and
    ''' sCODRELACIONA values that InsertPedido used for that order; otherwise the lookup finds no
    ''' row.
    ''' </summary>
    Public Shared Function InsertPedidoProduto(ByVal strProdPed As ProdPedido, ByVal sDtEmis As String, ByVal sCodFor As String) As String

        Try


            ' The same empty-or-Nothing to NULL rule as in InsertPedido applies to every product
            ' field below.
            If strProdPed.sCODPRODUTO = String.Empty OrElse IsNothing(strProdPed.sCODPRODUTO) Then
                strProdPed.sCODPRODUTO = "NULL"
            Else
                strProdPed.sCODPRODUTO = "'" & EscapeQuotes(strProdPed.sCODPRODUTO) & "'"
            End If

            If strProdPed.sDSCPRODUTO = String.Empty OrElse IsNothing(strProdPed.sDSCPRODUTO) Then
                strProdPed.sDSCPRODUTO = "NULL"
            Else
                strProdPed.sDSCPRODUTO = "'" & EscapeQuotes(strProdPed.sDSCPRODUTO) & "'"
            End If

            If strProdPed.sNROLINDT = String.Empty OrElse IsNothing(strProdPed.sNROLINDT) Then
                strProdPed.sNROLINDT = "NULL"
            Else
                strProdPed.sNROLINDT = "'" & EscapeQuotes(strProdPed.sNROLINDT) & "'"
            End If

            If strProdPed.sSTATUSPEDIDOPRODUTO = String.Empty OrElse IsNothing(strProdPed.sSTATUSPEDIDOPRODUTO) Then
                strProdPed.sSTATUSPEDIDOPRODUTO = "NULL"
            Else
                strProdPed.sSTATUSPEDIDOPRODUTO = "'" & EscapeQuotes(strProdPed.sSTATUSPEDIDOPRODUTO) & "'"
            End If


            If strProdPed.sNROPEDIDO = String.Empty OrElse IsNothing(strProdPed.sNROPEDIDO) Then
                strProdPed.sNROPEDIDO = "NULL"
            Else
                strProdPed.sNROPEDIDO = "'" & EscapeQuotes(strProdPed.sNROPEDIDO) & "'"
            End If


            If strProdPed.sCODLOJA = String.Empty OrElse IsNothing(strProdPed.sCODLOJA) Then
                strProdPed.sCODLOJA = "NULL"
            Else
                strProdPed.sCODLOJA = "'" & EscapeQuotes(strProdPed.sCODLOJA) & "'"
            End If


            ' CfopNumber is part of the existence key. With ANSI_NULLS on, a NULL product code,
            ' order number, store or CFOP makes the equality false, so NOT EXISTS is true and the
            ' script always takes the INSERT branch for such a line.
            If strProdPed.CfopNumber = String.Empty OrElse IsNothing(strProdPed.CfopNumber) Then
                strProdPed.CfopNumber = "NULL"
            Else
                strProdPed.CfopNumber = "'" & EscapeQuotes(strProdPed.CfopNumber) & "'"
            End If

            ' sDtEmis and sCodFor are ByVal String parameters, so quoting them here changes only
            ' the local copies and not the caller's variables.
            If sDtEmis = String.Empty OrElse IsNothing(sDtEmis) Then
                sDtEmis = "NULL"
            Else
                sDtEmis = "'" & EscapeQuotes(sDtEmis) & "'"
            End If

            If sCodFor = String.Empty OrElse IsNothing(sCodFor) Then
                sCodFor = "NULL"
            Else
                sCodFor = "'" & EscapeQuotes(sCodFor) & "'"
            End If


            ' The same parent-order subquery appears in the existence test, the INSERT value and
            ' the UPDATE filter, so all three must stay identical. Like the guard in
            ' InsertPedido, it also filters by COD_LOJA. If several orders match, TOP 1 without
            ' ORDER BY picks any one of them. If none match, it yields NULL, so the order script
            ' has to run before this one.
            Dim sScript As String = "IF Not EXISTS (SELECT COD_PRODUTO FROM TB_PEDIDO_PRODUTO " & vbNewLine & _
            " WHERE " & vbNewLine & _
            " COD_PRODUTO = " & strProdPed.sCODPRODUTO & " And " & vbNewLine & _
            " IDE_PEDIDO = (SELECT TOP 1 IDE_PEDIDO FROM TB_PEDIDO " & _
            "WHERE NRO_PEDIDO = " & strProdPed.sNROPEDIDO & " And " & _
            "DTA_EMISSAO = " & sDtEmis & " AND COD_RELACIONA = " & sCodFor & " AND COD_LOJA = " & strProdPed.sCODLOJA & ") And " & vbNewLine & _
            " NRO_PEDIDO = " & strProdPed.sNROPEDIDO & " And " & vbNewLine & _
            " COD_LOJA = " & strProdPed.sCODLOJA & " And " & vbNewLine & _
            " NRO_CFOP = " & strProdPed.CfopNumber & ") " & vbNewLine & _
            "BEGIN " & vbNewLine

            ' There are 16 columns and 16 values, matched by position. IDE_PEDIDO is not passed
            ' in; it is taken from the parent-order subquery. The members dVLRDES1 to dVLRDES3
            ' fill VLR_DESC1 to VLR_DESC3.
            sScript &= " INSERT INTO TB_PEDIDO_PRODUTO (" & vbNewLine & _
            " COD_PRODUTO, " & vbNewLine & _
            " DSC_PRODUTO, " & vbNewLine & _
            " NRO_LINDT, " & vbNewLine & _
            " IDE_PEDIDO, " & vbNewLine & _
            " QTA_ATENDIDA, " & vbNewLine & _
            " QTA_EMBALAGEM, " & vbNewLine & _
            " QTA_PEDIDA, " & vbNewLine & _
            " QTA_PENDENTE, " & vbNewLine & _
            " STATUS_PEDIDO_PRODUTO, " & vbNewLine & _
            " VLR_DESC1, " & vbNewLine & _
            " VLR_DESC2, " & vbNewLine & _
            " VLR_DESC3, " & vbNewLine & _
            " VLR_VENDA, " & vbNewLine & _
            " NRO_PEDIDO, " & vbNewLine & _
            " COD_LOJA, " & vbNewLine & _
            " NRO_CFOP) " & vbNewLine & _
            " VALUES ( " & vbNewLine & _
            strProdPed.sCODPRODUTO & ", " & vbNewLine & _
            strProdPed.sDSCPRODUTO & ", " & vbNewLine & _
            strProdPed.sNROLINDT & ", " & vbNewLine & _
            "(SELECT TOP 1 IDE_PEDIDO FROM TB_PEDIDO WHERE NRO_PEDIDO = " & strProdPed.sNROPEDIDO & " And DTA_EMISSAO = " & sDtEmis & " AND COD_RELACIONA = " & sCodFor & " AND COD_LOJA = " & strProdPed.sCODLOJA & ")" & _
            ", " & vbNewLine & strProdPed.dQTAATENDIDA.ToString.Replace(",", ".") & ", " & vbNewLine & _
            strProdPed.dQTAEMBALAGEM.ToString.Replace(",", ".") & ", " & vbNewLine & _
            strProdPed.dQTAPEDIDA.ToString.Replace(",", ".") & ", " & vbNewLine & _
            strProdPed.dQTAPENDENTE.ToString.Replace(",", ".") & ", " & vbNewLine & _
            strProdPed.sSTATUSPEDIDOPRODUTO & ", " & vbNewLine & _
            strProdPed.dVLRDES1.ToString.Replace(",", ".") & ", " & vbNewLine & _
            strProdPed.dVLRDES2.ToString.Replace(",", ".") & ", " & vbNewLine & _
            strProdPed.dVLRDES3.ToString.Replace(",", ".") & ", " & vbNewLine & _
           strProdPed.dVLRVENDA.ToString.Replace(",", ".") & ", " & vbNewLine & _
           strProdPed.sNROPEDIDO & ", " & vbNewLine & _
          strProdPed.sCODLOJA & ", " & vbNewLine & _
          strProdPed.CfopNumber & ") " & vbNewLine & _
           " END " & vbNewLine


            ' The ELSE branch runs when a matching line already exists. It rewrites only the
            ' non-key columns and leaves product code, order id, order number, store and CFOP
            ' unchanged. Because its WHERE uses the same keys as the existence test, it updates
            ' every row that matches them, not only one.
            sScript &= " ELSE" & vbNewLine & _
                         " BEGIN " & vbNewLine & _
                         " UPDATE TB_PEDIDO_PRODUTO SET " & vbNewLine & _
                         " DSC_PRODUTO = " & strProdPed.sDSCPRODUTO & ", " & vbNewLine & _
                         " NRO_LINDT = " & strProdPed.sNROLINDT & ", " & vbNewLine & _
                         " QTA_ATENDIDA = " & strProdPed.dQTAATENDIDA.ToString.Replace(",", ".") & ", " & vbNewLine & _
                         " QTA_EMBALAGEM = " & strProdPed.dQTAEMBALAGEM.ToString.Replace(",", ".") & ", " & vbNewLine & _
                         " QTA_PEDIDA = " & strProdPed.dQTAPEDIDA.ToString.Replace(",", ".") & ", " & vbNewLine & _
                         " QTA_PENDENTE = " & strProdPed.dQTAPENDENTE.ToString.Replace(",", ".") & ", " & vbNewLine & _
                         " STATUS_PEDIDO_PRODUTO = " & strProdPed.sSTATUSPEDIDOPRODUTO & ", " & vbNewLine & _
                         " VLR_DESC1 = " & strProdPed.dVLRDES1.ToString.Replace(",", ".") & ", " & vbNewLine & _
                         " VLR_DESC2 = " & strProdPed.dVLRDES2.ToString.Replace(",", ".") & ", " & vbNewLine & _
                         " VLR_DESC3 = " & strProdPed.dVLRDES3.ToString.Replace(",", ".") & ", " & vbNewLine & _
                         " VLR_VENDA = " & strProdPed.dVLRVENDA.ToString.Replace(",", ".") & vbNewLine & _
                         " WHERE " & vbNewLine & _
                         " COD_PRODUTO = " & strProdPed.sCODPRODUTO & " AND " & vbNewLine & _
                         " IDE_PEDIDO = " & "(SELECT TOP 1 IDE_PEDIDO FROM TB_PEDIDO WHERE NRO_PEDIDO = " & strProdPed.sNROPEDIDO & " And DTA_EMISSAO = " & sDtEmis & " AND COD_RELACIONA = " & sCodFor & " AND COD_LOJA = " & strProdPed.sCODLOJA & ")" & " AND " & vbNewLine & _
                         " NRO_PEDIDO = " & strProdPed.sNROPEDIDO & " AND " & vbNewLine & _
                         " COD_LOJA = " & strProdPed.sCODLOJA & " AND " & vbNewLine & _
                         " NRO_CFOP = " & strProdPed.CfopNumber & "  " & vbNewLine & _
                         " END " & vbNewLine


            ' The returned text is IF ... BEGIN INSERT ... END ELSE BEGIN UPDATE ... END, a single
            ' statement that either adds or refreshes the line.
            Return sScript
        Catch ex As Exception
            ' Any exception while building the text is swallowed and turned into an empty string,
            ' so callers must check for String.Empty to detect a failure.
            Return String.Empty

        End Try

    End Function

    ''' <summary>
    ''' Returns one INSERT for TB_TITULO_FINANCEIRO. Unlike the methods above, it has no NULL
    ''' conversion: every text field is escaped and quoted as it is, so an empty value is written as
    ''' ''.
    ''' </summary>
    Public Shared Function InserirQuitacao(ByVal strTit As ClassEstrutura.TB_TITULO_FINANCEIRO) As String


        Try

            ' Several values do not come from fields of the same name. DTA_TITULO_FINANCEIRO takes
            ' the server clock through GETDATE(). DSC_OBSERVACAO gets " ** " appended inside the
            ' quotes, so pago becomes 'pago ** '. VLR_PAGAMENTO and VLR_TITULO both receive
            ' dVLR_PAGAMENTO after the comma-to-dot swap. NRO_PARCELA_ATUAL is always the literal
            ' 0.
            Return " INSERT INTO TB_TITULO_FINANCEIRO( " & _
           vbNewLine & " COD_LOJA, " & _
           vbNewLine & " DTA_TITULO_FINANCEIRO, " & _
           vbNewLine & " DTA_PAGAMENTO , " & _
           vbNewLine & " NRO_TITULO_FINANCEIRO, " & _
           vbNewLine & " FLG_TITULO_FINANCEIRO, " & _
           vbNewLine & " COD_RELACIONADO, " & _
           vbNewLine & " STS_TITULO_FINANCEIRO, " & _
           vbNewLine & " DSC_OBSERVACAO, " & _
           vbNewLine & " VLR_PAGAMENTO, " & _
           vbNewLine & " VLR_TITULO, " & _
           vbNewLine & " NRO_PARCELA_ATUAL) " & _
           vbNewLine & " VALUES( " & vbNewLine & _
            "'" & EscapeQuotes(strTit.sCOD_LOJA) & "', " + vbNewLine & _
            "GETDATE(), " & vbNewLine & _
            "'" & EscapeQuotes(strTit.sDTA_PAGAMENTO) & "', " + vbNewLine & _
            "'" & EscapeQuotes(strTit.sNRO_TITULO_FINANCEIRO) & "', " + vbNewLine & _
            "'" & EscapeQuotes(strTit.sFLG_TITULO_FINANCEIRO) & "', " + vbNewLine & _
            "'" & EscapeQuotes(strTit.sCOD_RELACIONADO) & "' ," + vbNewLine & _
            "'" & EscapeQuotes(strTit.sSTS_TITULO_FINANCEIRO) & "', " + vbNewLine & _
            "'" & EscapeQuotes(strTit.sDSC_OBSERVACAO) & " ** ', " & strTit.dVLR_PAGAMENTO.ToString.Replace(",", ".") & ", " + vbNewLine & _
             strTit.dVLR_PAGAMENTO.ToString.Replace(",", ".") & ", " + vbNewLine & _
            "0) " & vbNewLine


        Catch ex As Exception
            ' As in InserirPagamento, only the original message is kept, prefixed with the method
            ' name.
            Throw New Exception("InserirQuitacao - " & vbNewLine & ex.Message)
        End Try

    End Function

End Class
