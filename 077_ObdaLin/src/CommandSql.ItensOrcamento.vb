' Builds SQL Server command text for three upsert operations: a remote budget item, an NF-e record
' and a chart-of-accounts type. Each method returns one T-SQL batch that first checks for a row by
' its key with IF NOT EXISTS and then runs either INSERT or UPDATE, so the caller executes a
' single string and the database picks the branch. The item and account-type methods place values
' straight into the text as literals. The NF-e method returns text with named @ parameters that
' the caller must bind before running it. Nothing here opens a connection or executes anything.
Partial Public Class CommandSql

    Public Shared Function InsertItensOrcRemoto(ByVal strItem As Almevik.ClassEstrutura.TB_ITENS_ORCAMENTO_REMOTA) As String

        ' Every string field of the item goes through the same rule before the text is built:
        ' Nothing or an empty string becomes the bare keyword NULL, unquoted, and any other value
        ' becomes a quoted T-SQL literal. Because the field itself is overwritten, later
        ' concatenations can insert it as is, whether it holds NULL or a quoted value.
        If strItem.sCOD_ADMINISTRADOR Is Nothing OrElse strItem.sCOD_ADMINISTRADOR = String.Empty Then
            strItem.sCOD_ADMINISTRADOR = "NULL"
        Else
            ' Single quotes inside the value are doubled so the text stays one literal, e.g.
            ' D'AGUA becomes 'D''AGUA'. strItem is reassigned in place. If the type is a class,
            ' the caller's object keeps these quoted forms afterwards, so passing the same
            ' instance again would wrap the already quoted text a second time.
            strItem.sCOD_ADMINISTRADOR = "'" & strItem.sCOD_ADMINISTRADOR.Replace("'", "''") & "'"
        End If

        If strItem.sCOD_LOJA Is Nothing OrElse strItem.sCOD_LOJA = String.Empty Then
            strItem.sCOD_LOJA = "NULL"
        Else
            strItem.sCOD_LOJA = "'" & strItem.sCOD_LOJA.Replace("'", "''") & "'"
        End If

        If strItem.sCOD_PRODUTO Is Nothing OrElse strItem.sCOD_PRODUTO = String.Empty Then
            strItem.sCOD_PRODUTO = "NULL"
        Else
            strItem.sCOD_PRODUTO = "'" & strItem.sCOD_PRODUTO.Replace("'", "''") & "'"
        End If

        If strItem.sCOD_PROMOCAO Is Nothing OrElse strItem.sCOD_PROMOCAO = String.Empty Then
            strItem.sCOD_PROMOCAO = "NULL"
        Else
            strItem.sCOD_PROMOCAO = "'" & strItem.sCOD_PROMOCAO.Replace("'", "''") & "'"
        End If

        If strItem.sCOD_VENDEDOR Is Nothing OrElse strItem.sCOD_VENDEDOR = String.Empty Then
            strItem.sCOD_VENDEDOR = "NULL"
        Else
            strItem.sCOD_VENDEDOR = "'" & strItem.sCOD_VENDEDOR.Replace("'", "''") & "'"
        End If

        If strItem.sDSC_PRODUTO Is Nothing OrElse strItem.sDSC_PRODUTO = String.Empty Then

            strItem.sDSC_PRODUTO = "NULL"

        Else
            strItem.sDSC_PRODUTO = "'" & strItem.sDSC_PRODUTO.Replace("'", "''") & "'"
        End If

        ' Date fields are not parsed or reformatted here. Apart from quote doubling, the text goes
        ' into the statement exactly as the caller supplied it.
        If strItem.sDTA_DURACAO Is Nothing OrElse strItem.sDTA_DURACAO = String.Empty Then
            strItem.sDTA_DURACAO = "NULL"
        Else
            strItem.sDTA_DURACAO = "'" & strItem.sDTA_DURACAO.Replace("'", "''") & "'"
        End If

        If strItem.sDTA_FABRICACAO Is Nothing OrElse strItem.sDTA_FABRICACAO = String.Empty Then
            strItem.sDTA_FABRICACAO = "NULL"
        Else
            strItem.sDTA_FABRICACAO = "'" & strItem.sDTA_FABRICACAO.Replace("'", "''") & "'"
        End If

        If strItem.sDTA_ORCAMENTO Is Nothing OrElse strItem.sDTA_ORCAMENTO = String.Empty Then
            strItem.sDTA_ORCAMENTO = "NULL"
        Else
            strItem.sDTA_ORCAMENTO = "'" & strItem.sDTA_ORCAMENTO.Replace("'", "''") & "'"
        End If

        If strItem.sDTA_VENCIMENTO Is Nothing OrElse strItem.sDTA_VENCIMENTO = String.Empty Then
            strItem.sDTA_VENCIMENTO = "NULL"
        Else
            strItem.sDTA_VENCIMENTO = "'" & strItem.sDTA_VENCIMENTO.Replace("'", "''") & "'"
        End If

        ' IDE_SEQFIS, together with COD_LOJA, COD_PRODUTO, NRO_ORCAMENTO and DTA_ORCAMENTO, forms
        ' the five-field key used in both the existence check and the UPDATE's WHERE clause. All
        ' five are emitted as quoted strings or NULL, never as bare numbers.
        If strItem.sIDE_SEQFIS Is Nothing OrElse strItem.sIDE_SEQFIS = String.Empty Then
            strItem.sIDE_SEQFIS = "NULL"
        Else
            strItem.sIDE_SEQFIS = "'" & strItem.sIDE_SEQFIS.Replace("'", "''") & "'"
        End If

        If strItem.sNRO_LOTE Is Nothing OrElse strItem.sNRO_LOTE = String.Empty Then
            strItem.sNRO_LOTE = "NULL"
        Else
            strItem.sNRO_LOTE = "'" & strItem.sNRO_LOTE.Replace("'", "''") & "'"
        End If

        ' If any key field is empty it becomes NULL, and a comparison such as NRO_ORCAMENTO=NULL
        ' matches no row under SQL Server's default ANSI_NULLS setting. The NOT EXISTS test then
        ' succeeds and the INSERT branch runs.
        If strItem.sNRO_ORCAMENTO Is Nothing OrElse strItem.sNRO_ORCAMENTO = String.Empty Then
            strItem.sNRO_ORCAMENTO = "NULL"
        Else
            strItem.sNRO_ORCAMENTO = "'" & strItem.sNRO_ORCAMENTO.Replace("'", "''") & "'"
        End If

        If strItem.sSTS_ITEM_ORCAMENTO Is Nothing OrElse strItem.sSTS_ITEM_ORCAMENTO = String.Empty Then
            strItem.sSTS_ITEM_ORCAMENTO = "NULL"
        Else
            strItem.sSTS_ITEM_ORCAMENTO = "'" & strItem.sSTS_ITEM_ORCAMENTO.Replace("'", "''") & "'"
        End If

        If strItem.sNRO_TROCA Is Nothing OrElse strItem.sNRO_TROCA = String.Empty Then
            strItem.sNRO_TROCA = "NULL"
        Else
            strItem.sNRO_TROCA = "'" & strItem.sNRO_TROCA.Replace("'", "''") & "'"
        End If

        If strItem.sDTA_TROCA Is Nothing OrElse strItem.sDTA_TROCA = String.Empty Then
            strItem.sDTA_TROCA = "NULL"
        Else
            strItem.sDTA_TROCA = "'" & strItem.sDTA_TROCA.Replace("'", "''") & "'"
        End If

        If strItem.sCOD_LOJA_TROCA Is Nothing OrElse strItem.sCOD_LOJA_TROCA = String.Empty Then
            strItem.sCOD_LOJA_TROCA = "NULL"
        Else
            strItem.sCOD_LOJA_TROCA = "'" & strItem.sCOD_LOJA_TROCA.Replace("'", "''") & "'"
        End If

        '========CRÉDITO ELETRÔNICO ======================'

        If strItem.sDSC_OPERADORA Is Nothing OrElse strItem.sDSC_OPERADORA = String.Empty Then
            ' The electronic-credit group (operator, card number, NSU, PBM status, transaction
            ' date, authorization number) follows the same NULL-or-quoted rule. These fields are
            ' written by both the INSERT and the UPDATE branches.
            strItem.sDSC_OPERADORA = "NULL"
        Else
            strItem.sDSC_OPERADORA = "'" & strItem.sDSC_OPERADORA.Replace("'", "''") & "'"
        End If

        If strItem.sNRO_CARTAO Is Nothing OrElse strItem.sNRO_CARTAO = String.Empty Then
            strItem.sNRO_CARTAO = "NULL"
        Else
            strItem.sNRO_CARTAO = "'" & strItem.sNRO_CARTAO.Replace("'", "''") & "'"
        End If

        If strItem.sNRO_NSU Is Nothing OrElse strItem.sNRO_NSU = String.Empty Then
            strItem.sNRO_NSU = "NULL"
        Else
            strItem.sNRO_NSU = "'" & strItem.sNRO_NSU.Replace("'", "''") & "'"
        End If

        If strItem.sSTS_PBM Is Nothing OrElse strItem.sSTS_PBM = String.Empty Then
            strItem.sSTS_PBM = "NULL"
        Else
            strItem.sSTS_PBM = "'" & strItem.sSTS_PBM.Replace("'", "''") & "'"
        End If

        If strItem.sDTA_TRANSACAO Is Nothing OrElse strItem.sDTA_TRANSACAO = String.Empty Then
            strItem.sDTA_TRANSACAO = "NULL"
        Else
            strItem.sDTA_TRANSACAO = "'" & strItem.sDTA_TRANSACAO.Replace("'", "''") & "'"
        End If

        If strItem.sNRO_AUTORIZACAO Is Nothing OrElse strItem.sNRO_AUTORIZACAO = String.Empty Then
            strItem.sNRO_AUTORIZACAO = "NULL"
        Else
            strItem.sNRO_AUTORIZACAO = "'" & strItem.sNRO_AUTORIZACAO.Replace("'", "''") & "'"
        End If

        'Inserir
        Dim sSqlCom As String = " IF NOT EXISTS (SELECT COD_PRODUTO FROM TB_ITENS_ORCAMENTO_REMOTO (NOLOCK) " & vbCrLf &
                                "              WHERE COD_LOJA=" & strItem.sCOD_LOJA & " AND COD_PRODUTO=" & strItem.sCOD_PRODUTO & vbCrLf &
                                "                 AND NRO_ORCAMENTO=" & strItem.sNRO_ORCAMENTO & " AND DTA_ORCAMENTO=" & strItem.sDTA_ORCAMENTO & vbCrLf &
                                "                 AND IDE_SEQFIS=" & strItem.sIDE_SEQFIS & ") " & vbCrLf &
                                "   BEGIN" & vbCrLf
        ' This branch runs only when the NOLOCK lookup above, which reads without taking shared
        ' locks, finds no row for the five-field key. Columns and VALUES pair by position, so a
        ' new column must be added at the same index in both lists. DTA_ULT_ALTERACAO is filled by
        ' the server's GETDATE(), not by the caller.
        sSqlCom = sSqlCom & "      INSERT INTO TB_ITENS_ORCAMENTO_REMOTO(" & vbCrLf &
                            "         NRO_ORCAMENTO," & vbCrLf &
                            "         DTA_ORCAMENTO, " & vbCrLf &
                            "         COD_LOJA," & vbCrLf &
                            "         COD_PRODUTO," & vbCrLf &
                            "         IDE_SEQFIS," & vbCrLf &
                            "         DSC_PRODUTO," & vbCrLf &
                            "         PER_DESC_1," & vbCrLf &
                            "         PER_DESC_2," & vbCrLf &
                            "         PER_DESC_3," & vbCrLf &
                            "         VLR_DESC_1," & vbCrLf &
                            "         VLR_DESC_2," & vbCrLf &
                            "         VLR_DESC_3," & vbCrLf &
                            "         COD_VENDEDOR," & vbCrLf &
                            "         VLR_LIQUIDO," & vbCrLf &
                            "         VLR_ITEM," & vbCrLf &
                            "         VLR_REEMBOLSO," & vbCrLf &
                            "         STS_ITEM_ORCAMENTO," & vbCrLf &
                            "         DIA_DURACAO," & vbCrLf &
                            "         DTA_DURACAO," & vbCrLf &
                            "         QTD_ATENDIDO," & vbCrLf &
                            "         QTD_PEDIDO, " & vbCrLf &
                            "         NRO_LOTE," & vbCrLf &
                            "         DTA_FABRICACAO," & vbCrLf &
                            "         DTA_VENCIMENTO," & vbCrLf &
                            "         COD_ADMINISTRADOR," & vbCrLf &
                            "         COD_PROMOCAO," & vbCrLf &
                            "         NRO_TROCA," & vbCrLf &
                            "         DTA_ULT_ALTERACAO, " & vbCrLf &
                            "         DTA_TROCA, " & vbCrLf &
                            "         COD_LOJA_TROCA, " & vbCrLf &
                            "         DSC_OPERADORA, " & vbCrLf &
                            "         NRO_CARTAO, " & vbCrLf &
                            "         STS_PBM, " & vbCrLf &
                            "         DTA_TRANSACAO,  " & vbCrLf &
                            "         NRO_NSU, " & vbCrLf &
                            "         NRO_AUTORIZACAO " & vbCrLf &
                            "      ) VALUES (" & vbCrLf &
                            "         " & strItem.sNRO_ORCAMENTO & ", " & vbCrLf &
                            "         " & strItem.sDTA_ORCAMENTO & ", " & vbCrLf &
                            "         " & strItem.sCOD_LOJA & ", " & vbCrLf &
                            "         " & strItem.sCOD_PRODUTO & ", " & vbCrLf &
                            "         " & strItem.sIDE_SEQFIS & "," & vbCrLf &
                            "         " & strItem.sDSC_PRODUTO & ", " & vbCrLf &
                            "         " & strItem.dPER_DESC_1.ToString.Replace(",", ".") & ", " & vbCrLf &
                            "         " & strItem.dPER_DESC_2.ToString.Replace(",", ".") & ", " & vbCrLf &
                            "         " & strItem.dPER_DESC_3.ToString.Replace(",", ".") & ", " & vbCrLf &
                            "         " & strItem.dVLR_DESC_1.ToString.Replace(",", ".") & ", " & vbCrLf &
                            "         " & strItem.dVLR_DESC_2.ToString.Replace(",", ".") & "," & vbCrLf &
                            "         " & strItem.dVLR_DESC_3.ToString.Replace(",", ".") & ", " & vbCrLf &
                            "         " & strItem.sCOD_VENDEDOR & ", " & vbCrLf &
                            "         " & strItem.dVLR_LIQUIDO.ToString.Replace(",", ".") & ", " & vbCrLf &
                            "         " & strItem.dVLR_ITEM.ToString.Replace(",", ".") & ", " & vbCrLf &
                            "         " & strItem.dVLR_REEMBOLSO.ToString.Replace(",", ".") & ", " & vbCrLf &
                            "         " & strItem.sSTS_ITEM_ORCAMENTO & ", " & vbCrLf &
                            "         " & strItem.iDIA_DURACAO & ", " & vbCrLf &
                            "         " & strItem.sDTA_DURACAO & ", " & vbCrLf &
                            "         " & strItem.dQTD_ATENDIDO.ToString.Replace(",", ".") & ", " & vbCrLf &
                            "         " & strItem.dQTD_PEDIDO.ToString.Replace(",", ".") & ", " & vbCrLf &
                            "         " & strItem.sNRO_LOTE & ", " & vbCrLf &
                            "         " & strItem.sDTA_FABRICACAO & ", " & vbCrLf &
                            "         " & strItem.sDTA_VENCIMENTO & ", " & vbCrLf &
                            "         " & strItem.sCOD_ADMINISTRADOR & ", " & vbCrLf &
                            "         " & strItem.sCOD_PROMOCAO & ", " & vbCrLf &
                            "         " & strItem.sNRO_TROCA & ", " & vbCrLf &
                            "         GETDATE(), " & vbCrLf &
                            "         " & strItem.sDTA_TROCA & ", " & vbCrLf &
                            "         " & strItem.sCOD_LOJA_TROCA & ", " & vbCrLf &
                            "         " & strItem.sDSC_OPERADORA & ", " & vbCrLf &
                            "         " & strItem.sNRO_CARTAO & ", " & vbCrLf &
                            "         " & strItem.sSTS_PBM & ", " & vbCrLf &
                            "         " & strItem.sDTA_TRANSACAO & ", " & vbCrLf &
                            "         " & strItem.sNRO_NSU & "," & vbCrLf &
                            "         " & strItem.sNRO_AUTORIZACAO & ") " & vbCrLf
        ' Closes the INSERT block and opens the ELSE block, so exactly one of INSERT or UPDATE
        ' executes per batch.
        sSqlCom = sSqlCom & "   END " & vbCrLf &
                            "   ELSE " & vbCrLf &
                            "   BEGIN" & vbCrLf
        ' The UPDATE overwrites every non-key column with the item's current values, including
        ' NULLs for empty strings, and leaves the key columns untouched. Decimal values use
        ' ToString with the current culture and then swap comma for period, so under a
        ' comma-decimal culture 12,5 becomes 12.5, the form T-SQL reads as a number. iDIA_DURACAO
        ' is concatenated directly without that swap.
        sSqlCom = sSqlCom & "      UPDATE TB_ITENS_ORCAMENTO_REMOTO SET " & vbCrLf &
                            "         DSC_PRODUTO=" & strItem.sDSC_PRODUTO & ", " & vbCrLf &
                            "         PER_DESC_1=" & strItem.dPER_DESC_1.ToString.Replace(",", ".") & ", " & vbCrLf &
                            "         PER_DESC_2=" & strItem.dPER_DESC_2.ToString.Replace(",", ".") & ", " & vbCrLf &
                            "         PER_DESC_3=" & strItem.dPER_DESC_3.ToString.Replace(",", ".") & ", " & vbCrLf &
                            "         VLR_DESC_1=" & strItem.dVLR_DESC_1.ToString.Replace(",", ".") & ", " & vbCrLf &
                            "         VLR_DESC_2=" & strItem.dVLR_DESC_2.ToString.Replace(",", ".") & ", " & vbCrLf &
                            "         VLR_DESC_3=" & strItem.dVLR_DESC_3.ToString.Replace(",", ".") & ", " & vbCrLf &
                            "         COD_VENDEDOR=" & strItem.sCOD_VENDEDOR & ", " & vbCrLf &
                            "         VLR_LIQUIDO=" & strItem.dVLR_LIQUIDO.ToString.Replace(",", ".") & ", " & vbCrLf &
                            "         VLR_ITEM=" & strItem.dVLR_ITEM.ToString.Replace(",", ".") & ", " & vbCrLf &
                            "         VLR_REEMBOLSO=" & strItem.dVLR_REEMBOLSO.ToString.Replace(",", ".") & ", " & vbCrLf &
                            "         DIA_DURACAO=" & strItem.iDIA_DURACAO & ", " & vbCrLf &
                            "         DTA_DURACAO=" & strItem.sDTA_DURACAO & ", " & vbCrLf &
                            "         QTD_ATENDIDO=" & strItem.dQTD_ATENDIDO.ToString.Replace(",", ".") & ", " & vbCrLf &
                            "         STS_ITEM_ORCAMENTO=" & strItem.sSTS_ITEM_ORCAMENTO & ", " & vbCrLf &
                            "         QTD_PEDIDO=" & strItem.dQTD_PEDIDO.ToString.Replace(",", ".") & ", " & vbCrLf &
                            "         NRO_LOTE=" & strItem.sNRO_LOTE & ", " & vbCrLf &
                            "         DTA_FABRICACAO=" & strItem.sDTA_FABRICACAO & ", " & vbCrLf &
                            "         DTA_VENCIMENTO=" & strItem.sDTA_VENCIMENTO & ", " & vbCrLf &
                            "         COD_ADMINISTRADOR=" & strItem.sCOD_ADMINISTRADOR & ", " & vbCrLf &
                            "         COD_PROMOCAO=" & strItem.sCOD_PROMOCAO & ", " & vbCrLf &
                            "         NRO_TROCA= " & strItem.sNRO_TROCA & ", " & vbCrLf &
                            "         DTA_TROCA= " & strItem.sDTA_TROCA & ", " & vbCrLf &
                            "         COD_LOJA_TROCA= " & strItem.sCOD_LOJA_TROCA & ", " & vbCrLf &
                            "         DTA_ULT_ALTERACAO=GETDATE(), " & vbCrLf &
                            "         DSC_OPERADORA = " & strItem.sDSC_OPERADORA & ", " & vbCrLf &
                            "         NRO_CARTAO = " & strItem.sNRO_CARTAO & ", " & vbCrLf &
                            "         STS_PBM = " & strItem.sSTS_PBM & ", " & vbCrLf &
                            "         DTA_TRANSACAO = " & strItem.sDTA_TRANSACAO & ", " & vbCrLf &
                            "         NRO_NSU = " & strItem.sNRO_NSU & ", " & vbCrLf &
                            "         NRO_AUTORIZACAO = " & strItem.sNRO_AUTORIZACAO & vbCrLf &
                            "         WHERE " & vbCrLf &
                            "         COD_LOJA=" & strItem.sCOD_LOJA & " AND COD_PRODUTO=" & strItem.sCOD_PRODUTO & vbCrLf &
                            "         AND NRO_ORCAMENTO=" & strItem.sNRO_ORCAMENTO & " AND DTA_ORCAMENTO=" & strItem.sDTA_ORCAMENTO & vbCrLf &
                            "         AND IDE_SEQFIS=" & strItem.sIDE_SEQFIS & vbCrLf &
                            "  END" & vbCrLf

        ' The result is one multi-line batch containing IF, INSERT, ELSE and UPDATE. The caller
        ' must run it as a single command so the check and the write stay in the same batch.
        Return sSqlCom
    End Function

    Public Shared Function InserirNfe() As String
        ' A row is identified by series, store, NF-e number and model together. The StrDup tab
        ' runs only indent the text and do not affect how it executes.
        Dim sCommand As String = " IF NOT EXISTS(SELECT NRO_SERIE FROM TB_NFE  " & vbCrLf &
                                 StrDup(4, vbTab) & " WHERE  " & vbCrLf &
                                 " " & StrDup(4, vbTab) & " NRO_SERIE = @NROSERIE AND  " & vbCrLf &
                                 " " & StrDup(4, vbTab) & " COD_LOJA = @CODLOJA AND  " & vbCrLf &
                                 " " & StrDup(4, vbTab) & " NRO_NFE = @NRONFE AND  " & vbCrLf &
                                 " " & StrDup(4, vbTab) & " NRO_MODELO = @NROMODELO) " & vbCrLf &
                                 " BEGIN " & vbCrLf &
                                 " " & StrDup(2, vbTab) & "INSERT INTO TB_NFE( " & vbCrLf &
                                 " " & StrDup(5, vbTab) & "NRO_NFE, " & vbCrLf &
                                 " " & StrDup(5, vbTab) & "COD_LOJA, " & vbCrLf &
                                 " " & StrDup(5, vbTab) & "STS_NFE, " & vbCrLf &
                                 " " & StrDup(5, vbTab) & "NRO_SERIE, " & vbCrLf &
                                 " " & StrDup(5, vbTab) & "NRO_MODELO, " & vbCrLf &
                                 " " & StrDup(5, vbTab) & "COD_USUARIO_SISTEMA, " & vbCrLf &
                                 " " & StrDup(5, vbTab) & "DTA_ULT_ALTERACAO) " & vbCrLf &
                                 " " & StrDup(5, vbTab) & "VALUES( " & vbCrLf &
                                 " " & StrDup(5, vbTab) & "@NRONFE, " & vbCrLf &
                                 " " & StrDup(5, vbTab) & "@CODLOJA, " & vbCrLf &
                                 " " & StrDup(5, vbTab) & "@STSNFE, " & vbCrLf &
                                 " " & StrDup(5, vbTab) & "@NROSERIE, " & vbCrLf &
                                 " " & StrDup(5, vbTab) & "@NROMODELO, " & vbCrLf &
                                 " " & StrDup(5, vbTab) & "@CODUSUARIOSISTEMA, " & vbCrLf &
                                 " " & StrDup(5, vbTab) & "GETDATE()) " & vbCrLf &
                                 "  " & vbCrLf &
                                 " END " & vbCrLf
        ' When the key already exists, only the status, the system user and the change timestamp
        ' are rewritten. Number, store, series and model stay as they are because they form the
        ' match condition.
        sCommand &= " ELSE " & vbCrLf &
                    " BEGIN " & vbCrLf &
                    " " & StrDup(2, vbTab) & "UPDATE TB_NFE SET  " & vbCrLf &
                    " " & StrDup(4, vbTab) & "STS_NFE = @STSNFE, " & vbCrLf &
                    " " & StrDup(4, vbTab) & "COD_USUARIO_SISTEMA = @CODUSUARIOSISTEMA, " & vbCrLf &
                    " " & StrDup(4, vbTab) & "DTA_ULT_ALTERACAO = GETDATE() " & vbCrLf &
                    " " & StrDup(4, vbTab) & "WHERE  " & vbCrLf &
                    " " & StrDup(4, vbTab) & "NRO_SERIE = @NROSERIE AND  " & vbCrLf &
                    " " & StrDup(4, vbTab) & "COD_LOJA = @CODLOJA AND  " & vbCrLf &
                    " " & StrDup(4, vbTab) & "NRO_NFE = @NRONFE AND  " & vbCrLf &
                    " " & StrDup(4, vbTab) & "NRO_MODELO = @NROMODELO " & vbCrLf &
                    " END " & vbCrLf
        ' The same string is produced on every call, so a caller can build it once and reuse it
        ' with different parameter values.
        Return sCommand
    End Function

    ''' <summary>
    ''' Upserts a chart-of-accounts type keyed only by COD_TIPO_PLANO_CONTAS. The three arguments
    ''' are placed into the text as quoted literals rather than as bound parameters.
    ''' </summary>
    Public Shared Function InserirTipoPlanoConta(ByVal sCOD_TIPO_PLANO_CONTAS As String, ByVal sDSC_TIPO_PLANO_CONTAS As String, ByVal sFLG_TIPO As String) As String
        ' Doubling single quotes keeps each argument inside its literal. Unlike the item method
        ' there is no mapping to NULL: an empty or Nothing argument concatenates as empty text, so
        ' the column receives '' instead of NULL.
        sCOD_TIPO_PLANO_CONTAS = Replace(sCOD_TIPO_PLANO_CONTAS, "'", "''")
        sDSC_TIPO_PLANO_CONTAS = Replace(sDSC_TIPO_PLANO_CONTAS, "'", "''")
        sFLG_TIPO = Replace(sFLG_TIPO, "'", "''")
        ' The INSERT branch writes code, description and flag. The UPDATE branch changes only the
        ' description, the flag and the timestamp, and matches on the same code used in the
        ' existence check, so the code itself is never altered.
        Dim sQuery As String = " IF NOT EXISTS(SELECT COD_TIPO_PLANO_CONTAS FROM TB_TIPO_PLANO_CONTAS  " & vbCrLf &
                               " " & StrDup(10, vbTab) & "   WHERE  " & vbCrLf &
                               " " & StrDup(10, vbTab) & "   COD_TIPO_PLANO_CONTAS = '" & sCOD_TIPO_PLANO_CONTAS & "') " & vbCrLf &
                               " BEGIN " & vbCrLf &
                               " " & vbTab & "  INSERT INTO TB_TIPO_PLANO_CONTAS( " & vbCrLf &
                               " " & StrDup(4, vbTab) & "  COD_TIPO_PLANO_CONTAS, " & vbCrLf &
                               " " & StrDup(4, vbTab) & "  DSC_TIPO_PLANO_CONTAS, " & vbCrLf &
                               " " & StrDup(4, vbTab) & "  FLG_TIPO, " & vbCrLf &
                               " " & StrDup(4, vbTab) & "  DTA_ULT_ALTERACAO) " & vbCrLf &
                               " " & StrDup(4, vbTab) & "  VALUES( " & vbCrLf &
                               " " & StrDup(4, vbTab) & "  '" & sCOD_TIPO_PLANO_CONTAS & "', " & vbCrLf &
                               " " & StrDup(4, vbTab) & "  '" & sDSC_TIPO_PLANO_CONTAS & "', " & vbCrLf &
                               " " & StrDup(4, vbTab) & "  '" & sFLG_TIPO & "', " & vbCrLf &
                               " " & StrDup(4, vbTab) & "  GETDATE()) " & vbCrLf &
                               " END " & vbCrLf &
                               " ELSE " & vbCrLf &
                               " BEGIN " & vbCrLf &
                               " " & StrDup(2, vbTab) & "UPDATE TB_TIPO_PLANO_CONTAS SET " & vbCrLf &
                               " " & StrDup(3, vbTab) & "   DSC_TIPO_PLANO_CONTAS = '" & sDSC_TIPO_PLANO_CONTAS & "', " & vbCrLf &
                               " " & StrDup(3, vbTab) & "   FLG_TIPO = '" & sFLG_TIPO & "', " & vbCrLf &
                               " " & StrDup(3, vbTab) & "   DTA_ULT_ALTERACAO = GETDATE() " & vbCrLf &
                               " " & StrDup(3, vbTab) & "   WHERE " & vbCrLf &
                               " " & StrDup(3, vbTab) & "   COD_TIPO_PLANO_CONTAS = '" & sCOD_TIPO_PLANO_CONTAS & "' " & vbCrLf &
                               " END " & vbCrLf
        ' Returns the finished batch for the caller to execute, with every value already inside
        ' the text.
        Return sQuery
    End Function

End Class
