' Builds, but does not run, one T-SQL batch that writes a single TB_ITENS_ORCAMENTO row as an
' insert-or-update. The batch is keyed on five columns: store, product, budget number, budget date
' and IDE_SEQFIS. Every string field of the item is first turned into a ready-to-paste SQL
' literal. Those literals and the numeric fields are then concatenated into an IF NOT EXISTS
' check, an INSERT branch and an UPDATE branch. The caller must send the returned text as one
' batch so the IF/ELSE and BEGIN/END blocks stay together.
Imports Conexao.Conexao
Imports Almevik.ClassEstrutura
Imports System.Linq
Imports System.Drawing.Printing
Imports System.Data.SqlClient, System.Data

Partial Public Class ClassCommand


    ''' <summary>
    ''' Takes the item whose fields supply every value and returns the finished SQL text; the string
    ''' fields of strItem are overwritten along the way.
    ''' </summary>
    Public Shared Function InsertItensOrc(strItem As Almevik.ClassEstrutura.TB_ITENS_ORCAMENTO) As String
        ' Each of these 23 lines applies one rule: Nothing or an empty string becomes the bare
        ' keyword NULL, and anything else is wrapped in single quotes with inner quotes doubled,
        ' so 12'A becomes '12''A'. Because the result is written back into the same field, every
        ' later reference in the SQL reads the literal form instead of the raw value.
        If strItem.sCOD_ADMINISTRADOR Is Nothing OrElse strItem.sCOD_ADMINISTRADOR = String.Empty Then strItem.sCOD_ADMINISTRADOR = "NULL" Else strItem.sCOD_ADMINISTRADOR = "'" & strItem.sCOD_ADMINISTRADOR.Replace("'", "''") & "'"
        If strItem.sCOD_LOJA Is Nothing OrElse strItem.sCOD_LOJA = String.Empty Then strItem.sCOD_LOJA = "NULL" Else strItem.sCOD_LOJA = "'" & strItem.sCOD_LOJA.Replace("'", "''") & "'"
        ' The product code is one of the five key fields, so its literal form is reused in the
        ' existence check, the INSERT values and the UPDATE WHERE clause.
        If strItem.sCOD_PRODUTO Is Nothing OrElse strItem.sCOD_PRODUTO = String.Empty Then strItem.sCOD_PRODUTO = "NULL" Else strItem.sCOD_PRODUTO = "'" & strItem.sCOD_PRODUTO.Replace("'", "''") & "'"
        If strItem.sCOD_PROMOCAO Is Nothing OrElse strItem.sCOD_PROMOCAO = String.Empty Then strItem.sCOD_PROMOCAO = "NULL" Else strItem.sCOD_PROMOCAO = "'" & strItem.sCOD_PROMOCAO.Replace("'", "''") & "'"
        If strItem.sCOD_VENDEDOR Is Nothing OrElse strItem.sCOD_VENDEDOR = String.Empty Then strItem.sCOD_VENDEDOR = "NULL" Else strItem.sCOD_VENDEDOR = "'" & strItem.sCOD_VENDEDOR.Replace("'", "''") & "'"
        If strItem.sDSC_PRODUTO Is Nothing OrElse strItem.sDSC_PRODUTO = String.Empty Then strItem.sDSC_PRODUTO = "NULL" Else strItem.sDSC_PRODUTO = "'" & strItem.sDSC_PRODUTO.Replace("'", "''") & "'"
        ' Date fields are handled as plain text: their content is quoted unchanged, so it must
        ' already be in a format the server can convert to its column type.
        If strItem.sDTA_DURACAO Is Nothing OrElse strItem.sDTA_DURACAO = String.Empty Then strItem.sDTA_DURACAO = "NULL" Else strItem.sDTA_DURACAO = "'" & strItem.sDTA_DURACAO.Replace("'", "''") & "'"
        If strItem.sDTA_FABRICACAO Is Nothing OrElse strItem.sDTA_FABRICACAO = String.Empty Then strItem.sDTA_FABRICACAO = "NULL" Else strItem.sDTA_FABRICACAO = "'" & strItem.sDTA_FABRICACAO.Replace("'", "''") & "'"
        If strItem.sDTA_ORCAMENTO Is Nothing OrElse strItem.sDTA_ORCAMENTO = String.Empty Then strItem.sDTA_ORCAMENTO = "NULL" Else strItem.sDTA_ORCAMENTO = "'" & strItem.sDTA_ORCAMENTO.Replace("'", "''") & "'"
        If strItem.sDTA_VENCIMENTO Is Nothing OrElse strItem.sDTA_VENCIMENTO = String.Empty Then strItem.sDTA_VENCIMENTO = "NULL" Else strItem.sDTA_VENCIMENTO = "'" & strItem.sDTA_VENCIMENTO.Replace("'", "''") & "'"
        ' With store, product, budget number and budget date, IDE_SEQFIS completes the five-value
        ' match that decides between INSERT and UPDATE.
        If strItem.sIDE_SEQFIS Is Nothing OrElse strItem.sIDE_SEQFIS = String.Empty Then strItem.sIDE_SEQFIS = "NULL" Else strItem.sIDE_SEQFIS = "'" & strItem.sIDE_SEQFIS.Replace("'", "''") & "'"
        If strItem.sNRO_LOTE Is Nothing OrElse strItem.sNRO_LOTE = String.Empty Then strItem.sNRO_LOTE = "NULL" Else strItem.sNRO_LOTE = "'" & strItem.sNRO_LOTE.Replace("'", "''") & "'"
        If strItem.sNRO_ORCAMENTO Is Nothing OrElse strItem.sNRO_ORCAMENTO = String.Empty Then strItem.sNRO_ORCAMENTO = "NULL" Else strItem.sNRO_ORCAMENTO = "'" & strItem.sNRO_ORCAMENTO.Replace("'", "''") & "'"
        If strItem.sSTS_ITEM_ORCAMENTO Is Nothing OrElse strItem.sSTS_ITEM_ORCAMENTO = String.Empty Then strItem.sSTS_ITEM_ORCAMENTO = "NULL" Else strItem.sSTS_ITEM_ORCAMENTO = "'" & strItem.sSTS_ITEM_ORCAMENTO.Replace("'", "''") & "'"
        If strItem.sNRO_TROCA Is Nothing OrElse strItem.sNRO_TROCA = String.Empty Then strItem.sNRO_TROCA = "NULL" Else strItem.sNRO_TROCA = "'" & strItem.sNRO_TROCA.Replace("'", "''") & "'"
        If strItem.sDTA_TROCA Is Nothing OrElse strItem.sDTA_TROCA = String.Empty Then strItem.sDTA_TROCA = "NULL" Else strItem.sDTA_TROCA = "'" & strItem.sDTA_TROCA.Replace("'", "''") & "'"
        If strItem.sCOD_LOJA_TROCA Is Nothing OrElse strItem.sCOD_LOJA_TROCA = String.Empty Then strItem.sCOD_LOJA_TROCA = "NULL" Else strItem.sCOD_LOJA_TROCA = "'" & strItem.sCOD_LOJA_TROCA.Replace("'", "''") & "'"
        If strItem.sDSC_OPERADORA Is Nothing OrElse strItem.sDSC_OPERADORA = String.Empty Then strItem.sDSC_OPERADORA = "NULL" Else strItem.sDSC_OPERADORA = "'" & strItem.sDSC_OPERADORA.Replace("'", "''") & "'"
        If strItem.sNRO_CARTAO Is Nothing OrElse strItem.sNRO_CARTAO = String.Empty Then strItem.sNRO_CARTAO = "NULL" Else strItem.sNRO_CARTAO = "'" & strItem.sNRO_CARTAO.Replace("'", "''") & "'"
        If strItem.sNRO_NSU Is Nothing OrElse strItem.sNRO_NSU = String.Empty Then strItem.sNRO_NSU = "NULL" Else strItem.sNRO_NSU = "'" & strItem.sNRO_NSU.Replace("'", "''") & "'"
        If strItem.sSTS_PBM Is Nothing OrElse strItem.sSTS_PBM = String.Empty Then strItem.sSTS_PBM = "NULL" Else strItem.sSTS_PBM = "'" & strItem.sSTS_PBM.Replace("'", "''") & "'"
        If strItem.sDTA_TRANSACAO Is Nothing OrElse strItem.sDTA_TRANSACAO = String.Empty Then strItem.sDTA_TRANSACAO = "NULL" Else strItem.sDTA_TRANSACAO = "'" & strItem.sDTA_TRANSACAO.Replace("'", "''") & "'"
        ' After this line all 23 string fields hold either NULL or a quoted literal; numeric
        ' fields are formatted later, inline.
        If strItem.sNRO_AUTORIZACAO Is Nothing OrElse strItem.sNRO_AUTORIZACAO = String.Empty Then strItem.sNRO_AUTORIZACAO = "NULL" Else strItem.sNRO_AUTORIZACAO = "'" & strItem.sNRO_AUTORIZACAO.Replace("'", "''") & "'"

        ' Accumulates the batch piece by piece; the pieces must be appended in this order to keep
        ' the IF/BEGIN/END/ELSE structure valid.
        Dim strInsert As String = ""

        ' The existence check reads with NOLOCK, so it does not wait on locks held by other
        ' sessions. If a key field became NULL, its "=NULL" comparison is not true under default
        ' ANSI_NULLS, no row matches, and the INSERT branch runs.
        strInsert &= " IF NOT EXISTS (SELECT COD_PRODUTO FROM TB_ITENS_ORCAMENTO (NOLOCK) 
              WHERE COD_LOJA=" & strItem.sCOD_LOJA & " AND COD_PRODUTO=" & strItem.sCOD_PRODUTO & "
                 AND NRO_ORCAMENTO=" & strItem.sNRO_ORCAMENTO & " AND DTA_ORCAMENTO=" & strItem.sDTA_ORCAMENTO & "
                 AND IDE_SEQFIS=" & strItem.sIDE_SEQFIS & ") 
   BEGIN
