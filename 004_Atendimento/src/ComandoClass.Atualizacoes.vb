' Builds T-SQL UPDATE text for cashier title cancellation, customer data, orders, stock,
' exchanges, sale-to-invoice links and lot quantities. Each public function only returns a command
' string for the caller to execute. Text values are embedded as quoted literals through
' EscapaLiteral, and numbers are rewritten with a dot decimal separator. Names such as @CODLOJA,
' @NROVENDA, @DTAHRAVENDA and the customer fields stay as parameters that the caller must bind.
' Most builders catch any exception and return an empty string, so an empty result means no
' command was built. UpdateIde has no Try, so its exceptions reach the caller.
Imports AlmeVik
Imports System.Globalization
Partial Public Class ComandoClass

    ''' <summary>
    ''' Doubles every single quote so the value can sit inside a '...' SQL literal, so D'Agua
    ''' becomes D''Agua. Nothing becomes an empty string, which yields '' in the command.
    ''' </summary>
    Private Shared Function EscapaLiteral(ByVal sValor As String) As String
        If sValor Is Nothing Then Return String.Empty
        Return sValor.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Turns commas into dots and parses with the invariant culture, so "12,5" gives "12.5". A
    ''' value that also has thousands separators, such as "1.234,5", becomes "1.234.5" and fails to
    ''' parse. Nothing also throws. The calling builders catch both cases and return an empty
    ''' string.
    ''' </summary>
    Private Shared Function FormataNumero(ByVal sValor As String) As String
        Return Decimal.Parse(sValor.Replace(",", "."), NumberStyles.Number, CultureInfo.InvariantCulture).ToString(CultureInfo.InvariantCulture)
    End Function

#Region "UPDATE"

#Region "Caixa"


    Public Shared Function UpdateCancelaTitulo(ByVal sObs As String, ByVal sTpServico As String, ByVal sCliente As String) As String
        Dim sCMD As String
        Try
            ' For "RE" the batch has two statements, and their order matters. Open titles ('A')
            ' are cancelled first, and then titles in status 'Q' are moved back to 'A'. If the
            ' second ran first, the titles it reopens would match the first statement and also be
            ' set to 'X'.
            Select Case sTpServico
                Case "RE"
                    sCMD = "  UPDATE TB_TITULO_FINANCEIRO SET
  STS_TITULO_FINANCEIRO='X', DSC_OBSERVACAO='" + EscapaLiteral(sObs) + "'
 WHERE COD_RELACIONADO ='" + EscapaLiteral(sCliente) + "'
    AND DTA_HRA_MOVIMENTACAO =@DTAHRAVENDA
    AND NRO_PAGAMENTO= @NROVENDA
    AND STS_TITULO_FINANCEIRO='A'
    AND COD_LOJA = @CODLOJA
    AND FLG_TITULO_FINANCEIRO='C'
    AND FLG_SERVICO='" + EscapaLiteral(sTpServico) + "'
    AND FLG_CTA='R'
"
                    sCMD += "  UPDATE TB_TITULO_FINANCEIRO SET
  COD_ESTADO_TITULO='S', DSC_OBSERVACAO= '" + EscapaLiteral(sObs) + "', 
  STS_TITULO_FINANCEIRO='A'
 WHERE COD_RELACIONADO ='" + EscapaLiteral(sCliente) + "'
    AND DTA_HRA_MOVIMENTACAO =@DTAHRAVENDA
    AND NRO_PAGAMENTO= @NROVENDA
    AND STS_TITULO_FINANCEIRO='Q'
    AND COD_LOJA = @CODLOJA
    AND FLG_TITULO_FINANCEIRO='C'
    AND FLG_SERVICO='" + EscapaLiteral(sTpServico) + "'
    AND FLG_CTA='R'
"
                Case Else
                    ' Any other service type builds one statement with no customer, status or
                    ' title-flag filter. Every receivable row of that sale, store and service is
                    ' marked 'X', whatever its current status.
                    sCMD = "  UPDATE TB_TITULO_FINANCEIRO SET
  STS_TITULO_FINANCEIRO='X', DSC_OBSERVACAO='" + EscapaLiteral(sObs) + "'
 WHERE  DTA_HRA_MOVIMENTACAO =@DTAHRAVENDA
    AND NRO_PAGAMENTO= @NROVENDA
    AND COD_LOJA = @CODLOJA
    AND FLG_SERVICO='" + EscapaLiteral(sTpServico) + "'
    AND FLG_CTA='R' 
