' Builds T-SQL batch text that inserts or updates one row in TB_ITENS_ORCAMENTO_REMOTO or in
' TB_ITENS_RECEITA, and returns the text without running it. Each function first turns the string
' fields of the record it receives into text that can be written into SQL. It then concatenates an
' IF NOT EXISTS check, an INSERT branch and an ELSE UPDATE branch, all keyed on the columns that
' identify the row. The functions share no state and open no connection, so executing the returned
' batch is left to the caller. The main difference between them is empty text: the budget-item
' function stores SQL NULL, while the prescription function stores an empty string.
Imports System.Security
Imports System.Security.Cryptography
Partial Public Class ClassCommand

#Region "Insert"

    'InsertItensOrcRemoto
    Public Shared Function InsertItensOrcRemoto(ByVal strItem As Almevik.ClassEstrutura.TB_ITENS_ORCAMENTO_REMOTA) As String

        ' Every string field goes through the same rewrite. Nothing or empty becomes the bare
        ' keyword NULL; any other value has each single quote doubled and is wrapped in quotes, so
        ' O'BRIEN becomes 'O''BRIEN'. After this series of blocks the fields hold finished SQL
        ' literals rather than raw values, which is why the statement below concatenates them with
        ' no quotes of its own. The fields are rewritten directly on strItem.
        If strItem.sCOD_ADMINISTRADOR Is Nothing OrElse strItem.sCOD_ADMINISTRADOR = String.Empty Then
            strItem.sCOD_ADMINISTRADOR = "NULL"
        Else
            strItem.sCOD_ADMINISTRADOR = "'" & strItem.sCOD_ADMINISTRADOR.Replace("'", "''") & "'"
        End If
        ' COD_LOJA is one of the five columns that identify the row, both in the existence test
        ' and in the UPDATE's WHERE clause.
        If strItem.sCOD_LOJA Is Nothing OrElse strItem.sCOD_LOJA = String.Empty Then
            strItem.sCOD_LOJA = "NULL"
        Else
            strItem.sCOD_LOJA = "'" & strItem.sCOD_LOJA.Replace("'", "''") & "'"
        End If
        ' COD_PRODUTO is also part of the row key, so its literal form appears three times in the
        ' batch: in the test, in the INSERT values and in the WHERE clause.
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
        ' Date fields stay as the caller's text and are only quoted. Turning that text into a date
        ' is left to the server, so its format must be one the server accepts.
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
        ' IDE_SEQFIS is the last of the five key columns and is sent as a quoted string like the
        ' others.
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
        ' NRO_ORCAMENTO and DTA_ORCAMENTO together tie the item to its budget header and are both
        ' part of the row key.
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

        ' The exchange fields (NRO_TROCA, DTA_TROCA, COD_LOJA_TROCA) follow the same rule: a blank
        ' value writes NULL into both the INSERT and the UPDATE.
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

        ' The operator, card, NSU, PBM status, transaction date and authorization fields are
        ' converted the same way. An empty value clears the column on update instead of keeping
        ' its old content.
        If strItem.sDSC_OPERADORA Is Nothing OrElse strItem.sDSC_OPERADORA = String.Empty Then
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

        ' The batch is built as one string with a line break after each piece, so that it reads
        ' like a formatted script when logged or inspected.
        Dim strSql As String
        strSql = ""
        ' The existence test matches on COD_LOJA, COD_PRODUTO, NRO_ORCAMENTO, DTA_ORCAMENTO and
        ' IDE_SEQFIS. NOLOCK reads without taking shared locks. If any of these keys was blank it
        ' is now NULL, and col=NULL is not true under default ANSI_NULLS, so NOT EXISTS holds and
        ' the INSERT branch is taken.
        strSql = strSql & " IF NOT EXISTS (SELECT COD_PRODUTO FROM TB_ITENS_ORCAMENTO_REMOTO (NOLOCK) " & vbCrLf
        strSql = strSql & "              WHERE COD_LOJA=" & strItem.sCOD_LOJA &
                             " AND COD_PRODUTO=" & strItem.sCOD_PRODUTO & vbCrLf
        strSql = strSql & "                 AND NRO_ORCAMENTO=" & strItem.sNRO_ORCAMENTO &
                             " AND DTA_ORCAMENTO=" & strItem.sDTA_ORCAMENTO & vbCrLf
        strSql = strSql & "                 AND IDE_SEQFIS=" & strItem.sIDE_SEQFIS & ") " & vbCrLf

        ' The INSERT branch runs only when no row matches the five key columns.
        strSql = strSql & "   BEGIN" & vbCrLf
        ' Column names here are matched to the VALUES list by position only. Adding or moving a
        ' column means editing both lists at the same place.
        strSql = strSql & "      INSERT INTO TB_ITENS_ORCAMENTO_REMOTO(" & vbCrLf
        strSql = strSql & "         NRO_ORCAMENTO," & vbCrLf
        strSql = strSql & "         DTA_ORCAMENTO, " & vbCrLf
        strSql = strSql & "         COD_LOJA," & vbCrLf
        strSql = strSql & "         COD_PRODUTO," & vbCrLf
        strSql = strSql & "         IDE_SEQFIS," & vbCrLf
        strSql = strSql & "         DSC_PRODUTO," & vbCrLf
        strSql = strSql & "         PER_DESC_1," & vbCrLf
        strSql = strSql & "         PER_DESC_2," & vbCrLf
        strSql = strSql & "         PER_DESC_3," & vbCrLf
        strSql = strSql & "         VLR_DESC_1," & vbCrLf
        strSql = strSql & "         VLR_DESC_2," & vbCrLf
        strSql = strSql & "         VLR_DESC_3," & vbCrLf
        strSql = strSql & "         COD_VENDEDOR," & vbCrLf
        strSql = strSql & "         VLR_LIQUIDO," & vbCrLf
        strSql = strSql & "         VLR_ITEM," & vbCrLf
        strSql = strSql & "         VLR_REEMBOLSO," & vbCrLf
        strSql = strSql & "         STS_ITEM_ORCAMENTO," & vbCrLf
        strSql = strSql & "         DIA_DURACAO," & vbCrLf
        strSql = strSql & "         DTA_DURACAO," & vbCrLf
        strSql = strSql & "         QTD_ATENDIDO," & vbCrLf
        strSql = strSql & "         QTD_PEDIDO, " & vbCrLf
        strSql = strSql & "         NRO_LOTE," & vbCrLf
        strSql = strSql & "         DTA_FABRICACAO," & vbCrLf
        strSql = strSql & "         DTA_VENCIMENTO," & vbCrLf
        strSql = strSql & "         COD_ADMINISTRADOR," & vbCrLf
        strSql = strSql & "         COD_PROMOCAO," & vbCrLf
        strSql = strSql & "         NRO_TROCA," & vbCrLf
        strSql = strSql & "         DTA_ULT_ALTERACAO, " & vbCrLf
        strSql = strSql & "         DTA_TROCA, " & vbCrLf
        strSql = strSql & "         COD_LOJA_TROCA, " & vbCrLf
        strSql = strSql & "         DSC_OPERADORA, " & vbCrLf
        strSql = strSql & "         NRO_CARTAO, " & vbCrLf
        strSql = strSql & "         STS_PBM, " & vbCrLf
        strSql = strSql & "         DTA_TRANSACAO,  " & vbCrLf
        strSql = strSql & "         NRO_NSU, " & vbCrLf
        strSql = strSql & "         NRO_AUTORIZACAO " & vbCrLf
        ' The order of the values below mirrors the column list above, one entry per column, with
        ' DTA_ULT_ALTERACAO filled by GETDATE() in its slot.
        strSql = strSql & "      ) VALUES (" & vbCrLf
        strSql = strSql & "         " & strItem.sNRO_ORCAMENTO & ", " & vbCrLf
        strSql = strSql & "         " & strItem.sDTA_ORCAMENTO & ", " & vbCrLf
        strSql = strSql & "         " & strItem.sCOD_LOJA & ", " & vbCrLf
        strSql = strSql & "         " & strItem.sCOD_PRODUTO & ", " & vbCrLf
        strSql = strSql & "         " & strItem.sIDE_SEQFIS & "," & vbCrLf
        strSql = strSql & "         " & strItem.sDSC_PRODUTO & ", " & vbCrLf
        ' Numeric fields are written without quotes. ToString uses the current culture, so under a
        ' culture that uses a decimal comma, 12,5 becomes 12.5, which T-SQL reads as a number;
        ' under a dot culture the Replace changes nothing.
        strSql = strSql & "         " & strItem.dPER_DESC_1.ToString.Replace(",", ".") & ", " & vbCrLf
        strSql = strSql & "         " & strItem.dPER_DESC_2.ToString.Replace(",", ".") & ", " & vbCrLf
        strSql = strSql & "         " & strItem.dPER_DESC_3.ToString.Replace(",", ".") & ", " & vbCrLf
        strSql = strSql & "         " & strItem.dVLR_DESC_1.ToString.Replace(",", ".") & ", " & vbCrLf
        strSql = strSql & "         " & strItem.dVLR_DESC_2.ToString.Replace(",", ".") & "," & vbCrLf
        strSql = strSql & "         " & strItem.dVLR_DESC_3.ToString.Replace(",", ".") & ", " & vbCrLf
        strSql = strSql & "         " & strItem.sCOD_VENDEDOR & ", " & vbCrLf
        strSql = strSql & "         " & strItem.dVLR_LIQUIDO.ToString.Replace(",", ".") & ", " & vbCrLf
        strSql = strSql & "         " & strItem.dVLR_ITEM.ToString.Replace(",", ".") & ", " & vbCrLf
        strSql = strSql & "         " & strItem.dVLR_REEMBOLSO.ToString.Replace(",", ".") & ", " & vbCrLf
        strSql = strSql & "         " & strItem.sSTS_ITEM_ORCAMENTO & ", " & vbCrLf
        ' iDIA_DURACAO is an integer and is turned into text by the & operator; it has no decimal
        ' part, so it needs no Replace.
        strSql = strSql & "         " & strItem.iDIA_DURACAO & ", " & vbCrLf
        strSql = strSql & "         " & strItem.sDTA_DURACAO & ", " & vbCrLf
        strSql = strSql & "         " & strItem.dQTD_ATENDIDO.ToString.Replace(",", ".") & ", " & vbCrLf
        strSql = strSql & "         " & strItem.dQTD_PEDIDO.ToString.Replace(",", ".") & ", " & vbCrLf
        strSql = strSql & "         " & strItem.sNRO_LOTE & ", " & vbCrLf
        strSql = strSql & "         " & strItem.sDTA_FABRICACAO & ", " & vbCrLf
        strSql = strSql & "         " & strItem.sDTA_VENCIMENTO & ", " & vbCrLf
        strSql = strSql & "         " & strItem.sCOD_ADMINISTRADOR & ", " & vbCrLf
        strSql = strSql & "         " & strItem.sCOD_PROMOCAO & ", " & vbCrLf
        strSql = strSql & "         " & strItem.sNRO_TROCA & ", " & vbCrLf
        ' The last-change timestamp comes from the database server's clock, not from the record.
        strSql = strSql & "         GETDATE(), " & vbCrLf
        strSql = strSql & "         " & strItem.sDTA_TROCA & ", " & vbCrLf
        strSql = strSql & "         " & strItem.sCOD_LOJA_TROCA & ", " & vbCrLf
        strSql = strSql & "         " & strItem.sDSC_OPERADORA & ", " & vbCrLf
        strSql = strSql & "         " & strItem.sNRO_CARTAO & ", " & vbCrLf
        strSql = strSql & "         " & strItem.sSTS_PBM & ", " & vbCrLf
        strSql = strSql & "         " & strItem.sDTA_TRANSACAO & ", " & vbCrLf
        strSql = strSql & "         " & strItem.sNRO_NSU & "," & vbCrLf
        ' NRO_AUTORIZACAO closes the VALUES list, so it has no trailing comma.
        strSql = strSql & "         " & strItem.sNRO_AUTORIZACAO & ") " & vbCrLf
        strSql = strSql & "   END " & vbCrLf

        ' The UPDATE branch runs when a row with the same five key columns already exists. The key
        ' columns are left out of SET, and every other column is overwritten with the record's
        ' current values.
        strSql = strSql & "   ELSE " & vbCrLf
        strSql = strSql & "   BEGIN" & vbCrLf
        strSql = strSql & "      UPDATE TB_ITENS_ORCAMENTO_REMOTO SET " & vbCrLf
        strSql = strSql & "         DSC_PRODUTO=" & strItem.sDSC_PRODUTO & ", " & vbCrLf
        strSql = strSql & "         PER_DESC_1=" & strItem.dPER_DESC_1.ToString.Replace(",", ".") & ", " & vbCrLf
        strSql = strSql & "         PER_DESC_2=" & strItem.dPER_DESC_2.ToString.Replace(",", ".") & ", " & vbCrLf
        strSql = strSql & "         PER_DESC_3=" & strItem.dPER_DESC_3.ToString.Replace(",", ".") & ", " & vbCrLf
        strSql = strSql & "         VLR_DESC_1=" & strItem.dVLR_DESC_1.ToString.Replace(",", ".") & ", " & vbCrLf
        strSql = strSql & "         VLR_DESC_2=" & strItem.dVLR_DESC_2.ToString.Replace(",", ".") & ", " & vbCrLf
        strSql = strSql & "         VLR_DESC_3=" & strItem.dVLR_DESC_3.ToString.Replace(",", ".") & ", " & vbCrLf
        strSql = strSql & "         COD_VENDEDOR=" & strItem.sCOD_VENDEDOR & ", " & vbCrLf
        strSql = strSql & "         VLR_LIQUIDO=" & strItem.dVLR_LIQUIDO.ToString.Replace(",", ".") & ", " & vbCrLf
        strSql = strSql & "         VLR_ITEM=" & strItem.dVLR_ITEM.ToString.Replace(",", ".") & ", " & vbCrLf
        strSql = strSql & "         VLR_REEMBOLSO=" & strItem.dVLR_REEMBOLSO.ToString.Replace(",", ".") & ", " & vbCrLf
        strSql = strSql & "         DIA_DURACAO=" & strItem.iDIA_DURACAO & ", " & vbCrLf
        strSql = strSql & "         DTA_DURACAO=" & strItem.sDTA_DURACAO & ", " & vbCrLf
        strSql = strSql & "         QTD_ATENDIDO=" & strItem.dQTD_ATENDIDO.ToString.Replace(",", ".") & ", " & vbCrLf
        ' STS_ITEM_ORCAMENTO is placed in a different position here than in the INSERT list. That
        ' does not matter in a SET clause, because each assignment names its column.
        strSql = strSql & "         STS_ITEM_ORCAMENTO=" & strItem.sSTS_ITEM_ORCAMENTO & ", " & vbCrLf
        strSql = strSql & "         QTD_PEDIDO=" & strItem.dQTD_PEDIDO.ToString.Replace(",", ".") & ", " & vbCrLf
        strSql = strSql & "         NRO_LOTE=" & strItem.sNRO_LOTE & ", " & vbCrLf
        strSql = strSql & "         DTA_FABRICACAO=" & strItem.sDTA_FABRICACAO & ", " & vbCrLf
        strSql = strSql & "         DTA_VENCIMENTO=" & strItem.sDTA_VENCIMENTO & ", " & vbCrLf
        strSql = strSql & "         COD_ADMINISTRADOR=" & strItem.sCOD_ADMINISTRADOR & ", " & vbCrLf
        strSql = strSql & "         COD_PROMOCAO=" & strItem.sCOD_PROMOCAO & ", " & vbCrLf
        strSql = strSql & "         NRO_TROCA= " & strItem.sNRO_TROCA & ", " & vbCrLf
        strSql = strSql & "         DTA_TROCA= " & strItem.sDTA_TROCA & ", " & vbCrLf
        strSql = strSql & "         COD_LOJA_TROCA= " & strItem.sCOD_LOJA_TROCA & ", " & vbCrLf
        ' DTA_ULT_ALTERACAO is refreshed on every update, just as the INSERT branch stamps it on
        ' creation.
        strSql = strSql & "         DTA_ULT_ALTERACAO=GETDATE(), " & vbCrLf
        strSql = strSql & "         DSC_OPERADORA = " & strItem.sDSC_OPERADORA & ", " & vbCrLf
        strSql = strSql & "         NRO_CARTAO = " & strItem.sNRO_CARTAO & ", " & vbCrLf
        strSql = strSql & "         STS_PBM = " & strItem.sSTS_PBM & ", " & vbCrLf
        strSql = strSql & "         DTA_TRANSACAO = " & strItem.sDTA_TRANSACAO & ", " & vbCrLf
        strSql = strSql & "         NRO_NSU = " & strItem.sNRO_NSU & ", " & vbCrLf
        ' This is the last assignment in SET and is followed directly by WHERE, so it has no
        ' comma.
        strSql = strSql & "         NRO_AUTORIZACAO = " & strItem.sNRO_AUTORIZACAO & vbCrLf
        ' The WHERE clause repeats the same five key comparisons as the existence test. Both must
        ' stay in step, or the batch could check one set of rows and update another.
        strSql = strSql & "         WHERE " & vbCrLf
        strSql = strSql & "         COD_LOJA=" & strItem.sCOD_LOJA & " AND COD_PRODUTO=" & strItem.sCOD_PRODUTO & vbCrLf
        strSql = strSql & "         AND NRO_ORCAMENTO=" & strItem.sNRO_ORCAMENTO & " AND DTA_ORCAMENTO=" & strItem.sDTA_ORCAMENTO & vbCrLf
        strSql = strSql & "         AND IDE_SEQFIS=" & strItem.sIDE_SEQFIS & vbCrLf
        strSql = strSql & "  END" & vbCrLf
        ' Only the text is returned. Nothing has been executed at this point.
        Return strSql
    End Function

    ''' <summary>
    ''' Builds the same insert-or-update batch for a prescription line in TB_ITENS_RECEITA, keyed on
    ''' COD_LOJA, COD_PRODUTO, NRO_ORCAMENTO, DTA_ORCAMENTO, DTA_RECEITA and IDE_SEQFIS. Here the
    ''' fields are not pre-quoted: the quotes are written around each value in the SQL text below.
    ''' </summary>
    Public Shared Function InsertItensReceita(ByVal strItensReceita As VALNEVIK.ClassEstrutura.TB_ITENS_RECEITA) As String

        ' Nothing becomes an empty string; any other value only has its single quotes doubled, so
        ' D'AVILA becomes D''AVILA. No surrounding quotes are added at this step. As a result, a
        ' missing value is stored as '' instead of NULL.
        If strItensReceita.sBAIRRO Is Nothing Then : strItensReceita.sBAIRRO = String.Empty : Else : strItensReceita.sBAIRRO = strItensReceita.sBAIRRO.Replace("'", "''") : End If
        If strItensReceita.sCOD_CID Is Nothing Then : strItensReceita.sCOD_CID = String.Empty : Else : strItensReceita.sCOD_CID = strItensReceita.sCOD_CID.Replace("'", "''") : End If
        If strItensReceita.sCOD_CLIENTE Is Nothing Then : strItensReceita.sCOD_CLIENTE = String.Empty : Else : strItensReceita.sCOD_CLIENTE = strItensReceita.sCOD_CLIENTE.Replace("'", "''") : End If
        If strItensReceita.sCOD_DEPENDENTE Is Nothing Then : strItensReceita.sCOD_DEPENDENTE = String.Empty : Else : strItensReceita.sCOD_DEPENDENTE = strItensReceita.sCOD_DEPENDENTE.Replace("'", "''") : End If
        If strItensReceita.sCOD_LOJA Is Nothing Then : strItensReceita.sCOD_LOJA = String.Empty : Else : strItensReceita.sCOD_LOJA = strItensReceita.sCOD_LOJA.Replace("'", "''") : End If
        If strItensReceita.sCOD_ORGAO Is Nothing Then : strItensReceita.sCOD_ORGAO = String.Empty : Else : strItensReceita.sCOD_ORGAO = strItensReceita.sCOD_ORGAO.Replace("'", "''") : End If
        If strItensReceita.sCOD_PRODUTO Is Nothing Then : strItensReceita.sCOD_PRODUTO = String.Empty : Else : strItensReceita.sCOD_PRODUTO = strItensReceita.sCOD_PRODUTO.Replace("'", "''") : End If
        If strItensReceita.sCOD_TIPO_DOCUMENTO Is Nothing Then : strItensReceita.sCOD_TIPO_DOCUMENTO = String.Empty : Else : strItensReceita.sCOD_TIPO_DOCUMENTO = strItensReceita.sCOD_TIPO_DOCUMENTO.Replace("'", "''") : End If
        If strItensReceita.sCOD_UF Is Nothing Then : strItensReceita.sCOD_UF = String.Empty : Else : strItensReceita.sCOD_UF = strItensReceita.sCOD_UF.Replace("'", "''") : End If
        If strItensReceita.sDSC_COMPRADOR Is Nothing Then : strItensReceita.sDSC_COMPRADOR = String.Empty : Else : strItensReceita.sDSC_COMPRADOR = strItensReceita.sDSC_COMPRADOR.Replace("'", "''") : End If
        If strItensReceita.sDSC_NOTIFICACAO Is Nothing Then : strItensReceita.sDSC_NOTIFICACAO = String.Empty : Else : strItensReceita.sDSC_NOTIFICACAO = strItensReceita.sDSC_NOTIFICACAO.Replace("'", "''") : End If
        If strItensReceita.sDSC_OBSERVACAO Is Nothing Then : strItensReceita.sDSC_OBSERVACAO = String.Empty : Else : strItensReceita.sDSC_OBSERVACAO = strItensReceita.sDSC_OBSERVACAO.Replace("'", "''") : End If
        If strItensReceita.sDSC_PACIENTE Is Nothing Then : strItensReceita.sDSC_PACIENTE = String.Empty : Else : strItensReceita.sDSC_PACIENTE = strItensReceita.sDSC_PACIENTE.Replace("'", "''") : End If
        ' DTA_ORCAMENTO and DTA_RECEITA are key columns taken as plain text. If either is Nothing,
        ' the key compares against '', and conversion of the text to a date is left to the server.
        If strItensReceita.sDTA_ORCAMENTO Is Nothing Then : strItensReceita.sDTA_ORCAMENTO = String.Empty : Else : strItensReceita.sDTA_ORCAMENTO = strItensReceita.sDTA_ORCAMENTO.Replace("'", "''") : End If
        If strItensReceita.sDTA_RECEITA Is Nothing Then : strItensReceita.sDTA_RECEITA = String.Empty : Else : strItensReceita.sDTA_RECEITA = strItensReceita.sDTA_RECEITA.Replace("'", "''") : End If
        If strItensReceita.sFLG_PROLONGADO Is Nothing Then : strItensReceita.sFLG_PROLONGADO = String.Empty : Else : strItensReceita.sFLG_PROLONGADO = strItensReceita.sFLG_PROLONGADO.Replace("'", "''") : End If
        If strItensReceita.sFLG_SEXO Is Nothing Then : strItensReceita.sFLG_SEXO = String.Empty : Else : strItensReceita.sFLG_SEXO = strItensReceita.sFLG_SEXO.Replace("'", "''") : End If
        If strItensReceita.sMUNICIPIO Is Nothing Then : strItensReceita.sMUNICIPIO = String.Empty : Else : strItensReceita.sMUNICIPIO = strItensReceita.sMUNICIPIO.Replace("'", "''") : End If
        If strItensReceita.sNOME_LOGRADOURO Is Nothing Then : strItensReceita.sNOME_LOGRADOURO = String.Empty : Else : strItensReceita.sNOME_LOGRADOURO = strItensReceita.sNOME_LOGRADOURO.Replace("'", "''") : End If
        If strItensReceita.sNRO_CEP Is Nothing Then : strItensReceita.sNRO_CEP = String.Empty : Else : strItensReceita.sNRO_CEP = strItensReceita.sNRO_CEP.Replace("'", "''") : End If
        If strItensReceita.sNRO_CRM Is Nothing Then : strItensReceita.sNRO_CRM = String.Empty : Else : strItensReceita.sNRO_CRM = strItensReceita.sNRO_CRM.Replace("'", "''") : End If
        If strItensReceita.sNRO_DOCUMENTO Is Nothing Then : strItensReceita.sNRO_DOCUMENTO = String.Empty : Else : strItensReceita.sNRO_DOCUMENTO = strItensReceita.sNRO_DOCUMENTO.Replace("'", "''") : End If
        If strItensReceita.sNRO_FONE Is Nothing Then : strItensReceita.sNRO_FONE = String.Empty : Else : strItensReceita.sNRO_FONE = strItensReceita.sNRO_FONE.Replace("'", "''") : End If
        If strItensReceita.sNRO_IDADE Is Nothing Then : strItensReceita.sNRO_IDADE = String.Empty : Else : strItensReceita.sNRO_IDADE = strItensReceita.sNRO_IDADE.Replace("'", "''") : End If
        If strItensReceita.sNRO_IMOVEL Is Nothing Then : strItensReceita.sNRO_IMOVEL = String.Empty : Else : strItensReceita.sNRO_IMOVEL = strItensReceita.sNRO_IMOVEL.Replace("'", "''") : End If
        ' This is the last string field to be rewritten. The integer and decimal fields used below
        ' need no quote handling.
        If strItensReceita.sNRO_ORCAMENTO Is Nothing Then : strItensReceita.sNRO_ORCAMENTO = String.Empty : Else : strItensReceita.sNRO_ORCAMENTO = strItensReceita.sNRO_ORCAMENTO.Replace("'", "''") : End If

        Dim strSQL As String
        ' The existence test uses six key columns, one more than the budget-item function, because
        ' DTA_RECEITA is part of the key. NOLOCK again reads without shared locks.
        strSQL = " IF NOT EXISTS(SELECT NRO_ORCAMENTO FROM TB_ITENS_RECEITA (NOLOCK) " & vbCrLf
        strSQL &= " WHERE  " & vbCrLf
        strSQL &= " COD_LOJA = '" & strItensReceita.sCOD_LOJA & "' AND  " & vbCrLf
        strSQL &= " COD_PRODUTO = '" & strItensReceita.sCOD_PRODUTO & "' AND  " & vbCrLf
        strSQL &= " NRO_ORCAMENTO = '" & strItensReceita.sNRO_ORCAMENTO & "' AND  " & vbCrLf
        strSQL &= " DTA_ORCAMENTO = '" & strItensReceita.sDTA_ORCAMENTO & "' AND  " & vbCrLf
        strSQL &= " DTA_RECEITA = '" & strItensReceita.sDTA_RECEITA & "' AND  " & vbCrLf
        ' iIDE_SEQFIS is an integer but is written inside quotes, so 3 becomes '3'. Any conversion
        ' to the column's type is left to the server.
        strSQL &= " IDE_SEQFIS  = '" & strItensReceita.iIDE_SEQFIS & "' ) " & vbCrLf
        strSQL &= " BEGIN " & vbCrLf
        ' The INSERT branch runs only when no row matches all six key columns. The column list
        ' must line up position by position with the VALUES list below.
        strSQL &= " 	INSERT INTO TB_ITENS_RECEITA ( " & vbCrLf
        strSQL &= " 		       COD_LOJA, " & vbCrLf
        strSQL &= " 		       COD_PRODUTO, " & vbCrLf
        strSQL &= " 		       NRO_ORCAMENTO, " & vbCrLf
        strSQL &= " 		       DTA_ORCAMENTO, " & vbCrLf
        strSQL &= " 		       DTA_RECEITA, " & vbCrLf
        strSQL &= " 		       IDE_SEQFIS, " & vbCrLf
        strSQL &= " 		       NRO_CRM, " & vbCrLf
        strSQL &= " 		       DSC_NOTIFICACAO, " & vbCrLf
        strSQL &= " 		       DSC_COMPRADOR, " & vbCrLf
        strSQL &= " 		       NRO_DOCUMENTO, " & vbCrLf
        strSQL &= " 		       FLG_SEXO, " & vbCrLf
        strSQL &= " 		       DSC_PACIENTE, " & vbCrLf
        strSQL &= " 		       COD_CID, " & vbCrLf
        strSQL &= " 		       FLG_PROLONGADO, " & vbCrLf
        strSQL &= " 		       NRO_IDADE, " & vbCrLf
        strSQL &= " 		       COD_UF, " & vbCrLf
        strSQL &= " 		       COD_ORGAO, " & vbCrLf
        strSQL &= " 	                       COD_TIPO_DOCUMENTO, " & vbCrLf
        strSQL &= " 		       QTD_RECEITA, " & vbCrLf
        strSQL &= " 		       COD_CLIENTE, " & vbCrLf
        strSQL &= " 		       COD_DEPENDENTE, " & vbCrLf
        strSQL &= " 		       NRO_CEP, " & vbCrLf
        strSQL &= " 		       NOME_LOGRADOURO, " & vbCrLf
        strSQL &= " 		       NRO_IMOVEL, " & vbCrLf
        strSQL &= " 		       BAIRRO, " & vbCrLf
        strSQL &= " 		       MUNICIPIO, " & vbCrLf
        strSQL &= " 		       NRO_FONE, " & vbCrLf
        strSQL &= " 		       DSC_OBSERVACAO, " & vbCrLf
        strSQL &= " 		       IDE_RECEITA) " & vbCrLf
        ' Every value, including the integer and decimal fields, is wrapped in single quotes here.
        ' The quotes doubled earlier keep each value inside its own literal.
        strSQL &= " 		       VALUES( " & vbCrLf
        strSQL &= " 		       '" & strItensReceita.sCOD_LOJA & "', " & vbCrLf
        strSQL &= " 		       '" & strItensReceita.sCOD_PRODUTO & "', " & vbCrLf
        strSQL &= " 		       '" & strItensReceita.sNRO_ORCAMENTO & "', " & vbCrLf
        strSQL &= " 		       '" & strItensReceita.sDTA_ORCAMENTO & "', " & vbCrLf
        strSQL &= " 		       '" & strItensReceita.sDTA_RECEITA & "', " & vbCrLf
        strSQL &= " 		       '" & strItensReceita.iIDE_SEQFIS & "', " & vbCrLf
        strSQL &= " 		       '" & strItensReceita.sNRO_CRM & "', " & vbCrLf
        strSQL &= " 		       '" & strItensReceita.sDSC_NOTIFICACAO & "', " & vbCrLf
        strSQL &= " 		       '" & strItensReceita.sDSC_COMPRADOR & "', " & vbCrLf
        strSQL &= " 		       '" & strItensReceita.sNRO_DOCUMENTO & "', " & vbCrLf
        strSQL &= " 		       '" & strItensReceita.sFLG_SEXO & "', " & vbCrLf
        strSQL &= " 		       '" & strItensReceita.sDSC_PACIENTE & "', " & vbCrLf
        strSQL &= " 		       '" & strItensReceita.sCOD_CID & "', " & vbCrLf
        strSQL &= " 		       '" & strItensReceita.sFLG_PROLONGADO & "', " & vbCrLf
        strSQL &= " 		       '" & strItensReceita.sNRO_IDADE & "', " & vbCrLf
        strSQL &= " 		       '" & strItensReceita.sCOD_UF & "', " & vbCrLf
        strSQL &= " 		       '" & strItensReceita.sCOD_ORGAO & "', " & vbCrLf
        strSQL &= " 		       '" & strItensReceita.sCOD_TIPO_DOCUMENTO & "', " & vbCrLf
        ' QTD_RECEITA has its culture decimal comma turned into a dot and is then quoted, so 2,5
        ' becomes '2.5'.
        strSQL &= " 		       '" & strItensReceita.dQTD_RECEITA.ToString.Replace(",", ".") & "', " & vbCrLf
        strSQL &= " 		       '" & strItensReceita.sCOD_CLIENTE & "', " & vbCrLf
        strSQL &= " 		       '" & strItensReceita.sCOD_DEPENDENTE & "', " & vbCrLf
        strSQL &= " 		       '" & strItensReceita.sNRO_CEP & "', " & vbCrLf
        strSQL &= " 		       '" & strItensReceita.sNOME_LOGRADOURO & "', " & vbCrLf
        strSQL &= " 		       '" & strItensReceita.sNRO_IMOVEL & "', " & vbCrLf
        strSQL &= " 		       '" & strItensReceita.sBAIRRO & "', " & vbCrLf
        strSQL &= " 		       '" & strItensReceita.sMUNICIPIO & "', " & vbCrLf
        strSQL &= " 		       '" & strItensReceita.sNRO_FONE & "', " & vbCrLf
        strSQL &= " 		       '" & strItensReceita.sDSC_OBSERVACAO & "', " & vbCrLf
        ' iIDE_RECEITA closes the VALUES list, so no comma follows it.
        strSQL &= " 		       '" & strItensReceita.iIDE_RECEITA & "') " & vbCrLf
        strSQL &= " END " & vbCrLf
        ' The UPDATE branch runs when the keyed row already exists. It rewrites every non-key
        ' column, and a field that was Nothing clears its column to ''.
        strSQL &= " ELSE " & vbCrLf
        strSQL &= " BEGIN " & vbCrLf
        strSQL &= " 		UPDATE TB_ITENS_RECEITA SET " & vbCrLf
        strSQL &= " 			NRO_CRM = '" & strItensReceita.sNRO_CRM & "', " & vbCrLf
        strSQL &= " 			DSC_NOTIFICACAO = '" & strItensReceita.sDSC_NOTIFICACAO & "', " & vbCrLf
        strSQL &= " 			DSC_COMPRADOR = '" & strItensReceita.sDSC_COMPRADOR & "', " & vbCrLf
        strSQL &= " 			NRO_DOCUMENTO = '" & strItensReceita.sNRO_DOCUMENTO & "', " & vbCrLf
        strSQL &= " 			FLG_SEXO = '" & strItensReceita.sFLG_SEXO & "', " & vbCrLf
        strSQL &= " 			DSC_PACIENTE = '" & strItensReceita.sDSC_PACIENTE & "', " & vbCrLf
        strSQL &= " 			COD_CID = '" & strItensReceita.sCOD_CID & "', " & vbCrLf
        strSQL &= " 			FLG_PROLONGADO = '" & strItensReceita.sFLG_PROLONGADO & "', " & vbCrLf
        strSQL &= " 			NRO_IDADE = '" & strItensReceita.sNRO_IDADE & "', " & vbCrLf
        strSQL &= " 			COD_UF = '" & strItensReceita.sCOD_UF & "', " & vbCrLf
        strSQL &= " 			COD_ORGAO = '" & strItensReceita.sCOD_ORGAO & "', " & vbCrLf
        strSQL &= " 			COD_TIPO_DOCUMENTO = '" & strItensReceita.sCOD_TIPO_DOCUMENTO & "', " & vbCrLf
        strSQL &= " 			QTD_RECEITA = '" & strItensReceita.dQTD_RECEITA.ToString.Replace(",", ".") & "', " & vbCrLf
        strSQL &= " 			COD_CLIENTE = '" & strItensReceita.sCOD_CLIENTE & "', " & vbCrLf
        strSQL &= " 			COD_DEPENDENTE = '" & strItensReceita.sCOD_DEPENDENTE & "', " & vbCrLf
        strSQL &= " 			NRO_CEP = '" & strItensReceita.sNRO_CEP & "', " & vbCrLf
        strSQL &= " 			NOME_LOGRADOURO = '" & strItensReceita.sNOME_LOGRADOURO & "', " & vbCrLf
        strSQL &= " 			NRO_IMOVEL = '" & strItensReceita.sNRO_IMOVEL & "', " & vbCrLf
        strSQL &= " 			BAIRRO = '" & strItensReceita.sBAIRRO & "', " & vbCrLf
        strSQL &= " 			MUNICIPIO = '" & strItensReceita.sMUNICIPIO & "', " & vbCrLf
        strSQL &= " 			NRO_FONE = '" & strItensReceita.sNRO_FONE & "', " & vbCrLf
        strSQL &= " 			DSC_OBSERVACAO = '" & strItensReceita.sDSC_OBSERVACAO & "', " & vbCrLf
        ' IDE_RECEITA is the last assignment and has no trailing comma before WHERE.
        strSQL &= " 			IDE_RECEITA = '" & strItensReceita.iIDE_RECEITA & "' " & vbCrLf
        ' The WHERE clause must match the six comparisons in the existence test above, so that the
        ' row found there is the row updated.
        strSQL &= " 			WHERE  " & vbCrLf
        strSQL &= " 			COD_LOJA = '" & strItensReceita.sCOD_LOJA & "' AND  " & vbCrLf
        strSQL &= " 			COD_PRODUTO = '" & strItensReceita.sCOD_PRODUTO & "' AND  " & vbCrLf
        strSQL &= " 			NRO_ORCAMENTO = '" & strItensReceita.sNRO_ORCAMENTO & "' AND  " & vbCrLf
        strSQL &= " 			DTA_ORCAMENTO = '" & strItensReceita.sDTA_ORCAMENTO & "' AND  " & vbCrLf
        strSQL &= " 			DTA_RECEITA = '" & strItensReceita.sDTA_RECEITA & "' AND  " & vbCrLf
        strSQL &= " 			IDE_SEQFIS  = '" & strItensReceita.iIDE_SEQFIS & "' " & vbCrLf
        strSQL &= " END " & vbCrLf

        ' Only the batch text is returned, as in the budget-item function. Executing it is left to
        ' the caller.
        Return strSQL

    End Function


#End Region

End Class
