' Builds T-SQL batch text for saving budget item rows, budget PBM rows and an item's print
' quantity; nothing here opens a connection, and each function returns a string for the caller to
' run. The two upsert builders first rewrite each string field of the passed structure into a SQL
' literal, either the bare word NULL or the value wrapped in single quotes with inner quotes
' doubled. They then concatenate one IF NOT EXISTS … INSERT … ELSE UPDATE batch whose existence
' test and UPDATE filter use the same key columns. Decimals are rendered with ToString and any
' comma turned into a dot, so a comma-decimal culture still yields a SQL numeric literal. Because
' fields are rewritten before the SQL is assembled, any check on a raw field value has to run
' before the rewriting starts.
Imports System.Data.SqlClient
Imports Conexao.ConexaoClass
Imports Almevik
Imports TorneRia

Partial Public Class ComandoClass
    ''' <summary>
    ''' Returns one batch that inserts the item row when no row matches the five key columns (store,
    ''' product, budget number, budget date, IDE_SEQFIS) and otherwise updates it in place. If any
    ''' exception is raised while the text is built, the result is String.Empty rather than partial
    ''' SQL, so a caller must treat an empty string as nothing to run. Only string fields are
    ''' quoted; numeric fields go in unquoted through ToString.
    ''' </summary>
    Public Shared Function UpdateOrcamentoItem(ByVal strItemOrc As ClassEstrutura.TB_ITENS_ORCAMENTO) As String
        Dim strSQL As String
        ' When true, the UPDATE branch leaves out QTD_PEDIDO so the stored requested quantity is
        ' kept. The INSERT branch always writes QTD_PEDIDO whatever this flag holds.
        Dim Preco_Negociado As Boolean = False
        Try
            ' The status is read here, before the loop below rewrites sSTS_ITEM_ORCAMENTO into its
            ' quoted form ('C'), after which it would no longer equal "C". If sCOD_LOJA is set but
            ' the status is Nothing, the price is not treated as negotiated.
            If Not strItemOrc.sCOD_LOJA Is Nothing AndAlso Not strItemOrc.sSTS_ITEM_ORCAMENTO Is Nothing AndAlso strItemOrc.sSTS_ITEM_ORCAMENTO.Trim().ToUpper = "C" Then
                ' Example: sCOD_LOJA "01" with status " c " gives Trim and ToUpper "C", so the
                ' flag is set. A status of "X", or a store code of Nothing, leaves it False.
                Preco_Negociado = True
            End If

            ' Every string field below follows this same rule. Nothing or "" becomes the unquoted
            ' keyword NULL, so the column gets SQL NULL. Any other value has each ' doubled and is
            ' wrapped in quotes, for example O'Neil becomes 'O''Neil'. Whitespace is not trimmed,
            ' so " " becomes ' ' and not NULL.
            If strItemOrc.sCOD_ADMINISTRADOR Is Nothing OrElse strItemOrc.sCOD_ADMINISTRADOR = String.Empty Then
                strItemOrc.sCOD_ADMINISTRADOR = "NULL"
            Else
                strItemOrc.sCOD_ADMINISTRADOR = "'" & strItemOrc.sCOD_ADMINISTRADOR.Replace("'", "''") & "'"
            End If
            ' The store code is a key in both the existence test and the UPDATE filter. If it is
            ' empty it becomes NULL there, and COD_LOJA=NULL does not compare true while
            ' ANSI_NULLS is on, so such a call always takes the INSERT branch.
            If strItemOrc.sCOD_LOJA Is Nothing OrElse strItemOrc.sCOD_LOJA = String.Empty Then
                strItemOrc.sCOD_LOJA = "NULL"
            Else
                strItemOrc.sCOD_LOJA = "'" & strItemOrc.sCOD_LOJA.Replace("'", "''") & "'"
            End If
            ' Product code is another key column; the same NULL reasoning as for the store code
            ' applies to it and to the budget number, budget date and IDE_SEQFIS below.
            If strItemOrc.sCOD_PRODUTO Is Nothing OrElse strItemOrc.sCOD_PRODUTO = String.Empty Then
                strItemOrc.sCOD_PRODUTO = "NULL"
            Else
                strItemOrc.sCOD_PRODUTO = "'" & strItemOrc.sCOD_PRODUTO.Replace("'", "''") & "'"
            End If
            If strItemOrc.sCOD_PROMOCAO Is Nothing OrElse strItemOrc.sCOD_PROMOCAO = String.Empty Then
                strItemOrc.sCOD_PROMOCAO = "NULL"
            Else
                strItemOrc.sCOD_PROMOCAO = "'" & strItemOrc.sCOD_PROMOCAO.Replace("'", "''") & "'"
            End If
            If strItemOrc.sCOD_VENDEDOR Is Nothing OrElse strItemOrc.sCOD_VENDEDOR = String.Empty Then
                strItemOrc.sCOD_VENDEDOR = "NULL"
            Else
                strItemOrc.sCOD_VENDEDOR = "'" & strItemOrc.sCOD_VENDEDOR.Replace("'", "''") & "'"
            End If
            If strItemOrc.sDSC_PRODUTO Is Nothing OrElse strItemOrc.sDSC_PRODUTO = String.Empty Then
                strItemOrc.sDSC_PRODUTO = "NULL"
            Else
                strItemOrc.sDSC_PRODUTO = "'" & strItemOrc.sDSC_PRODUTO.Replace("'", "''") & "'"
            End If
            ' Date fields arrive as text and are only quoted, never parsed, so the server converts
            ' them to the column type. Their format is whatever the caller supplied.
            If strItemOrc.sDTA_DURACAO Is Nothing OrElse strItemOrc.sDTA_DURACAO = String.Empty Then
                strItemOrc.sDTA_DURACAO = "NULL"
            Else
                strItemOrc.sDTA_DURACAO = "'" & strItemOrc.sDTA_DURACAO.Replace("'", "''") & "'"
            End If
            If strItemOrc.sDTA_FABRICACAO Is Nothing OrElse strItemOrc.sDTA_FABRICACAO = String.Empty Then
                strItemOrc.sDTA_FABRICACAO = "NULL"
            Else
                strItemOrc.sDTA_FABRICACAO = "'" & strItemOrc.sDTA_FABRICACAO.Replace("'", "''") & "'"
            End If
            If strItemOrc.sDTA_ORCAMENTO Is Nothing OrElse strItemOrc.sDTA_ORCAMENTO = String.Empty Then
                strItemOrc.sDTA_ORCAMENTO = "NULL"
            Else
                strItemOrc.sDTA_ORCAMENTO = "'" & strItemOrc.sDTA_ORCAMENTO.Replace("'", "''") & "'"
            End If
            If strItemOrc.sDTA_VENCIMENTO Is Nothing OrElse strItemOrc.sDTA_VENCIMENTO = String.Empty Then
                strItemOrc.sDTA_VENCIMENTO = "NULL"
            Else
                strItemOrc.sDTA_VENCIMENTO = "'" & strItemOrc.sDTA_VENCIMENTO.Replace("'", "''") & "'"
            End If
            If strItemOrc.sIDE_SEQFIS Is Nothing OrElse strItemOrc.sIDE_SEQFIS = String.Empty Then
                strItemOrc.sIDE_SEQFIS = "NULL"
            Else
                strItemOrc.sIDE_SEQFIS = "'" & strItemOrc.sIDE_SEQFIS.Replace("'", "''") & "'"
            End If
            If strItemOrc.sNRO_LOTE Is Nothing OrElse strItemOrc.sNRO_LOTE = String.Empty Then
                strItemOrc.sNRO_LOTE = "NULL"
            Else
                strItemOrc.sNRO_LOTE = "'" & strItemOrc.sNRO_LOTE.Replace("'", "''") & "'"
            End If
            If strItemOrc.sNRO_ORCAMENTO Is Nothing OrElse strItemOrc.sNRO_ORCAMENTO = String.Empty Then
                strItemOrc.sNRO_ORCAMENTO = "NULL"
            Else
                strItemOrc.sNRO_ORCAMENTO = "'" & strItemOrc.sNRO_ORCAMENTO.Replace("'", "''") & "'"
            End If
            ' From here on the status holds its literal form, for example 'C' with the quotes. The
            ' same literal feeds both the INSERT value and the UPDATE assignment.
            If strItemOrc.sSTS_ITEM_ORCAMENTO Is Nothing OrElse strItemOrc.sSTS_ITEM_ORCAMENTO = String.Empty Then
                strItemOrc.sSTS_ITEM_ORCAMENTO = "NULL"
            Else
                strItemOrc.sSTS_ITEM_ORCAMENTO = "'" & strItemOrc.sSTS_ITEM_ORCAMENTO.Replace("'", "''") & "'"
            End If
            If strItemOrc.sNRO_TROCA Is Nothing OrElse strItemOrc.sNRO_TROCA = String.Empty Then
                strItemOrc.sNRO_TROCA = "NULL"
            Else
                strItemOrc.sNRO_TROCA = "'" & strItemOrc.sNRO_TROCA.Replace("'", "''") & "'"
            End If
            If strItemOrc.sDTA_TROCA Is Nothing OrElse strItemOrc.sDTA_TROCA = String.Empty Then
                strItemOrc.sDTA_TROCA = "NULL"
            Else
                strItemOrc.sDTA_TROCA = "'" & strItemOrc.sDTA_TROCA.Replace("'", "''") & "'"
            End If
            If strItemOrc.sCOD_LOJA_TROCA Is Nothing OrElse strItemOrc.sCOD_LOJA_TROCA = String.Empty Then
                strItemOrc.sCOD_LOJA_TROCA = "NULL"
            Else
                strItemOrc.sCOD_LOJA_TROCA = "'" & strItemOrc.sCOD_LOJA_TROCA.Replace("'", "''") & "'"
            End If
            If strItemOrc.sDSC_OPERADORA Is Nothing OrElse strItemOrc.sDSC_OPERADORA = String.Empty Then
                strItemOrc.sDSC_OPERADORA = "NULL"
            Else
                strItemOrc.sDSC_OPERADORA = "'" & strItemOrc.sDSC_OPERADORA.Replace("'", "''") & "'"
            End If
            If strItemOrc.sNRO_CARTAO Is Nothing OrElse strItemOrc.sNRO_CARTAO = String.Empty Then
                strItemOrc.sNRO_CARTAO = "NULL"
            Else
                strItemOrc.sNRO_CARTAO = "'" & strItemOrc.sNRO_CARTAO.Replace("'", "''") & "'"
            End If
            If strItemOrc.sNRO_NSU Is Nothing OrElse strItemOrc.sNRO_NSU = String.Empty Then
                strItemOrc.sNRO_NSU = "NULL"
            Else
                strItemOrc.sNRO_NSU = "'" & strItemOrc.sNRO_NSU.Replace("'", "''") & "'"
            End If
            If strItemOrc.sSTS_PBM Is Nothing OrElse strItemOrc.sSTS_PBM = String.Empty Then
                strItemOrc.sSTS_PBM = "NULL"
            Else
                strItemOrc.sSTS_PBM = "'" & strItemOrc.sSTS_PBM.Replace("'", "''") & "'"
            End If
            If strItemOrc.sDTA_TRANSACAO Is Nothing OrElse strItemOrc.sDTA_TRANSACAO = String.Empty Then
                strItemOrc.sDTA_TRANSACAO = "NULL"
            Else
                strItemOrc.sDTA_TRANSACAO = "'" & strItemOrc.sDTA_TRANSACAO.Replace("'", "''") & "'"
            End If
            If strItemOrc.sNRO_AUTORIZACAO Is Nothing OrElse strItemOrc.sNRO_AUTORIZACAO = String.Empty Then
                strItemOrc.sNRO_AUTORIZACAO = "NULL"
            Else
                strItemOrc.sNRO_AUTORIZACAO = "'" & strItemOrc.sNRO_AUTORIZACAO.Replace("'", "''") & "'"
            End If
            If strItemOrc.sNRO_MOV_LOTE Is Nothing OrElse strItemOrc.sNRO_MOV_LOTE = String.Empty Then
                strItemOrc.sNRO_MOV_LOTE = "NULL"
            Else
                strItemOrc.sNRO_MOV_LOTE = "'" & strItemOrc.sNRO_MOV_LOTE.Replace("'", "''") & "'"
            End If
            If strItemOrc.sDTA_MOV_LOTE Is Nothing OrElse strItemOrc.sDTA_MOV_LOTE = String.Empty Then
                strItemOrc.sDTA_MOV_LOTE = "NULL"
            Else
                strItemOrc.sDTA_MOV_LOTE = "'" & strItemOrc.sDTA_MOV_LOTE.Replace("'", "''") & "'"
            End If

            ' The existence test and the UPDATE WHERE at the end filter on the same five columns.
            ' If a key column is added or removed, both must change together, or the ELSE branch
            ' could update rows other than the one the test looked for.
            strSQL = " IF NOT EXISTS (SELECT COD_PRODUTO FROM TB_ITENS_ORCAMENTO " & vbCrLf &
                     "              WHERE COD_LOJA=" & strItemOrc.sCOD_LOJA & " AND COD_PRODUTO=" & strItemOrc.sCOD_PRODUTO & vbCrLf &
                     "                 AND NRO_ORCAMENTO=" & strItemOrc.sNRO_ORCAMENTO & " AND DTA_ORCAMENTO=" & strItemOrc.sDTA_ORCAMENTO & vbCrLf &
                     "                 AND IDE_SEQFIS=" & strItemOrc.sIDE_SEQFIS & ") " & vbCrLf &
                     "   BEGIN" & vbCrLf
            ' The column list and the VALUES list pair up by position, so a new column must be
            ' added at the same place in both. DTA_ULT_ALTERACAO takes the server's GETDATE()
            ' rather than a structure field. Decimals become text through ToString, which has no
            ' group separators by default, so replacing the comma is enough: 12,5 under a comma
            ' culture becomes 12.5. iDIA_DURACAO is an integer and is concatenated as is.
            strSQL = strSQL +
                     "      INSERT INTO TB_ITENS_ORCAMENTO(" & vbCrLf &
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
                     "         NRO_AUTORIZACAO, " & vbCrLf &
                     "         QTD_IMPRIME, " & vbCrLf &
                     "         NRO_MOV_LOTE, " & vbCrLf &
                     "         DTA_MOV_LOTE " & vbCrLf &
                     "      ) VALUES (" & vbCrLf &
                     "         " & strItemOrc.sNRO_ORCAMENTO & ", " & vbCrLf &
                     "         " & strItemOrc.sDTA_ORCAMENTO & ", " & vbCrLf &
                     "         " & strItemOrc.sCOD_LOJA & ", " & vbCrLf &
                     "         " & strItemOrc.sCOD_PRODUTO & ", " & vbCrLf &
                     "         " & strItemOrc.sIDE_SEQFIS & "," & vbCrLf &
                     "         " & strItemOrc.sDSC_PRODUTO & ", " & vbCrLf &
                     "         " & strItemOrc.dPER_DESC_1.ToString.Replace(",", ".") & ", " & vbCrLf &
                     "         " & strItemOrc.dPER_DESC_2.ToString.Replace(",", ".") & ", " & vbCrLf &
                     "         " & strItemOrc.dPER_DESC_3.ToString.Replace(",", ".") & ", " & vbCrLf &
                     "         " & strItemOrc.dVLR_DESC_1.ToString.Replace(",", ".") & ", " & vbCrLf &
                     "         " & strItemOrc.dVLR_DESC_2.ToString.Replace(",", ".") & "," & vbCrLf &
                     "         " & strItemOrc.dVLR_DESC_3.ToString.Replace(",", ".") & ", " & vbCrLf &
                     "         " & strItemOrc.sCOD_VENDEDOR & ", " & vbCrLf &
                     "         " & strItemOrc.dVLR_LIQUIDO.ToString.Replace(",", ".") & ", " & vbCrLf &
                     "         " & strItemOrc.dVLR_ITEM.ToString.Replace(",", ".") & ", " & vbCrLf &
                     "         " & strItemOrc.dVLR_REEMBOLSO.ToString.Replace(",", ".") & ", " & vbCrLf &
                     "         " & strItemOrc.sSTS_ITEM_ORCAMENTO & ", " & vbCrLf &
                     "         " & strItemOrc.iDIA_DURACAO & ", " & vbCrLf &
                     "         " & strItemOrc.sDTA_DURACAO & ", " & vbCrLf &
                     "         " & strItemOrc.dQTD_ATENDIDO.ToString.Replace(",", ".") & ", " & vbCrLf &
                     "         " & strItemOrc.dQTD_PEDIDO.ToString.Replace(",", ".") & ", " & vbCrLf &
                     "         " & strItemOrc.sNRO_LOTE & ", " & vbCrLf &
                     "         " & strItemOrc.sDTA_FABRICACAO & ", " & vbCrLf &
                     "         " & strItemOrc.sDTA_VENCIMENTO & ", " & vbCrLf &
                     "         " & strItemOrc.sCOD_ADMINISTRADOR & ", " & vbCrLf &
                     "         " & strItemOrc.sCOD_PROMOCAO & ", " & vbCrLf &
                     "         " & strItemOrc.sNRO_TROCA & ", " & vbCrLf &
                     "         GETDATE(), " & vbCrLf &
                     "         " & strItemOrc.sDTA_TROCA & ", " & vbCrLf &
                     "         " & strItemOrc.sCOD_LOJA_TROCA & ", " & vbCrLf &
                     "         " & strItemOrc.sDSC_OPERADORA & ", " & vbCrLf &
                     "         " & strItemOrc.sNRO_CARTAO & ", " & vbCrLf &
                     "         " & strItemOrc.sSTS_PBM & ", " & vbCrLf &
                     "         " & strItemOrc.sDTA_TRANSACAO & ", " & vbCrLf &
                     "         " & strItemOrc.sNRO_NSU & "," & vbCrLf &
                     "         " & strItemOrc.sNRO_AUTORIZACAO & ", " & vbCrLf &
                     "         " & strItemOrc.dQTD_IMPRIME.ToString.Replace(",", ".") & "," & vbCrLf &
                     "         " & strItemOrc.sNRO_MOV_LOTE & "," & vbCrLf &
                     "         " & strItemOrc.sDTA_MOV_LOTE & ") " & vbCrLf
            ' The INSERT and UPDATE halves are joined into a single batch, so the caller runs one
            ' command and the server chooses the branch.
            strSQL = strSQL + "   END " & vbCrLf &
                     "      ELSE " & vbCrLf &
                     "   BEGIN" & vbCrLf
            ' The UPDATE sets every non-key column the INSERT writes, except QTD_ATENDIDO and the
            ' conditional QTD_PEDIDO. The key columns appear only in the WHERE, so they are never
            ' changed by this branch.
            strSQL = strSQL +
                     "      UPDATE TB_ITENS_ORCAMENTO SET " & vbCrLf &
                     "         DSC_PRODUTO=" & strItemOrc.sDSC_PRODUTO & ", " & vbCrLf &
                     "         PER_DESC_1=" & strItemOrc.dPER_DESC_1.ToString.Replace(",", ".") & ", " & vbCrLf &
                     "         PER_DESC_2=" & strItemOrc.dPER_DESC_2.ToString.Replace(",", ".") & ", " & vbCrLf &
                     "         PER_DESC_3=" & strItemOrc.dPER_DESC_3.ToString.Replace(",", ".") & ", " & vbCrLf &
                     "         VLR_DESC_1=" & strItemOrc.dVLR_DESC_1.ToString.Replace(",", ".") & ", " & vbCrLf &
                     "         VLR_DESC_2=" & strItemOrc.dVLR_DESC_2.ToString.Replace(",", ".") & ", " & vbCrLf &
                     "         VLR_DESC_3=" & strItemOrc.dVLR_DESC_3.ToString.Replace(",", ".") & ", " & vbCrLf &
                     "         COD_VENDEDOR=" & strItemOrc.sCOD_VENDEDOR & ", " & vbCrLf &
                     "         VLR_LIQUIDO=" & strItemOrc.dVLR_LIQUIDO.ToString.Replace(",", ".") & ", " & vbCrLf &
                     "         VLR_ITEM=" & strItemOrc.dVLR_ITEM.ToString.Replace(",", ".") & ", " & vbCrLf &
                     "         VLR_REEMBOLSO=" & strItemOrc.dVLR_REEMBOLSO.ToString.Replace(",", ".") & ", " & vbCrLf &
                     "         DIA_DURACAO=" & strItemOrc.iDIA_DURACAO & ", " & vbCrLf &
                     "         DTA_DURACAO=" & strItemOrc.sDTA_DURACAO & ", " & vbCrLf &
                     "         STS_ITEM_ORCAMENTO=" & strItemOrc.sSTS_ITEM_ORCAMENTO & ", " & vbCrLf

            ' Each assignment fragment ends with its own ", ", so leaving this line out still
            ' gives well-formed SQL. The fragment that follows starts a fresh assignment.
            If Not Preco_Negociado Then
                strSQL = strSQL & "         QTD_PEDIDO=" & strItemOrc.dQTD_PEDIDO.ToString.Replace(",", ".") & ", " & vbCrLf
            End If

            ' NRO_AUTORIZACAO is the last assignment and has no trailing comma before WHERE. Any
            ' column added after it must move that comma. The WHERE repeats the existence test's
            ' keys, built from the same quoted literals.
            strSQL = strSQL +
                     "         NRO_LOTE=" & strItemOrc.sNRO_LOTE & ", " & vbCrLf &
                     "         NRO_MOV_LOTE = " & strItemOrc.sNRO_MOV_LOTE & ", " & vbCrLf &
                     "         DTA_MOV_LOTE = " & strItemOrc.sDTA_MOV_LOTE & ", " & vbCrLf &
                     "         DTA_FABRICACAO=" & strItemOrc.sDTA_FABRICACAO & ", " & vbCrLf &
                     "         DTA_VENCIMENTO=" & strItemOrc.sDTA_VENCIMENTO & ", " & vbCrLf &
                     "         COD_ADMINISTRADOR=" & strItemOrc.sCOD_ADMINISTRADOR & ", " & vbCrLf &
                     "         COD_PROMOCAO=" & strItemOrc.sCOD_PROMOCAO & ", " & vbCrLf &
                     "         NRO_TROCA= " & strItemOrc.sNRO_TROCA & ", " & vbCrLf &
                     "         DTA_TROCA= " & strItemOrc.sDTA_TROCA & ", " & vbCrLf &
                     "         COD_LOJA_TROCA= " & strItemOrc.sCOD_LOJA_TROCA & ", " & vbCrLf &
                     "         DTA_ULT_ALTERACAO=GETDATE(), " & vbCrLf &
                     "         DSC_OPERADORA = " & strItemOrc.sDSC_OPERADORA & ", " & vbCrLf &
                     "         NRO_CARTAO = " & strItemOrc.sNRO_CARTAO & ", " & vbCrLf &
                     "         STS_PBM = " & strItemOrc.sSTS_PBM & ", " & vbCrLf &
                     "         DTA_TRANSACAO = " & strItemOrc.sDTA_TRANSACAO & ", " & vbCrLf &
                     "         NRO_NSU = " & strItemOrc.sNRO_NSU & ", " & vbCrLf &
                     "         QTD_IMPRIME = " & strItemOrc.dQTD_IMPRIME.ToString.Replace(",", ".") & ", " & vbCrLf &
                     "         NRO_AUTORIZACAO = " & strItemOrc.sNRO_AUTORIZACAO & vbCrLf &
                     "     WHERE " & vbCrLf &
                     "        COD_LOJA=" & strItemOrc.sCOD_LOJA & " And COD_PRODUTO=" & strItemOrc.sCOD_PRODUTO & vbCrLf &
                     "        And NRO_ORCAMENTO=" & strItemOrc.sNRO_ORCAMENTO & " And DTA_ORCAMENTO=" & strItemOrc.sDTA_ORCAMENTO & vbCrLf &
                     "        And IDE_SEQFIS=" & strItemOrc.sIDE_SEQFIS & vbCrLf &
                     "  END" & vbCrLf
        Catch ex As Exception
            ' Because of this, a failure here returns String.Empty instead of an exception, and
            ' the caller cannot tell from the result what went wrong.
            strSQL = String.Empty
        End Try
        ' On success this is the whole IF/ELSE batch, ending with END and a line break.
        Return strSQL
    End Function

    ''' <summary>
    ''' Builds an upsert batch for the budget's PBM row, keyed on budget number, store, and the day
    ''' part of the budget date. Strings are turned into literals with the same NULL-or-quoted rule,
    ''' here tested with String.IsNullOrEmpty. There is no Try, so any exception reaches the caller
    ''' instead of turning into an empty string.
    ''' </summary>
    Public Shared Function UpdateOrcamentoPbm(ByVal strOrcPbm As ClassEstrutura.TB_ORCAMENTO_PBM) As String
        If String.IsNullOrEmpty(strOrcPbm.sCOD_LOJA) Then
            strOrcPbm.sCOD_LOJA = "NULL"
        Else
            strOrcPbm.sCOD_LOJA = "'" & strOrcPbm.sCOD_LOJA.Replace("'", "''") & "'"
        End If
        If String.IsNullOrEmpty(strOrcPbm.sNRO_ORCAMENTO) Then
            strOrcPbm.sNRO_ORCAMENTO = "NULL"
        Else
            strOrcPbm.sNRO_ORCAMENTO = "'" & strOrcPbm.sNRO_ORCAMENTO.Replace("'", "''") & "'"
        End If
        ' The date has two uses: as a full quoted literal in the INSERT, and, with its quotes
        ' stripped, cut to its first eight characters for the key comparison. It therefore has to
        ' start with yyyyMMdd. If it is empty, it becomes NULL, which is four characters long, so
        ' Substring(0, 8) throws ArgumentOutOfRangeException.
        If String.IsNullOrEmpty(strOrcPbm.sDTA_ORCAMENTO) Then
            strOrcPbm.sDTA_ORCAMENTO = "NULL"
        Else
            strOrcPbm.sDTA_ORCAMENTO = "'" & strOrcPbm.sDTA_ORCAMENTO.Replace("'", "''") & "'"
        End If
        If String.IsNullOrEmpty(strOrcPbm.sNRO_AUTORIZACAO) Then
            strOrcPbm.sNRO_AUTORIZACAO = "NULL"
        Else
            strOrcPbm.sNRO_AUTORIZACAO = "'" & strOrcPbm.sNRO_AUTORIZACAO.Replace("'", "''") & "'"
        End If
        If String.IsNullOrEmpty(strOrcPbm.sNRO_CARTAO) Then
            strOrcPbm.sNRO_CARTAO = "NULL"
        Else
            strOrcPbm.sNRO_CARTAO = "'" & strOrcPbm.sNRO_CARTAO.Replace("'", "''") & "'"
        End If
        If String.IsNullOrEmpty(strOrcPbm.sCOD_PBM) Then
            strOrcPbm.sCOD_PBM = "NULL"
        Else
            strOrcPbm.sCOD_PBM = "'" & strOrcPbm.sCOD_PBM.Replace("'", "''") & "'"
        End If
        If String.IsNullOrEmpty(strOrcPbm.sFLG_FIDELIDADE) Then
            strOrcPbm.sFLG_FIDELIDADE = "NULL"
        Else
            strOrcPbm.sFLG_FIDELIDADE = "'" & strOrcPbm.sFLG_FIDELIDADE.Replace("'", "''") & "'"
        End If
        If String.IsNullOrEmpty(strOrcPbm.sFLG_PROGRAMA) Then
            strOrcPbm.sFLG_PROGRAMA = "NULL"
        Else
            strOrcPbm.sFLG_PROGRAMA = "'" & strOrcPbm.sFLG_PROGRAMA.Replace("'", "''") & "'"
        End If
        If String.IsNullOrEmpty(strOrcPbm.sFLG_SENHA) Then
            strOrcPbm.sFLG_SENHA = "NULL"
        Else
            strOrcPbm.sFLG_SENHA = "'" & strOrcPbm.sFLG_SENHA.Replace("'", "''") & "'"
        End If
        If String.IsNullOrEmpty(strOrcPbm.sCOD_CONVENIO) Then
            strOrcPbm.sCOD_CONVENIO = "NULL"
        Else
            strOrcPbm.sCOD_CONVENIO = "'" & strOrcPbm.sCOD_CONVENIO.Replace("'", "''") & "'"
        End If

        ' The key test compares CONVERT(VARCHAR, DTA_ORCAMENTO, 112), which yields yyyymmdd, with
        ' those eight characters. Any time part is ignored for matching, while the INSERT still
        ' stores the full value supplied. QTD_PONTOS is a decimal written with its comma replaced
        ' by a dot, like the amounts in the item builder.
        Dim strSQL As String = "IF NOT EXISTS(SELECT NRO_ORCAMENTO FROM TB_ORCAMENTO_PBM " & vbCrLf &
                                    vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "WHERE " & vbCrLf &
                                    vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "NRO_ORCAMENTO = " & strOrcPbm.sNRO_ORCAMENTO & " AND " & vbCrLf &
                                    vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "CONVERT(VARCHAR,DTA_ORCAMENTO,112) = '" & strOrcPbm.sDTA_ORCAMENTO.Replace("'", "").Substring(0, 8) & "' AND " & vbCrLf &
                                    vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "COD_LOJA = " & strOrcPbm.sCOD_LOJA & ")" & vbCrLf &
                                    "BEGIN" & vbCrLf &
                                    vbTab & vbTab & "INSERT INTO TB_ORCAMENTO_PBM(" & vbCrLf &
                                    vbTab & vbTab & vbTab & vbTab & vbTab & "NRO_ORCAMENTO," & vbCrLf &
                                    vbTab & vbTab & vbTab & vbTab & vbTab & "DTA_ORCAMENTO," & vbCrLf &
                                    vbTab & vbTab & vbTab & vbTab & vbTab & "COD_LOJA," & vbCrLf &
                                    vbTab & vbTab & vbTab & vbTab & vbTab & "COD_PBM," & vbCrLf &
                                    vbTab & vbTab & vbTab & vbTab & vbTab & "NRO_CARTAO," & vbCrLf &
                                    vbTab & vbTab & vbTab & vbTab & vbTab & "NRO_AUTORIZACAO," & vbCrLf &
                                    vbTab & vbTab & vbTab & vbTab & vbTab & "FLG_FIDELIDADE," & vbCrLf &
                                    vbTab & vbTab & vbTab & vbTab & vbTab & "FLG_PROGRAMA," & vbCrLf &
                                    vbTab & vbTab & vbTab & vbTab & vbTab & "FLG_SENHA," & vbCrLf &
                                    vbTab & vbTab & vbTab & vbTab & vbTab & "COD_CONVENIO," & vbCrLf &
                                    vbTab & vbTab & vbTab & vbTab & vbTab & "QTD_PONTOS)" & vbCrLf &
                                    vbTab & vbTab & vbTab & vbTab & vbTab & "Values(" & vbCrLf &
                                    vbTab & vbTab & vbTab & vbTab & vbTab & strOrcPbm.sNRO_ORCAMENTO & "," & vbCrLf &
                                    vbTab & vbTab & vbTab & vbTab & vbTab & strOrcPbm.sDTA_ORCAMENTO & "," & vbCrLf &
                                    vbTab & vbTab & vbTab & vbTab & vbTab & strOrcPbm.sCOD_LOJA & "," & vbCrLf &
                                    vbTab & vbTab & vbTab & vbTab & vbTab & strOrcPbm.sCOD_PBM & "," & vbCrLf &
                                    vbTab & vbTab & vbTab & vbTab & vbTab & strOrcPbm.sNRO_CARTAO & "," & vbCrLf &
                                    vbTab & vbTab & vbTab & vbTab & vbTab & strOrcPbm.sNRO_AUTORIZACAO & "," & vbCrLf &
                                    vbTab & vbTab & vbTab & vbTab & vbTab & strOrcPbm.sFLG_FIDELIDADE & "," & vbCrLf &
                                    vbTab & vbTab & vbTab & vbTab & vbTab & strOrcPbm.sFLG_PROGRAMA & "," & vbCrLf &
                                    vbTab & vbTab & vbTab & vbTab & vbTab & strOrcPbm.sFLG_SENHA & "," & vbCrLf &
                                    vbTab & vbTab & vbTab & vbTab & vbTab & strOrcPbm.sCOD_CONVENIO & "," & vbCrLf &
                                    vbTab & vbTab & vbTab & vbTab & vbTab & strOrcPbm.dQTD_PONTOS.ToString.Replace(",", ".") & ")" & vbCrLf &
                                    "END" & vbCrLf &
                                    "ELSE" & vbCrLf &
                                    "BEGIN" & vbCrLf &
                                    vbTab & "  UPDATE TB_ORCAMENTO_PBM SET " & vbCrLf &
                                    vbTab & vbTab & vbTab & "  COD_PBM = " & strOrcPbm.sCOD_PBM & "," & vbCrLf &
                                    vbTab & vbTab & vbTab & "  NRO_CARTAO = " & strOrcPbm.sNRO_CARTAO & "," & vbCrLf &
                                    vbTab & vbTab & vbTab & "  NRO_AUTORIZACAO = " & strOrcPbm.sNRO_AUTORIZACAO & "," & vbCrLf &
                                    vbTab & vbTab & vbTab & "  FLG_FIDELIDADE = " & strOrcPbm.sFLG_FIDELIDADE & "," & vbCrLf &
                                    vbTab & vbTab & vbTab & "  FLG_PROGRAMA = " & strOrcPbm.sFLG_PROGRAMA & "," & vbCrLf &
                                    vbTab & vbTab & vbTab & "  FLG_SENHA = " & strOrcPbm.sFLG_SENHA & "," & vbCrLf &
                                    vbTab & vbTab & vbTab & "  COD_CONVENIO = " & strOrcPbm.sCOD_CONVENIO & "," & vbCrLf &
                                    vbTab & vbTab & vbTab & "  QTD_PONTOS = " & strOrcPbm.dQTD_PONTOS.ToString.Replace(",", ".") & vbCrLf &
                                    vbTab & vbTab & vbTab & "  WHERE " & vbCrLf &
                                    vbTab & vbTab & vbTab & "  NRO_ORCAMENTO = " & strOrcPbm.sNRO_ORCAMENTO & " AND " & vbCrLf &
                                    vbTab & vbTab & vbTab & "  CONVERT(VARCHAR,DTA_ORCAMENTO,112) = '" & strOrcPbm.sDTA_ORCAMENTO.Replace("'", "").Substring(0, 8) & "' AND " & vbCrLf &
                                    vbTab & vbTab & vbTab & "  COD_LOJA = " & strOrcPbm.sCOD_LOJA & vbCrLf &
                                    "END" & vbCrLf

        ' The UPDATE branch rewrites every non-key column listed in the INSERT and leaves the
        ' three key columns as they are.
        Return strSQL
    End Function

    ''' <summary>
    ''' Builds a plain UPDATE of one item's QTD_IMPRIME with no existence check, so when no row
    ''' matches the five keys nothing changes and no row is created. Every string argument is always
    ''' quoted after doubling its quotes. Nothing or "" passed to Replace gives Nothing, which &amp;
    ''' joins as "", so such an argument becomes '' rather than NULL, unlike the two builders above.
    ''' </summary>
    Public Shared Function UpdateQtdImprime(ByVal sCodLoja As String,
                                            ByVal sNroOrc As String,
                                            ByVal sDtaOrc As String,
                                            ByVal sCodProd As String,
                                            ByVal iIdeSeqfis As Integer,
                                            ByVal dQtdImprime As Decimal) As String
        ' iIdeSeqfis is an Integer and goes in unquoted. The quantity follows the same
        ' comma-to-dot rule, so 2,5 under a comma-decimal culture becomes 2.5 and a whole number 3
        ' stays 3.
        Return " UPDATE TB_ITENS_ORCAMENTO SET " & vbCrLf &
               " QTD_IMPRIME = " & dQtdImprime.ToString.Replace(",", ".") & vbCrLf &
               " WHERE " & vbCrLf &
               " COD_PRODUTO = '" & Replace(sCodProd, "'", "''") & "' AND " & vbCrLf &
               " COD_LOJA = '" & Replace(sCodLoja, "'", "''") & "' AND " & vbCrLf &
               " NRO_ORCAMENTO = '" & Replace(sNroOrc, "'", "''") & "' AND " & vbCrLf &
               " DTA_ORCAMENTO = '" & Replace(sDtaOrc, "'", "''") & "' AND " & vbCrLf &
               " IDE_SEQFIS = " & iIdeSeqfis & ""

    End Function

End Class