"

        ' There are 36 columns and 36 values, paired by position, so a column added to one list
        ' must be added at the same place in the other. Each d-prefixed value goes through
        ' ToString and then has commas replaced by dots. A value printed as 12,5 under a
        ' comma-decimal culture becomes 12.5, which T-SQL reads as a number, and text already
        ' using a dot passes unchanged. iDIA_DURACAO is appended without that replacement.
        ' DTA_ULT_ALTERACAO takes the server's GETDATE() rather than a client value.
        strInsert &= "      INSERT INTO TB_ITENS_ORCAMENTO(
         NRO_ORCAMENTO,
         DTA_ORCAMENTO, 
         COD_LOJA,
         COD_PRODUTO,
         IDE_SEQFIS,
         DSC_PRODUTO,
         PER_DESC_1,
         PER_DESC_2,
         PER_DESC_3,
         VLR_DESC_1,
         VLR_DESC_2,
         VLR_DESC_3,
         COD_VENDEDOR,
         VLR_LIQUIDO,
         VLR_ITEM,
         VLR_REEMBOLSO,
         STS_ITEM_ORCAMENTO,
         DIA_DURACAO,
         DTA_DURACAO,
         QTD_ATENDIDO,
         QTD_PEDIDO, 
         NRO_LOTE,
         DTA_FABRICACAO,
         DTA_VENCIMENTO,
         COD_ADMINISTRADOR,
         COD_PROMOCAO,
         NRO_TROCA,
         DTA_ULT_ALTERACAO, 
         DTA_TROCA, 
         COD_LOJA_TROCA, 
         DSC_OPERADORA, 
         NRO_CARTAO, 
         STS_PBM, 
         DTA_TRANSACAO,  
         NRO_NSU, 
         NRO_AUTORIZACAO 
      ) VALUES (
         " & strItem.sNRO_ORCAMENTO & ", 
         " & strItem.sDTA_ORCAMENTO & ", 
         " & strItem.sCOD_LOJA & ", 
         " & strItem.sCOD_PRODUTO & ", 
         " & strItem.sIDE_SEQFIS & ",
         " & strItem.sDSC_PRODUTO & ", 
         " & strItem.dPER_DESC_1.ToString.Replace(",", ".") & ", 
         " & strItem.dPER_DESC_2.ToString.Replace(",", ".") & ", 
         " & strItem.dPER_DESC_3.ToString.Replace(",", ".") & ", 
         " & strItem.dVLR_DESC_1.ToString.Replace(",", ".") & ", 
         " & strItem.dVLR_DESC_2.ToString.Replace(",", ".") & ",
         " & strItem.dVLR_DESC_3.ToString.Replace(",", ".") & ", 
         " & strItem.sCOD_VENDEDOR & ", 
         " & strItem.dVLR_LIQUIDO.ToString.Replace(",", ".") & ", 
         " & strItem.dVLR_ITEM.ToString.Replace(",", ".") & ", 
         " & strItem.dVLR_REEMBOLSO.ToString.Replace(",", ".") & ", 
         " & strItem.sSTS_ITEM_ORCAMENTO & ", 
         " & strItem.iDIA_DURACAO & ", 
         " & strItem.sDTA_DURACAO & ", 
         " & strItem.dQTD_ATENDIDO.ToString.Replace(",", ".") & ", 
         " & strItem.dQTD_PEDIDO.ToString.Replace(",", ".") & ", 
         " & strItem.sNRO_LOTE & ", 
         " & strItem.sDTA_FABRICACAO & ", 
         " & strItem.sDTA_VENCIMENTO & ", 
         " & strItem.sCOD_ADMINISTRADOR & ", 
         " & strItem.sCOD_PROMOCAO & ", 
         " & strItem.sNRO_TROCA & ", 
         GETDATE(), 
         " & strItem.sDTA_TROCA & ", 
         " & strItem.sCOD_LOJA_TROCA & ", 
         " & strItem.sDSC_OPERADORA & ", 
         " & strItem.sNRO_CARTAO & ", 
         " & strItem.sSTS_PBM & ", 
         " & strItem.sDTA_TRANSACAO & ", 
         " & strItem.sNRO_NSU & ",
         " & strItem.sNRO_AUTORIZACAO & ") 