"

            End Select

        Catch ex As Exception
            ' Callers receive an empty string rather than an exception when building fails.
            sCMD = String.Empty
        End Try
        Return sCMD
    End Function

#End Region

#Region "Identifica onsultar"

    ''' <summary>
    ''' The TB_CLIENTE update is always built and is filled entirely from bound parameters. It also
    ''' forces the customer back to status 'A' and stamps the server time.
    ''' </summary>
    Public Shared Function UpdateCliente(ByVal sCodConsumidor As String) As String

        Dim sCMD As String
        Try
            sCMD = "           UPDATE TB_CLIENTE SET 
              RAZAO_SOCIAL=@RAZAOSOCIAL,
              NOME_FANTASIA=@NOMEFANTASIA,
              BAIRRO=@BAIRRO,
              MUNICIPIO=@MUNICIPIO,
              NOME_LOGRADOURO=@NOMELOGRADOURO,
              NRO_IMOVEL=@NROIMOVEL, 
              NRO_CEP=@NROCEP,
              NRO_DDD=@NRODDD,
              NRO_FONE=@NROFONE, 
              NRO_DOCUMENTO=@NRODOCUMENTO,
              COD_TIPO_DOCUMENTO=@CODTIPODOCUMENTO,
              COD_LOJA=@CODLOJA,
              UF=@UF,
              STATUS_CLIENTE='A',
              DTA_ALTERACAO = GETDATE()
           WHERE COD_CLIENTE=@CODCLIENTE
"
            ' In VB, Nothing compares equal to String.Empty, so a missing consumer code also skips
            ' both consumer updates.
            If sCodConsumidor <> String.Empty Then

                sCMD = sCMD & "           UPDATE TB_CONSUMIDOR_PRINC SET 
              BAIRRO=@BAIRRO,
              MUNICIPIO=@MUNICIPIO,
              NOME_LOGRADOURO=@NOMELOGRADOURO,
              NRO_IMOVEL=@NROIMOVEL, 
              NRO_CEP=@NROCEP,
              NRO_FONE=@NROFONE, 
              UF=@UF
           WHERE COD_CLIENTE=@CODCLIENTE
             AND COD_CONSUMIDOR='" & EscapaLiteral(sCodConsumidor) & "'
"
                ' Only the secondary row that relates the consumer to itself gets the new name,
                ' taken from the same @RAZAOSOCIAL value as the customer.
                sCMD = sCMD & " UPDATE TB_CONSUMIDOR_SEC SET 
              NOME_CONSUMIDOR=@RAZAOSOCIAL
           WHERE COD_CLIENTE=@CODCLIENTE
             AND COD_CONSUMIDOR='" & EscapaLiteral(sCodConsumidor) & "'
             AND COD_CONSUMIDOR_RELAC='" & EscapaLiteral(sCodConsumidor) & "' 
"
            End If
        Catch ex As Exception
            sCMD = String.Empty
        End Try
        Return sCMD
    End Function

#End Region

