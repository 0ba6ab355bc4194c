' Builds SQL Server command text as plain strings and returns it; nothing here opens a connection
' or runs a query, so the caller executes each result. Most methods are existence lookups against
' one table keyed by store and document number, plus status and billing-date updates, a multi-step
' title script, daily sales totals, and insert, delete and list statements for TB_IXROVEL rows.
' Every text argument passes through SqlTexto before it is placed inside a quoted literal, while
' integers are appended as they are. Several results are batches of more than one statement, so
' the caller must read several result sets or expect several updates. The functions are all Shared
' and keep no state between calls.
Imports CnvSql.ClassEstrutura

Partial Public Class ClassCommand

#Region "Struct"
    ''' <summary>
    ''' Plain field container for an order header: String fields for codes, flags and date text,
    ''' Decimal fields for amounts; the type has no logic and nothing in this class fills it.
    ''' </summary>
    Public Structure Pedido
        Public sNROPEDIDO As String
        Public sCODRELACIONA As String
        Public sCODUSER As String
        Public IssueDate As String
        Public sDSCCABECARIO As String
        Public sDTAENTREGA As String
        Public sFLAGTAB As String
        Public sSTATUSPEDIDO As String
        Public sFLAGPEDIDO As String
        Public sFLAGRELACIONA As String
        Public sCODLOJA As String
        Public sNRONOTA As String
        Public sDTAHRAVENCIMENTO As String
        Public dPERDESF As Decimal
        Public dPERDES1 As Decimal
        Public dPERDES2 As Decimal
        Public dPERDES3 As Decimal
        Public dVLRFRETE As Decimal
        Public dVLRRETIDO As Decimal
        Public dVLROUTROS As Decimal
        Public dVLRSUBSTITUICAO As Decimal
        Public GrossValue As Decimal
        Public NetValue As Decimal
        Public IpiValue As Decimal
        Public dVLRREPASSE As Decimal
        Public DiscountValueFinal As Decimal
        Public dVLRDES1 As Decimal
        Public dVLRDES2 As Decimal
        Public dVLRDES3 As Decimal
    End Structure

    ''' <summary>
    ''' Plain field container for one order line; like Pedido, it has no logic and holds values
    ''' exactly as assigned.
    ''' </summary>
    Public Structure ProdPedido
        Public sCODPRODUTO As String
        Public sDSCPRODUTO As String
        Public sNROLINDT As String
        Public sSTATUSPEDIDOPRODUTO As String
        Public sNROPEDIDO As String
        Public sCODLOJA As String
        Public CfopNumber As String
        Public iIDEPEDIDO As Integer
        Public dQTAATENDIDA As Decimal
        Public dQTAEMBALAGEM As Decimal
        Public dQTAPEDIDA As Decimal
        Public dQTAPENDENTE As Decimal
        Public dVLRDES1 As Decimal
        Public dVLRDES2 As Decimal
        Public dVLRDES3 As Decimal
        Public dVLRVENDA As Decimal
    End Structure
