' Builds SQL UPDATE statements as text for sales, sale data, payments and invoices; none of the
' methods runs anything against a database, they only return the statement for the caller to
' execute. Each structure-based method first replaces Nothing fields so the concatenation and date
' slicing below can run, then picks a statement shape from a type code ("A" or "B",
' case-insensitive). Rows are matched by number, store and calendar day, comparing
' CONVERT(...,112) output (yyyymmdd) with the first eight characters of the stored date-time
' string. Any failure is rethrown as a plain Exception whose message carries a method label.
Imports System.Data.SqlClient

Partial Public Class ClassCommand

    Private Shared oData As New Auxiliares.Data

    ''' <summary>
    ''' Returns the statement as a String (the function has no declared return type), or an empty
    ''' string when sTipo is neither "A" nor "B". A null sTipo fails on ToUpper and reaches the
    ''' Catch.
    ''' </summary>
    Public Shared Function AtualizaDadosVendas(ByVal sTipo As String, ByVal strDados As ClassEstrutura.TB_DADOS_VENDAS)
        Try

            ' Client and consumer codes are written into the SQL unquoted, so an empty code
            ' becomes the literal NULL (clearing the column) and any other value is wrapped in
            ' single quotes here. The fields of strDados are overwritten in place.
            If strDados.sCOD_CLIENTE Is Nothing OrElse strDados.sCOD_CLIENTE = String.Empty Then
                strDados.sCOD_CLIENTE = "NULL"
            Else
                strDados.sCOD_CLIENTE = "'" & strDados.sCOD_CLIENTE & "'"
            End If

            If strDados.sCOD_CONSUMIDOR Is Nothing OrElse strDados.sCOD_CONSUMIDOR = String.Empty Then
                strDados.sCOD_CONSUMIDOR = "NULL"
            Else
                strDados.sCOD_CONSUMIDOR = "'" & strDados.sCOD_CONSUMIDOR & "' "
            End If

            ' The remaining fields default to an empty string so they concatenate as '' and so
            ' Substring below can be called.
            If strDados.sCOD_LOJA Is Nothing Then strDados.sCOD_LOJA = String.Empty

            If strDados.sDTA_HRA_VENDA Is Nothing Then strDados.sDTA_HRA_VENDA = String.Empty

            If strDados.sFLG_DADOS_VENDAS Is Nothing Then strDados.sFLG_DADOS_VENDAS = String.Empty

            If strDados.sNRO_CGCPF Is Nothing Then strDados.sNRO_CGCPF = String.Empty

            If strDados.sNRO_VENDA Is Nothing Then strDados.sNRO_VENDA = String.Empty

            If strDados.sSTS_VENDA Is Nothing Then strDados.sSTS_VENDA = String.Empty

            AtualizaDadosVendas = String.Empty

            ' "A" also sets STS_VENDA; "B" only updates the client, consumer and tax-number
            ' columns with the same WHERE clause.
            Select Case sTipo.ToUpper
                Case "A"
                    AtualizaDadosVendas = " UPDATE TB_DADOS_VENDAS SET " & vbCrLf &
                                               "		STS_VENDA = '" & strDados.sSTS_VENDA & "' , " & vbCrLf &
                                               "		COD_CLIENTE = " & strDados.sCOD_CLIENTE & " , " & vbCrLf &
                                               "		COD_CONSUMIDOR = " & strDados.sCOD_CONSUMIDOR & " , " & vbCrLf &
                                               "		NRO_CGCPF = '" & strDados.sNRO_CGCPF & "' " & vbCrLf &
                                               "		WHERE " & vbCrLf &
                                               "		NRO_VENDA = '" & strDados.sNRO_VENDA & "' AND " & vbCrLf &
                                               "		CONVERT(VARCHAR,DTA_HRA_VENDA,112) = '" & strDados.sDTA_HRA_VENDA.Substring(0, 8) & "' AND " & vbCrLf &
                                               "		COD_LOJA = '" & strDados.sCOD_LOJA & "' AND " & vbCrLf &
                                               "		FLG_DADOS_VENDAS = '" & strDados.sFLG_DADOS_VENDAS & "' " & vbCrLf

                Case "B"
                    AtualizaDadosVendas = " UPDATE TB_DADOS_VENDAS SET " & vbCrLf &
                                               "		COD_CLIENTE = " & strDados.sCOD_CLIENTE & " , " & vbCrLf &
                                               "		COD_CONSUMIDOR = " & strDados.sCOD_CONSUMIDOR & " , " & vbCrLf &
                                               "		NRO_CGCPF = '" & strDados.sNRO_CGCPF & "' " & vbCrLf &
                                               "		WHERE " & vbCrLf &
                                               "		NRO_VENDA = '" & strDados.sNRO_VENDA & "' AND " & vbCrLf &
                                               "		CONVERT(VARCHAR,DTA_HRA_VENDA,112) = '" & strDados.sDTA_HRA_VENDA.Substring(0, 8) & "' AND " & vbCrLf &
                                               "		COD_LOJA = '" & strDados.sCOD_LOJA & "' AND " & vbCrLf &
                                               "		FLG_DADOS_VENDAS = '" & strDados.sFLG_DADOS_VENDAS & "' " & vbCrLf

            End Select

        Catch ex As Exception
            ' The original exception type and stack are not kept; only its message follows the
            ' method label.
            Throw New Exception("AtualizaDadosVendas - " & vbCrLf & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Links an invoice to its order: the subquery looks up IDE_PEDIDO by order number, issue date,
    ''' supplier code and store, and the outer WHERE selects the invoice with the same issue date,
    ''' store and code plus FLAG_RELACIONA 'F'. If the subquery finds no order, IDE_PEDIDO is set to
    ''' NULL; if it finds several, SQL Server rejects the statement when it runs. Every input goes
    ''' through EscapeQuotes, and there is no Try block here.
    ''' </summary>
    Public Shared Function AtualizaNota(ByVal sNroNota As String, ByVal sDtVenc As String, ByVal sCodLoja As String,
                                        ByVal sNroPed As String, ByVal sDtEmis As String, ByVal sCodFor As String)
        Dim sSQLNota As String
        ' Dates are compared as given, so sDtEmis and sDtVenc must be in a form the server
        ' converts to match the stored columns.
        sSQLNota = " UPDATE TB_NOTA SET " & vbCrLf &
                   " IDE_PEDIDO = (SELECT IDE_PEDIDO FROM TB_PEDIDO WHERE NRO_PEDIDO = '" & EscapeQuotes(sNroPed) & "' AND DTA_EMISSAO = '" & EscapeQuotes(sDtEmis) & "' AND COD_RELACIONA = '" & EscapeQuotes(sCodFor) & "' AND COD_LOJA = '" & EscapeQuotes(sCodLoja) & "') " & vbCrLf &
                   " WHERE " & vbCrLf &
                   " NRO_NOTA = '" & EscapeQuotes(sNroNota) & "' AND " & vbCrLf &
                   " DTA_VENCIMENTO = '" & EscapeQuotes(sDtVenc) & "' AND " & vbCrLf &
                   " DTA_EMISSAO = '" & EscapeQuotes(sDtEmis) & "' AND " & vbCrLf &
                   " COD_LOJA = '" & EscapeQuotes(sCodLoja) & "' AND " & vbCrLf &
                   " COD_RELACIONA = '" & EscapeQuotes(sCodFor) & "' AND " & vbCrLf &
                   " FLAG_RELACIONA = 'F'" & vbCrLf
        Return sSQLNota
    End Function

    ''' <summary>
    ''' Same pattern as AtualizaDadosVendas, with lowercase null for empty client or consumer codes
    ''' and an empty string for an unknown sTipo.
    ''' </summary>
    Public Shared Function AtualizaPagamento(ByVal sTipo As String, ByVal strPag As ClassEstrutura.TB_PAGAMENTOS) As String
        Try

            If strPag.sCOD_CLIENTE Is Nothing OrElse strPag.sCOD_CLIENTE = String.Empty Then
                strPag.sCOD_CLIENTE = "null"
            Else
                strPag.sCOD_CLIENTE = "'" & strPag.sCOD_CLIENTE & "'"
            End If

            If strPag.sCOD_CONSUMIDOR Is Nothing OrElse strPag.sCOD_CONSUMIDOR = String.Empty Then
                strPag.sCOD_CONSUMIDOR = "null"
            Else
                strPag.sCOD_CONSUMIDOR = "'" & strPag.sCOD_CONSUMIDOR & "'"
            End If

            ' Defaults keep the string concatenation and the Substring on the movement date
            ' working; an empty date still throws there.
            If strPag.sCOD_LOJA Is Nothing Then strPag.sCOD_LOJA = String.Empty

            If strPag.sCOD_MEIO_PAGAMENTO Is Nothing Then strPag.sCOD_MEIO_PAGAMENTO = String.Empty

            If strPag.sCOD_USUARIO_SISTEMA Is Nothing Then strPag.sCOD_USUARIO_SISTEMA = String.Empty

            If strPag.sDTA_HRA_MOVIMENTACAO Is Nothing Then strPag.sDTA_HRA_MOVIMENTACAO = String.Empty

            If strPag.sNRO_PAGAMENTO Is Nothing Then strPag.sNRO_PAGAMENTO = String.Empty

            If strPag.sSTS_PAGAMENTO Is Nothing Then strPag.sSTS_PAGAMENTO = String.Empty

            AtualizaPagamento = String.Empty

            ' "A" updates installments and system user; "B" leaves them unchanged but additionally
            ' matches on IDE_SEQFIS, narrowing the update to one fiscal sequence.
            Select Case sTipo.ToUpper
                Case "A"
                    AtualizaPagamento = " UPDATE TB_PAGAMENTOS SET " & vbCrLf &
                                               " COD_CLIENTE = " & strPag.sCOD_CLIENTE & ", " & vbCrLf &
                                               " COD_CONSUMIDOR = " & strPag.sCOD_CONSUMIDOR & ", " & vbCrLf &
                                               " VLR_PAGAMENTO = " & strPag.dVLR_PAGAMENTO.ToString.Replace(",", ".") & ", " & vbCrLf &
                                               " QTD_PARCELAS = " & strPag.iQTD_PARCELAS & ", " & vbCrLf &
                                               " COD_USUARIO_SISTEMA = '" & strPag.sCOD_USUARIO_SISTEMA & "', " & vbCrLf &
                                               " STS_PAGAMENTO = '" & strPag.sSTS_PAGAMENTO & "' " & vbCrLf &
                                               " WHERE  " & vbCrLf &
                                               " NRO_PAGAMENTO = '" & strPag.sNRO_PAGAMENTO & "' AND  " & vbCrLf &
                                               " COD_LOJA = '" & strPag.sCOD_LOJA & "' AND  " & vbCrLf &
                                               " CONVERT(VARCHAR,DTA_HRA_MOVIMENTACAO,112) = '" & strPag.sDTA_HRA_MOVIMENTACAO.Substring(0, 8) & "' AND " & vbCrLf &
                                               " COD_MEIO_PAGAMENTO = '" & strPag.sCOD_MEIO_PAGAMENTO & "'  " & vbCrLf

                Case "B"
                    AtualizaPagamento = " UPDATE TB_PAGAMENTOS SET " & vbCrLf &
                                               " COD_CLIENTE = " & strPag.sCOD_CLIENTE & ", " & vbCrLf &
                                               " COD_CONSUMIDOR = " & strPag.sCOD_CONSUMIDOR & ", " & vbCrLf &
                                               " VLR_PAGAMENTO = " & strPag.dVLR_PAGAMENTO.ToString.Replace(",", ".") & ", " & vbCrLf &
                                               " COD_MEIO_PAGAMENTO = '" & strPag.sCOD_MEIO_PAGAMENTO & "', " & vbCrLf &
                                               " STS_PAGAMENTO = '" & strPag.sSTS_PAGAMENTO & "' " & vbCrLf &
                                               " WHERE  " & vbCrLf &
                                               " NRO_PAGAMENTO = '" & strPag.sNRO_PAGAMENTO & "' AND  " & vbCrLf &
                                               " COD_LOJA = '" & strPag.sCOD_LOJA & "' AND  " & vbCrLf &
                                               " CONVERT(VARCHAR,DTA_HRA_MOVIMENTACAO,112) = '" & strPag.sDTA_HRA_MOVIMENTACAO.Substring(0, 8) & "' AND " & vbCrLf &
                                               " COD_MEIO_PAGAMENTO = '" & strPag.sCOD_MEIO_PAGAMENTO & "'  AND " & vbCrLf &
                                               " IDE_SEQFIS = " & strPag.iIDE_SEQFIS & " " & vbCrLf
            End Select

        Catch ex As Exception
            ' The error message is labelled "InserirPagamento", not with this method's name, so
            ' logs show that label for failures here.
            Throw New Exception("InserirPagamento - " & vbCrLf & ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' sNota and sDtEmis only matter for the "A" shape, where they determine IDE_NOTA; "B" rewrites
    ''' only the discount, sale and exchange values.
    ''' </summary>
    Public Shared Function AtualizaVenda(ByVal sTipo As String, ByVal strVda As ClassEstrutura.TB_VENDAS, ByVal sNota As String, ByVal sDtEmis As String) As String
        Try


            AtualizaVenda = String.Empty

            ' sSTS_VENDA and sCOD_ENTREGADOR get no default; VB concatenation treats Nothing as an
            ' empty string, so they become ''.
            If strVda.sCOD_CAIXA Is Nothing Then strVda.sCOD_CAIXA = String.Empty

            If strVda.sCOD_LOJA Is Nothing Then strVda.sCOD_LOJA = String.Empty

            If strVda.sDTA_HRA_VENDA Is Nothing Then strVda.sDTA_HRA_VENDA = String.Empty

            If strVda.sFLG_COMISSAO Is Nothing Then strVda.sFLG_COMISSAO = String.Empty

            If strVda.sFLG_NOTA Is Nothing Then strVda.sFLG_NOTA = String.Empty

            If strVda.sNRO_VENDA Is Nothing Then strVda.sNRO_VENDA = String.Empty

            Select Case sTipo.ToUpper
                Case "A"
                    AtualizaVenda = " UPDATE TB_VENDAS SET  " & vbCrLf &
                                    " STS_VENDA = '" & strVda.sSTS_VENDA & "', " & vbCrLf &
                                    " COD_CAIXA  = '" & strVda.sCOD_CAIXA & "', " & vbCrLf &
                                    " FLG_COMISSAO  = '" & strVda.sFLG_COMISSAO & "', " & vbCrLf &
                                    " COO  = " & strVda.iCOO & ", " & vbCrLf &
                                    " CCF  = " & strVda.iCCF & ", " & vbCrLf &
                                    " PER_FATURA = " & strVda.dPER_FATURA.ToString.Replace(",", ".") & ", " & vbCrLf &
                                    " PER_DSC_CAIXA = " & strVda.dPER_DSC_CAIXA.ToString.Replace(",", ".") & ", " & vbCrLf &
                                    " VLR_VENDA  = " & strVda.dVLR_VENDA.ToString.Replace(",", ".") & ", " & vbCrLf &
                                    " FLG_NOTA = '" & strVda.sFLG_NOTA & "', " & vbCrLf &
                                    " VLR_TROCA  = " & strVda.dVLR_TROCA.ToString.Replace(",", ".") & ", " & vbCrLf &
                                    " VLR_TROCO  = " & strVda.dVLR_TROCO.ToString.Replace(",", ".") & ", " & vbCrLf &
                                    " COD_ENTREGADOR = '" & strVda.sCOD_ENTREGADOR & "', " & vbCrLf

                    ' VB string comparison treats Nothing as equal to String.Empty, so a null
                    ' sNota also takes the Else branch and clears IDE_NOTA.
                    If sNota <> String.Empty Then
                        ' TOP 1 keeps the subquery scalar even if several invoices match; when
                        ' none match, IDE_NOTA becomes NULL. sDtEmis must be the date part only,
                        ' because " 00:00:00" is appended to compare against DTA_HRA_NOTA.
                        AtualizaVenda = AtualizaVenda &
                                    " IDE_NOTA = (SELECT TOP 1 IDE_NOTA FROM TB_NOTA (NOLOCK)  WHERE " &
                                    " COD_LOJA = '" & EscapeQuotes(strVda.sCOD_LOJA) & "' AND " &
                                    " NRO_NOTA = '" & EscapeQuotes(sNota) & "' AND " &
                                    " DTA_HRA_NOTA = '" & EscapeQuotes(sDtEmis) & " 00:00:00') " & vbCrLf
                    Else
                        AtualizaVenda = AtualizaVenda & " IDE_NOTA = NULL " & vbCrLf
                    End If

                    ' The WHERE clause is appended after the IDE_NOTA assignment, which therefore
                    ' carries no trailing comma.
                    AtualizaVenda = AtualizaVenda & " WHERE " & vbCrLf &
                                               " NRO_VENDA = '" & strVda.sNRO_VENDA & "' AND " & vbCrLf &
                                               " CONVERT(VARCHAR,DTA_HRA_VENDA,112) = '" & strVda.sDTA_HRA_VENDA.Substring(0, 8) & "' AND " & vbCrLf &
                                               " COD_LOJA = '" & strVda.sCOD_LOJA & "' " & vbCrLf

                Case "B"
                    ' There is no comma after VLR_TROCA because it is the last assignment before
                    ' WHERE.
                    AtualizaVenda = " UPDATE TB_VENDAS SET  " & vbCrLf &
                                    " PER_DSC_CAIXA = " & strVda.dPER_DSC_CAIXA.ToString.Replace(",", ".") & ", " & vbCrLf &
                                    " VLR_VENDA  = " & strVda.dVLR_VENDA.ToString.Replace(",", ".") & ", " & vbCrLf &
                                    " VLR_TROCA  = " & strVda.dVLR_TROCA.ToString.Replace(",", ".") & vbCrLf &
                                    " WHERE " & vbCrLf &
                                    " NRO_VENDA = '" & strVda.sNRO_VENDA & "' AND " & vbCrLf &
                                    " COD_LOJA = '" & strVda.sCOD_LOJA & "' AND " & vbCrLf &
                                    " CONVERT(VARCHAR,DTA_HRA_VENDA,112) = '" & strVda.sDTA_HRA_VENDA.Substring(0, 8) & "' " & vbCrLf

            End Select

        Catch ex As Exception
            ' Short or empty sale dates fail in Substring and arrive here, as do a null sTipo and
            ' any other error while building the text.
            Throw New Exception("AtualizaVenda - " & vbCrLf & ex.Message)
        End Try
    End Function

End Class