#Region "Encomenda"

    ''' <summary>
    ''' The fields of strEncomenda are overwritten with ready-made SQL fragments, and because the
    ''' parameter is ByRef the caller sees the change. Calling again with the same value quotes the
    ''' fields twice, so x becomes 'x' and then '''x'''.
    ''' </summary>
    Public Shared Function UpdateEncomenda(ByRef strEncomenda As ClassEstrutura.TB_ENCOMENDAS) As String

        Dim sCmd As String
        Try
            ' The key columns are always quoted, even when empty. Only the optional columns below
            ' fall back to NULL.
            strEncomenda.sCOD_CLIENTE = "'" + EscapaLiteral(strEncomenda.sCOD_CLIENTE) + "'"
            strEncomenda.sCOD_LOJA = "'" + EscapaLiteral(strEncomenda.sCOD_LOJA) + "'"
            strEncomenda.sCOD_PRODUTO = "'" + EscapaLiteral(strEncomenda.sCOD_PRODUTO) + "'"
            strEncomenda.sDTA_ENCOMENDA = "'" + EscapaLiteral(strEncomenda.sDTA_ENCOMENDA) + "'"
            ' A value that is Nothing or empty is written as an unquoted NULL, so the column is
            ' cleared rather than set to ''.
            If strEncomenda.sCOD_DEPENDENTE Is Nothing OrElse strEncomenda.sCOD_DEPENDENTE = String.Empty Then
                strEncomenda.sCOD_DEPENDENTE = "NULL"
            Else
                strEncomenda.sCOD_DEPENDENTE = "'" + EscapaLiteral(strEncomenda.sCOD_DEPENDENTE) + "'"
            End If
            If strEncomenda.sCOD_CONSUMIDOR Is Nothing OrElse strEncomenda.sCOD_CONSUMIDOR = String.Empty Then
                strEncomenda.sCOD_CONSUMIDOR = "NULL"
            Else
                strEncomenda.sCOD_CONSUMIDOR = "'" + EscapaLiteral(strEncomenda.sCOD_CONSUMIDOR) + "'"
            End If
            If strEncomenda.sSTS_ENCOMENDA Is Nothing OrElse strEncomenda.sSTS_ENCOMENDA = String.Empty Then
                strEncomenda.sSTS_ENCOMENDA = "NULL"
            Else
                strEncomenda.sSTS_ENCOMENDA = "'" + EscapaLiteral(strEncomenda.sSTS_ENCOMENDA) + "'"
            End If
            If strEncomenda.sNRO_PEDIDO Is Nothing OrElse strEncomenda.sNRO_PEDIDO = String.Empty Then
                strEncomenda.sNRO_PEDIDO = "NULL"
            Else
                strEncomenda.sNRO_PEDIDO = "'" + EscapaLiteral(strEncomenda.sNRO_PEDIDO) + "'"
            End If
            If strEncomenda.sDSC_OBSERVACAO Is Nothing OrElse strEncomenda.sDSC_OBSERVACAO = String.Empty Then
                strEncomenda.sDSC_OBSERVACAO = "NULL"
            Else
                strEncomenda.sDSC_OBSERVACAO = "'" + EscapaLiteral(strEncomenda.sDSC_OBSERVACAO) + "'"
            End If
            If strEncomenda.sCOD_USUARIO Is Nothing OrElse strEncomenda.sCOD_USUARIO = String.Empty Then
                strEncomenda.sCOD_USUARIO = "NULL"
            Else
                strEncomenda.sCOD_USUARIO = "'" + EscapaLiteral(strEncomenda.sCOD_USUARIO) + "'"
            End If
            If strEncomenda.sNRO_VENDA Is Nothing OrElse strEncomenda.sNRO_VENDA = String.Empty Then
                strEncomenda.sNRO_VENDA = "NULL"
            Else
                strEncomenda.sNRO_VENDA = "'" + EscapaLiteral(strEncomenda.sNRO_VENDA) + "'"
            End If
            If strEncomenda.sDTA_PREVISTO Is Nothing OrElse strEncomenda.sDTA_PREVISTO = String.Empty Then
                strEncomenda.sDTA_PREVISTO = "NULL"
            Else
                strEncomenda.sDTA_PREVISTO = "'" + EscapaLiteral(strEncomenda.sDTA_PREVISTO) + "'"
            End If
            If strEncomenda.sDTA_EMISSAO Is Nothing OrElse strEncomenda.sDTA_EMISSAO = String.Empty Then
                strEncomenda.sDTA_EMISSAO = "NULL"
            Else
                strEncomenda.sDTA_EMISSAO = "'" + EscapaLiteral(strEncomenda.sDTA_EMISSAO) + "'"
            End If

            ' Numbers are formatted with the current culture and then commas become dots, so 2,5
            ' under a comma culture becomes 2.5. DTA_ENTREGA and DTA_ULT_ALTERACAO are set to the
            ' server time on every call.
            sCmd = "UPDATE TB_ENCOMENDAS SET
     COD_DEPENDENTE=" & strEncomenda.sCOD_DEPENDENTE & ",
     COD_CONSUMIDOR=" & strEncomenda.sCOD_CONSUMIDOR & ",
     QTD_ENCOMENDA=" & strEncomenda.dQTD_ENCOMENDA.ToString().Replace(",", ".") & ",
     STS_ENCOMENDA=" & strEncomenda.sSTS_ENCOMENDA & ",
     NRO_PEDIDO=" & strEncomenda.sNRO_PEDIDO & ",
     QTD_ATENDIDO=" & strEncomenda.dQTD_ATENDIDO.ToString().Replace(",", ".") & ",
     DSC_OBSERVACAO=" & strEncomenda.sDSC_OBSERVACAO & ",
     QTD_ENTREGA=" & strEncomenda.dQTD_ENTREGA.ToString().Replace(",", ".") & ",
     COD_USUARIO=" & strEncomenda.sCOD_USUARIO & ",
     NRO_VENDA=" & strEncomenda.sNRO_VENDA & ",
     VLR_VENDA=" & strEncomenda.dVLR_VENDA.ToString().Replace(",", ".") & ",
     DTA_PREVISTO=" & strEncomenda.sDTA_PREVISTO & ",
     DTA_EMISSAO=" & strEncomenda.sDTA_EMISSAO & ",
     DTA_ENTREGA= GETDATE(),
     DTA_ULT_ALTERACAO = GETDATE() 
  WHERE COD_PRODUTO=" & strEncomenda.sCOD_PRODUTO & " AND
        COD_CLIENTE=" & strEncomenda.sCOD_CLIENTE & " AND 
        COD_LOJA=" & strEncomenda.sCOD_LOJA & " AND 
        DTA_ENCOMENDA =" & strEncomenda.sDTA_ENCOMENDA & "
"
        Catch ex As Exception
            sCmd = String.Empty
        End Try

        Return sCmd
    End Function

#End Region

#Region "Produto"

    ''' <summary>
    ''' The quantity arrives as text and goes through FormataNumero, so a value it cannot parse
    ''' gives an empty command. ISNULL treats a NULL stock as 0.
    ''' </summary>
    Public Shared Function UpdateEstoque(ByVal dQtdPed As String, ByVal sCodPrd As String, ByVal sOperacao As String, Optional ByVal sDtUltVenda As String = "") As String

        Dim sCMD As String
        Try
            sCMD = "    UPDATE TB_PRODUTO_ESTOQUE SET 
"
            ' Only "S" subtracts, and any other value adds. For example, "3,5" with "S" gives
            ' QTA_ESTOQUE = ISNULL(QTA_ESTOQUE,0) - 3.5.
            If sOperacao = "S" Then
                sCMD &= "          QTA_ESTOQUE = ISNULL(QTA_ESTOQUE,0) - " + FormataNumero(dQtdPed) + " 
"
            Else
                sCMD &= "          QTA_ESTOQUE = ISNULL(QTA_ESTOQUE,0) + " + FormataNumero(dQtdPed) + " 
"
            End If
            ' The leading comma extends the SET list, so this piece must come after the stock
            ' assignment and before WHERE.
            If sDtUltVenda <> String.Empty Then
                sCMD &= ", DTA_ULTIMA_VENDA = '" + EscapaLiteral(sDtUltVenda) + "'
"
            End If
            sCMD &= " WHERE 
 COD_PRODUTO = '" + EscapaLiteral(sCodPrd) + "' AND 
 COD_LOJA = @CODLOJA 
"
        Catch ex As Exception
            sCMD = String.Empty
        End Try
        Return sCMD
    End Function

    Public Shared Function UpdateTroca(ByVal sNroVda As String, ByVal sDtVda As String, ByVal dQtdPed As String, ByVal sCodPrd As String, ByVal sCodLoja As String, ByVal sNroLote As String) As String

        Dim sCMD As String
        Try
            ' The whole block runs only when no TB_VENDAS row exists for this number, date and
            ' store. If the sale is already recorded, neither stock nor lot is changed.
            sCMD = " IF NOT EXISTS (SELECT NRO_VENDA FROM TB_VENDAS  WHERE  NRO_VENDA = '" + EscapaLiteral(sNroVda) + "' AND  DTA_HRA_VENDA = '" + EscapaLiteral(sDtVda) + "' AND  COD_LOJA = '" + EscapaLiteral(sCodLoja) + "') 
 BEGIN 
"
            sCMD &= " UPDATE TB_PRODUTO_ESTOQUE SET 
 QTA_ESTOQUE = ISNULL(QTA_ESTOQUE,0) + " + FormataNumero(dQtdPed) + " 
 WHERE 
 COD_PRODUTO = '" + EscapaLiteral(sCodPrd) + "' AND 
 COD_LOJA='" + EscapaLiteral(sCodLoja) + "' 
"
            ' The returned quantity goes to the lot row with the latest DTA_MOVIMENTACAO for that
            ' lot and product, and that row is marked active again.
            If sNroLote <> String.Empty Then
                sCMD &= " UPDATE TB_LOTE SET 
 QTA_LOTE = QTA_LOTE +" + FormataNumero(dQtdPed) + ",
 STATUS_LOTE='A' 
 WHERE 
 NRO_LOTE= '" + EscapaLiteral(sNroLote) + "' AND 
 COD_PRODUTO='" + EscapaLiteral(sCodPrd) + "' AND 
 NRO_MOVIMENTACAO = (SELECT TOP 1 NRO_MOVIMENTACAO FROM TB_LOTE WHERE NRO_LOTE = '" + EscapaLiteral(sNroLote) + "' AND COD_PRODUTO = '" + EscapaLiteral(sCodPrd) + "' ORDER BY DTA_MOVIMENTACAO DESC ) 
"
            End If
            sCMD &= " END 
"
        Catch ex As Exception
            sCMD = String.Empty
        End Try
        Return sCMD
    End Function

    ''' <summary>
    ''' Style 112 renders dates as yyyymmdd, so sDtaNota must begin with the date in that form. A
    ''' value shorter than 8 characters, or Nothing, makes Substring throw to the caller. The full
    ''' value is also matched against DTA_HRA_VENDA. If no invoice matches, the subquery returns
    ''' NULL and IDE_NOTA is cleared.
    ''' </summary>
    Public Shared Function UpdateIde(ByVal sNroVenda As String, ByVal sNroNota As String, ByVal sDtaNota As String, ByVal sCodloja As String) As String

        Dim sCMD As String
        sCMD = "UPDATE TB_VENDAS SET 
 IDE_NOTA = (SELECT TOP 1 IDE_NOTA FROM TB_NOTA WHERE NRO_NOTA = '" + EscapaLiteral(sNroNota) + "' AND CONVERT(VARCHAR,DTA_HRA_NOTA,112) = '" + EscapaLiteral(sDtaNota.Substring(0, 8)) + "' AND COD_LOJA = '" + EscapaLiteral(sCodloja) + "') 
 WHERE  NRO_VENDA = '" + EscapaLiteral(sNroVenda) + "' AND  DTA_HRA_VENDA = '" + EscapaLiteral(sDtaNota) + "' AND  COD_LOJA = '" + EscapaLiteral(sCodloja) + "'
"
        Return sCMD
    End Function

    ''' <summary>
    ''' The lot quantity is formatted with the current culture and then commas become dots.
    ''' </summary>
    Public Shared Function UpdateLoteSaida(ByVal dQtaMov As Decimal, ByVal strlote As ClassEstrutura.TB_LOTE, Optional ByVal sStsLote As String = "") As String

        Dim sCmd As String
        Try
            sCmd = "UPDATE TB_LOTE SET 
