' Builds SQL Server command text as plain strings and hands it back to the caller; nothing shown
' here opens a connection or runs the text. The main function normalizes a movement-item record
' and then writes one of three UPDATE variants, each keyed on the same row-identifying columns.
' The other functions write an insert-if-missing batch for a card row, a catalog lookup of one
' column's collation, a query of the distinct days with sales, an occurrence insert, and a
' commission-percentage query with optional filters. Text values are embedded by doubling single
' quotes, and numbers by swapping a comma decimal separator for a dot. The functions are shared
' and keep no state between calls.
Imports Auxiliares
Imports System.Data.SqlClient
Imports TorneRia.ClassCad_CheckBox
Imports TorneRia.ClassCad_Combo
Imports CnvSql.ClassEstrutura
Partial Public Class ClassCommand

#Region "CODIGO TRANSANTE DA CLASS"

    ''' <summary>
    ''' Returns the UPDATE text for sTipo "A", "B" or "C", matched without regard to case; any other
    ''' value returns an empty string. There is no As clause, so the declared return type is Object,
    ''' although the value is always a String. The string fields of strItem are normalized before
    ''' the statement is built, and any failure is rethrown as a plain Exception.
    ''' </summary>
    Public Shared Function AtualizaItem(ByVal sTipo As String, ByVal strItem As ClassEstrutura.TB_ITENS_MOVIMENTACAO, ByVal sCodUsuario As String, ByVal sCommandLote As String)

        Dim sRetorno As String = String.Empty

        Try

            ' In VB, comparing a String to Nothing with = is also true for "", so this only turns
            ' Nothing into "". This step and the ones that follow stop the later member calls,
            ' such as sCOD_MVA.ToString and sDTA_MOVIMENTACAO.Substring, from failing on a null
            ' reference.
            If (strItem.sCOD_ADMINISTRADOR = Nothing) Then
                strItem.sCOD_ADMINISTRADOR = String.Empty
            End If
            If (strItem.sCOD_COFINS = Nothing) Then
                strItem.sCOD_COFINS = String.Empty
            End If
            If (strItem.sCOD_LOJA = Nothing) Then
                strItem.sCOD_LOJA = String.Empty
            End If
            If (strItem.sCOD_MVA = Nothing) Then
                strItem.sCOD_MVA = String.Empty
            End If
            If (strItem.sCOD_OCORRENCIA_ESTOQUE = Nothing) Then
                strItem.sCOD_OCORRENCIA_ESTOQUE = String.Empty
            End If
            If (strItem.sCOD_ORIGEM = Nothing) Then
                strItem.sCOD_ORIGEM = String.Empty
            End If
            If (strItem.sCOD_PIS = Nothing) Then
                strItem.sCOD_PIS = String.Empty
            End If
            If (strItem.sCOD_PRODUTO = Nothing) Then
                strItem.sCOD_PRODUTO = String.Empty
            End If
            If (strItem.sCOD_SITUACAO = Nothing) Then
                strItem.sCOD_SITUACAO = String.Empty
            End If
            If (strItem.sCOD_TRIBUTACAO = Nothing) Then
                strItem.sCOD_TRIBUTACAO = String.Empty
            End If
            If (strItem.sCOD_UNIDADE = Nothing) Then
                strItem.sCOD_UNIDADE = String.Empty
            End If
            If (strItem.sCOD_VENDEDOR = Nothing) Then
                strItem.sCOD_VENDEDOR = String.Empty
            End If
            If (strItem.sDSC_CLASSIFICACAO = Nothing) Then
                strItem.sDSC_CLASSIFICACAO = String.Empty
            End If
            If (strItem.sDSC_OPERACAO = Nothing) Then
                strItem.sDSC_OPERACAO = String.Empty
            End If
            If (strItem.sDSC_PRODUTO = Nothing) Then
                strItem.sDSC_PRODUTO = String.Empty
            End If
            If (strItem.sDTA_DURACAO = Nothing) Then
                strItem.sDTA_DURACAO = String.Empty
            End If
            If (strItem.sDTA_MOVIMENTACAO = Nothing) Then
                strItem.sDTA_MOVIMENTACAO = String.Empty
            End If
            If (strItem.sDTA_ULT_ALTERACAO = Nothing) Then
                strItem.sDTA_ULT_ALTERACAO = String.Empty
            End If
            If (strItem.sFLG_CGCPF = Nothing) Then
                strItem.sFLG_CGCPF = String.Empty
            End If
            If (strItem.sFLG_COFINS = Nothing) Then
                strItem.sFLG_COFINS = String.Empty
            End If
            If (strItem.sFLG_CONTROLE = Nothing) Then
                strItem.sFLG_CONTROLE = String.Empty
            End If
            If (strItem.sFLG_MOVIMENTACAO = Nothing) Then
                strItem.sFLG_MOVIMENTACAO = String.Empty
            End If
            If (strItem.sFLG_OPERACAO = Nothing) Then
                strItem.sFLG_OPERACAO = String.Empty
            End If
            If (strItem.sFLG_PIS = Nothing) Then
                strItem.sFLG_PIS = String.Empty
            End If
            If (strItem.sFLG_PREMIO = Nothing) Then
                strItem.sFLG_PREMIO = String.Empty
            End If
            If (strItem.sFLG_PRIMEIRO = Nothing) Then
                strItem.sFLG_PRIMEIRO = String.Empty
            End If
            If (strItem.sIDE_MAQUINA = Nothing) Then
                strItem.sIDE_MAQUINA = String.Empty
            End If
            If (strItem.sNRO_CFOP = Nothing) Then
                strItem.sNRO_CFOP = String.Empty
            End If
            If (strItem.sNRO_CGCPF = Nothing) Then
                strItem.sNRO_CGCPF = String.Empty
            End If
            If (strItem.sNRO_CRM = Nothing) Then
                strItem.sNRO_CRM = String.Empty
            End If
            If (strItem.sNRO_LOTE = Nothing) Then
                strItem.sNRO_LOTE = String.Empty
            End If
            If (strItem.sNRO_MOVIMENTACAO = Nothing) Then
                strItem.sNRO_MOVIMENTACAO = String.Empty
            End If
            If (strItem.sSTS_ITEM_MOVIMENTACAO = Nothing) Then
                strItem.sSTS_ITEM_MOVIMENTACAO = String.Empty
            End If

            ' The kit flag defaults to "N" rather than empty. A record without the flag therefore
            ' writes FLG_KIT = 'N' in case "A" and is never treated as a kit by the "S" checks
            ' below.
            If (strItem.sFLG_KIT = Nothing) Then
                strItem.sFLG_KIT = "N"
            End If

            If (strItem.sCURVA_ABCQ = Nothing) Then
                strItem.sCURVA_ABCQ = String.Empty
            End If

            If (strItem.sCURVA_ABCV = Nothing) Then
                strItem.sCURVA_ABCV = String.Empty
            End If

            If (strItem.sCURVA_RANKQ = Nothing) Then
                strItem.sCURVA_RANKQ = String.Empty
            End If

            If (strItem.sCURVA_RANKV = Nothing) Then
                strItem.sCURVA_RANKV = String.Empty
            End If

            If (strItem.sSTS_ITEM_MOVIMENTACAO = "D") Then

            ElseIf (strItem.sSTS_ITEM_MOVIMENTACAO = "C") Then

            End If

            sRetorno = String.Empty

            ' A null sTipo throws at ToUpper, and the Catch below rewraps the error. Lower-case
            ' "a", "b" or "c" select the same branches as the upper-case letters.
            Select Case sTipo.ToUpper
                Case "A"

                    ' Case "A" is the widest update. It rewrites the description, discounts,
                    ' values, seller, CRM, stock occurrence, prize flag, status, duration and
                    ' machine id. Each numeric value goes through ToString under the current
                    ' culture, so on a comma-decimal culture 12,5 becomes "12,5" and the Replace
                    ' turns it into the SQL literal 12.5. Most numbers are written unquoted.
                    ' DIA_DURACAO is written as a quoted string, so it relies on SQL Server
                    ' converting it implicitly.
                    sRetorno = " UPDATE TB_ITENS_MOVIMENTACAO SET " & vbNewLine &
                                 " DSC_PRODUTO = '" & Replace(strItem.sDSC_PRODUTO, "'", "''") & "' , " & vbNewLine &
                                 " PER_DESC_1 = " & (strItem.dPER_DESC_1).ToString.Replace(",", ".") & " , " & vbNewLine &
                                 " PER_DESC_2 = " & (strItem.dPER_DESC_2).ToString.Replace(",", ".") & " , " & vbNewLine &
                                 " PER_DESC_3 = " & (strItem.dPER_DESC_3).ToString.Replace(",", ".") & " , " & vbNewLine &
                                 " VLR_DESC_1 = " & (strItem.dVLR_DESC_1).ToString.Replace(",", ".") & " , " & vbNewLine &
                                 " VLR_DESC_2 = " & (strItem.dVLR_DESC_2).ToString.Replace(",", ".") & " , " & vbNewLine &
                                 " VLR_DESC_3 = " & (strItem.dVLR_DESC_3).ToString.Replace(",", ".") & " , " & vbNewLine &
                                 " VLR_DESC_CAIXA = " & (strItem.dVLR_DESC_CAIXA).ToString.Replace(",", ".") & " , " & vbNewLine &
                                 " VLR_DESC_TOTAL = " & (strItem.dVLR_DESC_TOTAL).ToString.Replace(",", ".") & " , " & vbNewLine &
                                 " COD_VENDEDOR = '" & Replace(strItem.sCOD_VENDEDOR, "'", "''") & "' , " & vbNewLine &
                                 " VLR_ITEM = " & (strItem.dVLR_ITEM).ToString.Replace(",", ".") & " , " & vbNewLine &
                                 " VLR_LIQUIDO = " & (strItem.dVLR_LIQUIDO).ToString.Replace(",", ".") & " , " & vbNewLine &
                                 " NRO_CRM = '" & Replace(strItem.sNRO_CRM, "'", "''") & "' , " & vbNewLine &
                                 " COD_OCORRENCIA_ESTOQUE = '" & Replace(strItem.sCOD_OCORRENCIA_ESTOQUE, "'", "''") & "' , " & vbNewLine &
                                 " FLG_PREMIO = '" & Replace(strItem.sFLG_PREMIO, "'", "''") & "' , " & vbNewLine &
                                 " STS_ITEM_MOVIMENTACAO = '" & Replace(strItem.sSTS_ITEM_MOVIMENTACAO, "'", "''") & "' , " & vbNewLine &
                                 " DIA_DURACAO = '" & strItem.iDIA_DURACAO & "' , " & vbNewLine &
                                 " DTA_DURACAO = '" & Replace(strItem.sDTA_DURACAO, "'", "''") & "' , " & vbNewLine &
                                 " IDE_MAQUINA = '" & Replace(strItem.sIDE_MAQUINA, "'", "''") & "' , " & vbNewLine

                    ' Continues the same SET list. VLR_COMPRA and QTD_EMBALAGEM are also written
                    ' as quoted strings. The comma-to-dot swap is applied to the COD_MVA text code
                    ' as well, not only to numbers. DTA_ULT_ALTERACAO takes the server's
                    ' GETDATE(), so sDTA_ULT_ALTERACAO is never written. The list ends at FLG_KIT
                    ' with no trailing comma, so anything appended after it has to supply its own
                    ' leading comma.
                    sRetorno = sRetorno & (" VLR_COMPRA = '" & strItem.dVLR_COMPRA.ToString.Replace(",", ".") & "' , " & vbNewLine &
                                 " QTD_EMBALAGEM = '" & strItem.dQTD_EMBALAGEM.ToString.Replace(",", ".") & "' , " & vbNewLine &
                                 " DSC_CLASSIFICACAO = '" & Replace(strItem.sDSC_CLASSIFICACAO, "'", "''") & "' , " & vbNewLine &
                                 " NRO_CFOP = '" & Replace(strItem.sNRO_CFOP, "'", "''") & "' , " & vbNewLine &
                                 " VLR_IPI = " & (strItem.dVLR_IPI).ToString.Replace(",", ".") & " , " & vbNewLine &
                                 " COD_TRIBUTACAO = '" & Replace(strItem.sCOD_TRIBUTACAO, "'", "''") & "' , " & vbNewLine &
                                 " COD_UNIDADE = '" & Replace(strItem.sCOD_UNIDADE, "'", "''") & "' , " & vbNewLine &
                                 " COD_SITUACAO = '" & Replace(strItem.sCOD_SITUACAO, "'", "''") & "' , " & vbNewLine &
                                 " PER_TRIBUTACAO = " & (strItem.dPER_TRIBUTACAO).ToString.Replace(",", ".") & " , " & vbNewLine &
                                 " PER_SITUACAO = " & (strItem.dPER_SITUACAO).ToString.Replace(",", ".") & " , " & vbNewLine &
                                 " VLR_ICMS = " & (strItem.dVLR_ICMS).ToString.Replace(",", ".") & " , " & vbNewLine &
                                 " COD_MVA = '" & Replace(strItem.sCOD_MVA.ToString.Replace(",", "."), "'", "''") & "' , " & vbNewLine &
                                 " VLR_MVA = " & (strItem.dVLR_MVA).ToString.Replace(",", ".") & " , " & vbNewLine &
                                 " NRO_CGCPF = '" & Replace(strItem.sNRO_CGCPF, "'", "''") & "' , " & vbNewLine &
                                 " QTD_ATENDIDO = " & (strItem.dQTD_ATENDIDO).ToString.Replace(",", ".") & " , " & vbNewLine &
                                 " QTD_PEDIDO = " & (strItem.dQTD_PEDIDO).ToString.Replace(",", ".") & " , " & vbNewLine &
                                 " QTD_RECEBIDO = " & (strItem.dQTD_RECEBIDO).ToString.Replace(",", ".") & " , " & vbNewLine &
                                 " COD_ORIGEM = '" & Replace(strItem.sCOD_ORIGEM, "'", "''") & "' , " & vbNewLine &
                                 " FLG_CGCPF = '" & Replace(strItem.sFLG_CGCPF, "'", "''") & "' , " & vbNewLine &
                                 " DSC_OPERACAO = '" & Replace(strItem.sDSC_OPERACAO, "'", "''") & "' , " & vbNewLine &
                                 " COD_PIS = '" & Replace(strItem.sCOD_PIS, "'", "''") & "' , " & vbNewLine &
                                 " FLG_PIS = '" & Replace(strItem.sFLG_PIS, "'", "''") & "' , " & vbNewLine &
                                 " COD_COFINS = '" & Replace(strItem.sCOD_COFINS, "'", "''") & "' , " & vbNewLine &
                                 " FLG_COFINS = '" & Replace(strItem.sFLG_COFINS, "'", "''") & "' , " & vbNewLine &
                                 " FLG_OPERACAO = '" & Replace(strItem.sFLG_OPERACAO, "'", "''") & "' , " & vbNewLine &
                                 " VLR_BASE = " & (strItem.dVLR_BASE).ToString.Replace(",", ".") & " , " & vbNewLine &
                                 " VLR_SUBSTITUICAO = " & (strItem.dVLR_SUBSTITUICAO).ToString.Replace(",", ".") & " , " & vbNewLine &
                                 " NRO_LOTE = '" & Replace(strItem.sNRO_LOTE, "'", "''") & "' , " & vbNewLine &
                                 " DTA_ULT_ALTERACAO = GETDATE() , " & vbNewLine &
                                 " COD_ADMINISTRADOR = '" & Replace(strItem.sCOD_ADMINISTRADOR, "'", "''") & "',  " & vbNewLine &
                                 " VLR_TROCA = " & strItem.dVLR_TROCA.ToString.Replace(",", ".") & "," & vbNewLine &
                                 " FLG_KIT = '" & Replace(strItem.sFLG_KIT, "'", "''") & "' " & vbNewLine)

                    ' When the item status is "C", the stock quantity is reset from the row's own
                    ' QTD_ESTOQUE_ANTERIOR column inside the same UPDATE. The leading comma joins
                    ' this assignment onto the SET list that ended at FLG_KIT.
                    If (strItem.sSTS_ITEM_MOVIMENTACAO = "C") Then
                        sRetorno = sRetorno & ", QTD_ESTOQUE = QTD_ESTOQUE_ANTERIOR " & vbNewLine
                    End If

                    ' The target rows are matched on store, movement number, movement flag,
                    ' movement day and IDE_SEQFIS. The day is compared by formatting
                    ' DTA_MOVIMENTACAO with CONVERT style 112, which gives yyyymmdd, against the
                    ' first 8 characters of sDTA_MOVIMENTACAO. That field must therefore start
                    ' with a yyyyMMdd value of at least 8 characters. A shorter value, including
                    ' the "" produced by normalization, makes Substring throw, and the Catch below
                    ' rewraps the error.
                    sRetorno = sRetorno & " WHERE " & vbNewLine &
                                          " COD_LOJA = '" & Replace(strItem.sCOD_LOJA, "'", "''") & "' AND " & vbNewLine &
                                          " NRO_MOVIMENTACAO = '" & Replace(strItem.sNRO_MOVIMENTACAO, "'", "''") & "' AND " & vbNewLine &
                                          " FLG_MOVIMENTACAO = '" & Replace(strItem.sFLG_MOVIMENTACAO, "'", "''") & "' AND " & vbNewLine &
                                          " CONVERT(VARCHAR,DTA_MOVIMENTACAO,112) = '" & Replace(strItem.sDTA_MOVIMENTACAO.Substring(0, 8), "'", "''") & "' AND " & vbNewLine &
                                          " IDE_SEQFIS = '" & strItem.iIDE_SEQFIS & "' " & vbNewLine

                    ' For kit items the product code is added to the key, which narrows the update
                    ' to that product's row. For non-kit items the five columns above are the only
                    ' filter, and every row that matches them is updated.
                    If (strItem.sFLG_KIT = "S") Then
                        sRetorno = sRetorno & " AND COD_PRODUTO = '" & Replace(strItem.sCOD_PRODUTO, "'", "''") & "' " & vbNewLine
                    End If

                ' Case "B" updates only discounts, item and net values, ordered quantity, tax
                ' base, substitution value, seller, status, timestamp and exchange value.
                ' Description, tax, lot and stock columns stay untouched. VLR_TROCA is the last
                ' SET entry and has no trailing comma, so the WHERE follows it directly.
                Case "B"

                    sRetorno = " UPDATE TB_ITENS_MOVIMENTACAO SET " & vbNewLine &
                                 " PER_DESC_1 = " & (strItem.dPER_DESC_1).ToString.Replace(",", ".") & " , " & vbNewLine &
                                 " PER_DESC_2 = " & (strItem.dPER_DESC_2).ToString.Replace(",", ".") & " , " & vbNewLine &
                                 " PER_DESC_3 = " & (strItem.dPER_DESC_3).ToString.Replace(",", ".") & " , " & vbNewLine &
                                 " VLR_DESC_1 = " & (strItem.dVLR_DESC_1).ToString.Replace(",", ".") & " , " & vbNewLine &
                                 " VLR_DESC_2 = " & (strItem.dVLR_DESC_2).ToString.Replace(",", ".") & " , " & vbNewLine &
                                 " VLR_DESC_3 = " & (strItem.dVLR_DESC_3).ToString.Replace(",", ".") & " , " & vbNewLine &
                                 " VLR_DESC_CAIXA = " & (strItem.dVLR_DESC_CAIXA).ToString.Replace(",", ".") & " , " & vbNewLine &
                                 " VLR_DESC_TOTAL = " & (strItem.dVLR_DESC_TOTAL).ToString.Replace(",", ".") & " , " & vbNewLine &
                                 " VLR_ITEM = " & (strItem.dVLR_ITEM).ToString.Replace(",", ".") & " , " & vbNewLine &
                                 " VLR_LIQUIDO = " & (strItem.dVLR_LIQUIDO).ToString.Replace(",", ".") & " , " & vbNewLine &
                                 " QTD_PEDIDO = " & (strItem.dQTD_PEDIDO).ToString.Replace(",", ".") & " , " & vbNewLine &
                                 " VLR_BASE = " & (strItem.dVLR_BASE).ToString.Replace(",", ".") & " , " & vbNewLine &
                                 " VLR_SUBSTITUICAO = " & (strItem.dVLR_SUBSTITUICAO).ToString.Replace(",", ".") & " , " & vbNewLine

                    sRetorno = sRetorno & (" COD_VENDEDOR = '" & Replace(strItem.sCOD_VENDEDOR, "'", "''") & "', " & vbNewLine &
                                            " STS_ITEM_MOVIMENTACAO ='" & Replace(strItem.sSTS_ITEM_MOVIMENTACAO, "'", "''") & "', " & vbNewLine &
                                            " DTA_ULT_ALTERACAO = GETDATE(), " & vbNewLine &
                                            " VLR_TROCA = " & strItem.dVLR_TROCA.ToString.Replace(",", ".") & vbNewLine)

                    ' Uses the same row key as case "A", including the 8-character requirement on
                    ' sDTA_MOVIMENTACAO and the product filter for kits.
                    sRetorno = sRetorno & " WHERE " & vbNewLine &
                                          " COD_LOJA = '" & Replace(strItem.sCOD_LOJA, "'", "''") & "' AND " & vbNewLine &
                                          " NRO_MOVIMENTACAO = '" & Replace(strItem.sNRO_MOVIMENTACAO, "'", "''") & "' AND " & vbNewLine &
                                          " FLG_MOVIMENTACAO = '" & Replace(strItem.sFLG_MOVIMENTACAO, "'", "''") & "' AND " & vbNewLine &
                                          " CONVERT(VARCHAR,DTA_MOVIMENTACAO,112) = '" & Replace(strItem.sDTA_MOVIMENTACAO.Substring(0, 8), "'", "''") & "' AND " & vbNewLine &
                                          " IDE_SEQFIS = '" & strItem.iIDE_SEQFIS & "' " & vbNewLine

                    If (strItem.sFLG_KIT = "S") Then
                        sRetorno = sRetorno & " AND COD_PRODUTO = '" & Replace(strItem.sCOD_PRODUTO, "'", "''") & "' " & vbNewLine
                    End If

                ' Case "C" matches case "B" but leaves STS_ITEM_MOVIMENTACAO untouched. It is
                ' meant for changes to values and seller that keep the item's status.
                Case "C"

                    sRetorno = " UPDATE TB_ITENS_MOVIMENTACAO SET " & vbNewLine &
                                 " PER_DESC_1 = " & (strItem.dPER_DESC_1).ToString.Replace(",", ".") & " , " & vbNewLine &
                                 " PER_DESC_2 = " & (strItem.dPER_DESC_2).ToString.Replace(",", ".") & " , " & vbNewLine &
                                 " PER_DESC_3 = " & (strItem.dPER_DESC_3).ToString.Replace(",", ".") & " , " & vbNewLine &
                                 " VLR_DESC_1 = " & (strItem.dVLR_DESC_1).ToString.Replace(",", ".") & " , " & vbNewLine &
                                 " VLR_DESC_2 = " & (strItem.dVLR_DESC_2).ToString.Replace(",", ".") & " , " & vbNewLine &
                                 " VLR_DESC_3 = " & (strItem.dVLR_DESC_3).ToString.Replace(",", ".") & " , " & vbNewLine &
                                 " VLR_DESC_CAIXA = " & (strItem.dVLR_DESC_CAIXA).ToString.Replace(",", ".") & " , " & vbNewLine &
                                 " VLR_DESC_TOTAL = " & (strItem.dVLR_DESC_TOTAL).ToString.Replace(",", ".") & " , " & vbNewLine &
                                 " VLR_ITEM = " & (strItem.dVLR_ITEM).ToString.Replace(",", ".") & " , " & vbNewLine &
                                 " VLR_LIQUIDO = " & (strItem.dVLR_LIQUIDO).ToString.Replace(",", ".") & " , " & vbNewLine &
                                 " QTD_PEDIDO = " & (strItem.dQTD_PEDIDO).ToString.Replace(",", ".") & " , " & vbNewLine &
                                 " VLR_BASE = " & (strItem.dVLR_BASE).ToString.Replace(",", ".") & " , " & vbNewLine &
                                 " VLR_SUBSTITUICAO = " & (strItem.dVLR_SUBSTITUICAO).ToString.Replace(",", ".") & " , " & vbNewLine

                    sRetorno = sRetorno & (" COD_VENDEDOR = '" & Replace(strItem.sCOD_VENDEDOR, "'", "''") & "', " & vbNewLine &
                                            " DTA_ULT_ALTERACAO = GETDATE(), " & vbNewLine &
                                            " VLR_TROCA = " & strItem.dVLR_TROCA.ToString.Replace(",", ".") & vbNewLine)

                    sRetorno = sRetorno & " WHERE " & vbNewLine &
                             " COD_LOJA = '" & Replace(strItem.sCOD_LOJA, "'", "''") & "' AND " & vbNewLine &
                             " NRO_MOVIMENTACAO = '" & Replace(strItem.sNRO_MOVIMENTACAO, "'", "''") & "' AND " & vbNewLine &
                             " FLG_MOVIMENTACAO = '" & Replace(strItem.sFLG_MOVIMENTACAO, "'", "''") & "' AND " & vbNewLine &
                             " CONVERT(VARCHAR,DTA_MOVIMENTACAO,112) = '" & Replace(strItem.sDTA_MOVIMENTACAO.Substring(0, 8), "'", "''") & "' AND " & vbNewLine &
                             " IDE_SEQFIS = '" & strItem.iIDE_SEQFIS & "' " & vbNewLine

                    If (strItem.sFLG_KIT = "S") Then
                        sRetorno = sRetorno & " AND COD_PRODUTO = '" & Replace(strItem.sCOD_PRODUTO, "'", "''") & "' " & vbNewLine
                    End If
            End Select

        Catch ex As Exception
            ' Callers receive only the original message text, prefixed with the function name. The
            ' original exception is not attached as InnerException, so its type and stack trace
            ' are not passed on.
            Throw New Exception("AtualizaItem - " & vbNewLine & ex.Message)
        End Try

        ' Holds the empty string from the start of the Select when sTipo matched none of the three
        ' cases.
        Return sRetorno

    End Function

    ''' <summary>
    ''' Returns a single T-SQL batch that inserts a TB_BANCO row of type 'A', with status 'A', only
    ''' when no type-'A' row with the same description exists. The existence check looks only at
    ''' DSC_BANCO. A second call with the same description but a different sBanco code therefore
    ''' inserts nothing. The check reads with NOLOCK, so two batches running at the same time could
    ''' both see the row as missing.
    ''' </summary>
    Public Shared Function Cartao(ByVal sDscCartao As String, ByVal sBanco As String) As String

        Dim sRetorno As String

        Try

            sRetorno = " IF NOT EXISTS (SELECT DSC_BANCO FROM TB_BANCO (NOLOCK) WHERE DSC_BANCO = '" & Replace(sDscCartao, "'", "''") & "' AND FLG_TIPO = 'A')" & vbNewLine &
                        " BEGIN " & vbNewLine &
                        "     INSERT INTO TB_BANCO ( " & vbNewLine &
                        "                 COD_BANCO, " & vbNewLine &
                        "                 STS_BANCO, " & vbNewLine &
                        "                 FLG_TIPO, " & vbNewLine &
                        "                 DSC_BANCO) " & vbNewLine &
                        "                 VALUES( " & vbNewLine &
                        "                 '" & Replace(sBanco, "'", "''") & "', " & vbNewLine &
                        "                 'A', " & vbNewLine &
                        "                 'A', " & vbNewLine &
                        "                 '" & Replace(sDscCartao, "'", "''") & "') " & vbNewLine &
                        " END " & vbNewLine

        Catch ex As Exception
            ' On any failure the result is an empty string rather than an exception. The caller
            ' has to treat empty text as nothing to execute.
            sRetorno = String.Empty
        End Try

        Return sRetorno

    End Function

    ''' <summary>
    ''' The returned query yields the collation name of the NRO_TITULO column in TB_TITULO_VENDA.
    ''' The filter on T.NAME discards the rows that the LEFT join would add with no table, so the
    ''' join behaves like an inner join. The query returns no rows when the table or column is
    ''' absent, and more than one row if several schemas hold a table with that name.
    ''' </summary>
    Public Shared Function Collate() As String

        Dim sCommand As String = " SELECT " & vbNewLine &
                                 " COLLATION_NAME " & vbNewLine &
                                 " FROM SYS.COLUMNS C  " & vbNewLine &
                                 " LEFT OUTER JOIN SYS.TABLES T ON " & vbNewLine &
                                 " T.OBJECT_ID = C.OBJECT_ID " & vbNewLine &
                                 " WHERE " & vbNewLine &
                                 " C.NAME = 'NRO_TITULO' AND " & vbNewLine &
                                 " T.NAME = 'TB_TITULO_VENDA' " & vbNewLine

        Return sCommand

    End Function

    ''' <summary>
    ''' Builds a query that returns one row per calendar day, formatted as yyyymmdd by CONVERT style
    ''' 112, on which the store has at least one sale at or after midnight of sData. sData is
    ''' embedded in quotes with " 00:00:00" appended, so it must be a date string that SQL Server
    ''' can parse in that form. There is no ORDER BY, so the order of the rows is not fixed.
    ''' </summary>
    Public Shared Function DiasTrabalhados(ByVal sLoja As String, ByVal sData As String) As String

        Dim sRet As String

        Try
            sRet = " SELECT " & vbNewLine &
                   " CONVERT(VARCHAR, DTA_HRA_VENDA,112) AS DATA   " & vbNewLine &
                   " FROM TB_VENDAS  " & vbNewLine &
                   " WHERE  DTA_HRA_VENDA >= '" & Replace(sData, "'", "''") & " 00:00:00' AND " & vbNewLine &
                   " COD_LOJA='" & Replace(sLoja, "'", "''") & "'" & vbNewLine &
                   " GROUP BY COD_LOJA, CONVERT(VARCHAR, DTA_HRA_VENDA,112)" & vbNewLine
        Catch ex As Exception
            ' A failure here returns an empty string rather than an exception, the same as Cartao,
            ' so the caller must check for empty text.
            sRet = String.Empty
        End Try

        Return sRet

    End Function

    ''' <summary>
    ''' Builds an INSERT for TB_OCORRENCIA with occurrence type 'U'. The store code is used both as
    ''' COD_LOJA and as COD_RELACIONADO. COD_USUARIO receives the four-character text 'null', not
    ''' SQL NULL. sDtOcor is embedded as a quoted string, so it must be in a format SQL Server
    ''' converts to the column's type.
    ''' </summary>
    Public Shared Function GravaOcorrencia(ByVal sDtOcor As String, ByVal sCodLoja As String, ByVal sMsg As String) As String

        Dim sRet As String

        Try

            sRet = " INSERT INTO TB_OCORRENCIA( " & vbNewLine &
                   " DSC_OCORRENCIA, " & vbNewLine &
                   " DTA_OCORRENCIA, " & vbNewLine &
                   " COD_LOJA, " & vbNewLine &
                   " COD_TIPO_OCORRENCIA, " & vbNewLine &
                   " COD_RELACIONADO, " & vbNewLine &
                   " DTA_ULT_ALTERACAO, " & vbNewLine &
                   " COD_USUARIO) " & vbNewLine &
                   " VALUES( " & vbNewLine &
                   "'" & Replace(sMsg, "'", "''") & "', " & vbNewLine &
                   " '" & Replace(sDtOcor, "'", "''") & "', " & vbNewLine &
                   " '" & Replace(sCodLoja, "'", "''") & "', " & vbNewLine &
                   " 'U', " & vbNewLine &
                   " '" & Replace(sCodLoja, "'", "''") & "', " & vbNewLine &
                   " GETDATE(), " & vbNewLine &
                   " 'null' ) " & vbNewLine

        Catch ex As Exception
            sRet = String.Empty
        End Try

        Return sRet

    End Function

    ''' <summary>
    ''' Builds a query that returns the commission percentage of the product lines linked to each
    ''' user's commission group. ISNULL turns a user with no matching line into 0. Each non-empty
    ''' argument adds one equality filter. Because Nothing compares equal to "" in VB, a Nothing
    ''' argument also adds no filter.
    ''' </summary>
    Public Shared Function GrupoComissao(ByVal sCodVen As String,
                                         ByVal sCodLinha As String,
                                         ByVal sCodLoja As String) As String

        Dim sRet As String

        sRet = " SELECT " & vbNewLine &
               " ISNULL(L.VL_PERC_COMISSAO,0) VL_PERC_COMISSAO " & vbNewLine &
               " FROM TB_USUARIO_SISTEMA U (NOLOCK) " & vbNewLine &
               " LEFT OUTER JOIN TB_GRUPO_COMISSAO_LINHA L (NOLOCK) ON " & vbNewLine &
               " L.COD_GRUPO_COMISSAO = U.COD_GRUPO_COMISSAO " & vbNewLine

        ' IndexOf("WHERE") shows whether an earlier filter has already opened the WHERE clause.
        ' The base text never contains that word, so the first filter present writes WHERE and
        ' each later one writes AND. For example, sCodVen "", sCodLinha "L1" and sCodLoja "01"
        ' produce WHERE L.COD_LINHA_PRODUTO = 'L1' AND L.COD_LOJA = '01'.
        If (sCodVen <> String.Empty) Then
            If (sRet.IndexOf("WHERE") < 0) Then
                sRet = sRet &
                       " WHERE " & vbNewLine &
                       " U.COD_USUARIO_SISTEMA = '" & Replace(sCodVen, "'", "''") & "'"
            Else
                sRet = sRet &
                       " AND " & vbNewLine &
                       " U.COD_USUARIO_SISTEMA = '" & Replace(sCodVen, "'", "''") & "'"
            End If
        End If

        ' The line and store filters test columns of the LEFT-joined table. When either is given,
        ' a user with no matching line yields no row at all instead of the ISNULL zero.
        If (sCodLinha <> String.Empty) Then
            If (sRet.IndexOf("WHERE") < 0) Then
                sRet = sRet &
                       " WHERE " & vbNewLine &
                       " L.COD_LINHA_PRODUTO = '" & Replace(sCodLinha, "'", "''") & "' "
            Else
                sRet = sRet &
                       " AND " & vbNewLine &
                       " L.COD_LINHA_PRODUTO = '" & Replace(sCodLinha, "'", "''") & "' "
            End If
        End If

        If (sCodLoja <> String.Empty) Then
            If (sRet.IndexOf("WHERE") < 0) Then
                sRet = sRet &
                       " WHERE " & vbNewLine &
                       " L.COD_LOJA = '" & Replace(sCodLoja, "'", "''") & "' "
            Else
                sRet = sRet &
                       " AND " & vbNewLine &
                       " L.COD_LOJA = '" & Replace(sCodLoja, "'", "''") & "' "
            End If
        End If

        ' With all three arguments empty, the query is unfiltered and returns one row per user and
        ' linked line, plus a 0 row for each user without lines.
        Return sRet

    End Function

#End Region

End Class