#End Region

    ''' <summary>
    ''' Compares DTA_HRA_MOVCAIXA to the whole text given, not only its day, so the caller must pass
    ''' the stored date and time exactly as written; NOLOCK reads without waiting on row locks.
    ''' </summary>
    Public Shared Function SelecionaMovCaixa(ByVal sCodLoja As String, ByVal sDtaMovCaixa As String, ByVal sTipoMovCaixa As String, ByVal sMeioPagto As String) As String

        Dim sSQL As String = " SELECT  NRO_MOVCAIXA  FROM TB_CAIXA (NOLOCK) " & vbCrLf &
        " WHERE " & vbCrLf &
        " COD_LOJA = '" & SqlTexto(sCodLoja) & "' AND  " & vbCrLf &
        " DTA_HRA_MOVCAIXA = '" & SqlTexto(sDtaMovCaixa) & "' AND " & vbCrLf &
        " TIPO_MOVCAIXA = '" & SqlTexto(sTipoMovCaixa) & "' AND " & vbCrLf &
        " COD_MEIO_PAGAMENTO = '" & SqlTexto(sMeioPagto) & "' " & vbCrLf

        Return sSQL

    End Function

    ''' <summary>
    ''' Returns one row per matching stock record, with defaults for missing values (packaging 1,
    ''' stock 0, PMU 0, control flag 'N') and a flag telling whether the product already moved that
    ''' day.
    ''' </summary>
    Public Shared Function SelecionaProduto(ByVal strItem As ClassEstrutura.TB_ITENS_MOVIMENTACAO) As String

        Dim sSQL As String

        Try
            ' FLG_PRIMEIRO is 'S' when the product has no TB_ITENS_MOVIMENTACAO rows in that store
            ' between 00:00:00 and 23:59:59 of the day taken from the first eight characters of
            ' sDTA_MOVIMENTACAO, and 'N' otherwise; with two earlier rows that day the count is 2,
            ' so the flag is 'N'.
            sSQL = " SELECT " & vbCrLf &
            " ISNULL(QTA_EMBALAGEM,1) AS QTA_EMBALAGEM, " & vbCrLf &
            " ISNULL(QTA_ESTOQUE,0) AS QTA_ESTOQUE, " & vbCrLf &
            " ISNULL(VALOR_PMU,0) AS VALOR_PMU, " & vbCrLf &
            " ISNULL(FLAG_CONTROLE,'N') AS FLG_CONTROLE, " & vbCrLf &
            " (SELECT (CASE WHEN  " & vbCrLf &
            " (SELECT COUNT(*) FROM TB_ITENS_MOVIMENTACAO (NOLOCK) " & vbCrLf &
            "  WHERE  " & vbCrLf &
            "  COD_PRODUTO = '" & SqlTexto(strItem.sCOD_PRODUTO) & "' AND  " & vbCrLf &
            " COD_LOJA = '" & SqlTexto(strItem.sCOD_LOJA) & "' AND  " & vbCrLf &
            " DTA_MOVIMENTACAO >= '" & SqlTexto(strItem.sDTA_MOVIMENTACAO.Substring(0, 8)) & " 00:00:00' AND  " & vbCrLf &
            " DTA_MOVIMENTACAO <= '" & SqlTexto(strItem.sDTA_MOVIMENTACAO.Substring(0, 8)) & " 23:59:59') = 0 THEN 'S' ELSE 'N' END) ) AS FLG_PRIMEIRO " & vbCrLf &
            " FROM TB_PRODUTO_ESTOQUE (NOLOCK) " & vbCrLf &
            " WHERE  " & vbCrLf &
            " COD_LOJA = '" & SqlTexto(strItem.sCOD_LOJA) & "' AND  " & vbCrLf &
            " COD_PRODUTO = '" & SqlTexto(strItem.sCOD_PRODUTO) & "' " & vbCrLf
        Catch ex As Exception
            ' Reached when sDTA_MOVIMENTACAO is Nothing or shorter than eight characters; callers
            ' then receive an empty string instead of an exception and must test for it.
            sSQL = String.Empty
        End Try

        Return sSQL

    End Function

    ''' <summary>
    ''' Matches the day only: CONVERT style 112 turns the stored date into yyyymmdd text, so sDtaMov
    ''' must start with those eight characters. A Nothing or short sDtaMov throws here, because
    ''' there is no Try block.
    ''' </summary>
    Public Shared Function SelecionaItem(ByVal sNroMov As String, ByVal sDtaMov As String, ByVal iIdeSeq As Integer, ByVal sFlgMov As String, ByVal sCodLoja As String, ByVal sCodProd As String) As Object

        ' Declared As Object, yet it only ever holds String text; callers get that string boxed as
        ' Object.
        Dim sSQL As Object = " SELECT " & vbCrLf &
        " COD_PRODUTO, " & vbCrLf &
        " STS_ITEM_MOVIMENTACAO " & vbCrLf &
        " FROM TB_ITENS_MOVIMENTACAO " & vbCrLf &
        " WHERE  " & vbCrLf &
        " NRO_MOVIMENTACAO = '" & SqlTexto(sNroMov) & "' AND  " & vbCrLf &
        " CONVERT(VARCHAR,DTA_MOVIMENTACAO,112) = '" & SqlTexto(sDtaMov.Substring(0, 8)) & "' AND  " & vbCrLf &
        " IDE_SEQFIS = " & iIdeSeq & " AND  " & vbCrLf &
        " FLG_MOVIMENTACAO = '" & SqlTexto(sFlgMov) & "' AND  " & vbCrLf &
        " COD_LOJA = '" & SqlTexto(sCodLoja) & "'"

        ' A negative sequence adds a product filter; with iIdeSeq = -1 the text ends "IDE_SEQFIS =
        ' -1 AND ... AND COD_PRODUTO = 'X'", while 0 or more leaves the product unchecked.
        If iIdeSeq < 0 Then
            sSQL &= " AND COD_PRODUTO = '" & SqlTexto(sCodProd) & "'"
        End If

        Return sSQL

    End Function

    ''' <summary>
    ''' Each key field of strNota is overwritten with its finished SQL literal (quoted text, '' or
    ''' the NULL keyword) and then spliced into the WHERE clause without further quoting.
    ''' </summary>
    Public Shared Function SelecionaNota(ByVal strNota As ClassEstrutura.TB_NOTA) As String

        Try
            ' An empty or Nothing store becomes the bare NULL keyword, so the clause reads
            ' "COD_LOJA = NULL"; the date and note number below follow the same rule.
            If strNota.sCOD_LOJA Is Nothing OrElse strNota.sCOD_LOJA = String.Empty Then
                strNota.sCOD_LOJA = " NULL "
            Else
                strNota.sCOD_LOJA = "'" & SqlTexto(strNota.sCOD_LOJA) & "'"
            End If

            ' A Nothing related code or CNPJ is compared as empty text.
            If strNota.sCOD_RELACIONA Is Nothing Then
                strNota.sCOD_RELACIONA = "''"
            Else
                strNota.sCOD_RELACIONA = "'" & SqlTexto(strNota.sCOD_RELACIONA) & "'"
            End If

            If strNota.sDTA_HRA_NOTA Is Nothing OrElse strNota.sDTA_HRA_NOTA = String.Empty Then
                strNota.sDTA_HRA_NOTA = " NULL "
            Else
                strNota.sDTA_HRA_NOTA = "'" & SqlTexto(strNota.sDTA_HRA_NOTA) & "'"
            End If

            If strNota.sNRO_CNPJ Is Nothing Then
                strNota.sNRO_CNPJ = "''"
            Else
                strNota.sNRO_CNPJ = "'" & SqlTexto(strNota.sNRO_CNPJ) & "'"
            End If

            If strNota.sNRO_NOTA Is Nothing OrElse strNota.sNRO_NOTA = String.Empty Then
                strNota.sNRO_NOTA = " NULL "
            Else
                strNota.sNRO_NOTA = "'" & SqlTexto(strNota.sNRO_NOTA) & "'"
            End If

            ' All five fields are combined with AND, so a row matches only when every one agrees.
            Return " SELECT  NRO_NOTA  FROM TB_NOTA " & vbCrLf &
            vbTab & "WHERE  " & vbCrLf &
            vbTab & "COD_LOJA = " & strNota.sCOD_LOJA & " AND  " & vbCrLf &
            vbTab & "COD_RELACIONA = " & strNota.sCOD_RELACIONA & " AND  " & vbCrLf &
            vbTab & "DTA_HRA_NOTA = " & strNota.sDTA_HRA_NOTA & " AND  " & vbCrLf &
            vbTab & "NRO_CNPJ = " & strNota.sNRO_CNPJ & " AND  " & vbCrLf &
            vbTab & "NRO_NOTA = " & strNota.sNRO_NOTA & vbCrLf
        Catch ex As Exception
            ' Any failure is rethrown as a plain Exception whose message starts with the method
            ' name; the original exception is not attached as the inner exception.
            Throw New Exception("SelecionaNota - " & vbCrLf & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Looks up a payment by number, store, day of movement (yyyymmdd from the first eight
    ''' characters of sDtaMov), payment means and sequence; the sequence goes in unquoted as an
    ''' integer.
    ''' </summary>
    Public Shared Function SelecionaPagamento(ByVal sCodLoja As String, ByVal sNroPag As String, ByVal sDtaMov As String, ByVal sCodMeioPag As String, ByVal iIdeSeq As Integer) As String

        Dim sSQL As String = " SELECT  NRO_PAGAMENTO,  STS_PAGAMENTO  FROM TB_PAGAMENTOS " & vbCrLf &
        " WHERE  " & vbCrLf &
        " NRO_PAGAMENTO = '" & SqlTexto(sNroPag) & "' AND  " & vbCrLf &
        " COD_LOJA = '" & SqlTexto(sCodLoja) & "' AND  " & vbCrLf &
        " CONVERT(VARCHAR,DTA_HRA_MOVIMENTACAO,112) = '" & SqlTexto(sDtaMov.Substring(0, 8)) & "' AND " & vbCrLf &
        " COD_MEIO_PAGAMENTO = '" & SqlTexto(sCodMeioPag) & "' AND " & vbCrLf &
        " IDE_SEQFIS = " & iIdeSeq & vbCrLf

        Return sSQL

    End Function

    ''' <summary>
    ''' Returns two SELECT statements in one batch, so the reader gets two result sets: the first
    ''' from TB_PRODUTO_BASICO by product only, the second from TB_PRODUTO_ESTOQUE by product and
    ''' store.
    ''' </summary>
    Public Shared Function SelecionaProduto(ByVal sCodLoja As String, ByVal sCodProd As String) As Object

        Dim sSQL As Object = " SELECT  COD_PRODUTO  FROM TB_PRODUTO_BASICO  WHERE  COD_PRODUTO = '" & SqlTexto(sCodProd) & "'" & vbCrLf

        sSQL &= " SELECT  COD_PRODUTO  FROM TB_PRODUTO_ESTOQUE  WHERE  COD_PRODUTO = '" & SqlTexto(sCodProd) & "' AND  COD_LOJA = '" & SqlTexto(sCodLoja) & "'"

        Return sSQL

    End Function

    ''' <summary>
    ''' Finds a financial title by number, flag and related code, returning its number and title
    ''' date; the wrapper only prefixes the method name to any error message.
    ''' </summary>
    Public Shared Function SelecionaQuitacao(ByVal sNroTitulo As String, ByVal sFlgTitulo As String, ByVal sCodRelacionado As String) As String

        Try
            Return " SELECT  NRO_TITULO_FINANCEIRO,  DTA_TITULO_FINANCEIRO  FROM TB_TITULO_FINANCEIRO " & vbCrLf &
            " WHERE " & vbCrLf &
            " NRO_TITULO_FINANCEIRO = '" & SqlTexto(sNroTitulo) & "' AND " & vbCrLf &
            " FLG_TITULO_FINANCEIRO = '" & SqlTexto(sFlgTitulo) & "' AND " & vbCrLf &
            " COD_RELACIONADO = '" & SqlTexto(sCodRelacionado) & "' " & vbCrLf
        Catch ex As Exception
            Throw New Exception("SelecionaQuitacao - " & vbCrLf & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Matches the movement day in yyyymmdd form plus store, related code, flag, payment number and
    ''' sequence, and returns only the title status; a Nothing or short sDtaHraMov throws since
    ''' there is no Try.
    ''' </summary>
    Public Shared Function SelecionaTitulo(ByVal sCodLoja As String, ByVal sDtaHraMov As String, ByVal sCodRelac As String, ByVal sFlgTitulo As String, ByVal sNroPag As String, ByVal iIdeSeq As Integer) As String

        Dim sSQL As String = " SELECT  STS_TITULO_FINANCEIRO  FROM TB_TITULO_FINANCEIRO (NOLOCK)  WHERE  CONVERT(VARCHAR,DTA_HRA_MOVIMENTACAO,112) = '" & SqlTexto(sDtaHraMov.Substring(0, 8)) & "' AND  COD_LOJA = '" & SqlTexto(sCodLoja) & "' AND  COD_RELACIONADO = '" & SqlTexto(sCodRelac) & "' AND  FLG_TITULO_FINANCEIRO = '" & SqlTexto(sFlgTitulo) & "' AND  NRO_PAGAMENTO = '" & SqlTexto(sNroPag) & "' AND " & vbCrLf &
        " IDE_SEQFIS = " & iIdeSeq & vbCrLf

        Return sSQL

    End Function

    ''' <summary>
    ''' All seven key fields must match, dates included as exact text, for a TB_TITULO_VENDA row to
    ''' be returned.
    ''' </summary>
    Public Shared Function SelecionaTituloVenda(ByVal strTitVda As ClassEstrutura.TB_TITULO_VENDA) As String

        Try
            ' Each Nothing field is set to empty text so its condition compares against '' instead
            ' of being skipped.
            If strTitVda.sCOD_CLIENTE Is Nothing Then
                strTitVda.sCOD_CLIENTE = String.Empty
            End If
            If strTitVda.sCOD_CONSUMIDOR Is Nothing Then
                strTitVda.sCOD_CONSUMIDOR = String.Empty
            End If
            If strTitVda.sCOD_LOJA Is Nothing Then
                strTitVda.sCOD_LOJA = String.Empty
            End If
            If strTitVda.sDTA_GERACAO_TITULO Is Nothing Then
                strTitVda.sDTA_GERACAO_TITULO = String.Empty
            End If
            If strTitVda.sDTA_HRA_VENDA Is Nothing Then
                strTitVda.sDTA_HRA_VENDA = String.Empty
            End If
            If strTitVda.sNRO_TITULO Is Nothing Then
                strTitVda.sNRO_TITULO = String.Empty
            End If
            If strTitVda.sNRO_VENDA Is Nothing Then
                strTitVda.sNRO_VENDA = String.Empty
            End If

            Return " SELECT  NRO_TITULO  FROM TB_TITULO_VENDA " & vbCrLf &
            " WHERE " & vbCrLf &
            " NRO_TITULO = '" & SqlTexto(strTitVda.sNRO_TITULO) & "' AND " & vbCrLf &
            " DTA_GERACAO_TITULO = '" & SqlTexto(strTitVda.sDTA_GERACAO_TITULO) & "' AND " & vbCrLf &
            " COD_CLIENTE = '" & SqlTexto(strTitVda.sCOD_CLIENTE) & "' AND " & vbCrLf &
            " COD_CONSUMIDOR = '" & SqlTexto(strTitVda.sCOD_CONSUMIDOR) & "' AND " & vbCrLf &
            " NRO_VENDA = '" & SqlTexto(strTitVda.sNRO_VENDA) & "' AND " & vbCrLf &
            " DTA_HRA_VENDA = '" & SqlTexto(strTitVda.sDTA_HRA_VENDA) & "' AND " & vbCrLf &
            " COD_LOJA = '" & SqlTexto(strTitVda.sCOD_LOJA) & "'"
        Catch ex As Exception
            Throw New Exception("SelecionaTituloVenda - " & vbCrLf & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Identifies a sale by number, store and the yyyymmdd day of sDtVda, and returns its number
    ''' and status.
    ''' </summary>
    Public Shared Function SelecionaVenda(ByVal sCodLoja As String, ByVal sNroVda As String, ByVal sDtVda As String) As String

        Dim sSQL As String = " SELECT  NRO_VENDA,  STS_VENDA  FROM TB_VENDAS  WHERE  NRO_VENDA = '" & SqlTexto(sNroVda) & "' AND  CONVERT(VARCHAR,DTA_HRA_VENDA,112) = '" & SqlTexto(sDtVda.Substring(0, 8)) & "' AND  COD_LOJA = '" & SqlTexto(sCodLoja) & "'" & vbCrLf

        Return sSQL

    End Function

    ''' <summary>
    ''' Builds one UPDATE on TB_EMPRESAS for the store; an exception during building makes it return
    ''' an empty string.
    ''' </summary>
    Public Shared Function UpdateFaturamento(ByVal sCodLoja As String, ByVal sDtFatat As String, ByVal sDtFatatn As String) As String

        Dim sSQL As String

        Try
            sSQL = " UPDATE TB_EMPRESAS SET  DTA_FATURAMENTO = '" & SqlTexto(sDtFatat) & "' "

            ' In Visual Basic a Nothing string compares equal to String.Empty, so both Nothing and
            ' "" leave DTA_FATURAMENTO_ANTERIOR untouched.
            If sDtFatatn <> String.Empty Then
                sSQL &= ", DTA_FATURAMENTO_ANTERIOR = '" & SqlTexto(sDtFatatn) & "' "
            End If

            sSQL &= " WHERE  COD_LOJA = '" & SqlTexto(sCodLoja) & "' "
        Catch ex As Exception
            sSQL = String.Empty
        End Try

        Return sSQL

    End Function

    ''' <summary>
    ''' Builds four UPDATE statements in one batch that set status 'Q' on the payment, the sale's
    ''' items, the sale data row and the sale itself. sNroVda serves as both payment number and sale
    ''' number, and sDtVda is matched exactly, not by day.
    ''' </summary>
    Public Shared Function UpdateSTS(ByVal sNroVda As String, ByVal sDtVda As String, ByVal sCodLoja As String, ByVal sNroTit As String, ByVal sDtaPgto As String) As String

        Dim sSQL As String = " UPDATE TB_PAGAMENTOS SET " & vbCrLf &
        " STS_PAGAMENTO = 'Q' " & vbCrLf &
        " WHERE " & vbCrLf &
        " NRO_PAGAMENTO = '" & SqlTexto(sNroVda) & "' AND " & vbCrLf &
        " DTA_HRA_MOVIMENTACAO = '" & SqlTexto(sDtVda) & "' AND " & vbCrLf &
        " COD_LOJA = '" & SqlTexto(sCodLoja) & "' " & vbCrLf

        ' Only items with FLG_MOVIMENTACAO 'V' change, so other movement kinds with the same
        ' number and date keep their status.
        sSQL &= " UPDATE TB_ITENS_MOVIMENTACAO SET " & vbCrLf &
        " STS_ITEM_MOVIMENTACAO = 'Q' " & vbCrLf &
        " WHERE " & vbCrLf &
        " FLG_MOVIMENTACAO = 'V' AND " & vbCrLf &
        " NRO_MOVIMENTACAO = '" & SqlTexto(sNroVda) & "' AND " & vbCrLf &
        " DTA_MOVIMENTACAO = '" & SqlTexto(sDtVda) & "' AND " & vbCrLf &
        " COD_LOJA = '" & SqlTexto(sCodLoja) & "' " & vbCrLf

        sSQL &= " UPDATE TB_DADOS_VENDAS SET " & vbCrLf &
        " STS_VENDA = 'Q' " & vbCrLf &
        " WHERE " & vbCrLf &
        " NRO_VENDA = '" & SqlTexto(sNroVda) & "' AND " & vbCrLf &
        " COD_LOJA = '" & SqlTexto(sCodLoja) & "' AND " & vbCrLf &
        " DTA_HRA_VENDA = '" & SqlTexto(sDtVda) & "' " & vbCrLf

        sSQL &= " UPDATE TB_VENDAS SET " & vbCrLf &
        " STS_VENDA = 'Q' " & vbCrLf

        ' As in UpdateFaturamento, Nothing counts as empty here; sDtaPgto is written only when a
        ' title number is given.
        If sNroTit <> String.Empty Then
            sSQL &= ", NRO_TITULO = '" & SqlTexto(sNroTit) & "' " & vbCrLf &
            ", DTA_PAGAMENTO = '" & SqlTexto(sDtaPgto) & "' " & vbCrLf
        End If

        sSQL &= " WHERE " & vbCrLf &
        " NRO_VENDA = '" & SqlTexto(sNroVda) & "' AND " & vbCrLf &
        " COD_LOJA = '" & SqlTexto(sCodLoja) & "' AND " & vbCrLf &
        " DTA_HRA_VENDA = '" & SqlTexto(sDtVda) & "' " & vbCrLf

        Return sSQL

    End Function

    ''' <summary>
    ''' Builds a T-SQL script that walks the chain of financial titles derived from one title and,
    ''' for every title found that also exists in TB_TITULO_VENDA, returns those sale-title rows as
    ''' a separate result set. The caller must read a variable number of result sets, from none
    ''' upward.
    ''' </summary>
    Public Shared Function BuildSaleTitleScript(ByVal sNroTit As String, ByVal sCodCli As String, ByVal sDtaTit As String, ByVal sLoja As String, ByVal sColletion As String) As String

        ' The temp table name is wrapped in brackets with any ']' doubled, so a store code lands
        ' inside the identifier; a Nothing store gives "[#TITULO]".
        Dim sTabela As String = "[#TITULO" & If(sLoja, String.Empty).Replace("]", "]]") & "]"

        Dim sSQL As String = " DECLARE @NROTITULO VARCHAR(15),   " & vbCrLf &
        " @CODRELACIONADO VARCHAR(15),  " & vbCrLf &
        " @NROGERADO VARCHAR(15), " & vbCrLf &
        " @COUNT INT, " & vbCrLf &
        " @TABELA INT, " & vbCrLf &
        " @DTATIT DATETIME " & vbCrLf

        ' @COUNT starts at 1 and points at the temp-table row being processed.
        sSQL &= "  SELECT @NROTITULO = '" & SqlTexto(sNroTit) & "',    " & vbCrLf &
        " @CODRELACIONADO = '" & SqlTexto(sCodCli) & "',  " & vbCrLf &
        " @NROGERADO = '" & SqlTexto(sNroTit) & "' , " & vbCrLf &
        " @COUNT = 1, " & vbCrLf &
        " @DTATIT = '" & SqlTexto(sDtaTit) & "' " & vbCrLf

        ' The collation name is checked by NomeCollation before use, so a bad name throws
        ' ArgumentException before any text is returned.
        sSQL &= "  CREATE TABLE " & sTabela & "( " & vbCrLf &
        " NRO_TITULO VARCHAR(15) collate " & NomeCollation(sColletion) & " ,  " & vbCrLf &
        " DTA_TITULO DATETIME, " & vbCrLf &
        " IDE_SEQFIS INT) " & vbCrLf

        ' The starting title is row 1; every later row is appended by the loop.
        sSQL &= "  INSERT INTO " & sTabela & " ( " & vbCrLf &
        " NRO_TITULO,  " & vbCrLf &
        " DTA_TITULO,  " & vbCrLf &
        " IDE_SEQFIS) " & vbCrLf &
        " VALUES( " & vbCrLf &
        " @NROTITULO, " & vbCrLf &
        " @DTATIT, " & vbCrLf &
        " 1) " & vbCrLf

        ' Each pass reads the title at row @COUNT and stores the current row count in @TABELA.
        ' When the first generated title is not yet in the table, it appends every title generated
        ' from it for this related code, numbered after @TABELA in descending number order.
        ' Example: row 1 is T1 and it generated T2 and T3, so T3 becomes row 2 and T2 row 3. The
        ' loop ends once @COUNT passes the row count, which stops growing when no new titles are
        ' added.
        sSQL &= "  WHILE @COUNT <= (SELECT COUNT(*) FROM " & sTabela & ") " & vbCrLf &
        "  BEGIN " & vbCrLf &
        "  " & vbCrLf &
        " " & vbTab & "  " & vbCrLf &
        " " & vbTab & "SELECT @NROTITULO = (SELECT NRO_TITULO  " & vbCrLf &
        " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " FROM " & sTabela & "  " & vbCrLf &
        " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " WHERE  " & vbCrLf &
        " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " IDE_SEQFIS = @COUNT),  " & vbCrLf &
        " " & vbTab & vbTab & vbTab & "@TABELA = (SELECT COUNT(*) FROM " & sTabela & ") " & vbCrLf &
        " " & vbCrLf &
        "    IF NOT EXISTS (SELECT TOP 1 NRO_TITULO FROM " & sTabela & "  " & vbCrLf &
        "                                           WHERE  " & vbCrLf &
        "                                           NRO_TITULO = (SELECT TOP 1 NRO_TITULO_FINANCEIRO FROM TB_TITULO_FINANCEIRO  " & vbCrLf &
        " " & vbTab & vbTab & vbTab & vbTab & "                                                                               WHERE  " & vbCrLf &
        "                                                                                            NRO_TITULO_GERADO = @NROTITULO AND  " & vbCrLf &
        "                                                                                            COD_RELACIONADO = @CODRELACIONADO  " & vbCrLf &
        "                                                                                            ORDER BY NRO_TITULO_FINANCEIRO, DTA_TITULO_FINANCEIRO) AND  " & vbCrLf &
        "                                           DTA_TITULO = (SELECT TOP 1 DTA_TITULO_FINANCEIRO FROM TB_TITULO_FINANCEIRO  " & vbCrLf &
        " " & vbTab & vbTab & vbTab & vbTab & "                                                                               WHERE  " & vbCrLf &
        "                                                                                            NRO_TITULO_GERADO = @NROTITULO AND  " & vbCrLf &
        "                                                                                            COD_RELACIONADO = @CODRELACIONADO  " & vbCrLf &
        "                                                                                            ORDER BY NRO_TITULO_FINANCEIRO, DTA_TITULO_FINANCEIRO)) " & vbCrLf &
        "    BEGIN " & vbCrLf &
        " " & vbTab & "     INSERT INTO " & sTabela & "( " & vbCrLf &
        " " & vbTab & "     NRO_TITULO, " & vbCrLf &
        " " & vbTab & "     DTA_TITULO, " & vbCrLf &
        " " & vbTab & "     IDE_SEQFIS) " & vbCrLf &
        " " & vbTab & "     (( SELECT " & vbCrLf &
        " " & vbTab & "        NRO_TITULO_FINANCEIRO, " & vbCrLf &
        " " & vbTab & "        DTA_TITULO_FINANCEIRO, " & vbCrLf &
        " " & vbTab & "        ROW_NUMBER() OVER (ORDER BY NRO_TITULO_FINANCEIRO DESC) + @TABELA " & vbCrLf &
        " " & vbTab & "        FROM TB_TITULO_FINANCEIRO  " & vbCrLf &
        " " & vbTab & "        WHERE " & vbCrLf &
        " " & vbTab & "        NRO_TITULO_GERADO = @NROTITULO AND " & vbCrLf &
        " " & vbTab & "        COD_RELACIONADO = @CODRELACIONADO )) " & vbCrLf &
        "    END " & vbCrLf &
        "  " & vbCrLf &
        " " & vbTab & "IF EXISTS(SELECT TV.NRO_TITULO FROM " & sTabela & " T " & vbCrLf &
        " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "   LEFT OUTER JOIN TB_TITULO_VENDA TV ON " & vbCrLf &
        " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "TV.NRO_TITULO = T.NRO_TITULO AND " & vbCrLf &
        " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "TV.DTA_GERACAO_TITULO = T.DTA_TITULO " & vbCrLf &
        " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "WHERE " & vbCrLf &
        " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "TV.NRO_TITULO IS NOT NULL AND " & vbCrLf &
        " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "T.IDE_SEQFIS = @COUNT) " & vbCrLf &
        " " & vbTab & "BEGIN " & vbCrLf &
        " " & vbTab & vbTab & vbTab & "SELECT " & vbCrLf &
        " " & vbTab & vbTab & vbTab & "TV.* " & vbCrLf &
        " " & vbTab & vbTab & vbTab & "FROM " & sTabela & " T " & vbCrLf &
        " " & vbTab & vbTab & vbTab & "LEFT OUTER JOIN TB_TITULO_VENDA TV ON " & vbCrLf &
        " " & vbTab & vbTab & vbTab & "TV.NRO_TITULO = T.NRO_TITULO AND " & vbCrLf &
        " " & vbTab & vbTab & vbTab & "TV.DTA_GERACAO_TITULO = T.DTA_TITULO " & vbCrLf &
        " " & vbTab & vbTab & vbTab & "WHERE " & vbCrLf &
        " " & vbTab & vbTab & vbTab & "TV.NRO_TITULO IS NOT NULL AND " & vbCrLf &
        " " & vbTab & vbTab & vbTab & "T.IDE_SEQFIS = @COUNT " & vbCrLf &
        " " & vbTab & "END " & vbCrLf &
        " " & vbTab & "SELECT @COUNT = @COUNT + 1 " & vbCrLf &
        "  END  " & vbCrLf

        ' The temp table is dropped at the end of the script, so running the same script again on
        ' that connection can create it afresh.
        sSQL &= "  DROP TABLE " & sTabela & " " & vbCrLf

        Return sSQL

    End Function

    ''' <summary>
    ''' Lists a store's sales between two date-time bounds, both inclusive, in sale-time order,
    ''' adding customer and consumer names when related rows exist; if building the text fails, an
    ''' empty string is returned.
    ''' </summary>
    Public Shared Function Venda(ByVal sdtInicio As String, ByVal sDtFinal As String, ByVal sCodLoja As String) As String

        Dim sSQL As String

        Try
            ' TB_DADOS_VENDAS joins on status as well, so sale data whose status differs from the
            ' sale leaves those columns NULL.
            sSQL = " SELECT " & vbCrLf &
            " TB_VENDAS.NRO_VENDA, " & vbCrLf &
            " TB_VENDAS.DTA_HRA_VENDA, " & vbCrLf &
            " TB_VENDAS.COD_LOJA, " & vbCrLf &
            " TB_VENDAS.STS_VENDA, " & vbCrLf &
            " TB_VENDAS.VLR_VENDA, " & vbCrLf &
            " TB_VENDAS.COD_CAIXA, " & vbCrLf &
            " TB_VENDAS.FLG_COMISSAO, " & vbCrLf &
            " TB_VENDAS.FLG_NOTA, " & vbCrLf &
            " TB_VENDAS.COO, " & vbCrLf &
            " TB_VENDAS.CCF, " & vbCrLf &
            " TB_VENDAS.PER_FATURA, " & vbCrLf &
            " TB_VENDAS.PER_DSC_CAIXA, " & vbCrLf &
            " TB_DADOS_VENDAS.FLG_DADOS_VENDAS, " & vbCrLf &
            " TB_DADOS_VENDAS.COD_CLIENTE, " & vbCrLf &
            " TB_DADOS_VENDAS.COD_CONSUMIDOR, " & vbCrLf &
            " TB_CLIENTE.NOME_FANTASIA, " & vbCrLf &
            " TB_CONSUMIDOR_SEC.NOME_CONSUMIDOR " & vbCrLf &
            " FROM TB_VENDAS (NOLOCK) " & vbCrLf &
            " LEFT OUTER JOIN TB_DADOS_VENDAS ON " & vbCrLf &
            " TB_DADOS_VENDAS.NRO_VENDA = TB_VENDAS.NRO_VENDA AND " & vbCrLf &
            " TB_DADOS_VENDAS.DTA_HRA_VENDA = TB_VENDAS.DTA_HRA_VENDA AND " & vbCrLf &
            " TB_DADOS_VENDAS.COD_LOJA = TB_VENDAS.COD_LOJA AND " & vbCrLf &
            " TB_DADOS_VENDAS.STS_VENDA = TB_VENDAS.STS_VENDA " & vbCrLf &
            " LEFT OUTER JOIN TB_CLIENTE ON " & vbCrLf &
            " TB_CLIENTE.COD_CLIENTE = TB_DADOS_VENDAS.COD_CLIENTE " & vbCrLf &
            " LEFT OUTER JOIN TB_CONSUMIDOR_SEC ON " & vbCrLf &
            " TB_CONSUMIDOR_SEC.COD_CLIENTE = TB_CLIENTE.COD_CLIENTE AND " & vbCrLf &
            " TB_CONSUMIDOR_SEC.COD_CONSUMIDOR = TB_DADOS_VENDAS.COD_CONSUMIDOR " & vbCrLf &
            " WHERE " & vbCrLf &
            " TB_VENDAS.DTA_HRA_VENDA >= '" & SqlTexto(sdtInicio) & "' AND " & vbCrLf &
            " TB_VENDAS.DTA_HRA_VENDA <= '" & SqlTexto(sDtFinal) & "'  AND " & vbCrLf &
            " TB_VENDAS.COD_LOJA = '" & SqlTexto(sCodLoja) & "' " & vbCrLf &
            " ORDER BY TB_VENDAS.DTA_HRA_VENDA " & vbCrLf
        Catch ex As Exception
            sSQL = String.Empty
        End Try

        Return sSQL

    End Function

#Region "Select"
    ''' <summary>
    ''' Returns two result sets for one store and one day; sDtFatan is compared unchanged to
    ''' yyyymmdd text, so it must be exactly eight characters in that form.
    ''' </summary>
    Public Shared Function VerificaVenda(ByVal sLoja As String, ByVal sDtFatan As String) As String

        ' First set: one row of totals over items of active sales, those whose status is not C or
        ' D and whose return status is not 'D'. Items with no matching sale have NULL status and
        ' fail that test, so they are left out. QTD_VENDA counts the day's active sales.
        Dim sSQL As String = " SELECT " & vbCrLf &
        " I.COD_LOJA, " & vbCrLf &
        " CONVERT(VARCHAR,DTA_MOVIMENTACAO,112) AS DATA, " & vbCrLf &
        " SUM(VLR_LIQUIDO) AS VLR_LIQUIDO, " & vbCrLf &
        " SUM(QTD_PEDIDO) AS QTD_PEDIDO, " & vbCrLf &
        " COUNT(*) AS QTD_PRODUTO, " & vbCrLf &
        " (SELECT COUNT(*) FROM TB_VENDAS  " & vbCrLf &
        " " & vbTab & vbTab & vbTab & vbTab & " WHERE  " & vbCrLf &
        " " & vbTab & vbTab & vbTab & vbTab & " COD_LOJA = I.COD_LOJA AND  " & vbCrLf &
        " " & vbTab & vbTab & vbTab & vbTab & " CONVERT(VARCHAR,DTA_HRA_VENDA,112) = CONVERT(VARCHAR,DTA_MOVIMENTACAO,112) AND  " & vbCrLf &
        " " & vbTab & vbTab & vbTab & vbTab & " STS_VENDA NOT IN ('C','D') AND  " & vbCrLf &
        " " & vbTab & vbTab & vbTab & vbTab & " ISNULL(STS_DEVOLUCAO,'') <> 'D') AS QTD_VENDA " & vbCrLf &
        " FROM TB_ITENS_MOVIMENTACAO I " & vbCrLf &
        " LEFT OUTER JOIN TB_VENDAS V ON " & vbCrLf &
        " V.NRO_VENDA = I.NRO_MOVIMENTACAO AND " & vbCrLf &
        " V.COD_LOJA = I.COD_LOJA AND " & vbCrLf &
        " V.DTA_HRA_VENDA = I.DTA_MOVIMENTACAO " & vbCrLf &
        " WHERE " & vbCrLf &
        " I.COD_LOJA = '" & SqlTexto(sLoja) & "' AND " & vbCrLf &
        " CONVERT(VARCHAR,DTA_MOVIMENTACAO,112) = '" & SqlTexto(sDtFatan) & "' AND " & vbCrLf &
        " FLG_MOVIMENTACAO = 'V' AND " & vbCrLf &
        " V.STS_VENDA NOT IN ('C','D') AND  " & vbCrLf &
        " ISNULL(V.STS_DEVOLUCAO,'') <> 'D' " & vbCrLf &
        " GROUP BY I.COD_LOJA,CONVERT(VARCHAR,DTA_MOVIMENTACAO,112)  " & vbCrLf

        ' Second set: one row per sale status for cancelled or returned sales. Status 'C' is
        ' labelled 'C' and every other status 'D', and QTD_VENDA counts the day's sales sharing
        ' that exact status.
        sSQL &= " SELECT " & vbCrLf &
        " I.COD_LOJA, " & vbCrLf &
        " CONVERT(VARCHAR,DTA_MOVIMENTACAO,112) AS DATA, " & vbCrLf &
        " SUM(VLR_LIQUIDO) AS VLR_LIQUIDO, " & vbCrLf &
        " SUM(QTD_PEDIDO) AS QTD_PEDIDO, " & vbCrLf &
        " CASE WHEN V.STS_VENDA = 'C' THEN 'C' ELSE 'D' END STS_VENDA, " & vbCrLf &
        " COUNT(*) AS QTD_PRODUTO, " & vbCrLf &
        " (SELECT COUNT(*) FROM TB_VENDAS WHERE COD_LOJA = I.COD_LOJA AND CONVERT(VARCHAR,DTA_HRA_VENDA,112) = CONVERT(VARCHAR,DTA_MOVIMENTACAO,112) AND STS_VENDA = V.STS_VENDA) AS QTD_VENDA " & vbCrLf &
        " FROM TB_ITENS_MOVIMENTACAO I " & vbCrLf &
        " LEFT OUTER JOIN TB_VENDAS V ON " & vbCrLf &
        " V.NRO_VENDA = I.NRO_MOVIMENTACAO AND " & vbCrLf &
        " V.COD_LOJA = I.COD_LOJA AND " & vbCrLf &
        " V.DTA_HRA_VENDA = I.DTA_MOVIMENTACAO " & vbCrLf &
        " WHERE " & vbCrLf &
        " I.COD_LOJA = '" & SqlTexto(sLoja) & "' AND " & vbCrLf &
        " CONVERT(VARCHAR,DTA_MOVIMENTACAO,112) = '" & SqlTexto(sDtFatan) & "' AND " & vbCrLf &
        " FLG_MOVIMENTACAO = 'V' AND " & vbCrLf &
        " (V.STS_VENDA IN ('C','D') OR ISNULL(V.STS_DEVOLUCAO,'') = 'D') " & vbCrLf &
        " GROUP BY I.COD_LOJA,CONVERT(VARCHAR,DTA_MOVIMENTACAO,112) , V.STS_VENDA " & vbCrLf

        Return sSQL

    End Function
#End Region

    ''' <summary>
    ''' Removes every TB_IXROVEL row for the store and flag, whatever its request or start time.
    ''' </summary>
    Public Shared Function DeleteIxrovel(ByVal sCodLoja As String, ByVal sFlgIxrovel As String) As String

        Dim sSQL As String = " DELETE TB_IXROVEL  " & vbCrLf &
        " WHERE  " & vbCrLf &
        " COD_LOJA = '" & SqlTexto(sCodLoja) & "' AND  " & vbCrLf &
        " FLG_IXROVEL = '" & SqlTexto(sFlgIxrovel) & "' " & vbCrLf

        Return sSQL

    End Function

    ''' <summary>
    ''' DTA_INICIO stays NULL, so SelecionaIxrovel reports TEMPO as 0 until a start is set.
    ''' </summary>
    Public Shared Function InsertIxrovel(ByVal sCodLoja As String, ByVal sFlgIxrovel As String) As String

        Dim sSQL As String = " INSERT INTO TB_IXROVEL( " & vbCrLf &
        " COD_LOJA, " & vbCrLf &
        " FLG_IXROVEL, " & vbCrLf &
        " DTA_SOLICITACAO) " & vbCrLf &
        " VALUES( " & vbCrLf &
        " '" & SqlTexto(sCodLoja) & "', " & vbCrLf &
        " '" & SqlTexto(sFlgIxrovel) & "', " & vbCrLf &
        " GETDATE()) " & vbCrLf

        Return sSQL

    End Function

    ''' <summary>
    ''' Sets the request time and start time to the same GETDATE(), so SelecionaIxrovel reports
    ''' TEMPO from the moment of insertion.
    ''' </summary>
    Public Shared Function InsertIxrovelInicio(ByVal sCodLoja As String, ByVal sFlgIxrovel As String) As String

        Dim sSQL As String = " INSERT INTO TB_IXROVEL( " & vbCrLf &
        " COD_LOJA, " & vbCrLf &
        " FLG_IXROVEL, " & vbCrLf &
        " DTA_SOLICITACAO, " & vbCrLf &
        " DTA_INICIO) " & vbCrLf &
        " VALUES( " & vbCrLf &
        " '" & SqlTexto(sCodLoja) & "', " & vbCrLf &
        " '" & SqlTexto(sFlgIxrovel) & "', " & vbCrLf &
        " GETDATE(), " & vbCrLf &
        " GETDATE()) " & vbCrLf

        Return sSQL

    End Function

    ''' <summary>
    ''' Lists all rows for a flag in request order. TEMPOS is the number of minutes since the
    ''' request and TEMPO the number since the start; a row requested 30 minutes ago and started 10
    ''' minutes ago gives TEMPOS 30 and TEMPO 10. IDE_SEQFIS numbers the rows 1, 2, 3 in that same
    ''' order.
    ''' </summary>
    Public Shared Function SelecionaIxrovel(ByVal sFlgIxrovel As String) As String

        Dim sSQL As String = " SELECT  " & vbCrLf &
        " COD_LOJA, " & vbCrLf &
        " FLG_IXROVEL, " & vbCrLf &
        " DTA_SOLICITACAO, " & vbCrLf &
        " DTA_INICIO, " & vbCrLf &
        " DATEDIFF(MINUTE,DTA_SOLICITACAO,GETDATE()) AS TEMPOS, " & vbCrLf &
        " DATEDIFF(MINUTE,ISNULL(DTA_INICIO,GETDATE()),GETDATE()) AS TEMPO, " & vbCrLf &
        " ROW_NUMBER() OVER(ORDER BY DTA_SOLICITACAO) AS IDE_SEQFIS " & vbCrLf &
        " FROM TB_IXROVEL (NOLOCK)" & vbCrLf &
        " WHERE " & vbCrLf &
        " FLG_IXROVEL = '" & SqlTexto(sFlgIxrovel) & "' " & vbCrLf &
        " ORDER BY DTA_SOLICITACAO " & vbCrLf

        Return sSQL

    End Function

    ''' <summary>
    ''' Doubles each single quote so the value stays inside its surrounding quotes, for example
    ''' D'AGUA becomes D''AGUA. Nothing is returned as Nothing, which Visual Basic concatenates as
    ''' empty text, giving ''.
    ''' </summary>
    Private Shared Function SqlTexto(ByVal sValor As String) As String
        If sValor Is Nothing Then Return sValor
        Return sValor.Replace("'", "''")
    End Function

    ''' <summary>
    ''' The collation name is written unquoted after COLLATE, so only letters, digits and
    ''' underscores are accepted; Nothing, empty text, a space, hyphen or bracket throws
    ''' ArgumentException naming sColletion.
    ''' </summary>
    Private Shared Function NomeCollation(ByVal sNome As String) As String
        If String.IsNullOrEmpty(sNome) Then Throw New ArgumentException("sColletion")
        For Each c As Char In sNome
            If Not (Char.IsLetterOrDigit(c) OrElse c = "_"c) Then Throw New ArgumentException("sColletion")
        Next
        Return sNome
    End Function

End Class
