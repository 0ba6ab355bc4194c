' Builds and patches SQL command text as plain strings that carry @-prefixed placeholders.
' StringUpdate takes one field-definition row at a time and merges an assignment into the UPDATE
' text for that row's table, held in the UPDATE column of dtUpdate. It also adds product and store
' filters to the WHERE clauses. VerificaCmd takes a finished INSERT and UPDATE pair for one table
' and prepends the promotion, price and timestamp columns those statements need. Both methods
' locate fixed markers and splice text at offsets computed from them, so the marker spacing must
' match the templates exactly, and both hand back their original ByRef values if anything throws.
Imports Conexao.SQL
Imports Conexao.Tabelas
Imports Auxiliares.Padrao
Imports Auxiliares
Imports Auxiliares.Validacao
Imports Almevik
Imports System.Data.SqlClient

Partial Public Class FormPre001
    Inherits System.Windows.Forms.Form

#Region "Metodos"

    ''' <summary>
    ''' Merges one field-definition row (DSC_TABELA, DSC_CAMPO_TABELA, FLAG_TIPO) into dtUpdate. It
    ''' looks for the UPDATE text of that row's table, creating it if absent, and prepends the field
    ''' assignment. The caller carries bProduto and bVerDtUpdate across calls: bProduto latches once
    ''' a COD_PRODUTO field is seen, and bVerDtUpdate latches once the other statements have
    ''' received the product filter.
    ''' </summary>
    Private Sub StringUpdate(ByRef dtUpdate As DataTable, ByVal drAux As DataRow, ByRef bProduto As Boolean, ByRef bVerDtUpdate As Boolean)
        Dim _Aux As String = String.Empty
        Dim iPos As Integer
        Dim iIndice As Integer
        Dim dtOriginal As DataTable = Nothing
        ' Snapshots of the ByRef flags; the catch block restores them, so a failed call leaves the
        ' caller's flags as they were.
        Dim bProdutoOriginal As Boolean = bProduto
        Dim bVerDtUpdateOriginal As Boolean = bVerDtUpdate
        Try
            ' The copy is taken before any edit. On failure the caller's dtUpdate reference is
            ' replaced by this copy, which is a different DataTable instance from the one passed
            ' in.
            dtOriginal = dtUpdate.Copy()
            iPos = 0
            iIndice = 0
            With drAux
                ' Rows with a blank or whitespace-only table name contribute nothing.
                If Trim(.Item("DSC_TABELA").ToString()) <> String.Empty Then
                    ' Dates and numbers get a bare placeholder and every other type gets a quoted
                    ' one. For example, field VLR_FINAL with flag N gives " @VLR_FINAL", while
                    ' with a text flag it gives " '@VLR_FINAL' ".
                    If .Item("FLAG_TIPO") = "D" OrElse .Item("FLAG_TIPO") = "N" Then
                        _Aux = " @" & .Item("DSC_CAMPO_TABELA").ToString()
                    Else
                        _Aux = " '@" & .Item("DSC_CAMPO_TABELA").ToString() & "' "
                    End If

                    ' Latches and is never reset here, so statements created later in the same run
                    ' start with the product filter already in their templates.
                    If bProduto = False Then
                        If .Item("DSC_CAMPO_TABELA").ToString() = "COD_PRODUTO" Then
                            bProduto = True
                        End If
                    End If

                    If dtUpdate.Rows.Count > 0 Then
                        iPos = -1
                        For iIndice = 0 To dtUpdate.Rows.Count - 1
                            ' The surrounding spaces keep a table name from matching a longer one.
                            ' For example, " UPDATE TB_PRODUTO SET " is not found inside " UPDATE
                            ' TB_PRODUTO_ESTOQUE SET ".
                            iPos = dtUpdate.Rows(iIndice).Item("UPDATE").IndexOf(" UPDATE " & .Item("DSC_TABELA").ToString() & " SET ")
                            If iPos >= 0 Then
                                Exit For
                            End If
                        Next

                        ' When no row matched, the loop leaves iIndice equal to Count, so it is
                        ' stepped back into range. In that case the new-row branch below reassigns
                        ' it anyway.
                        If iIndice = dtUpdate.Rows.Count Then
                            iIndice = iIndice - 1
                        End If

                        If iPos >= 0 Then
                            ' 13 is the length of " UPDATE " plus " SET ". For TB_PRODUTO_ESTOQUE
                            ' (18 characters) found at index 0, iPos becomes 31, the first
                            ' character after " SET ".
                            iPos = iPos + (13 + .Item("DSC_TABELA").ToString().Length)
                            ' The new assignment goes first in the SET list, and its trailing ", "
                            ' joins it to the assignments already there.
                            dtUpdate.Rows(iIndice).Item("UPDATE") = dtUpdate.Rows(iIndice).Item("UPDATE").Substring(0, iPos) & .Item("DSC_CAMPO_TABELA").ToString() & " = " & _Aux & ", " _
                                & dtUpdate.Rows(iIndice).Item("UPDATE").Substring(iPos, dtUpdate.Rows(iIndice).Item("UPDATE").Length - iPos)
                        Else
                            dtUpdate.Rows.Add()
                            iIndice = dtUpdate.Rows.Count - 1
                            If bProduto = True Then
                                If .Item("DSC_TABELA").ToString() = "TB_PRODUTO_ESTOQUE" Then
                                    ' Stock-table statements also stamp DTA_ALTERACAO_VALOR, and
                                    ' because the product key is already known they are born with
                                    ' the COD_PRODUTO filter.
                                    dtUpdate.Rows(iIndice).Item("UPDATE") = " UPDATE " & .Item("DSC_TABELA").ToString() & " SET " & .Item("DSC_CAMPO_TABELA").ToString() & " = " & _Aux & ", DTA_ALTERACAO_VALOR= GETDATE(), DTA_ULT_ALTERACAO = GETDATE()  WHERE COD_PRODUTO = '@COD_PRODUTO'"
                                Else
                                    dtUpdate.Rows(iIndice).Item("UPDATE") = " UPDATE " & .Item("DSC_TABELA").ToString() & " SET " & .Item("DSC_CAMPO_TABELA").ToString() & " = " & _Aux & ", DTA_ULT_ALTERACAO = GETDATE()  WHERE COD_PRODUTO = '@COD_PRODUTO'"
                                End If
                            Else
                                ' Until a COD_PRODUTO field has been seen, the statement has no
                                ' WHERE. The filter block below adds it once bProduto turns true.
                                dtUpdate.Rows(iIndice).Item("UPDATE") = " UPDATE " & .Item("DSC_TABELA").ToString() & " SET " & .Item("DSC_CAMPO_TABELA").ToString() & " = " & _Aux & ", DTA_ULT_ALTERACAO = GETDATE() "
                            End If
                        End If

                    Else
                        ' The first statement of an empty table always lands at index 0.
                        dtUpdate.Rows.Add()
                        iIndice = 0
                        If bProduto = True Then
                            If .Item("DSC_TABELA").ToString() = "TB_PRODUTO_ESTOQUE" Then
                                dtUpdate.Rows(iIndice).Item("UPDATE") = " UPDATE " & .Item("DSC_TABELA").ToString() & " SET " & .Item("DSC_CAMPO_TABELA").ToString() & " = " & _Aux & ", DTA_ALTERACAO_VALOR= GETDATE(), DTA_ULT_ALTERACAO = GETDATE()  WHERE COD_PRODUTO = '@COD_PRODUTO'"
                            Else
                                dtUpdate.Rows(iIndice).Item("UPDATE") = " UPDATE " & .Item("DSC_TABELA").ToString() & " SET " & .Item("DSC_CAMPO_TABELA").ToString() & " = " & _Aux & ", DTA_ULT_ALTERACAO = GETDATE()  WHERE COD_PRODUTO = '@COD_PRODUTO'"
                            End If

                        Else
                            dtUpdate.Rows(iIndice).Item("UPDATE") = " UPDATE " & .Item("DSC_TABELA").ToString() & " SET " & .Item("DSC_CAMPO_TABELA").ToString() & " = " & _Aux & ", DTA_ULT_ALTERACAO = GETDATE() "
                        End If
                    End If

                    ' Makes sure the statement just touched is restricted to the product, unless
                    ' it already carries either form of the product condition.
                    If bProduto = True AndAlso dtUpdate.Rows.Count > 0 Then
                        If dtUpdate.Rows(iIndice).Item("UPDATE").indexof(" WHERE COD_PRODUTO = ") < 0 AndAlso dtUpdate.Rows(iIndice).Item("UPDATE").indexof(" COD_PRODUTO = '@COD_PRODUTO' AND ") < 0 Then
                            ' A statement with a "(SELECT TOP 1 " lookup, built by StringAuxiliar,
                            ' and at most one WHERE is taken to have only the subquery's WHERE.
                            ' Splicing there would filter the lookup instead of the row, so the
                            ' condition is appended at the end instead.
                            If dtUpdate.Rows(iIndice).Item("UPDATE").IndexOf("(SELECT TOP 1 ") >= 0 AndAlso objSTR.Occurs(dtUpdate.Rows(iIndice).Item("UPDATE"), " WHERE ") <= 1 Then
                                iPos = -1
                            Else
                                iPos = -1
                                iPos = dtUpdate.Rows(iIndice).Item("UPDATE").IndexOf(" WHERE ")
                            End If

                            If iPos >= 0 Then
                                ' 7 is the length of " WHERE ". The product condition is placed
                                ' first and joined to the existing condition by AND.
                                iPos = iPos + 7
                                dtUpdate.Rows(iIndice).Item("UPDATE") = dtUpdate.Rows(iIndice).Item("UPDATE").Substring(0, iPos) & " COD_PRODUTO = '@COD_PRODUTO' AND " _
                                    & dtUpdate.Rows(iIndice).Item("UPDATE").Substring(iPos, dtUpdate.Rows(iIndice).Item("UPDATE").Length - iPos)
                            Else
                                dtUpdate.Rows(iIndice).Item("UPDATE") = dtUpdate.Rows(iIndice).Item("UPDATE") & " WHERE COD_PRODUTO = '@COD_PRODUTO' "
                            End If
                        End If

                        ' Runs at most once per caller flag. It back-fills the product filter into
                        ' every other statement created before COD_PRODUTO appeared, either by
                        ' appending a WHERE or by prepending to the existing one.
                        If bVerDtUpdate = False Then
                            For iIndice2 As Integer = 0 To dtUpdate.Rows.Count - 1
                                If iIndice2 <> iIndice Then


                                    If dtUpdate.Rows(iIndice2).Item("UPDATE").indexof(" WHERE ") < 0 Then
                                        dtUpdate.Rows(iIndice2).Item("UPDATE") = dtUpdate.Rows(iIndice2).Item("UPDATE") & " WHERE COD_PRODUTO = '@COD_PRODUTO' "
                                    ElseIf dtUpdate.Rows(iIndice2).Item("UPDATE").indexof(" WHERE ") >= 0 AndAlso dtUpdate.Rows(iIndice2).Item("UPDATE").indexof(" COD_PRODUTO = '@COD_PRODUTO' AND ") < 0 Then
                                        iPos = -1

                                        iPos = dtUpdate.Rows(iIndice2).Item("UPDATE").IndexOf(" WHERE ")
                                        If iPos > 0 Then
                                            iPos = iPos + 7
                                            dtUpdate.Rows(iIndice2).Item("UPDATE") = dtUpdate.Rows(iIndice2).Item("UPDATE").Substring(0, iPos) & " COD_PRODUTO = '@COD_PRODUTO' AND " _
                                                & dtUpdate.Rows(iIndice2).Item("UPDATE").Substring(iPos, dtUpdate.Rows(iIndice2).Item("UPDATE").Length - iPos)

                                        End If
                                    End If

                                End If
                            Next
                            bVerDtUpdate = True
                        End If
                    End If

                    ' Stock rows are also narrowed to the store. Any occurrence of COD_LOJA in the
                    ' text, in SET or in WHERE, counts as already present and skips this step.
                    If .Item("DSC_TABELA").ToString() = "TB_PRODUTO_ESTOQUE" Then
                        If dtUpdate.Rows(iIndice).Item("UPDATE").IndexOf("COD_LOJA") < 0 Then
                            iPos = -1

                            iPos = dtUpdate.Rows(iIndice).Item("UPDATE").IndexOf(" WHERE ")
                            If iPos >= 0 Then

                                iPos = iPos + 7
                                dtUpdate.Rows(iIndice).Item("UPDATE") = dtUpdate.Rows(iIndice).Item("UPDATE").Substring(0, iPos) & " COD_LOJA  = '@CODLOJA' AND " _
                                    & dtUpdate.Rows(iIndice).Item("UPDATE").Substring(iPos, dtUpdate.Rows(iIndice).Item("UPDATE").Length - iPos)

                            Else
                                dtUpdate.Rows(iIndice).Item("UPDATE") = dtUpdate.Rows(iIndice).Item("UPDATE") & " WHERE COD_LOJA = '@CODLOJA' "

                            End If
                        End If
                    End If
                End If
            End With
        Catch ex As Exception
            ' Shows the error and returns the pre-call snapshots through the ByRef parameters.
            MessageBox.Show(Me, ex.Message, "Erro StringUpdate", MessageBoxButtons.OK, MessageBoxIcon.Error)
            dtUpdate = dtOriginal
            bProduto = bProdutoOriginal
            bVerDtUpdate = bVerDtUpdateOriginal
        End Try
    End Sub

    ''' <summary>
    ''' Prepends the columns every saved statement of sTable needs. Both strings must already
    ''' contain " INSERT INTO &lt;sTable&gt; ( ", " ) VALUES ( " and " UPDATE &lt;sTable&gt; SET "
    ''' with exactly that spacing.
    ''' </summary>
    Private Sub VerificaCmd(ByRef sInsert As String, ByRef sUpdate As String, ByVal sTable As String)
        Dim iPos As Integer = -1
        Dim sInsertOriginal As String = sInsert
        Dim sUpdateOriginal As String = sUpdate
        Try
            ' The checks look only at sUpdate, so the INSERT follows whatever the UPDATE text
            ' already contains.
            If sTable = "TB_PROMOCAO" Then
                If sUpdate.IndexOf("FLAG_PROMOCAO") < 0 Then
                    iPos = sInsert.IndexOf(" INSERT INTO " & sTable & " ( ")
                    ' 16 is the length of " INSERT INTO " plus " ( ". For TB_PROMOCAO (11
                    ' characters) at index 0, the splice point is 27, just inside the column list.
                    iPos = iPos + (16 + sTable.ToString().Length)
                    sInsert = sInsert.Substring(0, iPos) & "FLAG_PROMOCAO, " _
                        & sInsert.Substring(iPos, sInsert.Length - iPos)
                    iPos = -1
                    ' 12 is the length of " ) VALUES ( ". Each column and its value are both
                    ' prepended at the front of their lists, so column n stays paired with value
                    ' n.
                    iPos = sInsert.IndexOf(" ) VALUES ( ") + 12
                    sInsert = sInsert.Substring(0, iPos) & "'" & _Aux & "'," _
                        & sInsert.Substring(iPos, sInsert.Length - iPos)

                    iPos = -1
                    ' 13 plus the table length points just past " SET ", the same offset
                    ' StringUpdate uses.
                    iPos = sUpdate.IndexOf(" UPDATE " & sTable & " SET ") + 13
                    iPos = iPos + sTable.ToString().Length
                    sUpdate = sUpdate.Substring(0, iPos) & "FLAG_PROMOCAO='" & _Aux & "', " _
                        & sUpdate.Substring(iPos, sUpdate.Length - iPos)
                End If

                ' A missing status is written as 'A' in both statements.
                If sUpdate.IndexOf("STATUS_PROMOCAO") < 0 Then
                    iPos = sInsert.IndexOf(" INSERT INTO " & sTable & " ( ")
                    iPos = iPos + (16 + sTable.ToString().Length)
                    sInsert = sInsert.Substring(0, iPos) & "STATUS_PROMOCAO, " _
                        & sInsert.Substring(iPos, sInsert.Length - iPos)
                    iPos = -1
                    iPos = sInsert.IndexOf(" ) VALUES ( ") + 12
                    sInsert = sInsert.Substring(0, iPos) & " 'A'," _
                        & sInsert.Substring(iPos, sInsert.Length - iPos)

                    iPos = -1
                    iPos = sUpdate.IndexOf(" UPDATE " & sTable & " SET ") + 13
                    iPos = iPos + sTable.ToString().Length
                    sUpdate = sUpdate.Substring(0, iPos) & "STATUS_PROMOCAO='A', " _
                        & sUpdate.Substring(iPos, sUpdate.Length - iPos)
                End If

                ' PER_INDICE is added without a presence check, so each pair of strings must pass
                ' through here only once.
                iPos = sInsert.IndexOf(" INSERT INTO " & sTable & " ( ")
                iPos = iPos + (16 + sTable.ToString().Length)
                sInsert = sInsert.Substring(0, iPos) & " PER_INDICE,  " _
                    & sInsert.Substring(iPos, sInsert.Length - iPos)
                iPos = -1

                iPos = sInsert.IndexOf(" ) VALUES ( ") + 12
                sInsert = sInsert.Substring(0, iPos) & " @PER_INDICE, " _
                    & sInsert.Substring(iPos, sInsert.Length - iPos)

                iPos = -1
                iPos = sUpdate.IndexOf(" UPDATE " & sTable & " SET ") + 13
                iPos = iPos + sTable.ToString().Length
                sUpdate = sUpdate.Substring(0, iPos) & "PER_INDICE = @PER_INDICE, " _
                    & sUpdate.Substring(iPos, sUpdate.Length - iPos)
            Else
                ' For every other table, a missing VLR_FINAL is filled from the @VALOR_VENDA
                ' placeholder.
                If sUpdate.IndexOf("VLR_FINAL") < 0 Then


                    iPos = sInsert.IndexOf(" INSERT INTO " & sTable & " ( ")
                    iPos = iPos + (16 + sTable.ToString().Length)
                    sInsert = sInsert.Substring(0, iPos) & "VLR_FINAL, " _
                        & sInsert.Substring(iPos, sInsert.Length - iPos)
                    iPos = -1
                    iPos = sInsert.IndexOf(" ) VALUES ( ") + 12
                    sInsert = sInsert.Substring(0, iPos) & " @VALOR_VENDA," _
                        & sInsert.Substring(iPos, sInsert.Length - iPos)

                    iPos = -1
                    iPos = sUpdate.IndexOf(" UPDATE " & sTable & " SET ") + 13
                    iPos = iPos + sTable.ToString().Length
                    sUpdate = sUpdate.Substring(0, iPos) & "VLR_FINAL=@VALOR_VENDA, " _
                        & sUpdate.Substring(iPos, sUpdate.Length - iPos)

                End If
            End If

            ' The timestamp column is added unconditionally for every table, so this step also
            ' assumes one call per pair of statements.
            iPos = sInsert.IndexOf(" INSERT INTO " & sTable & " ( ")
            iPos = iPos + (16 + sTable.ToString().Length)
            sInsert = sInsert.Substring(0, iPos) & " DTA_ULT_ALTERACAO, " _
                & sInsert.Substring(iPos, sInsert.Length - iPos)
            iPos = -1
            iPos = sInsert.IndexOf(" ) VALUES ( ") + 12
            sInsert = sInsert.Substring(0, iPos) & " GETDATE(), " _
                & sInsert.Substring(iPos, sInsert.Length - iPos)

            iPos = -1
            iPos = sUpdate.IndexOf(" UPDATE " & sTable & " SET ") + 13
            iPos = iPos + sTable.ToString().Length
            sUpdate = sUpdate.Substring(0, iPos) & "DTA_ULT_ALTERACAO = GETDATE()," _
                & sUpdate.Substring(iPos, sUpdate.Length - iPos)
        Catch ex As Exception
            ' On any failure both strings revert to their values on entry.
            MessageBox.Show(Me, ex.Message, "Erro VerificaCmd", MessageBoxButtons.OK, MessageBoxIcon.Error)
            sInsert = sInsertOriginal
            sUpdate = sUpdateOriginal
        End Try
    End Sub

#End Region

End Class