"
            ' Status "E" ignores dQtaMov, zeroes the lot and marks it exhausted.
            If sStsLote = "E" Then
                sCmd &= " STATUS_LOTE = '" + sStsLote + "', 
 QTA_LOTE = 0
"
            Else
                sCmd &= " QTA_LOTE = ISNULL(QTA_LOTE,0) - " + dQtaMov.ToString().Replace(",", ".") + ",
"
                ' In one SQL Server UPDATE, the SET expressions read the values from before the
                ' update. That is why the CASE repeats the subtraction instead of reading the new
                ' QTA_LOTE. With 5 on hand, taking 5 leaves 0 and sets 'E', while taking 2 leaves
                ' 3 and sets 'A'.
                sCmd &= " STATUS_LOTE = CASE WHEN ISNULL(QTA_LOTE,0) - " + dQtaMov.ToString().Replace(",", ".") + " <= 0 THEN 'E' ELSE 'A' END 
"
            End If
            sCmd &= "  WHERE 
    COD_LOJA = @CODLOJA And 
    COD_PRODUTO = '" + EscapaLiteral(strlote.sCOD_PRODUTO) + "' AND 
    DTA_VENCIMENTO = '" + EscapaLiteral(strlote.sDTA_VENCIMENTO) + "' AND 
    DTA_FABRICACAO = '" + EscapaLiteral(strlote.sDTA_FABRICACAO) + "' AND 
    NRO_LOTE = '" + EscapaLiteral(strlote.sNRO_LOTE) + "' AND 
