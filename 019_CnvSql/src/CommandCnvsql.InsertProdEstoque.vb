' Builds SQL Server batch text, without running it, for two insert jobs: one stock row per store
' for a product, and one customer financial title. Each INSERT is wrapped in an IF NOT EXISTS ...
' BEGIN ... END guard, so running the batch again skips rows that the guard matches. Text values
' are written into the SQL as quoted literals with single quotes doubled. Numbers go through
' LiteralNumerico to get an invariant decimal point. Both methods return an empty string on any
' exception, so callers cannot tell a failure from an empty batch by the result alone.
Imports CnvSql.Conexao
Imports System.Data.SqlClient
Imports CnvSql.Auxiliares
Imports CnvSql.AlmeVik
Imports System.Globalization
Partial Public Class CommandCnvsql

   Public Shared Function InsertProdEstoque(sCodLoja As String()) As String

       Try
           Dim Sql As String = String.Empty
           For i As Integer = 0 To sCodLoja.Length - 1
               ' The store code is doubled-quote escaped here and again in the VALUES list, so a
               ' code like O'B becomes 'O''B' in both places.
               Sql += " IF NOT EXISTS (SELECT COD_PRODUTO FROM TB_PRODUTO_ESTOQUE  WHERE  COD_PRODUTO = @CODPRODUTO AND  COD_LOJA = '" & Replace(sCodLoja(i), "'", "''") & "' ) " & vbCrLf & " BEGIN " & vbCrLf
               ' Apart from the product and the store, every column gets a fixed starting value:
               ' sale price 1.01, stock 0, status 'A'.
               Sql += " Insert Into TB_PRODUTO_ESTOQUE (" & vbCrLf & _
    "COD_PRODUTO, " & vbCrLf & _
    "COD_LOJA, " & vbCrLf & _
    "VALOR_VENDA, " & vbCrLf & _
    "VALOR_COMPRA, " & vbCrLf & _
    "QTA_ESTOQUE, " & vbCrLf & _
    "QTA_ESTOQUE_MINIMO, " & vbCrLf & _
    "VALOR_PMU, " & vbCrLf & _
    "QTA_EMBALAGEM, " & vbCrLf & _
    "PER_MARGEM, " & vbCrLf & _
    "PER_CONVERSOR, " & vbCrLf & _
    "STATUS_PRODUTO " & vbCrLf & _
    ") Values (" & vbCrLf & _
    "@CODPRODUTO, " & vbCrLf & _
    "'" & Replace(sCodLoja(i), "'", "''") & "', " & vbCrLf & _
    "1.01, " & vbCrLf & _
    "1, " & vbCrLf & _
    "0, " & vbCrLf & _
    "1, " & vbCrLf & _
    "1, " & vbCrLf & _
    "1, " & vbCrLf & _
    "1 , " & vbCrLf & _
    "1, " & vbCrLf & _
    "'A' ) " & vbCrLf


           ' Each END closes the BEGIN of its own store's block, so the blocks stay independent
           ' inside one batch.
           Sql += " END " & vbCrLf
           Next
           Return Sql
       Catch ex As Exception
           Return String.Empty
       End Try
   End Function
   ''' <summary>
   ''' Turns a comma decimal into a dot and parses it with the invariant culture, so "150,75"
   ''' becomes "150.75". Float style does not allow thousands separators, so "1.234,5" becomes
   ''' "1.234.5" and throws, which the caller's Catch turns into an empty result.
   ''' </summary>
   Private Shared Function LiteralNumerico(valor As Object) As String
       Return Decimal.Parse(valor.ToString().Replace(",", "."), NumberStyles.Float, CultureInfo.InvariantCulture).ToString(CultureInfo.InvariantCulture)
   End Function
   ''' <summary>
   ''' Every parameter is overwritten in place with its SQL literal before the statement is built.
   ''' Nothing or DBNull becomes NULL for text and dates, 0 for amounts and 1 for the instalment
   ''' number.
   ''' </summary>
   Public Shared Function Inserir_Saldo(snroTitulo As Object, sdtaGeracao As Object, sdtaVenc As Object, sdtaPgt As Object, dvalorTotal As Object, scodCliente As Object, scodCaixa As Object, dvalorPgt As Object, dvalorEncargo As Object, dValorAcrescimo As Object, dValorDesconto As Object, sobservacao As Object, scodEstTit As Object, sNroTituloGerado As Object, sStatustitulo As Object, dValorJuros As Object, scodLojaGeracao As Object, sflagCta As Object, sNroParcAtual As Object) As String
       Try

           If scodCaixa Is Nothing OrElse scodCaixa Is DBNull.Value Then
               scodCaixa = "NULL"
           Else
               scodCaixa = "'" & Replace(CStr(scodCaixa), "'", "''") & "'"
           End If
           If scodCliente Is Nothing OrElse scodCliente Is DBNull.Value Then
               scodCliente = "NULL"
           Else
               scodCliente = "'" & Replace(CStr(scodCliente), "'", "''") & "'"
           End If
           If scodEstTit Is Nothing OrElse scodEstTit Is DBNull.Value Then
               scodEstTit = "NULL"
           Else
               scodEstTit = "'" & Replace(CStr(scodEstTit), "'", "''") & "'"
           End If

           If scodLojaGeracao Is Nothing OrElse scodLojaGeracao Is DBNull.Value Then
               scodLojaGeracao = "NULL"
           Else
               scodLojaGeracao = "'" & Replace(CStr(scodLojaGeracao), "'", "''") & "'"
           End If
           ' For the three date parameters, an empty string also counts as missing. OrElse stops
           ' before the late-bound comparison when the value is DBNull.
           If sdtaGeracao Is Nothing OrElse sdtaGeracao Is DBNull.Value OrElse sdtaGeracao = String.Empty Then
               sdtaGeracao = "NULL"
           Else
               sdtaGeracao = "'" & Replace(CStr(sdtaGeracao), "'", "''") & "'"
           End If
           If sdtaPgt Is Nothing OrElse sdtaPgt Is DBNull.Value OrElse sdtaPgt = String.Empty Then
               sdtaPgt = "NULL"
           Else
               sdtaPgt = "'" & Replace(CStr(sdtaPgt), "'", "''") & "'"
           End If
           ' sdtaGeracao has already been turned into a literal at this point, either quoted or
           ' "NULL". So a missing due date simply copies the generation date's literal.
           If sdtaVenc Is Nothing OrElse sdtaVenc Is DBNull.Value OrElse sdtaVenc = String.Empty Then

               If sdtaGeracao <> String.Empty Then
                   sdtaVenc = sdtaGeracao
               Else
                   sdtaVenc = "NULL"
               End If

           Else
               sdtaVenc = "'" & Replace(CStr(sdtaVenc), "'", "''") & "'"
           End If
           If snroTitulo Is Nothing OrElse snroTitulo Is DBNull.Value Then
               snroTitulo = "NULL"
           Else
               snroTitulo = "'" & Replace(CStr(snroTitulo), "'", "''") & "'"
           End If
           If sNroTituloGerado Is Nothing OrElse sNroTituloGerado Is DBNull.Value Then
               sNroTituloGerado = "NULL"
           Else
               sNroTituloGerado = "'" & Replace(CStr(sNroTituloGerado), "'", "''") & "'"
           End If
           If sobservacao Is Nothing OrElse sobservacao Is DBNull.Value Then
               sobservacao = "NULL"
           Else
               sobservacao = "'" & Replace(CStr(sobservacao), "'", "''") & "'"
           End If
           If sStatustitulo Is Nothing OrElse sStatustitulo Is DBNull.Value Then
               sStatustitulo = "NULL"
           Else
               sStatustitulo = "'" & Replace(CStr(sStatustitulo), "'", "''") & "'"
           End If
           ' Amounts are inserted without quotes, so they must be invariant numeric text. The
           ' default 0 keeps the VALUES list valid.
           If dValorAcrescimo Is Nothing OrElse dValorAcrescimo Is DBNull.Value Then
               dValorAcrescimo = 0
           Else
               dValorAcrescimo = LiteralNumerico(dValorAcrescimo)
           End If
           If dValorDesconto Is Nothing OrElse dValorDesconto Is DBNull.Value Then
               dValorDesconto = 0
           Else
               dValorDesconto = LiteralNumerico(dValorDesconto)
           End If
           If dvalorEncargo Is Nothing OrElse dvalorEncargo Is DBNull.Value Then
               dvalorEncargo = 0
           Else
               dvalorEncargo = LiteralNumerico(dvalorEncargo)
           End If
           If dValorJuros Is Nothing OrElse dValorJuros Is DBNull.Value Then
               dValorJuros = 0
           Else
               dValorJuros = LiteralNumerico(dValorJuros)
           End If
           If dvalorPgt Is Nothing OrElse dvalorPgt Is DBNull.Value Then
               dvalorPgt = 0
           Else
               dvalorPgt = LiteralNumerico(dvalorPgt)
           End If
           If dvalorTotal Is Nothing OrElse dvalorTotal Is DBNull.Value Then
               dvalorTotal = 0
           Else
               dvalorTotal = LiteralNumerico(dvalorTotal)
           End If
           If sflagCta Is Nothing OrElse sflagCta Is DBNull.Value Then
               sflagCta = "NULL"
           Else
               sflagCta = "'" & Replace(CStr(sflagCta), "'", "''") & "'"
           End If


           ' The instalment number is also read as a decimal, so "2" stays "2" and "2,0" becomes
           ' "2.0".
           If sNroParcAtual Is Nothing OrElse sNroParcAtual Is DBNull.Value Then
               sNroParcAtual = "1"
           Else
               sNroParcAtual = LiteralNumerico(sNroParcAtual)
           End If


           ' The duplicate check matches the same customer, flag 'C', state 'S', generation date
           ' and total. If the customer or date is NULL, "= NULL" matches no row under SQL
           ' Server's default ANSI_NULLS setting, so the insert always runs.
           Dim sql As String = " IF NOT EXISTS (SELECT NRO_TITULO_FINANCEIRO  FROM TB_TITULO_FINANCEIRO  WHERE  COD_RELACIONADO = " & scodCliente & " AND " & " FLG_TITULO_FINANCEIRO = 'C' AND " & vbCrLf & " COD_ESTADO_TITULO = 'S' AND " & " DTA_TITULO_FINANCEIRO = " & sdtaGeracao & " AND " & " VLR_TITULO = " & dvalorTotal & " ) " & vbCrLf & " BEGIN " & vbCrLf
           ' The generation date fills both DTA_TITULO_FINANCEIRO and DTA_EMISSAO. COD_LOJA comes
           ' from scodLojaGeracao, and FLG_TITULO_FINANCEIRO is fixed to 'C' to match the guard.
           sql &= " INSERT INTO TB_TITULO_FINANCEIRO (" & _
   " NRO_TITULO_FINANCEIRO, " & _
   " DTA_TITULO_FINANCEIRO, " & _
   " DTA_EMISSAO, " & _
   " DTA_VENCIMENTO, " & _
   " DTA_PAGAMENTO, " & _
   " VLR_TITULO, " & _
   " COD_RELACIONADO, " & _
   " COD_CAIXA, " & _
   " VLR_PAGAMENTO, " & _
   " VLR_ENCARGOS, " & _
   " VLR_ACRESCIMO, " & _
   " VLR_DESCONTO, " & _
   " DSC_OBSERVACAO, " & _
   " COD_ESTADO_TITULO, " & _
   " NRO_TITULO_GERADO, " & _
   " STS_TITULO_FINANCEIRO, " & _
   " VLR_JUROS, " & _
   " COD_LOJA, " & _
   " FLG_TITULO_FINANCEIRO, " & _
   " FLG_CTA, " & _
   " NRO_PARCELA_ATUAL " & _
   " ) VALUES (  " & _
    snroTitulo & ", " & _
    " " & sdtaGeracao & ", " & _
    " " & sdtaGeracao & ", " & _
    " " & sdtaVenc & ", " & _
    " " & sdtaPgt & ", " & _
    " " & dvalorTotal & ", " & _
    " " & scodCliente & ", " & _
    " " & scodCaixa & ", " & _
    " " & dvalorPgt & ", " & _
    " " & dvalorEncargo & ", " & _
    " " & dValorAcrescimo & ", " & _
    " " & dValorDesconto & ", " & _
    " " & sobservacao & ", " & _
    " " & scodEstTit & ",  " & _
    " " & sNroTituloGerado & ", " & _
    " " & sStatustitulo & ", " & _
    " " & dValorJuros & ", " & _
    " " & scodLojaGeracao & ", " & _
    " 'C', " & _
    " " & sflagCta & ", " & _
    " " & sNroParcAtual & " " & _
    " ) " & vbCrLf
           ' Closes the single BEGIN block, so the returned text is one guarded statement that the
           ' caller can run or append to a larger batch.
           sql += " END " & vbCrLf

           Return sql

       Catch ex As Exception
           ' Any failure, such as an unparsable amount in LiteralNumerico, drops the whole
           ' statement rather than returning part of it.
           Return String.Empty
       End Try
   End Function
End Class
