' Builds T-SQL text for sale titles, sales and a monthly inventory, plus one parameterized query
' for movement items; each shared function returns the SQL as a string and never runs it. Values
' are spliced into the text as literals. Strings go through EscapeLiteral, which doubles single
' quotes, and numbers are printed with their default ToString, with any comma swapped for a dot.
' The title and sale builders wrap their writes in IF NOT EXISTS checks on the row's key columns,
' so running a returned batch again does not add a second row for the same key, while InvMensal's
' batch has no such check. Every builder except Itens_Nota catches any exception and returns an
' empty string, so callers have to treat an empty result as a failure to build.
Imports System.Linq
Imports System.Windows.Forms

Partial Public Class ClassCommand
    ''' <summary>
    ''' Returns one batch that inserts a sale-title row only when no row already has the same values
    ''' in all seven columns. Any exception yields an empty string instead of SQL.
    ''' </summary>
    Public Shared Function InsertTituloVenda(ByVal strTitVda As ClassEstrutura.TB_TITULO_VENDA) As String
        Try
            ' Fields that are Nothing become empty strings, so both the existence check and the
            ' insert compare and store '' for them. EscapeLiteral would also map Nothing to empty;
            ' these lines keep the structure's fields non-Nothing as well.
            If (strTitVda.sCOD_CLIENTE Is Nothing) Then strTitVda.sCOD_CLIENTE = String.Empty
            If (strTitVda.sCOD_CONSUMIDOR Is Nothing) Then strTitVda.sCOD_CONSUMIDOR = String.Empty
            If (strTitVda.sCOD_LOJA Is Nothing) Then strTitVda.sCOD_LOJA = String.Empty
            If (strTitVda.sDTA_GERACAO_TITULO Is Nothing) Then strTitVda.sDTA_GERACAO_TITULO = String.Empty
            If (strTitVda.sDTA_HRA_VENDA Is Nothing) Then strTitVda.sDTA_HRA_VENDA = String.Empty
            If (strTitVda.sNRO_TITULO Is Nothing) Then strTitVda.sNRO_TITULO = String.Empty
            If (strTitVda.sNRO_VENDA Is Nothing) Then strTitVda.sNRO_VENDA = String.Empty

            ' The check matches on all seven columns together. A title with the same NRO_TITULO
            ' but a different COD_LOJA, for example, counts as new and is inserted. NOLOCK lets
            ' the check read without waiting on locks, so it can see uncommitted rows. Dates are
            ' sent as quoted text, so they must be in a form the server can convert for those
            ' columns.
            Dim strInsert As String = " IF NOT EXISTS(SELECT NRO_TITULO FROM TB_TITULO_VENDA (NOLOCK) " & vbCrLf & _
                                      "								where " & vbCrLf & _
                                      "								NRO_TITULO = '" & EscapeLiteral(strTitVda.sNRO_TITULO) & "' AND " & vbCrLf & _
                                      "								DTA_GERACAO_TITULO = '" & EscapeLiteral(strTitVda.sDTA_GERACAO_TITULO) & "' AND " & vbCrLf & _
                                      "								COD_CLIENTE = '" & EscapeLiteral(strTitVda.sCOD_CLIENTE) & "' AND " & vbCrLf & _
                                      "								COD_CONSUMIDOR = '" & EscapeLiteral(strTitVda.sCOD_CONSUMIDOR) & "' AND " & vbCrLf & _
                                      "								NRO_VENDA = '" & EscapeLiteral(strTitVda.sNRO_VENDA) & "' AND " & vbCrLf & _
                                      "								DTA_HRA_VENDA = '" & EscapeLiteral(strTitVda.sDTA_HRA_VENDA) & "' AND " & vbCrLf & _
                                      "								COD_LOJA = '" & EscapeLiteral(strTitVda.sCOD_LOJA) & "' ) " & vbCrLf & _
                                      " BEGIN " & vbCrLf & _
                                      "		INSERT INTO TB_TITULO_VENDA( " & vbCrLf & _
                                      "					NRO_TITULO, " & vbCrLf & _
                                      "					DTA_GERACAO_TITULO, " & vbCrLf & _
                                      "					COD_CLIENTE, " & vbCrLf & _
                                      "					COD_CONSUMIDOR, " & vbCrLf & _
                                      "					NRO_VENDA, " & vbCrLf & _
                                      "					DTA_HRA_VENDA, " & vbCrLf & _
                                      "					COD_LOJA) " & vbCrLf & _
                                      "					VALUES( " & vbCrLf & _
                                      "					'" & EscapeLiteral(strTitVda.sNRO_TITULO) & "', " & vbCrLf & _
                                      "					'" & EscapeLiteral(strTitVda.sDTA_GERACAO_TITULO) & "', " & vbCrLf & _
                                      "					'" & EscapeLiteral(strTitVda.sCOD_CLIENTE) & "', " & vbCrLf & _
                                      "					'" & EscapeLiteral(strTitVda.sCOD_CONSUMIDOR) & "', " & vbCrLf & _
                                      "					'" & EscapeLiteral(strTitVda.sNRO_VENDA) & "', " & vbCrLf & _
                                      "					'" & EscapeLiteral(strTitVda.sDTA_HRA_VENDA) & "', " & vbCrLf & _
                                      "					'" & EscapeLiteral(strTitVda.sCOD_LOJA) & "' ) " & vbCrLf & _
                                      " END " & vbCrLf

            ' The caller gets the text only; nothing here opens a connection or executes it.
            Return strInsert
        Catch ex As Exception
            ' Any failure while building collapses to an empty string, which callers must check
            ' before executing.
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Builds a three-branch batch keyed on NRO_VENDA, DTA_HRA_VENDA and COD_LOJA. If no row has
    ''' that key, it inserts the sale. If a row exists, the incoming status is 'C' and the stored
    ''' status differs, it rewrites every non-key column. For any other existing row, it refreshes
    ''' only the totals and delivery fields. For example, incoming 'C' over stored 'A' takes the
    ''' full update, while incoming 'C' over stored 'C' takes the partial one. sNroNota and sDtaNota
    ''' are used only to look up IDE_NOTA on insert.
    ''' </summary>
    Public Shared Function InsertVenda(ByVal strVda As ClassEstrutura.TB_VENDAS, ByVal sNroNota As String, ByVal sDtaNota As String) As String
        Try
            ' These string fields are replaced with empty strings when Nothing. sCOD_ENTREGADOR
            ' and sCOD_TERMINAL are not listed here, but EscapeLiteral still turns Nothing into
            ' ''.
            If (strVda.sCOD_CAIXA Is Nothing) Then strVda.sCOD_CAIXA = String.Empty
            If (strVda.sCOD_LOJA Is Nothing) Then strVda.sCOD_LOJA = String.Empty
            If (strVda.sDTA_HRA_VENDA Is Nothing) Then strVda.sDTA_HRA_VENDA = String.Empty
            If (strVda.sFLG_COMISSAO Is Nothing) Then strVda.sFLG_COMISSAO = String.Empty
            If (strVda.sFLG_NOTA Is Nothing) Then strVda.sFLG_NOTA = String.Empty
            If (strVda.sFLG_TIPO Is Nothing) Then strVda.sFLG_TIPO = String.Empty
            If (strVda.sSTS_VENDA Is Nothing) Then strVda.sSTS_VENDA = String.Empty
            If (strVda.sNRO_ORCAMENTO Is Nothing) Then strVda.sNRO_ORCAMENTO = String.Empty
            If (strVda.sDTA_ORCAMENTO Is Nothing) Then strVda.sDTA_ORCAMENTO = String.Empty
            ' Nullable columns are turned into ready SQL fragments at this point: an empty or
            ' Nothing value becomes the bare word NULL, and anything else becomes a quoted,
            ' escaped literal. For example, "" gives NULL and "x" gives 'x'. Because these fields
            ' now carry their own quotes, later lines splice them raw without calling
            ' EscapeLiteral again.
            If (strVda.sDTA_LIBERADO Is Nothing OrElse strVda.sDTA_LIBERADO = String.Empty) Then strVda.sDTA_LIBERADO = "NULL" Else strVda.sDTA_LIBERADO = "'" & EscapeLiteral(strVda.sDTA_LIBERADO) & "'"
            If (strVda.sDTA_RECEBIDO Is Nothing OrElse strVda.sDTA_RECEBIDO = String.Empty) Then strVda.sDTA_RECEBIDO = "NULL" Else strVda.sDTA_RECEBIDO = "'" & EscapeLiteral(strVda.sDTA_RECEBIDO) & "'"
            If (strVda.sCOD_USUARIO_LIBERADO Is Nothing) Then strVda.sCOD_USUARIO_LIBERADO = String.Empty
            If (strVda.sDTA_RECEBIDO Is Nothing) Then strVda.sCOD_USUARIO_RECEBIDO = String.Empty
            ' FLG_TIPO_SERVICO and COD_TIPO_FRETE get the same NULL-or-quoted treatment, so an
            ' empty value stores NULL rather than ''.
            If (strVda.sFLG_TIPO_SERVICO Is Nothing OrElse strVda.sFLG_TIPO_SERVICO = String.Empty) Then strVda.sFLG_TIPO_SERVICO = "NULL" Else strVda.sFLG_TIPO_SERVICO = "'" & EscapeLiteral(strVda.sFLG_TIPO_SERVICO) & "'"
            If (strVda.sCOD_TIPO_FRETE Is Nothing OrElse strVda.sCOD_TIPO_FRETE = String.Empty) Then strVda.sCOD_TIPO_FRETE = "NULL" Else strVda.sCOD_TIPO_FRETE = "'" & EscapeLiteral(strVda.sCOD_TIPO_FRETE) & "'"

            ' The same three key conditions appear here, in both ELSE IF checks and in both UPDATE
            ' WHERE clauses. Changing the key means editing all five places alike. The existence
            ' check uses NOLOCK, so it does not wait on locks held by other writers.
            Dim strInsert As String = " IF NOT EXISTS(SELECT NRO_VENDA FROM TB_VENDAS (NOLOCK) " & _
                         " WHERE  NRO_VENDA = '" & EscapeLiteral(strVda.sNRO_VENDA) & "' AND " & _
                         " DTA_HRA_VENDA = '" & EscapeLiteral(strVda.sDTA_HRA_VENDA) & "' AND " & _
                         " COD_LOJA = '" & EscapeLiteral(strVda.sCOD_LOJA) & "' ) " & vbCrLf & _
                         " BEGIN " & vbCrLf

            ' The VALUES list must follow this column list position by position, and it continues
            ' in the two blocks below. iCOO, iCCF and the day counts are spliced as plain integer
            ' text. Each decimal-like value uses its default ToString with commas replaced by
            ' dots, so a value that prints as 12,5 under a comma-decimal culture becomes 12.5;
            ' under a dot culture the text is unchanged.
            strInsert += " INSERT INTO TB_VENDAS ( " & vbCrLf & _
            " NRO_VENDA, " & vbCrLf & _
            " DTA_HRA_VENDA, " & vbCrLf & _
            " COD_LOJA, " & vbCrLf & _
            " STS_VENDA, " & vbCrLf & _
            " COD_CAIXA, " & vbCrLf & _
            " FLG_COMISSAO, " & vbCrLf & _
            " COO, " & vbCrLf & _
            " CCF, " & vbCrLf & _
            " PER_FATURA, " & vbCrLf & _
            " PER_DSC_CAIXA, " & vbCrLf & _
            " VLR_VENDA, " & vbCrLf & _
            " FLG_NOTA, " & vbCrLf & _
            " FLG_TIPO, " & vbCrLf & _
            " VLR_TROCA, " & vbCrLf & _
            " VLR_TROCO, " & vbCrLf & _
            " COD_ENTREGADOR, " & vbCrLf & _
            " COD_TERMINAL, " & vbCrLf & _
            " NRO_ORCAMENTO, " & vbCrLf & _
            " DTA_ORCAMENTO, " & vbCrLf & _
            " IDE_NOTA, " & vbCrLf & _
            " DTA_LIBERADO, " & vbCrLf & _
            " DTA_RECEBIDO, " & vbCrLf & _
            " COD_USUARIO_LIBERADO, " & vbCrLf & _
            " COD_USUARIO_RECEBIDO, " & vbCrLf & _
            " COD_TIPO_FRETE, " & vbCrLf & _
            " FLG_TIPO_SERVICO, " & vbCrLf & _
            " VLR_FRETE, " & vbCrLf & _
            " PER_SERVICO, " & vbCrLf & _
            " VLR_SERVICO, " & vbCrLf & _
            " NRO_DIAS_PRAZO, " & vbCrLf & _
            " NRO_DIAS_ENTREGA, " & vbCrLf & _
            " VLR_IMPOSTO) " & vbCrLf & _
            " VALUES( " & vbCrLf & _
            "'" & EscapeLiteral(strVda.sNRO_VENDA) & "', " & vbCrLf & _
            "'" & EscapeLiteral(strVda.sDTA_HRA_VENDA) & "', " & vbCrLf & _
            "'" & EscapeLiteral(strVda.sCOD_LOJA) & "', " & vbCrLf & _
            "'" & EscapeLiteral(strVda.sSTS_VENDA) & "', " & vbCrLf & _
            "'" & EscapeLiteral(strVda.sCOD_CAIXA) & "', " & vbCrLf & _
            "'" & EscapeLiteral(strVda.sFLG_COMISSAO) & "', " & vbCrLf & _
             strVda.iCOO & ", " & vbCrLf & _
             strVda.iCCF & ", " & vbCrLf & _
            strVda.dPER_FATURA.ToString.Replace(",", ".") & ", " & vbCrLf & _
            strVda.dPER_DSC_CAIXA.ToString.Replace(",", ".") & ", " & vbCrLf & _
            strVda.dVLR_VENDA.ToString.Replace(",", ".") & ", '" & _
            EscapeLiteral(strVda.sFLG_NOTA) & "', " & vbCrLf & _
            "'" & EscapeLiteral(strVda.sFLG_TIPO) & "', " & vbCrLf & _
            strVda.dVLR_TROCA.ToString.Replace(",", ".") & ", " & vbCrLf & _
            strVda.dVLR_TROCO.ToString.Replace(",", ".") & ", " & vbCrLf & _
            "'" & EscapeLiteral(strVda.sCOD_ENTREGADOR) & "', " & vbCrLf & _
            "'" & EscapeLiteral(strVda.sCOD_TERMINAL) & "', " & vbCrLf & _
            "'" & EscapeLiteral(strVda.sNRO_ORCAMENTO) & "', " & vbCrLf & _
            "'" & EscapeLiteral(strVda.sDTA_ORCAMENTO) & "', " & vbCrLf

            ' IDE_NOTA gets a scalar subquery when a note number is given: it looks up TB_NOTA by
            ' number, store and sDtaNota. TOP 1 keeps it to one value if several rows match, and
            ' no match yields NULL. A blank or whitespace-only number stores NULL directly. A
            ' Nothing sNroNota makes Trim throw, so the Catch returns an empty string.
            If sNroNota.Trim <> String.Empty Then
                ' sDtaNota is compared as quoted text against DTA_HRA_NOTA, so the lookup finds
                ' the note only when the text converts to the stored value exactly.
                strInsert += " (SELECT TOP 1 IDE_NOTA FROM TB_NOTA (NOLOCK) WHERE NRO_NOTA = '" & EscapeLiteral(sNroNota) & "' AND COD_LOJA = '" & EscapeLiteral(strVda.sCOD_LOJA) & "' AND DTA_HRA_NOTA = '" & EscapeLiteral(sDtaNota) & "'), " & vbCrLf
            Else
                ' NULL fills the IDE_NOTA position, keeping the VALUES list aligned with the
                ' column list.
                strInsert = strInsert & "NULL, " & vbCrLf
            End If

            ' These are the remaining VALUES in column order. DTA_LIBERADO, DTA_RECEBIDO,
            ' COD_TIPO_FRETE and FLG_TIPO_SERVICO go in raw because they were already turned into
            ' NULL or quoted literals above. The two user codes are quoted and escaped here.
            strInsert += strVda.sDTA_LIBERADO & "," & vbCrLf & _
                    strVda.sDTA_RECEBIDO & "," & vbCrLf & "'" & _
                     EscapeLiteral(strVda.sCOD_USUARIO_LIBERADO) & "'," & vbCrLf & "'" & _
                     EscapeLiteral(strVda.sCOD_USUARIO_RECEBIDO) & "', " & vbCrLf & _
                     strVda.sCOD_TIPO_FRETE & ", " & vbCrLf & _
                     strVda.sFLG_TIPO_SERVICO & "," & vbCrLf & _
                     strVda.dVLR_FRETE.ToString().Replace(",", ".") & "," & vbCrLf & _
                     strVda.dPER_SERVICO.ToString().Replace(",", ".") & "," & vbCrLf & _
                     strVda.dVLR_SERVICO.ToString().Replace(",", ".") & ", " & vbCrLf & _
                     strVda.iNRO_DIAS_PRAZO & "," & vbCrLf & _
                     strVda.iNRO_DIAS_ENTREGA & ", " & vbCrLf & _
                     strVda.dVLR_IMPOSTO.ToString().Replace(",", ".") & ")" & vbCrLf

            ' END closes the insert branch. The next ELSE IF runs the full update only when the
            ' incoming status literal equals 'C' and the stored STS_VENDA differs from it. That
            ' comparison of two literals is done by the server, so an incoming 'A' makes the whole
            ' condition false and falls through to the last branch.
            strInsert += " END " & vbCrLf
            'stsvenda = C
            strInsert += " ELSE IF EXISTS(SELECT NRO_VENDA FROM TB_VENDAS (NOLOCK) " & _
                         " WHERE  NRO_VENDA = '" & EscapeLiteral(strVda.sNRO_VENDA) & "' AND " & _
                         " DTA_HRA_VENDA = '" & EscapeLiteral(strVda.sDTA_HRA_VENDA) & "' AND " & _
                         " COD_LOJA = '" & EscapeLiteral(strVda.sCOD_LOJA) & "' AND " & vbCrLf & _
                         " '" & EscapeLiteral(strVda.sSTS_VENDA) & "' = 'C' AND " & _
                         " STS_VENDA <> '" & EscapeLiteral(strVda.sSTS_VENDA) & "') " & vbCrLf & _
                         " BEGIN " & vbCrLf

            ' Every non-key column is overwritten with the incoming values, including the status.
            ' IDE_NOTA is not set by either update, so the note link chosen at insert time is
            ' kept.
            strInsert += " UPDATE TB_VENDAS SET  " & vbCrLf & _
                         " STS_VENDA = '" & EscapeLiteral(strVda.sSTS_VENDA) & "', " & vbCrLf & _
                         " COD_CAIXA  = '" & EscapeLiteral(strVda.sCOD_CAIXA) & "', " & vbCrLf & _
                         " FLG_COMISSAO  = '" & EscapeLiteral(strVda.sFLG_COMISSAO) & "', " & vbCrLf & _
                         " COO  = " & strVda.iCOO & ", " & vbCrLf & _
                         " CCF  = " & strVda.iCCF & ", " & vbCrLf & _
                         " PER_FATURA = " & strVda.dPER_FATURA.ToString.Replace(",", ".") & ", " & vbCrLf & _
                         " PER_DSC_CAIXA = " & strVda.dPER_DSC_CAIXA.ToString.Replace(",", ".") & ", " & vbCrLf & _
                         " VLR_VENDA  = " & strVda.dVLR_VENDA.ToString.Replace(",", ".") & ", " & vbCrLf & _
                         " FLG_NOTA = '" & EscapeLiteral(strVda.sFLG_NOTA) & "', " & vbCrLf & _
                         " FLG_TIPO= '" & EscapeLiteral(strVda.sFLG_TIPO) & "', " & vbCrLf & _
                         " VLR_TROCA  = " & strVda.dVLR_TROCA.ToString.Replace(",", ".") & ", " & vbCrLf & _
                         " VLR_TROCO  = " & strVda.dVLR_TROCO.ToString.Replace(",", ".") & ", " & vbCrLf & _
                         " COD_TERMINAL = '" & EscapeLiteral(strVda.sCOD_TERMINAL) & "', " & vbCrLf & _
                         " COD_ENTREGADOR = '" & EscapeLiteral(strVda.sCOD_ENTREGADOR) & "', " & vbCrLf & _
                         " NRO_ORCAMENTO = '" & EscapeLiteral(strVda.sNRO_ORCAMENTO) & "', " & vbCrLf & _
                         " DTA_ORCAMENTO = '" & EscapeLiteral(strVda.sDTA_ORCAMENTO) & "', " & vbCrLf & _
                         " DTA_LIBERADO = " & strVda.sDTA_LIBERADO & ", " & vbCrLf & _
                         " DTA_RECEBIDO = " & strVda.sDTA_RECEBIDO & ", " & vbCrLf & _
                         " COD_USUARIO_LIBERADO = '" & EscapeLiteral(strVda.sCOD_USUARIO_LIBERADO) & "', " & vbCrLf & _
                         " COD_USUARIO_RECEBIDO = '" & EscapeLiteral(strVda.sCOD_USUARIO_RECEBIDO) & "', " & vbCrLf & _
                         " COD_TIPO_FRETE = " & strVda.sCOD_TIPO_FRETE & ", " & vbCrLf & _
                         " FLG_TIPO_SERVICO = " & strVda.sFLG_TIPO_SERVICO & "," & vbCrLf & _
                         " VLR_FRETE = " & strVda.dVLR_FRETE.ToString().Replace(",", ".") & "," & vbCrLf & _
                         " PER_SERVICO = " & strVda.dPER_SERVICO.ToString().Replace(",", ".") & "," & vbCrLf & _
                         " VLR_SERVICO = " & strVda.dVLR_SERVICO.ToString().Replace(",", ".") & "," & vbCrLf & _
                         " NRO_DIAS_PRAZO = " & strVda.iNRO_DIAS_PRAZO & "," & vbCrLf & _
                         " NRO_DIAS_ENTREGA = " & strVda.iNRO_DIAS_ENTREGA & "," & vbCrLf & _
                         " VLR_IMPOSTO = " & strVda.dVLR_IMPOSTO.ToString().Replace(",", ".") &
                         vbCrLf & " WHERE " & vbCrLf & _
                         " NRO_VENDA = '" & EscapeLiteral(strVda.sNRO_VENDA) & "' AND " & vbCrLf & _
                         " DTA_HRA_VENDA = '" & EscapeLiteral(strVda.sDTA_HRA_VENDA) & "' AND " & vbCrLf & _
                         " COD_LOJA = '" & EscapeLiteral(strVda.sCOD_LOJA) & "' " & vbCrLf

            ' END closes the full-update branch; the final ELSE IF below handles every remaining
            ' case.
            strInsert += " END " & vbCrLf

            ' This branch is reached only when a row with the key exists but the full-update
            ' condition failed. For example, the incoming status is 'C' and the stored one is
            ' already 'C', or the incoming status is anything other than 'C'. The first branch
            ' already covered a missing row, so this existence test holds whenever it is
            ' evaluated.
            strInsert += " ELSE IF EXISTS(SELECT NRO_VENDA FROM TB_VENDAS (NOLOCK) " & _
                         " WHERE  NRO_VENDA = '" & EscapeLiteral(strVda.sNRO_VENDA) & "' AND " & _
                         " DTA_HRA_VENDA = '" & EscapeLiteral(strVda.sDTA_HRA_VENDA) & "' AND " & _
                         " COD_LOJA = '" & EscapeLiteral(strVda.sCOD_LOJA) & "') " & vbCrLf & _
                         " BEGIN " & vbCrLf

            ' The partial update refreshes the cashier discount, totals, budget reference,
            ' deliverer, release and receipt data, freight, service, terms and tax. It leaves
            ' STS_VENDA, COD_CAIXA, FLG_COMISSAO, COO, CCF, PER_FATURA, FLG_NOTA, FLG_TIPO,
            ' VLR_TROCO and COD_TERMINAL as stored. Its WHERE lists the same three key columns in
            ' a different order, which matches the same row.
            strInsert += " UPDATE TB_VENDAS SET  " & vbCrLf & _
                         " PER_DSC_CAIXA = " & strVda.dPER_DSC_CAIXA.ToString.Replace(",", ".") & ", " & vbCrLf & _
                         " VLR_VENDA  = " & strVda.dVLR_VENDA.ToString.Replace(",", ".") & ", " & vbCrLf & _
                         " VLR_TROCA  = " & strVda.dVLR_TROCA.ToString.Replace(",", ".") & "," & vbCrLf & _
                         " NRO_ORCAMENTO = '" & EscapeLiteral(strVda.sNRO_ORCAMENTO) & "', " & vbCrLf & _
                         " DTA_ORCAMENTO = '" & EscapeLiteral(strVda.sDTA_ORCAMENTO) & "', " & vbCrLf & _
                         " COD_ENTREGADOR = '" & EscapeLiteral(strVda.sCOD_ENTREGADOR) & "', " & vbCrLf & _
                         " DTA_LIBERADO = " & strVda.sDTA_LIBERADO & ", " & vbCrLf & _
                         " DTA_RECEBIDO = " & strVda.sDTA_RECEBIDO & ", " & vbCrLf & _
                         " COD_USUARIO_LIBERADO = '" & EscapeLiteral(strVda.sCOD_USUARIO_LIBERADO) & "', " & vbCrLf & _
                         " COD_USUARIO_RECEBIDO = '" & EscapeLiteral(strVda.sCOD_USUARIO_RECEBIDO) & "', " & vbCrLf & _
                         " COD_TIPO_FRETE = " & strVda.sCOD_TIPO_FRETE & ", " & vbCrLf & _
                         " FLG_TIPO_SERVICO = " & strVda.sFLG_TIPO_SERVICO & "," & vbCrLf & _
                         " VLR_FRETE = " & strVda.dVLR_FRETE.ToString().Replace(",", ".") & "," & vbCrLf & _
                         " PER_SERVICO = " & strVda.dPER_SERVICO.ToString().Replace(",", ".") & "," & vbCrLf & _
                         " VLR_SERVICO = " & strVda.dVLR_SERVICO.ToString().Replace(",", ".") & "," & vbCrLf & _
                         " NRO_DIAS_PRAZO = " & strVda.iNRO_DIAS_PRAZO & "," & vbCrLf & _
                         " NRO_DIAS_ENTREGA = " & strVda.iNRO_DIAS_ENTREGA & "," & vbCrLf & _
                         " VLR_IMPOSTO = " & strVda.dVLR_IMPOSTO.ToString().Replace(",", ".") &
                         vbCrLf & " WHERE " & vbCrLf & _
                         " NRO_VENDA = '" & EscapeLiteral(strVda.sNRO_VENDA) & "' AND " & vbCrLf & _
                         " COD_LOJA = '" & EscapeLiteral(strVda.sCOD_LOJA) & "' AND " & vbCrLf & _
                         " DTA_HRA_VENDA = '" & EscapeLiteral(strVda.sDTA_HRA_VENDA) & "' "

            strInsert += " END " & vbCrLf

            ' The returned batch holds one IF NOT EXISTS block and two ELSE IF blocks; exactly one
            ' of them acts when the batch runs.
            Return strInsert
        Catch ex As Exception
            ' As in the other builders, an empty string signals that building failed.
            Return String.Empty
        End Try
    End Function

    Public Shared Function Itens_Nota() As String
        ' Numeric columns are wrapped in ISNULL so they come back as 0 rather than NULL. Codes,
        ' flags, dates and descriptions are not wrapped, so readers still have to handle DBNull
        ' for those. ORDER BY IDE_SEQFIS returns the items in sequence order.
        Dim strItens As String = " SELECT " & vbCrLf & _
                                    " COD_LOJA, " & vbCrLf & _
                                    " COD_PRODUTO, " & vbCrLf & _
                                    " NRO_MOVIMENTACAO, " & vbCrLf & _
                                    " FLG_MOVIMENTACAO, " & vbCrLf & _
                                    " DTA_MOVIMENTACAO, " & vbCrLf & _
                                    " IDE_SEQFIS, " & vbCrLf & _
                                    " DSC_PRODUTO, " & vbCrLf & _
                                    " ISNULL(PER_DESC_1,0) AS PER_DESC_1, " & vbCrLf & _
                                    " ISNULL(PER_DESC_2,0) AS PER_DESC_2, " & vbCrLf & _
                                    " ISNULL(PER_DESC_3,0) AS PER_DESC_3, " & vbCrLf & _
                                    " ISNULL(VLR_DESC_1,0) AS VLR_DESC_1, " & vbCrLf & _
                                    " ISNULL(VLR_DESC_2,0) AS VLR_DESC_2, " & vbCrLf & _
                                    " ISNULL(VLR_DESC_3,0) AS VLR_DESC_3, " & vbCrLf & _
                                    " ISNULL(VLR_DESC_CAIXA,0) AS VLR_DESC_CAIXA, " & vbCrLf & _
                                    " ISNULL(VLR_DESC_TOTAL,0) AS VLR_DESC_TOTAL, " & vbCrLf & _
                                    " COD_VENDEDOR, " & vbCrLf & _
                                    " ISNULL(VLR_ITEM,0) AS VLR_ITEM, " & vbCrLf & _
                                    " ISNULL(VLR_LIQUIDO,0) AS VLR_LIQUIDO, " & vbCrLf & _
                                    " ISNULL(QTD_ESTOQUE,0) AS QTD_ESTOQUE, " & vbCrLf & _
                                    " ISNULL(QTD_ESTOQUE_ANTERIOR,0) AS QTD_ESTOQUE_ANTERIOR, " & vbCrLf & _
                                    " NRO_CRM, " & vbCrLf & _
                                    " COD_OCORRENCIA_ESTOQUE, " & vbCrLf & _
                                    " FLG_PREMIO, " & vbCrLf & _
                                    " STS_ITEM_MOVIMENTACAO, " & vbCrLf & _
                                    " ISNULL(DIA_DURACAO,0) AS DIA_DURACAO, " & vbCrLf & _
                                    " DTA_DURACAO, " & vbCrLf & _
                                    " IDE_MAQUINA, " & vbCrLf & _
                                    " ISNULL(VLR_PMU,0) AS VLR_PMU, " & vbCrLf & _
                                    " ISNULL(VLR_COMPRA,0) AS VLR_COMPRA, " & vbCrLf & _
                                    " ISNULL(QTD_EMBALAGEM,0) AS QTD_EMBALAGEM, " & vbCrLf & _
                                    " DSC_CLASSIFICACAO, " & vbCrLf & _
                                    " NRO_CFOP, " & vbCrLf & _
                                    " ISNULL(VLR_IPI,0) AS VLR_IPI, " & vbCrLf & _
                                    " COD_TRIBUTACAO, " & vbCrLf & _
                                    " COD_UNIDADE, " & vbCrLf & _
                                    " COD_SITUACAO, " & vbCrLf & _
                                    " ISNULL(PER_TRIBUTACAO,0) AS PER_TRIBUTACAO, " & vbCrLf & _
                                    " ISNULL(PER_SITUACAO,0) AS PER_SITUACAO, " & vbCrLf & _
                                    " ISNULL(VLR_ICMS,0) AS VLR_ICMS, " & vbCrLf & _
                                    " COD_MVA, " & vbCrLf & _
                                    " ISNULL(VLR_MVA,0) AS VLR_MVA, " & vbCrLf & _
                                    " NRO_CGCPF, " & vbCrLf & _
                                    " ISNULL(QTD_ATENDIDO,0) AS QTD_ATENDIDO, " & vbCrLf & _
                                    " ISNULL(QTD_PEDIDO,0) AS QTD_PEDIDO, " & vbCrLf & _
                                    " ISNULL(QTD_RECEBIDO,0) AS QTD_RECEBIDO, " & vbCrLf & _
                                    " COD_ORIGEM, " & vbCrLf & _
                                    " FLG_CGCPF, " & vbCrLf & _
                                    " DSC_OPERACAO, " & vbCrLf & _
                                    " COD_PIS, " & vbCrLf & _
                                    " FLG_PIS, " & vbCrLf & _
                                    " COD_COFINS, " & vbCrLf & _
                                    " FLG_COFINS, " & vbCrLf & _
                                    " FLG_OPERACAO, " & vbCrLf & _
                                    " ISNULL(VLR_BASE,0) AS VLR_BASE, " & vbCrLf & _
                                    " ISNULL(VLR_SUBSTITUICAO,0) AS VLR_SUBSTITUICAO, " & vbCrLf & _
                                    " FLG_PRIMEIRO, " & vbCrLf & _
                                    " FLG_CONTROLE, " & vbCrLf & _
                                    " NRO_LOTE, " & vbCrLf & _
                                    " DTA_ULT_ALTERACAO, " & vbCrLf & _
                                    " COD_ADMINISTRADOR, " & vbCrLf & _
                                    " FLG_KIT, " & vbCrLf & _
                                    " ISNULL(VLR_TROCA,0) AS VLR_TROCA, " & vbCrLf & _
                                    " CURVA_ABCQ, " & vbCrLf & _
                                    " CURVA_ABCV, " & vbCrLf & _
                                    " CURVA_RANKQ, " & vbCrLf & _
                                    " CURVA_RANKV, " & vbCrLf & _
                                    " FLG_TROCA, " & vbCrLf & _
                                    " ISNULL(VLR_DESPESAS,0) AS VLR_DESPESAS " & vbCrLf & _
                                    " FROM TB_ITENS_MOVIMENTACAO (NOLOCK) " & vbCrLf & _
                                    " WHERE " & vbCrLf & _
                                    " COD_LOJA = @CODLOJA AND " & vbCrLf & _
                                    " DTA_MOVIMENTACAO = @DTAMOVIMENTACAO AND " & vbCrLf & _
                                    " NRO_MOVIMENTACAO = @NROMOVIMENTACAO AND " & vbCrLf & _
                                    " FLG_MOVIMENTACAO = @FLGMOVIMENTACAO " & vbCrLf & _
                                    " ORDER BY IDE_SEQFIS " & vbCrLf

        ' There is no Try here; the text is constant, so building it does not depend on input.
        Return strItens

    End Function

    ''' <summary>
    ''' Returns a batch of three INSERTs, run in this order: the inventory header, a per-product
    ''' inventory snapshot, and matching movement rows. All three are tied together by sNroInv.
    ''' Unlike the other builders, it has no existence check, so executing it again with the same
    ''' number tries to insert every row again.
    ''' </summary>
    Public Shared Function InvMensal(ByVal sNroInv As String, ByVal sDtaInv As String, ByVal sCodLoja As String) As String
        Try
            ' The three inputs are escaped once here and then spliced raw into all three
            ' statements. Escaping them again would double the quotes twice: a'b becomes a''b
            ' after one pass and a''''b after two.
            sNroInv = EscapeLiteral(sNroInv)
            sDtaInv = EscapeLiteral(sDtaInv)
            sCodLoja = EscapeLiteral(sCodLoja)
            ' The header row gets fixed codes: 'F' for both status and type, a constant user code,
            ' zero stock and informed values, and the server's current time for DTA_ULT_ALTERACAO.
            Dim strInvMen As String = " INSERT INTO TB_INVENTARIO( " & vbCrLf & _
                                      "  NRO_INVENTARIO, " & vbCrLf & _
                                      "  STATUS_INVENTARIO, " & vbCrLf & _
                                      "  TIP_INVENTARIO, " & vbCrLf & _
                                      "  DTA_MOVIMENTACAO, " & vbCrLf & _
                                      "  COD_USUARIO, " & vbCrLf & _
                                      "  VLR_ESTOQUE, " & vbCrLf & _
                                      "  VLR_INFORMADO, " & vbCrLf & _
                                      "  COD_LOJA, " & vbCrLf & _
                                      "  DTA_ULT_ALTERACAO) " & vbCrLf & _
                                      "  VALUES ( " & vbCrLf & _
                                      "  '" & sNroInv & "' , " & vbCrLf & _
                                      "  'F', " & vbCrLf & _
                                      "  'F', " & vbCrLf & _
                                      "  '" & sDtaInv & "', " & vbCrLf & _
                                      "  'VALNEVIK', " & vbCrLf & _
                                      "  0, " & vbCrLf & _
                                      "  0, " & vbCrLf & _
                                      "  '" & sCodLoja & "', " & vbCrLf & _
                                      "  GETDATE()) " & vbCrLf
            ' One snapshot row is copied per product that has a stock row for the store. The join
            ' is LEFT OUTER, but the WHERE on E.COD_LOJA drops products without such a row,
            ' because NULL never equals the store code. Stock and minimum stock come from
            ' TB_PRODUTO_ESTOQUE. QTD_INFORMADO and NRO_SEQ start at 0, the status is 'A' and the
            ' page is 1.
            strInvMen = strInvMen + " INSERT INTO TB_INVENTARIO_PRODUTO( " & vbCrLf & _
                                  "  NRO_INVENTARIO, " & vbCrLf & _
                                  "  COD_LOJA, " & vbCrLf & _
                                  "  COD_PRODUTO, " & vbCrLf & _
                                  "  DSC_PRODUTO, " & vbCrLf & _
                                  "  QTD_ESTOQUE, " & vbCrLf & _
                                  "  QTD_INFORMADO, " & vbCrLf & _
                                  "  NRO_SEQ, " & vbCrLf & _
                                  "  STATUS_INVENTARIO_PRODUTO, " & vbCrLf & _
                                  "  QTA_ESTOQUE_MINIMO, " & vbCrLf & _
                                  "  NRO_PAGINA, " & vbCrLf & _
                                  "  DTA_ULT_ALTERACAO) " & vbCrLf & _
                                  "  ((SELECT  " & vbCrLf & _
                                  "  '" & sNroInv & "', " & vbCrLf & _
                                  "  E.COD_LOJA, " & vbCrLf & _
                                  "  B.COD_PRODUTO, " & vbCrLf & _
                                  "  B.DSC_PRODUTO, " & vbCrLf & _
                                  "  E.QTA_ESTOQUE, " & vbCrLf & _
                                  "  0, " & vbCrLf & _
                                  "  0, " & vbCrLf & _
                                  "  'A', " & vbCrLf & _
                                  "  E.QTA_ESTOQUE_MINIMO, " & vbCrLf & _
                                  "  1, " & vbCrLf & _
                                  "  GETDATE() " & vbCrLf & _
                                  "  FROM TB_PRODUTO_BASICO B (NOLOCK) " & vbCrLf & _
                                  "  LEFT OUTER JOIN TB_PRODUTO_ESTOQUE E (NOLOCK) ON " & vbCrLf & _
                                  "  E.COD_PRODUTO = B.COD_PRODUTO " & vbCrLf & _
                                  "  WHERE  " & vbCrLf & _
                                  "  E.COD_LOJA = '" & sCodLoja & "' " & vbCrLf & _
                                  "  )) " & vbCrLf

            ' Movement rows use FLG_MOVIMENTACAO 'I' and cover the same product set as the
            ' snapshot. The SELECT list must line up with the column list by position: after
            ' DSC_PRODUTO come eight zero discounts, and after VLR_COMPRA come ten NULLs. VLR_PMU
            ' is VALOR_PMU divided by QTA_EMBALAGEM, with a NULL or zero pack size replaced by 1.
            ' For example, 10 with pack 0 gives 10, and 10 with pack 4 gives 2.5. QTD_ESTOQUE and
            ' QTD_ESTOQUE_ANTERIOR both take the current stock. FLG_PRIMEIRO is 'S' when the store
            ' has no movement rows dated within sDtaInv between 00:00:00 and 23:59:59, and 'N'
            ' otherwise; that range works only if sDtaInv is date-only text. The count does not
            ' refer to B or E, so it gives the same flag on every row.
            strInvMen = strInvMen + " INSERT INTO TB_ITENS_MOVIMENTACAO (  " & vbCrLf & _
                                      "  NRO_MOVIMENTACAO,  " & vbCrLf & _
                                      "  COD_LOJA, " & vbCrLf & _
                                      "  COD_PRODUTO, " & vbCrLf & _
                                      "  FLG_MOVIMENTACAO, " & vbCrLf & _
                                      "  DTA_MOVIMENTACAO, " & vbCrLf & _
                                      "  IDE_SEQFIS, " & vbCrLf & _
                                      "  DSC_PRODUTO, " & vbCrLf & _
                                      "  PER_DESC_1, " & vbCrLf & _
                                      "  PER_DESC_2, " & vbCrLf & _
                                      "  PER_DESC_3, " & vbCrLf & _
                                      "  VLR_DESC_1, " & vbCrLf & _
                                      "  VLR_DESC_2, " & vbCrLf & _
                                      "  VLR_DESC_3, " & vbCrLf & _
                                      "  VLR_DESC_CAIXA, " & vbCrLf & _
                                      "  VLR_DESC_TOTAL, " & vbCrLf & _
                                      "  COD_VENDEDOR, " & vbCrLf & _
                                      "  VLR_ITEM, " & vbCrLf & _
                                      "  VLR_LIQUIDO, " & vbCrLf & _
                                      "  QTD_ESTOQUE, " & vbCrLf & _
                                      "  QTD_ESTOQUE_ANTERIOR, " & vbCrLf & _
                                      "  STS_ITEM_MOVIMENTACAO, " & vbCrLf & _
                                      "  DIA_DURACAO, " & vbCrLf & _
                                      "  VLR_PMU, " & vbCrLf & _
                                      "  VLR_COMPRA,  " & vbCrLf & _
                                      "  QTD_EMBALAGEM,  " & vbCrLf & _
                                      "  DSC_CLASSIFICACAO,  " & vbCrLf & _
                                      "  NRO_CFOP,  " & vbCrLf & _
                                      "  VLR_IPI,  " & vbCrLf & _
                                      "  COD_TRIBUTACAO, " & vbCrLf & _
                                      "  COD_UNIDADE, " & vbCrLf & _
                                      "  COD_SITUACAO, " & vbCrLf & _
                                      "  PER_TRIBUTACAO, " & vbCrLf & _
                                      "  PER_SITUACAO, " & vbCrLf & _
                                      "  COD_MVA, " & vbCrLf & _
                                      "  QTD_PEDIDO, " & vbCrLf & _
                                      "  COD_ORIGEM, " & vbCrLf & _
                                      "  DSC_OPERACAO, " & vbCrLf & _
                                      "  COD_PIS, " & vbCrLf & _
                                      "  COD_COFINS, " & vbCrLf & _
                                      "  FLG_PIS, " & vbCrLf & _
                                      "  FLG_COFINS, " & vbCrLf & _
                                      "  FLG_OPERACAO, " & vbCrLf & _
                                      "  VLR_BASE,  " & vbCrLf & _
                                      "  FLG_CONTROLE,  " & vbCrLf & _
                                      "  FLG_PRIMEIRO,  " & vbCrLf & _
                                      "  DTA_ULT_ALTERACAO, " & vbCrLf & _
                                      "  CURVA_ABCQ, " & vbCrLf & _
                                      "  CURVA_ABCV, " & vbCrLf & _
                                      "  CURVA_RANKQ, " & vbCrLf & _
                                      "  CURVA_RANKV) " & vbCrLf & _
                                      "  (( SELECT " & vbCrLf & _
                                      "  '" & sNroInv & "',  " & vbCrLf & _
                                      "  E.COD_LOJA, " & vbCrLf & _
                                      "  B.COD_PRODUTO, " & vbCrLf & _
                                      "  'I', " & vbCrLf & _
                                      "  '" & sDtaInv & "', " & vbCrLf & _
                                      "  0, " & vbCrLf & _
                                      "  B.DSC_PRODUTO, " & vbCrLf & _
                                      "  0, " & vbCrLf & _
                                      "  0, " & vbCrLf & _
                                      "  0, " & vbCrLf & _
                                      "  0, " & vbCrLf & _
                                      "  0, " & vbCrLf & _
                                      "  0, " & vbCrLf & _
                                      "  0, " & vbCrLf & _
                                      "  0, " & vbCrLf & _
                                      "  'XXXX', " & vbCrLf & _
                                      "  ISNULL(E.VALOR_VENDA,0), " & vbCrLf & _
                                      "  0, " & vbCrLf & _
                                      "  ISNULL(E.QTA_ESTOQUE,0), " & vbCrLf & _
                                      "  ISNULL(E.QTA_ESTOQUE,0), " & vbCrLf & _
                                      "  'Q', " & vbCrLf & _
                                      "  0, " & vbCrLf & _
                                      "  ISNULL(E.VALOR_PMU,0) / CASE WHEN ISNULL(QTA_EMBALAGEM,1) = 0 THEN 1 ELSE ISNULL(QTA_EMBALAGEM,1) END, " & vbCrLf & _
                                      "  ISNULL(E.VALOR_COMPRA,0), " & vbCrLf & _
                                      "  NULL, " & vbCrLf & _
                                      "  NULL, " & vbCrLf & _
                                      "  NULL, " & vbCrLf & _
                                      "  NULL, " & vbCrLf & _
                                      "  NULL, " & vbCrLf & _
                                      "  NULL, " & vbCrLf & _
                                      "  NULL, " & vbCrLf & _
                                      "  NULL, " & vbCrLf & _
                                      "  NULL, " & vbCrLf & _
                                      "  NULL, " & vbCrLf & _
                                      "  0, " & vbCrLf & _
                                      "  NULL, " & vbCrLf & _
                                      "  'INVENTARIO MENSAL', " & vbCrLf & _
                                      "  NULL, " & vbCrLf & _
                                      "  NULL, " & vbCrLf & _
                                      "  NULL, " & vbCrLf & _
                                      "  NULL, " & vbCrLf & _
                                      "  'E', " & vbCrLf & _
                                      "  0, " & vbCrLf & _
                                      "  NULL, " & vbCrLf & _
                                      "  (CASE WHEN (SELECT COUNT(*) FROM TB_ITENS_MOVIMENTACAO (NOLOCK) " & _
                                      " WHERE " & _
                                      " COD_LOJA = '" & sCodLoja & "' AND " & _
                                      " DTA_MOVIMENTACAO >= '" & sDtaInv & " 00:00:00' AND " & _
                                      " DTA_MOVIMENTACAO <= '" & sDtaInv & " 23:59:59') = 0 THEN 'S' ELSE 'N' END), " & vbCrLf & _
                                      "  GETDATE(), " & vbCrLf & _
                                      "  E.CURVA_ABCQ, " & vbCrLf & _
                                      "  E.CURVA_ABCV, " & vbCrLf & _
                                      "  E.CURVA_RANKQ, " & vbCrLf & _
                                      "  E.CURVA_RANKV " & vbCrLf & _
                                      "  FROM TB_PRODUTO_BASICO B (NOLOCK) " & vbCrLf & _
                                      "  LEFT OUTER JOIN TB_PRODUTO_ESTOQUE E (NOLOCK) ON " & vbCrLf & _
                                      "  E.COD_PRODUTO = B.COD_PRODUTO " & vbCrLf & _
                                      "  WHERE  " & vbCrLf & _
                                      "  E.COD_LOJA = '" & sCodLoja & "' )) " & vbCrLf

            ' The batch holds the header insert followed by the two INSERT...SELECT statements;
            ' this method does not execute it.
            Return strInvMen
        Catch ex As Exception
            ' Any failure while building yields an empty string instead of a partial batch.
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Prepares text for placement inside a single-quoted T-SQL literal; the callers add the
    ''' surrounding quotes themselves.
    ''' </summary>
    Private Shared Function EscapeLiteral(ByVal sValor As String) As String
        ' Nothing becomes an empty string, so callers can pass fields they never normalized and
        ' still get '' in the SQL.
        If sValor Is Nothing Then Return String.Empty
        ' Each single quote is doubled, so ab'c becomes ab''c, which the server reads back as ab'c
        ' inside the quotes. No other character is changed.
        Return sValor.Replace("'", "''")
    End Function

End Class