"
            ' The WHERE text above ends in AND, so exactly one of these branches must complete it.
            ' With a movement number, the first 8 characters of sDTA_MOVIMENTACAO are compared as
            ' yyyymmdd. If that date is Nothing or shorter than 8 characters, the call throws and
            ' an empty string is returned.
            If strlote.sNRO_MOVIMENTACAO IsNot Nothing AndAlso strlote.sNRO_MOVIMENTACAO <> String.Empty Then

                sCmd &= " NRO_MOVIMENTACAO = '" + EscapaLiteral(strlote.sNRO_MOVIMENTACAO) + "' AND 
 CONVERT(VARCHAR,DTA_MOVIMENTACAO,112) = '" + EscapaLiteral(strlote.sDTA_MOVIMENTACAO.Substring(0, 8)) + "' 
"
            Else
                ' Without a movement number, the row is the most recently altered active ('A')
                ' movement of that lot, product and dates.
                sCmd &= "    NRO_MOVIMENTACAO =  (SELECT TOP 1 NRO_MOVIMENTACAO FROM TB_LOTE 
 WHERE  NRO_LOTE = '" + EscapaLiteral(strlote.sNRO_LOTE) + "' AND  COD_PRODUTO = '" + EscapaLiteral(strlote.sCOD_PRODUTO) + "' AND 
 DTA_VENCIMENTO = '" + EscapaLiteral(strlote.sDTA_VENCIMENTO) + "' AND  DTA_FABRICACAO= '" + EscapaLiteral(strlote.sDTA_FABRICACAO) + "' AND  STATUS_LOTE = 'A' 
 ORDER BY DTA_ULT_ALTERACAO DESC)