"
        ' Closes the INSERT branch and opens the ELSE branch, reached only when a row with the
        ' same five key values already exists.
        strInsert &= "   END 
   ELSE 
   BEGIN
"
        ' The UPDATE rewrites every non-key column from the item. A field left empty on the item
        ' therefore becomes NULL in the stored row rather than keeping its old value. The five key
        ' columns appear only in the WHERE clause, which repeats the existence check's conditions
        ' so the update targets the row that was found. DTA_ULT_ALTERACAO is refreshed with
        ' GETDATE().
        strInsert &= "      UPDATE TB_ITENS_ORCAMENTO SET 
         DSC_PRODUTO=" & strItem.sDSC_PRODUTO & ", 
         PER_DESC_1=" & strItem.dPER_DESC_1.ToString.Replace(",", ".") & ", 
         PER_DESC_2=" & strItem.dPER_DESC_2.ToString.Replace(",", ".") & ", 
         PER_DESC_3=" & strItem.dPER_DESC_3.ToString.Replace(",", ".") & ", 
         VLR_DESC_1=" & strItem.dVLR_DESC_1.ToString.Replace(",", ".") & ", 
         VLR_DESC_2=" & strItem.dVLR_DESC_2.ToString.Replace(",", ".") & ", 
         VLR_DESC_3=" & strItem.dVLR_DESC_3.ToString.Replace(",", ".") & ", 
         COD_VENDEDOR=" & strItem.sCOD_VENDEDOR & ", 
         VLR_LIQUIDO=" & strItem.dVLR_LIQUIDO.ToString.Replace(",", ".") & ", 
         VLR_ITEM=" & strItem.dVLR_ITEM.ToString.Replace(",", ".") & ", 
         VLR_REEMBOLSO=" & strItem.dVLR_REEMBOLSO.ToString.Replace(",", ".") & ", 
         DIA_DURACAO=" & strItem.iDIA_DURACAO & ", 
         DTA_DURACAO=" & strItem.sDTA_DURACAO & ", 
         QTD_ATENDIDO=" & strItem.dQTD_ATENDIDO.ToString.Replace(",", ".") & ", 
         STS_ITEM_ORCAMENTO=" & strItem.sSTS_ITEM_ORCAMENTO & ", 
         QTD_PEDIDO=" & strItem.dQTD_PEDIDO.ToString.Replace(",", ".") & ", 
         NRO_LOTE=" & strItem.sNRO_LOTE & ", 
         DTA_FABRICACAO=" & strItem.sDTA_FABRICACAO & ", 
         DTA_VENCIMENTO=" & strItem.sDTA_VENCIMENTO & ", 
         COD_ADMINISTRADOR=" & strItem.sCOD_ADMINISTRADOR & ", 
         COD_PROMOCAO=" & strItem.sCOD_PROMOCAO & ", 
         NRO_TROCA= " & strItem.sNRO_TROCA & ", 
         DTA_TROCA= " & strItem.sDTA_TROCA & ", 
         COD_LOJA_TROCA= " & strItem.sCOD_LOJA_TROCA & ", 
         DTA_ULT_ALTERACAO=GETDATE(), 
         DSC_OPERADORA = " & strItem.sDSC_OPERADORA & ", 
         NRO_CARTAO = " & strItem.sNRO_CARTAO & ", 
         STS_PBM = " & strItem.sSTS_PBM & ", 
         DTA_TRANSACAO = " & strItem.sDTA_TRANSACAO & ", 
         NRO_NSU = " & strItem.sNRO_NSU & ", 
         NRO_AUTORIZACAO = " & strItem.sNRO_AUTORIZACAO & "
         WHERE 
         COD_LOJA=" & strItem.sCOD_LOJA & " AND COD_PRODUTO=" & strItem.sCOD_PRODUTO & "
         AND NRO_ORCAMENTO=" & strItem.sNRO_ORCAMENTO & " AND DTA_ORCAMENTO=" & strItem.sDTA_ORCAMENTO & "
         AND IDE_SEQFIS=" & strItem.sIDE_SEQFIS & "
  END
"

        ' Returns the whole batch as text; nothing is sent to the database here, so execution and
        ' error handling belong to the caller.
        Return strInsert
    End Function


End Class
