' Builds the text of parameterized SQL UPDATE statements for product, supplier, detail, promotion,
' lot and lookup tables. Each shared function returns a fixed string whose @-prefixed placeholders
' the caller must bind before running it, and each stamps DTA_ULT_ALTERACAO with the database
' server's GETDATE() rather than a client value. The functions share no state and can be called in
' any order. Only UpdatePrdVenc takes an argument, which changes the WHERE clause. On any
' exception a function returns String.Empty, so callers should treat an empty result as a failed
' build.
Partial Public Class CommandCnvsql

#Region "UPDATE"

    Public Shared Function UpdatePrdcod() As String
        Try
            ' The WHERE clause matches on product, manufacturer and store together, so every
            ' alternative-code row sharing that triple gets the same code, description and status.
            UpdatePrdcod = " UPDATE TB_CODIGO_ALTERNATIVO SET " _
            & " COD_ALTERNATIVO = @CODALTERNATIVO, " _
            & " DSC_ALTERNATIVO = @DSCALTERNATIVO, " _
            & " STATUS_ALTERNATIVO = @STATUSALTERNATIVO, " _
            & " DTA_ULT_ALTERACAO = GETDATE() " _
            & " WHERE " _
            & " COD_PRODUTO = @CODPRODUTO AND " _
            & " COD_FABRICANTE = @CODFABRICANTE AND " _
            & " COD_LOJA = @CODLOJA "
        Catch ex As Exception
            ' An empty string here signals failure to the caller instead of letting the exception
            ' propagate.
            UpdatePrdcod = String.Empty
        End Try
    End Function

    Public Shared Function UpdatePrdFor() As String
        Try
            ' Only the status column and the change timestamp are written; the product,
            ' manufacturer and store columns serve purely as the match key.
            UpdatePrdFor = " UPDATE TB_PRODUTO_FORNECEDOR SET " _
            & " STATUS_PROFAB = @STATUSPROFAB, " _
            & " DTA_ULT_ALTERACAO = GETDATE() " _
            & " WHERE " _
            & " COD_PRODUTO = @CODPRODUTO AND " _
            & " COD_FABRICANTE = @CODFABRICANTE AND " _
            & " COD_LOJA = @CODLOJA "
        Catch ex As Exception
            UpdatePrdFor = String.Empty
        End Try
    End Function

    Public Shared Function UpdatePrdDet() As String
        Try
            ' Each fragment starts with a space, so "GETDATE()" and "WHERE" stay separate tokens
            ' even though the preceding fragment has no trailing space.
            UpdatePrdDet = " UPDATE TB_PRODUTO_DETALHE SET " _
            & " DSC_DETALHE = @DSCDETALHE, " _
            & " STATUS_DETALHE = @STATUSDETALHE, " _
            & " DSC_OBS1 = @DSCOBS1, " _
            & " DTA_ULT_ALTERACAO = GETDATE()" _
            & " WHERE " _
            & " COD_DETALHE = @CODDETALHE "
        Catch ex As Exception
            UpdatePrdDet = String.Empty
        End Try
    End Function

    Public Shared Function UpdatePrdRel() As String
        Try
            ' DTA_ULT_DETALHE is bound from a parameter, while DTA_ULT_ALTERACAO comes from the
            ' server clock, so the two dates can differ.
            UpdatePrdRel = " UPDATE TB_PRODUTO_RELACIONA SET " _
            & " FLAG_DETALHE = @FLAGDETALHE, " _
            & " QTA_DETALHE = @QTADETALHE, " _
            & " DTA_ULT_DETALHE = @DTAULTDETALHE, " _
            & " DTA_ULT_ALTERACAO = GETDATE() " _
            & " WHERE " _
            & " COD_PRODUTO = @CODPRODUTO AND " _
            & " COD_DETALHE = @CODDETALHE "
        Catch ex As Exception
            UpdatePrdRel = String.Empty
        End Try
    End Function

    Public Shared Function UpdatePrdprcp() As String
        Try
            ' Unlike the other builders, this string ends with a newline, which lets a caller
            ' append further statements on a new line.
            UpdatePrdprcp = " UPDATE TB_PROMO_PRODUTO SET " _
            & " NRO_DESCONTO = @NRODESCONTO, " _
            & " STATUS_PRODUTO = @STATUSPRODUTO, " _
            & " VLR_FINAL = @VLRFINAL, " _
            & " DTA_ULT_ALTERACAO = GETDATE(), " _
            & " QTD_COMPRE = @QTDCOMPRE, " _
            & " QTD_PAGUE = @QTDPAGUE  " _
            & " WHERE " _
            & " COD_PROMOCAO = @CODPROMOCAO AND " _
            & " COD_PRODUTO = @CODPRODUTO " & ControlChars.NewLine
        Catch ex As Exception
            UpdatePrdprcp = String.Empty
        End Try
    End Function

    Public Shared Function UpdatePrdprdcpb() As String
        Try
            ' Updates the promotion header matched by COD_PROMOCAO alone; all twelve placeholders
            ' must be bound or the command will fail.
            UpdatePrdprdcpb = " UPDATE TB_PROMOCAO SET " _
            & " DSC_PROMOCAO = @DSCPROMOCAO, " _
            & " DTA_FIMVAL = @DTAFIMVAL, " _
            & " DTA_INIVAL = @DTAINIVAL, " _
            & " STATUS_PROMOCAO = @STATUSPROMOCAO, " _
            & " FLAG_TABELA = @FLAGTABELA, " _
            & " FLAG_IDENTIFICA = @FLAGIDENTIFICA, " _
            & " FLAG_CRM = @FLAGCRM, " _
            & " FLAG_CLI = @FLAGCLI, " _
            & " FLAG_PROMOCAO = @FLAGPROMOCAO, " _
            & " FLAG_SHARE = @FLAGSHARE, " _
            & " PER_INDICE = @PERINDICE, " _
            & " DTA_ULT_ALTERACAO = GETDATE() " _
            & " WHERE " _
            & " COD_PROMOCAO = @CODPROMOCAO "
        Catch ex As Exception
            UpdatePrdprdcpb = String.Empty
        End Try
    End Function

    Public Shared Function UpdatePrdprcpLinha() As String
        Try
            ' Discounts here are keyed by promotion and product line rather than by individual
            ' product.
            UpdatePrdprcpLinha = " UPDATE TB_PROMO_LINHA SET " _
            & " NRO_DESCONTO = @NRODESCONTO, " _
            & " STATUS_PRODUTO = @STATUSPRODUTO, " _
            & " DTA_ULT_ALTERACAO = GETDATE()" _
            & " WHERE " _
            & " COD_PROMOCAO = @CODPROMOCAO AND " _
            & " COD_LINHA_PRODUTO = @CODLINHAPRODUTO "
        Catch ex As Exception
            UpdatePrdprcpLinha = String.Empty
        End Try
    End Function

    ''' <summary>
    ''' bNroMov controls whether the lot match is also narrowed to a single movement number.
    ''' </summary>
    Public Shared Function UpdatePrdVenc(bNroMov As Boolean) As String
        Try
            ' STATUS_LOTE is forced to the literal 'A' and DTA_MOVIMENTACAO is reset to the server
            ' time on every update, whatever values the caller supplies.
            UpdatePrdVenc = " UPDATE TB_LOTE SET " _
            & " STATUS_LOTE='A'," _
            & " QTA_LOTE=@QTALOTE," _
            & " DTA_VENCIMENTO=@DTAVENCIMENTO," _
            & " DTA_FABRICACAO=@DTAFABRICACAO," _
            & " DTA_ULT_ALTERACAO=GETDATE()," _
            & " DTA_MOVIMENTACAO=GETDATE()," _
            & " QTA_ENTRADA=@QTAENTRADA" _
            & " WHERE " _
            & " COD_PRODUTO = @CODPRODUTO AND " _
            & " NRO_LOTE = @NROLOTE AND " _
            & " COD_LOJA= @CODLOJA"
            ' When bNroMov is True, the string ends "COD_LOJA= @CODLOJA AND
            ' NRO_MOVIMENTACAO=@NROMOVIMENTACAO", and the caller must also bind @NROMOVIMENTACAO;
            ' when False, every movement of that product, lot and store is updated.
            If bNroMov Then
                UpdatePrdVenc = UpdatePrdVenc & " AND NRO_MOVIMENTACAO=@NROMOVIMENTACAO"
            End If
        Catch ex As Exception
            UpdatePrdVenc = String.Empty
        End Try
    End Function

    Public Shared Function UpdateSitTrib() As String
        Try
            ' The lookup-table builders from here on share one shape: they set the description and
            ' the timestamp, matched by the table's code column.
            UpdateSitTrib = " UPDATE TB_SITUACAO SET " _
            & " DSC_SITUACAO = @DSCSITUACAO, " _
            & " DTA_ULT_ALTERACAO = GETDATE() " _
            & " WHERE " _
            & " COD_SITUACAO = @CODSITUACAO "
        Catch ex As Exception
            UpdateSitTrib = String.Empty
        End Try
    End Function

    Public Shared Function UpdateTpfor() As String
        Try
            UpdateTpfor = " UPDATE TB_TIPO_FABRICANTE SET " _
            & " DSC_TIPO_FABRICANTE = @DSCTIPOFABRICANTE, " _
            & " DTA_ULT_ALTERACAO = GETDATE() " _
            & " WHERE " _
            & " COD_TIPO_FABRICANTE = @CODTIPOFABRICANTE "
        Catch ex As Exception
            UpdateTpfor = String.Empty
        End Try
    End Function

    Public Shared Function UpdateTrib() As String
        Try
            UpdateTrib = " UPDATE TB_TRIBUTACAO SET " _
            & " DSC_TRIBUTACAO = @DSCTRIBUTACAO, " _
            & " DTA_ULT_ALTERACAO = GETDATE() " _
            & " WHERE " _
            & " COD_TRIBUTACAO = @CODTRIBUTACAO "
        Catch ex As Exception
            UpdateTrib = String.Empty
        End Try
    End Function

    Public Shared Function UpdateUncp() As String
        Try
            UpdateUncp = " UPDATE TB_GRUPO_PRODUTO SET " _
            & " DSC_GRUPO_PRODUTO = @DSCGRUPOPRODUTO, " _
            & " DTA_ULT_ALTERACAO = GETDATE() " _
            & " WHERE " _
            & " COD_GRUPO_PRODUTO = @CODGRUPOPRODUTO "
        Catch ex As Exception
            UpdateUncp = String.Empty
        End Try
    End Function

    Public Shared Function UpdateUnva() As String
        Try
            UpdateUnva = " UPDATE TB_UNIDADE SET " _
            & " DSC_UNIDADE = @DSCUNIDADE, " _
            & " DTA_ULT_ALTERACAO = GETDATE() " _
            & " WHERE " _
            & " COD_UNIDADE = @CODUNIDADE "
        Catch ex As Exception
            UpdateUnva = String.Empty
        End Try
    End Function

#End Region


End Class