"
            End If

        Catch ex As Exception
            sCmd = String.Empty
        End Try
        Return sCmd
    End Function

    ''' <summary>
    ''' Adds dQtaMov to one lot row and always sets it active.
    ''' </summary>
    Public Shared Function UpdateLoteEntrada(ByVal dQtaMov As Decimal, ByVal strlote As ClassEstrutura.TB_LOTE, ByVal iCount As String) As String

        Dim sCmd As String
        Try

            ' The lot fields are replaced by quoted literals here, so the command below
            ' concatenates them directly without escaping again.
            strlote.sCOD_PRODUTO = " '" + EscapaLiteral(strlote.sCOD_PRODUTO) + "'"
            strlote.sNRO_LOTE = "'" + EscapaLiteral(strlote.sNRO_LOTE) + "'"
            strlote.sDTA_FABRICACAO = "'" + EscapaLiteral(strlote.sDTA_FABRICACAO) + "'"
            strlote.sDTA_VENCIMENTO = "'" + EscapaLiteral(strlote.sDTA_VENCIMENTO) + "'"

            If strlote.sNRO_MOVIMENTACAO IsNot Nothing AndAlso strlote.sNRO_MOVIMENTACAO <> String.Empty Then
                strlote.sNRO_MOVIMENTACAO = "'" + EscapaLiteral(strlote.sNRO_MOVIMENTACAO) + "'"

                sCmd = " UPDATE TB_LOTE SET
 QTA_LOTE = QTA_LOTE + " & dQtaMov.ToString().Replace(",", ".") & ",
 STATUS_LOTE= 'A' 
 WHERE 
 NRO_LOTE= " & strlote.sNRO_LOTE & " AND 
 COD_PRODUTO= " & strlote.sCOD_PRODUTO & " AND 
 NRO_LOTE = " & strlote.sNRO_LOTE & " AND  COD_PRODUTO = " & strlote.sCOD_PRODUTO & " AND 
 DTA_VENCIMENTO = " & strlote.sDTA_VENCIMENTO & " AND  DTA_FABRICACAO= " & strlote.sDTA_FABRICACAO & " AND 
 NRO_MOVIMENTACAO= " & strlote.sNRO_MOVIMENTACAO & "
"
            Else
                ' This subquery has no status filter, unlike the one in UpdateLoteSaida. The most
                ' recently altered row may therefore be an exhausted 'E' lot, which this update
                ' reactivates.
                sCmd = "   UPDATE TB_LOTE SET
         QTA_LOTE = QTA_LOTE + " & dQtaMov.ToString().Replace(",", ".") & ",
         STATUS_LOTE= 'A' 
      WHERE NRO_LOTE= " & strlote.sNRO_LOTE & "
         AND COD_PRODUTO= " & strlote.sCOD_PRODUTO & " 
         AND NRO_MOVIMENTACAO= (Select TOP 1 NRO_MOVIMENTACAO FROM TB_LOTE 
 WHERE  NRO_LOTE = " & strlote.sNRO_LOTE & " AND  COD_PRODUTO = " & strlote.sCOD_PRODUTO & " AND 
 DTA_VENCIMENTO = " & strlote.sDTA_VENCIMENTO & " AND  DTA_FABRICACAO= " & strlote.sDTA_FABRICACAO & " 
 ORDER BY DTA_ULT_ALTERACAO DESC)
"
            End If
        Catch ex As Exception
            sCmd = String.Empty
        End Try
        Return sCmd
    End Function

#End Region

#End Region

End Class
