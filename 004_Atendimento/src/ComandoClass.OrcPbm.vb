' Builds T-SQL command text for sales, cash-register and budget data. It covers updates to budget
' and budget-item PBM fields, an upsert of bank/card records, inserts of financial titles, and
' queries over one register's day of sales payments, cash movements, card names and payment
' methods. Every builder only returns a string, and running it is left to the caller. Except for
' InsertUpdateBanco, which relies on named parameters, values are embedded as literals through
' SqlTexto, which doubles apostrophes, or SqlListaTexto, which turns a comma list into quoted
' items. Vendas and MovCaixa apply the same store, date and register filters, and both look up
' titles shaped like the rows InserirTitulo inserts.
Imports System.Data.SqlClient

Imports Auxiliares
Imports Conexao.ConexaoClass
Imports Almevik.ClassEstrutura
Imports Almevik.ClassEstrutura.ClassTecnico

Partial Public Class ComandoClass

    ''' <summary>
    ''' Doubles every apostrophe so the value can sit inside a single-quoted SQL literal; for
    ''' example, O'Neil becomes O''Neil. Nothing comes back as Nothing, and VB string concatenation
    ''' treats it as empty, so callers that wrap the result in quotes emit ''.
    ''' </summary>
    Private Shared Function SqlTexto(ByVal sValor As String) As String
        If sValor Is Nothing Then Return sValor
        Return sValor.Replace("'", "''")
    End Function

    ''' <summary>
    ''' Parses a comma-separated list and returns it as quoted SQL literals for an IN clause. Items
    ''' may be bare or in single quotes, with '' standing for an embedded apostrophe; bare items run
    ''' to the next comma and are trimmed. Each item is escaped again on output, so Q, 'D' becomes
    ''' 'Q','D' and 'O''B' stays 'O''B'. The input must not be Nothing, because Length is read
    ''' first. The callers reach it only after comparing with String.Empty, which in VB also screens
    ''' out Nothing.
    ''' </summary>
    Private Shared Function SqlListaTexto(ByVal sLista As String) As String
        Dim lItens As New System.Collections.Generic.List(Of String)
        Dim i As Integer = 0
        While i < sLista.Length
            Dim c As Char = sLista(i)
            ' Separators and whitespace between items are skipped, so leading, trailing or
            ' repeated commas produce no empty items.
            If Char.IsWhiteSpace(c) OrElse c = ","c Then
                i += 1
            ElseIf c = "'"c Then
                Dim sb As New System.Text.StringBuilder()
                i += 1
                While i < sLista.Length
                    If sLista(i) = "'"c Then
                        ' Two apostrophes inside a quoted item stand for one literal apostrophe,
                        ' and both are consumed.
                        If i + 1 < sLista.Length AndAlso sLista(i + 1) = "'"c Then
                            sb.Append("'"c)
                            i += 2
                        Else
                            ' A lone apostrophe closes the item, while an unclosed quote takes the
                            ' rest of the text. Any text right after the closing quote and before
                            ' a comma is read as a separate bare item.
                            i += 1
                            Exit While
                        End If
                    Else
                        sb.Append(sLista(i))
                        i += 1
                    End If
                End While
                lItens.Add(sb.ToString())
            Else
                ' A bare item ends at the next comma or at the end of the text. The index is left
                ' on that comma so the next pass skips it.
                Dim iFim As Integer = sLista.IndexOf(","c, i)
                If iFim < 0 Then iFim = sLista.Length
                lItens.Add(sLista.Substring(i, iFim - i).Trim())
                i = iFim
            End If
        End While
        ' An input holding only commas or whitespace yields NULL, so IN (NULL) matches no row
        ' instead of producing an empty, invalid IN ().
        If lItens.Count = 0 Then Return "NULL"
        Return String.Join(",", lItens.ConvertAll(Function(s) "'" & SqlTexto(s) & "'"))
    End Function

    Public Shared Function InsertUpdateBanco() As String
        Try
            InsertUpdateBanco = " IF EXISTS(SELECT COD_BANCO FROM TB_BANCO " & vbNewLine &
                                 " WHERE " & vbNewLine &
                                 " COD_BANCO=@CODBANCO AND " & vbNewLine &
                                 " FLG_TIPO=@FLGTIPO) " & vbNewLine &
                                 " BEGIN" & vbNewLine &
                                 "   UPDATE TB_BANCO SET " & vbNewLine &
                                 " DTA_ULT_ALTERACAO = GETDATE(), " & vbNewLine &
                                 " STS_BANCO='A' " & vbNewLine &
                                 " WHERE " & vbNewLine &
                                 " COD_BANCO=@CODBANCO AND " &
                                 " FLG_TIPO=@FLGTIPO" & vbNewLine &
                                 " END" & vbNewLine &
                                 " ELSE" & vbNewLine &
                                 " BEGIN" & vbNewLine &
                                 "   INSERT INTO TB_BANCO " & vbNewLine &
                                 "   (COD_BANCO, " & vbNewLine &
                                 "    DSC_BANCO," & vbNewLine &
                                 "    NRO_DIAPRC," & vbNewLine &
                                 "    IDE_TRANSACAO, " & vbNewLine &
                                 "    NRO_CGCPF," & vbNewLine &
                                 "    NRO_DIAS," & vbNewLine &
                                 "    FLG_TIPO," & vbNewLine &
                                 "    STS_BANCO, " & vbNewLine &
                                 "    DTA_ULT_ALTERACAO)" & vbNewLine &
                                 "   VALUES" & vbNewLine &
                                 "   (@CODBANCO, " & vbNewLine &
                                 "    @DSCBANCO," & vbNewLine &
                                 "    @NRODIAPRC," & vbNewLine &
                                 "    @IDETRANSACAO, " & vbNewLine &
                                 "    @NROCGCPF," & vbNewLine &
                                 "    @NRODIAS," & vbNewLine &
                                 "    @FLGTIPO," & vbNewLine &
                                 "    @STSBANCO, " & vbNewLine &
                                 "    GETDATE())" & vbNewLine &
                                 " END" & vbNewLine
        Catch ex As Exception
            ' Failure is reported as an empty string rather than as an exception.
            InsertUpdateBanco = String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Returns an UPDATE that writes the PBM fields of one TB_ITENS_ORCAMENTO row, located by
    ''' store, product, budget number, budget date and IDE_SEQFIS. Text arguments are rewritten in
    ''' place into SQL literals before the statement is assembled. Any exception is rethrown with
    ''' its message appended to a fixed prefix.
    ''' </summary>
    Public Shared Function UpdateItemPbm(iIDE_SEQFIS As Integer, sNRO_ORCAMENTO As String, ByVal sCOD_LOJA As String,
                                        sDSC_OPERADORA As String, sNRO_CARTAO As String, sNRO_NSU As String,
                                        sSTS_PBM As String, sDTA_TRANSACAO As String, sNRO_AUTORIZACAO As String,
                                        sCOD_PRODUTO As String, sDTA_ORCAMENTO As String) As String
        Try

            ' Each text argument becomes NULL when Nothing or empty, and otherwise an escaped
            ' quoted literal, so 123 becomes '123'. In the SET list this clears the column. In the
            ' WHERE clause a comparison with NULL is never true, so a missing key makes the
            ' statement update no rows.
            If sNRO_ORCAMENTO Is Nothing OrElse sNRO_ORCAMENTO = String.Empty Then
                sNRO_ORCAMENTO = "NULL"
            Else : sNRO_ORCAMENTO = "'" & SqlTexto(sNRO_ORCAMENTO) & "'"
            End If

            If sDTA_ORCAMENTO Is Nothing OrElse sDTA_ORCAMENTO = String.Empty Then
                sDTA_ORCAMENTO = "NULL"
            Else : sDTA_ORCAMENTO = "'" & SqlTexto(sDTA_ORCAMENTO) & "'"
            End If

            If sCOD_PRODUTO Is Nothing OrElse sCOD_PRODUTO = String.Empty Then
                sCOD_PRODUTO = "NULL"
            Else : sCOD_PRODUTO = "'" & SqlTexto(sCOD_PRODUTO) & "'"
            End If

            If sCOD_LOJA Is Nothing OrElse sCOD_LOJA = String.Empty Then
                sCOD_LOJA = "NULL"
            Else : sCOD_LOJA = "'" & SqlTexto(sCOD_LOJA) & "'"
            End If

            If sDSC_OPERADORA Is Nothing OrElse sDSC_OPERADORA = String.Empty Then
                sDSC_OPERADORA = "NULL"
            Else : sDSC_OPERADORA = "'" & SqlTexto(sDSC_OPERADORA) & "'"
            End If

            If sNRO_CARTAO Is Nothing OrElse sNRO_CARTAO = String.Empty Then
                sNRO_CARTAO = "NULL"
            Else : sNRO_CARTAO = "'" & SqlTexto(sNRO_CARTAO) & "'"
            End If

            If sNRO_NSU Is Nothing OrElse sNRO_NSU = String.Empty Then
                sNRO_NSU = "NULL"
            Else : sNRO_NSU = "'" & SqlTexto(sNRO_NSU) & "'"
            End If

            If sSTS_PBM Is Nothing OrElse sSTS_PBM = String.Empty Then
                sSTS_PBM = "NULL"
            Else : sSTS_PBM = "'" & SqlTexto(sSTS_PBM) & "'"
            End If

            If sDTA_TRANSACAO Is Nothing OrElse sDTA_TRANSACAO = String.Empty Then
                sDTA_TRANSACAO = "NULL"
            Else : sDTA_TRANSACAO = "'" & SqlTexto(sDTA_TRANSACAO) & "'"
            End If

            If sNRO_AUTORIZACAO Is Nothing OrElse sNRO_AUTORIZACAO = String.Empty Then
                sNRO_AUTORIZACAO = "NULL"
            Else : sNRO_AUTORIZACAO = "'" & SqlTexto(sNRO_AUTORIZACAO) & "'"
            End If

            ' IDE_SEQFIS is an Integer and is concatenated unquoted through its default string
            ' conversion.
            UpdateItemPbm = " UPDATE TB_ITENS_ORCAMENTO SET " & vbNewLine _
                           & " DSC_OPERADORA = " & sDSC_OPERADORA & ", " & vbNewLine _
                           & " NRO_CARTAO = " & sNRO_CARTAO & ", " & vbNewLine _
                           & " STS_PBM = " & sSTS_PBM & ", " & vbNewLine _
                           & " DTA_TRANSACAO = " & sDTA_TRANSACAO & ", " & vbNewLine _
                           & " NRO_NSU = " & sNRO_NSU & ", " & vbNewLine _
                           & " NRO_AUTORIZACAO = " & sNRO_AUTORIZACAO & "" & vbNewLine _
                           & " WHERE " & vbNewLine _
                           & " COD_LOJA=" & sCOD_LOJA & " AND " & vbNewLine _
                           & " COD_PRODUTO=" & sCOD_PRODUTO & " AND " & vbNewLine _
                           & " NRO_ORCAMENTO=" & sNRO_ORCAMENTO & " AND " & vbNewLine _
                           & " DTA_ORCAMENTO=" & sDTA_ORCAMENTO & " AND " & vbNewLine _
                           & " IDE_SEQFIS=" & iIDE_SEQFIS & "" & vbNewLine

        Catch ex As Exception
            Throw New Exception("Erro UpdateItemPbm" & vbNewLine & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Builds an UPDATE of TB_ORCAMENTO_PBM from a structure, keyed by COD_LOJA, DTA_ORCAMENTO and
    ''' NRO_ORCAMENTO, with values quoted through Publicas.objSTR.QuotedStr. A text field goes into
    ''' the SET list only when it is not Nothing, so an empty string is still written while Nothing
    ''' leaves the column untouched. When any key is Nothing or empty, no statement is built and an
    ''' empty string is returned.
    ''' </summary>
    Public Shared Function UpdateOrcPbm(strOrcPbm As TB_ORCAMENTO_PBM) As String
        Dim sSet As String = ""
        Dim sWhere As String = ""
        Dim sBuild As String = ""

        Try
            ' And evaluates all three tests, and String.IsNullOrEmpty accepts Nothing, so none of
            ' them throws on a missing key.
            If Not String.IsNullOrEmpty(strOrcPbm.sCOD_LOJA) And Not String.IsNullOrEmpty(strOrcPbm.sDTA_ORCAMENTO) And Not String.IsNullOrEmpty(strOrcPbm.sNRO_ORCAMENTO) Then
                ' IIf puts a comma before every assignment except the first, so COD_PBM and
                ' NRO_CARTAO give COD_PBM = ..., NRO_CARTAO = ...
                If strOrcPbm.sCOD_PBM IsNot Nothing Then sSet &= IIf(sSet <> "", ", ", "") & "COD_PBM = " & Publicas.objSTR.QuotedStr(strOrcPbm.sCOD_PBM, True)
                If strOrcPbm.sNRO_AUTORIZACAO IsNot Nothing Then sSet &= IIf(sSet <> "", ", ", "") & "NRO_AUTORIZACAO = " & Publicas.objSTR.QuotedStr(strOrcPbm.sNRO_AUTORIZACAO, True)
                If strOrcPbm.sNRO_CARTAO IsNot Nothing Then sSet &= IIf(sSet <> "", ", ", "") & "NRO_CARTAO = " & Publicas.objSTR.QuotedStr(strOrcPbm.sNRO_CARTAO, True)
                If strOrcPbm.sFLG_FIDELIDADE IsNot Nothing Then sSet &= IIf(sSet <> "", ", ", "") & "FLG_FIDELIDADE = " & Publicas.objSTR.QuotedStr(strOrcPbm.sFLG_FIDELIDADE, True)
                If strOrcPbm.sFLG_PROGRAMA IsNot Nothing Then sSet &= IIf(sSet <> "", ", ", "") & "FLG_PROGRAMA = " & Publicas.objSTR.QuotedStr(strOrcPbm.sFLG_PROGRAMA, True)
                If strOrcPbm.sFLG_SENHA IsNot Nothing Then sSet &= IIf(sSet <> "", ", ", "") & "FLG_SENHA = " & Publicas.objSTR.QuotedStr(strOrcPbm.sFLG_SENHA, True)
                If strOrcPbm.sCOD_CONVENIO IsNot Nothing Then sSet &= IIf(sSet <> "", ", ", "") & "COD_CONVENIO = " & Publicas.objSTR.QuotedStr(strOrcPbm.sCOD_CONVENIO, True)
                ' QTD_PONTOS is appended unconditionally, so once the keys are present the SET
                ' list is never empty and a statement is always returned. CStr formats the number
                ' with the current culture, so its decimal separator depends on the machine
                ' settings.
                sSet &= IIf(sSet <> "", ", ", "") & "QTD_PONTOS = " & Publicas.objSTR.QuotedStr(CStr(strOrcPbm.dQTD_PONTOS), True)

                If sSet <> "" Then
                    sBuild = " UPDATE TB_ORCAMENTO_PBM SET " & sSet & "  WHERE " & vbNewLine
                    sBuild &= " COD_LOJA = " & Publicas.objSTR.QuotedStr(strOrcPbm.sCOD_LOJA, True) & " AND " & vbNewLine
                    sBuild &= " DTA_ORCAMENTO = " & Publicas.objSTR.QuotedStr(strOrcPbm.sDTA_ORCAMENTO, True) & " AND " & vbNewLine
                    sBuild &= " NRO_ORCAMENTO = " & Publicas.objSTR.QuotedStr(strOrcPbm.sNRO_ORCAMENTO, True) & "" & vbNewLine
                    Return sBuild
                End If
            End If
        Catch ex As System.Exception
            ' The original message is kept under a prefix that names this method.
            Throw New System.Exception("Erro ComandoClass.UpdateOrcPbm (01): " & vbNewLine & ex.Message)
        End Try

        Return sBuild

    End Function

    ''' <summary>
    ''' Returns an UPDATE that stores receipt text in DSC_COMPROVANTE of the TB_ORCAMENTOS row
    ''' matched by store, budget number and budget date. Keys follow the same NULL-or-quoted rule as
    ''' the other builders, so a missing key matches no row. This overload is the one selected by
    ''' four string arguments.
    ''' </summary>
    Public Shared Function UpdateOrcPbm(sNRO_ORCAMENTO As String, ByVal sCOD_LOJA As String, sDSC_COMPROVANTE As String, sDTA_ORCAMENTO As String) As String
        Try

            If sNRO_ORCAMENTO Is Nothing OrElse sNRO_ORCAMENTO = String.Empty Then
                sNRO_ORCAMENTO = "NULL"
            Else : sNRO_ORCAMENTO = "'" & SqlTexto(sNRO_ORCAMENTO) & "'"
            End If

            If sDTA_ORCAMENTO Is Nothing OrElse sDTA_ORCAMENTO = String.Empty Then
                sDTA_ORCAMENTO = "NULL"
            Else : sDTA_ORCAMENTO = "'" & SqlTexto(sDTA_ORCAMENTO) & "'"
            End If

            If sCOD_LOJA Is Nothing OrElse sCOD_LOJA = String.Empty Then
                sCOD_LOJA = "NULL"
            Else : sCOD_LOJA = "'" & SqlTexto(sCOD_LOJA) & "'"
            End If

            ' Unlike the other values, apostrophes in the receipt text are removed instead of
            ' doubled, so D'AVILA is stored as DAVILA.
            If sDSC_COMPROVANTE Is Nothing OrElse sDSC_COMPROVANTE = String.Empty Then
                sDSC_COMPROVANTE = ""
            Else : sDSC_COMPROVANTE = "'" & sDSC_COMPROVANTE.Replace("'", "") & "'"
            End If

            ' CONVERT(TEXT, ...) turns the quoted literal into the TEXT type before it is
            ' assigned.
            UpdateOrcPbm = " UPDATE TB_ORCAMENTOS SET " & vbNewLine _
                           & " DSC_COMPROVANTE = CONVERT(TEXT," & sDSC_COMPROVANTE & ") " & vbNewLine _
                           & " WHERE " & vbNewLine _
                           & " COD_LOJA=" & sCOD_LOJA & " AND " & vbNewLine _
                           & " NRO_ORCAMENTO=" & sNRO_ORCAMENTO & " AND " & vbNewLine _
                           & " DTA_ORCAMENTO=" & sDTA_ORCAMENTO & "" & vbNewLine

        Catch ex As Exception
            Throw New Exception("Erro UpdateOrcPbm" & vbNewLine & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Returns an UPDATE that sets DSC_OBSERVACAO, COD_PBM and NRO_AUTORIZACAO on the TB_ORCAMENTOS
    ''' row matched by store, budget number and budget date; this is the six-argument overload. Keys
    ''' become NULL or escaped literals as elsewhere. The three written values are escaped and
    ''' quoted with SqlTexto when present, and the observation text is passed through CONVERT(TEXT,
    ''' ...).
    ''' </summary>
    Public Shared Function UpdateOrcPbm(sNRO_ORCAMENTO As String, ByVal sCOD_LOJA As String, sCOD_PBM As String,
                                        sDSC_OBSERVACAO As String, sNRO_AUTORIZACAO As String, sDTA_ORCAMENTO As String) As String
        Try

            If sNRO_ORCAMENTO Is Nothing OrElse sNRO_ORCAMENTO = String.Empty Then
                sNRO_ORCAMENTO = "NULL"
            Else : sNRO_ORCAMENTO = "'" & SqlTexto(sNRO_ORCAMENTO) & "'"
            End If

            If sDTA_ORCAMENTO Is Nothing OrElse sDTA_ORCAMENTO = String.Empty Then
                sDTA_ORCAMENTO = "NULL"
            Else : sDTA_ORCAMENTO = "'" & SqlTexto(sDTA_ORCAMENTO) & "'"
            End If

            If sCOD_LOJA Is Nothing OrElse sCOD_LOJA = String.Empty Then
                sCOD_LOJA = "NULL"
            Else : sCOD_LOJA = "'" & SqlTexto(sCOD_LOJA) & "'"
            End If

            If sDSC_OBSERVACAO Is Nothing OrElse sDSC_OBSERVACAO = String.Empty Then
                sDSC_OBSERVACAO = ""
            Else : sDSC_OBSERVACAO = "'" & SqlTexto(sDSC_OBSERVACAO) & "'"
            End If

            If sCOD_PBM Is Nothing OrElse sCOD_PBM = String.Empty Then
                sCOD_PBM = ""
            Else : sCOD_PBM = "'" & SqlTexto(sCOD_PBM) & "'"
            End If

            If sNRO_AUTORIZACAO Is Nothing OrElse sNRO_AUTORIZACAO = String.Empty Then
                sNRO_AUTORIZACAO = ""
            Else : sNRO_AUTORIZACAO = "'" & SqlTexto(sNRO_AUTORIZACAO) & "'"
            End If


            UpdateOrcPbm = " UPDATE TB_ORCAMENTOS SET " & vbNewLine _
                           & " DSC_OBSERVACAO = CONVERT(TEXT," & sDSC_OBSERVACAO & "), " & vbNewLine _
                           & " COD_PBM = " & sCOD_PBM & ", " & vbNewLine _
                           & " NRO_AUTORIZACAO = " & sNRO_AUTORIZACAO & "" & vbNewLine _
                           & " WHERE " & vbNewLine _
                           & " COD_LOJA=" & sCOD_LOJA & " AND " & vbNewLine _
                           & " NRO_ORCAMENTO=" & sNRO_ORCAMENTO & " AND " & vbNewLine _
                           & " DTA_ORCAMENTO=" & sDTA_ORCAMENTO & "" & vbNewLine

        Catch ex As Exception
            Throw New Exception("Erro UpdateOrcPbm" & vbNewLine & ex.Message)
        End Try

    End Function

    ''' <summary>
    ''' Returns an INSERT for one TB_TITULO_FINANCEIRO row, and every text argument is escaped and
    ''' quoted, so Nothing becomes ''. The other columns get fixed values: empty COD_RELACIONADO,
    ''' status 'A', observation 'F6 ACERTO CHECKOUT', COD_ESTADO_TITULO 'T', FLG_DATA_FIXA 'N', and
    ''' emission date from GETDATE(). Installment count and current installment are both 1, the
    ''' period is 0 and IDE_SEQFIS is 1. No exception handling is done here, so errors reach the
    ''' caller.
    ''' </summary>
    Public Shared Function InserirTitulo(sNro_Titulo_Financeiro As String,
                                         sFLG_TITULO_FINANCEIRO As String,
                                         sCod_Loja As String,
                                         sDta_Titulo_Financeiro As String,
                                         sDta_Vencimento As String,
                                         sCod_Caixa As String,
                                         dVlr_Titulo As Decimal,
                                         sCod_Banco As String,
                                         sFLG_CTA As String,
                                         sNro_Pagamento As String,
                                         sDta_Hra_Movimentacao As String,
                                         sNro_Documento As String,
                                         sDsc_Cartao As String) As String

        ' The value is embedded as a numeric literal. ToString uses the current culture, and
        ' replacing the comma with a dot turns 150,75 into 150.75, which SQL Server reads as a
        ' decimal.
        Dim ssql As String

        ' Values follow the column list by position, so FLG_CTA always receives 'R' and the
        ' sFLG_CTA argument lands in FLG_SERVICO. Vendas and MovCaixa look up titles with
        ' FLG_SERVICO='CA' and FLG_CTA='R'. A title written here is therefore found there only
        ' when sFLG_CTA is CA and its value, movement time, payment number, store and register all
        ' match.
        ssql = " INSERT INTO TB_TITULO_FINANCEIRO ( " & vbNewLine _
             & " NRO_TITULO_FINANCEIRO," & vbNewLine _
             & " FLG_TITULO_FINANCEIRO, " & vbNewLine _
             & " COD_RELACIONADO," & vbNewLine _
             & " COD_LOJA," & vbNewLine _
             & " DTA_TITULO_FINANCEIRO," & vbNewLine _
             & " DTA_VENCIMENTO," & vbNewLine _
             & " STS_TITULO_FINANCEIRO," & vbNewLine _
             & " COD_CAIXA," & vbNewLine _
             & " DSC_OBSERVACAO," & vbNewLine _
             & " VLR_TITULO," & vbNewLine _
             & " COD_ESTADO_TITULO," & vbNewLine _
             & " FLG_DATA_FIXA," & vbNewLine _
             & " DTA_EMISSAO," & vbNewLine _
             & " COD_BANCO," & vbNewLine _
             & " NRO_PARCELA," & vbNewLine _
             & " NRO_PARCELA_ATUAL," & vbNewLine _
             & " NRO_PERIODO," & vbNewLine _
             & " FLG_CTA," & vbNewLine _
             & " FLG_SERVICO," & vbNewLine _
             & " NRO_PAGAMENTO," & vbNewLine _
             & " DTA_HRA_MOVIMENTACAO," & vbNewLine _
             & " IDE_SEQFIS, " & vbNewLine _
             & " NRO_DOCUMENTO," & vbNewLine _
             & " DSC_CARTAO)" & vbNewLine _
             & " VALUES(" & vbNewLine _
             & "'" & SqlTexto(sNro_Titulo_Financeiro) & "'," & vbNewLine _
             & "'" & SqlTexto(sFLG_TITULO_FINANCEIRO) & "', " & vbNewLine _
             & "''," & vbNewLine _
             & "'" & SqlTexto(sCod_Loja) & "'," & vbNewLine _
             & "'" & SqlTexto(sDta_Titulo_Financeiro) & "'," & vbNewLine _
             & "'" & SqlTexto(sDta_Vencimento) & "'," & vbNewLine _
             & "'A'," & vbNewLine _
             & "'" & SqlTexto(sCod_Caixa) & "'," & vbNewLine _
             & "'F6 ACERTO CHECKOUT'," & vbNewLine _
             & "" & dVlr_Titulo.ToString.Replace(",", ".") & "," & vbNewLine _
             & "'T'," & vbNewLine _
             & "'N'," & vbNewLine _
             & "GETDATE()," & vbNewLine _
             & "'" & SqlTexto(sCod_Banco) & "'," & vbNewLine _
             & "1," & vbNewLine _
             & "1," & vbNewLine _
             & "0," & vbNewLine _
             & "'R'," & vbNewLine _
             & "'" & SqlTexto(sFLG_CTA) & "'," & vbNewLine _
             & "'" & SqlTexto(sNro_Pagamento) & "'," & vbNewLine _
             & "'" & SqlTexto(sDta_Hra_Movimentacao) & "'," & vbNewLine _
             & "1," & vbNewLine _
             & "'" & SqlTexto(sNro_Documento) & "'," & vbNewLine _
             & "'" & SqlTexto(sDsc_Cartao) & "')" & vbNewLine

        InserirTitulo = ssql

    End Function

    ' Filtro para consultar no histórico de vendas, relacionados a movimentações de caixa referentes a vendas com meios de pagamentos.
    ' Esse filtro é utilizado para a tela "Caixa - Fechamento" e no "Histórico de Vendas"
    ' 29/10/2018

    Public Shared Function Vendas(ByVal sCaixa As String, sLoja As String, sData As String, sMeioPgt As String, bOnlyNro As Boolean, sNroMov As String, sOperacao As String) As String
        ' Builds a SELECT over TB_PAGAMENTOS joined to TB_VENDAS for one store, register and
        ' calendar day, from 00:00:00 to 23:59:59 on sData. sData must be date text that SQL
        ' Server can parse with a time appended. sOperacao and sMeioPgt narrow the payment status
        ' and method, falling back to fixed lists when empty, and sNroMov picks a single payment.
        ' Any exception yields an empty string, so callers must test for it.
        Try

            Vendas = "  SELECT DISTINCT" & vbNewLine _
                   & "     P.NRO_PAGAMENTO AS NRO_MOVCAIXA " & vbNewLine
            ' With bOnlyNro the query returns only distinct payment numbers and skips the method,
            ' title and bank joins. Otherwise it returns the same twelve column names as MovCaixa,
            ' showing status D as Saída and every other status as Entrada. Bank data comes from a
            ' matching financial title when one exists.
            If bOnlyNro = False Then
                Vendas = Vendas _
                     & "     ,P.STS_PAGAMENTO AS TIPO_MOVCAIXA , " & vbNewLine _
                     & "     'Venda' AS DSC_TIPO," & vbNewLine _
                     & "     '' AS DSC_MOVCAIXA," & vbNewLine _
                     & "     P.COD_MEIO_PAGAMENTO," & vbNewLine _
                     & "     DSC_MEIO_PAGTO," & vbNewLine _
                     & "    CONVERT(DECIMAL(10, " & Almevik.ProPublicas.iCasasVlr & ")," & vbNewLine _
                     & "       ISNULL(P.VLR_PAGAMENTO,0)) AS VLR_MOVCAIXA,  " & vbNewLine _
                     & "     DTA_HRA_VENDA, " & vbNewLine _
                     & "     CASE " & vbNewLine _
                     & "        WHEN STS_PAGAMENTO='D' THEN 'Saída'" & vbNewLine _
                     & "        ELSE 'Entrada'" & vbNewLine _
                     & "     END AS DSC_OPERACAO, P.IDE_SEQFIS, " & vbNewLine _
                     & "     TF.COD_BANCO," & vbNewLine _
                     & "     B.DSC_BANCO " & vbNewLine _
                     & "  FROM TB_PAGAMENTOS P" & vbNewLine _
                     & "  LEFT OUTER JOIN TB_MEIOS_PAGTO" & vbNewLine _
                     & "     ON TB_MEIOS_PAGTO.COD_MEIO_PAGTO = P.COD_MEIO_PAGAMENTO" & vbNewLine _
                     & "  LEFT OUTER JOIN TB_TITULO_FINANCEIRO TF" & vbNewLine _
                     & "     ON TF.DTA_HRA_MOVIMENTACAO =P.DTA_HRA_MOVIMENTACAO" & vbNewLine _
                     & "     AND TF.NRO_PAGAMENTO= P.NRO_PAGAMENTO" & vbNewLine _
                     & "     AND TF.COD_LOJA =  P.COD_LOJA " & vbNewLine _
                     & "     AND TF.FLG_SERVICO='CA'" & vbNewLine _
                     & "     AND TF.FLG_CTA='R'" & vbNewLine _
                     & "     AND TF.COD_CAIXA= '" & SqlTexto(sCaixa) & "' " & vbNewLine _
                     & "     AND TF.VLR_TITULO  = P.VLR_PAGAMENTO" & vbNewLine _
                     & "     AND STS_TITULO_FINANCEIRO<>'X'" & vbNewLine _
                     & "  LEFT OUTER JOIN TB_BANCO B" & vbNewLine _
                     & "     ON B.COD_BANCO  = TF.COD_BANCO" & vbNewLine _
                     & "     AND B.FLG_TIPO='A'" & vbNewLine
            Else
                Vendas = Vendas _
                    & "  FROM TB_PAGAMENTOS P" & vbNewLine
            End If

            ' Although written as a LEFT OUTER JOIN, the WHERE conditions on V columns discard
            ' payments with no matching sale, so it behaves as an inner join.
            Vendas = Vendas _
                    & "  LEFT OUTER JOIN TB_VENDAS V" & vbNewLine _
                   & "     ON V.COD_LOJA = P.COD_LOJA AND" & vbNewLine _
                   & "     V.DTA_HRA_VENDA = P.DTA_HRA_MOVIMENTACAO AND" & vbNewLine _
                   & "     V.NRO_VENDA = P.NRO_PAGAMENTO" & vbNewLine _
                   & "  WHERE" & vbNewLine _
                   & "     V.COD_LOJA='" & SqlTexto(sLoja) & "' AND" & vbNewLine _
                   & "     V.DTA_HRA_VENDA >='" & SqlTexto(sData) & " 00:00:00' AND" & vbNewLine _
                   & "     V.DTA_HRA_VENDA <='" & SqlTexto(sData) & " 23:59:59' AND" & vbNewLine _
                   & "     V.COD_CAIXA ='" & SqlTexto(sCaixa) & "' " & vbNewLine

            ' A non-empty sOperacao is parsed by SqlListaTexto, so Q,D gives IN ('Q','D'). An
            ' empty or Nothing value keeps the default statuses Q and D.
            If sOperacao <> String.Empty Then
                Vendas = Vendas & "  AND    P.STS_PAGAMENTO IN (" & SqlListaTexto(sOperacao) & ")" & vbNewLine
            Else
                Vendas = Vendas & "  AND    P.STS_PAGAMENTO IN ('Q','D')" & vbNewLine
            End If

            ' This branch ends without a line break. The fragments that follow begin with spaces,
            ' which keeps the SQL tokens apart, and any new fragment added here must do the same.
            ' Without sMeioPgt the methods default to 1, 2, 3, 5 and 12.
            If sMeioPgt <> String.Empty Then
                Vendas = Vendas _
                     & "     AND COD_MEIO_PAGAMENTO ='" & SqlTexto(sMeioPgt) & "'"
            Else
                Vendas = Vendas & "  AND   P.COD_MEIO_PAGAMENTO IN ('1','2','3','5','12') " & vbNewLine
            End If

            If sNroMov <> String.Empty Then
                Vendas = Vendas & "     AND NRO_PAGAMENTO ='" & SqlTexto(sNroMov) & "'" & vbNewLine
            End If

            ' ORDER BY is left out in number-only mode because, with SELECT DISTINCT, SQL Server
            ' requires ordered columns to appear in the select list. DTA_HRA_VENDA is selected
            ' only in the full mode.
            If bOnlyNro = False Then
                Vendas = Vendas & "  ORDER BY V.DTA_HRA_VENDA  "
            End If

        Catch
            Vendas = String.Empty
        End Try

    End Function

    ''' <summary>
    ''' Builds a SELECT over TB_CAIXA movements with a positive value for one store, register and
    ''' day, using the same date window and filter arguments as Vendas. Here sOperacao is compared
    ''' with TIPO_MOVCAIXA and has no default. Bank data comes from a matching financial title when
    ''' one is present. An exception yields an empty string.
    ''' </summary>
    Public Shared Function MovCaixa(ByVal sCaixa As String, sLoja As String, sData As String, sOperacao As String, sMeioPgt As String, bOnlyNro As Boolean, sNroMov As String) As String
        Try

            MovCaixa = "   SELECT  C.NRO_MOVCAIXA " & vbNewLine

            ' The full mode produces the same twelve column names as Vendas but in a different
            ' order, with IDE_SEQFIS fixed to an empty string, so consumers must match columns by
            ' name. Types E and Q read as Entrada, S as Saída, and any other type as NULL because
            ' that CASE has no ELSE. Q is labelled Quitação and everything else Sangria.
            If bOnlyNro = False Then
                MovCaixa = MovCaixa _
                    & "   , C.TIPO_MOVCAIXA," & vbNewLine _
                    & "     C.DSC_MOVCAIXA," & vbNewLine _
                    & "     C.COD_MEIO_PAGAMENTO," & vbNewLine _
                    & "     M.DSC_MEIO_PAGTO," & vbNewLine _
                    & "     CONVERT(DECIMAL(10, " & Almevik.ProPublicas.iCasasVlr & "), ISNULL(C.VLR_MOVCAIXA,0)) AS VLR_MOVCAIXA,  " & vbNewLine _
                    & "     C.DTA_HRA_VENDA," & vbNewLine _
                    & "    CASE " & vbNewLine _
                    & "        WHEN C.TIPO_MOVCAIXA='E' THEN 'Entrada'" & vbNewLine _
                    & "        WHEN C.TIPO_MOVCAIXA ='S' THEN 'Saída'" & vbNewLine _
                    & "        WHEN C.TIPO_MOVCAIXA ='Q' THEN 'Entrada'" & vbNewLine _
                    & "     END AS DSC_OPERACAO, " & vbNewLine _
                    & "    CASE " & vbNewLine _
                    & "        WHEN C.TIPO_MOVCAIXA='Q' THEN 'Quitação'" & vbNewLine _
                    & "        ELSE 'Sangria'" & vbNewLine _
                    & "    END AS DSC_TIPO," & vbNewLine _
                    & "     '' AS IDE_SEQFIS," & vbNewLine _
                    & "    TF.COD_BANCO, B.DSC_BANCO " & vbNewLine _
                    & "  FROM TB_CAIXA C" & vbNewLine _
                    & "  LEFT OUTER JOIN TB_MEIOS_PAGTO M" & vbNewLine _
                    & "     ON M.COD_MEIO_PAGTO = C.COD_MEIO_PAGAMENTO" & vbNewLine _
                    & "  LEFT OUTER JOIN TB_TITULO_FINANCEIRO TF" & vbNewLine _
                    & "     ON TF.DTA_HRA_MOVIMENTACAO =C.DTA_HRA_VENDA  " & vbNewLine _
                    & "     AND TF.NRO_PAGAMENTO= C.NRO_MOVCAIXA " & vbNewLine _
                    & "     AND TF.COD_LOJA =  C.COD_LOJA " & vbNewLine _
                    & "     AND TF.FLG_SERVICO='CA'" & vbNewLine _
                    & "     AND TF.FLG_CTA='R'" & vbNewLine _
                    & "     AND TF.COD_CAIXA= '" & SqlTexto(sCaixa) & "' " & vbNewLine _
                    & "     AND TF.VLR_TITULO  = C.VLR_MOVCAIXA " & vbNewLine _
                    & "     AND STS_TITULO_FINANCEIRO<>'X'" & vbNewLine _
                    & "  LEFT OUTER JOIN TB_BANCO B" & vbNewLine _
                    & "     ON B.COD_BANCO  = TF.COD_BANCO" & vbNewLine _
                    & "     AND B.FLG_TIPO='A'" & vbNewLine
            Else
                MovCaixa = MovCaixa _
                    & "  FROM TB_CAIXA C" & vbNewLine
            End If

            ' No line break precedes C.COD_LOJA, but the leading space keeps it separate from
            ' WHERE. The window runs from 00:00:00 to 23:59:59 on sData.
            MovCaixa = MovCaixa _
                    & "  WHERE " _
                    & " C.COD_LOJA='" & SqlTexto(sLoja) & "'" & vbNewLine _
                    & "     AND C.DTA_HRA_VENDA >='" & SqlTexto(sData) & " 00:00:00'" & vbNewLine _
                    & "     AND C.DTA_HRA_VENDA <='" & SqlTexto(sData) & " 23:59:59'" & vbNewLine _
                    & "     AND C.COD_CAIXA ='" & SqlTexto(sCaixa) & "'" & vbNewLine _
                    & "     AND C.VLR_MOVCAIXA > 0 " & vbNewLine

            ' Without sOperacao every movement type is returned; a list such as E,S becomes IN
            ' ('E','S').
            If sOperacao <> String.Empty Then
                MovCaixa = MovCaixa & "     AND C.TIPO_MOVCAIXA IN (" & SqlListaTexto(sOperacao) & ")" & vbNewLine
            End If

            If sMeioPgt <> String.Empty Then
                MovCaixa = MovCaixa & "     AND C.COD_MEIO_PAGAMENTO ='" & SqlTexto(sMeioPgt) & "'" & vbNewLine
            Else
                ' The default method list here has 1, 2, 3 and 5, one fewer than the list in
                ' Vendas, which also has 12.
                MovCaixa = MovCaixa & " AND C.COD_MEIO_PAGAMENTO IN ('1','2','3','5') " & vbNewLine
            End If

            If sNroMov <> String.Empty Then
                MovCaixa = MovCaixa & "     AND C.NRO_MOVCAIXA ='" & SqlTexto(sNroMov) & "'" & vbNewLine
            End If

            ' Ordering applies in both modes here. No DISTINCT is used, so ordering by a column
            ' outside the select list is allowed.
            MovCaixa = MovCaixa & "  ORDER BY C.DTA_HRA_MOVCAIXA "

        Catch
            MovCaixa = String.Empty
        End Try

    End Function

    ''' <summary>
    ''' Lists TB_BANCO rows with FLG_TIPO 'A' as uppercased card names. Given a list, it keeps the
    ''' names whose uppercase form appears in it, whatever their STS_BANCO, so an uppercase item
    ''' such as ABC matches a stored Abc. Given no list, it keeps only rows with STS_BANCO 'A', the
    ''' status InsertUpdateBanco sets when it refreshes a row.
    ''' </summary>
    Public Shared Function SelectDscCartao(ByVal sDscCartao As String) As String
        Try

            SelectDscCartao = "SELECT COD_BANCO, UPPER(DSC_BANCO) AS DSC_CARTAO  " & vbNewLine &
                              "     FROM TB_BANCO" & vbNewLine &
                              "  WHERE FLG_TIPO='A'" & vbNewLine

            If sDscCartao <> String.Empty Then
                SelectDscCartao = SelectDscCartao & " AND UPPER(DSC_BANCO) IN (" & SqlListaTexto(sDscCartao) & ")" & vbNewLine
            Else
                SelectDscCartao = SelectDscCartao & " AND STS_BANCO = 'A'" & vbNewLine
            End If

            SelectDscCartao = SelectDscCartao & " ORDER BY DSC_BANCO "

        Catch
            SelectDscCartao = String.Empty
        End Try

    End Function

    ''' <summary>
    ''' Lists payment methods with uppercased descriptions and their COD_WEB, ordered by
    ''' description, and returns an empty string on any exception.
    ''' </summary>
    Public Shared Function SelectMeioPgt(ByVal sDscMeio As String) As String
        Try

            SelectMeioPgt = "SELECT COD_MEIO_PAGTO, UPPER(DSC_MEIO_PAGTO) AS DSC_MEIO_PAGTO, COD_WEB  " & vbNewLine &
                            "     FROM TB_MEIOS_PAGTO" & vbNewLine

            ' When sDscMeio is given, it is parsed by SqlListaTexto and only methods whose
            ' uppercase description is in that list are kept; otherwise every method is returned.
            If sDscMeio <> String.Empty Then
                SelectMeioPgt = SelectMeioPgt & " WHERE UPPER(DSC_MEIO_PAGTO)IN (" & SqlListaTexto(sDscMeio) & ")" & vbNewLine
            End If

            SelectMeioPgt = SelectMeioPgt & " ORDER BY DSC_MEIO_PAGTO "

        Catch
            SelectMeioPgt = String.Empty
        End Try

    End Function

End Class
