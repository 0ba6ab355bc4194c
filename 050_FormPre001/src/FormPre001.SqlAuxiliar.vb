' Builds the SQL text needed when a form field is stored through an auxiliary lookup table.
' StringAuxiliar takes one field-definition row and edits caller-owned tables of statement
' strings. dtAuxTab (INSERIR) receives the insert into the auxiliary table, while dtInsert
' (INSERIR) and dtUpdate (UPDATE) receive a COD_ column for the main table, filled by a SELECT TOP
' 1 subquery on the auxiliary table. sCodAux collects field names separated by semicolons.
' Statements are found by substring search and edited by splicing at offsets computed from the
' fixed template spacing, the same layout that StringUpdate and its "(SELECT TOP 1 " check depend
' on.
Partial Public Class FormPre001
    Inherits Form

#Region "Etiqueta"



#End Region

#Region "String Auxiliar"
    ''' <summary>
    ''' Handles only rows whose DSC_TABELA_AUXILIAR is not null, and routes them one of three ways.
    ''' A field can be added to an auxiliary insert that already exists. A code link through a
    ''' subquery can be set up when _dtCorpo lacks the COD_ column. Otherwise, for
    ''' TB_PRODUTO_FABRICANTE, a link row is written for the product.
    ''' </summary>
    Private Sub StringAuxiliar(ByRef dtAuxTab As DataTable _
                               , ByVal drLinha As DataRow _
                               , ByRef sCodAux As String _
                               , ByRef dtInsert As DataTable _
                               , ByRef dtUpdate As DataTable)

        ' x, y and w keep their values after Exit For and are then used as the indexes of the
        ' matched rows.
        Dim i, x, w, y As Integer
        Dim sValor As New String(String.Empty)
        Dim sRef As New String(String.Empty)
        Dim sTabela As New String(String.Empty)

        Try

            With drLinha
                sValor = String.Empty
                ' Same placeholder rule as StringUpdate: D and N flags give a bare @field and
                ' other flags give a quoted one. Both forms end with a space.
                If .Item("FLAG_TIPO") = "D" OrElse .Item("FLAG_TIPO") = "N" Then
                    sValor = "@" & .Item("DSC_CAMPO_TABELA").ToString & " "
                Else
                    sValor = "'@" & .Item("DSC_CAMPO_TABELA").ToString & "' "
                End If
                If Not .Item("DSC_TABELA_AUXILIAR") Is DBNull.Value Then
                    ' Any field whose name contains COD_ is appended with a ";" separator, for
                    ' example "COD_MARCA;". Duplicates are not filtered, and the same field can be
                    ' appended again further down.
                    If .Item("DSC_CAMPO_TABELA").ToString.IndexOf("COD_") >= 0 Then
                        sCodAux = sCodAux & .Item("DSC_CAMPO_TABELA").ToString() & ";"
                    End If

                    i = -1

                    '***************************************************************************************************
                    '
                    'INSERE OS CAMPOS AUXILIARES
                    '
                    '***************************************************************************************************
                    For x = 0 To dtAuxTab.Rows.Count - 1
                        ' This is a plain substring match, so any statement text that mentions the
                        ' auxiliary table's name counts as its row.
                        If dtAuxTab.Rows.Item(x).Item("INSERIR").ToString.IndexOf(.Item("DSC_TABELA_AUXILIAR").ToString) >= 0 Then
                            Exit For
                        End If
                    Next
                    ' Without a match, a fresh row is added whose INSERIR is still empty. If none
                    ' of the branches below fills it, it stays empty.
                    If x >= dtAuxTab.Rows.Count Then
                        dtAuxTab.Rows.Add()
                        x = dtAuxTab.Rows.Count - 1
                    End If

                    If x >= 0 Then

                        ' TB_PRODUTO_FABRICANTE skips all of this. Its row is overwritten with an
                        ' insert of the field, '@COD_PRODUTO' and GETDATE(), so a later call for
                        ' the same table replaces that text rather than extending it.
                        If Microsoft.VisualBasic.Trim(.Item("DSC_TABELA_AUXILIAR").ToString) <> "TB_PRODUTO_FABRICANTE" Then

                            i = 0
                            ' A new or empty row yields -1 here and falls through to the code-link
                            ' branch. A row already holding an insert for this table gets the
                            ' field added to it.
                            i = dtAuxTab.Rows.Item(x).Item("INSERIR").ToString.IndexOf(" INSERT INTO " + .Item("DSC_TABELA_AUXILIAR").ToString)
                            If i >= 0 Then
                                ' 15 is the length of " INSERT INTO " plus "( ". For TB_MARCA (8
                                ' characters) at index 0, the splice point is 23, just inside the
                                ' column list.
                                i = i + (15 + .Item("DSC_TABELA_AUXILIAR").ToString.Length)
                                dtAuxTab.Rows.Item(x).Item("INSERIR") = dtAuxTab.Rows.Item(x).Item("INSERIR").Substring(0, i) & .Item("DSC_CAMPO_TABELA").ToString & " , " & dtAuxTab.Rows.Item(x).Item("INSERIR").Substring(i, dtAuxTab.Rows.Item(x).Item("INSERIR").Length - i)

                                i = 0
                                i = dtAuxTab.Rows.Item(x).Item("INSERIR").IndexOf(" ) VALUES ( ")
                                i = i + 12
                                ' The value placeholder here is always quoted, whatever FLAG_TIPO
                                ' says. It is prepended at the front of the values, so it pairs
                                ' with the column just prepended.
                                dtAuxTab.Rows.Item(x).Item("INSERIR") = dtAuxTab.Rows.Item(x).Item("INSERIR").Substring(0, i) & "'@" & .Item("DSC_CAMPO_TABELA").ToString & "', " & dtAuxTab.Rows.Item(x).Item("INSERIR").Substring(i, dtAuxTab.Rows.Item(x).Item("INSERIR").Length - i)

                                '***************************************************************************************************
                                '
                                'Tratamento para inserir na Tabela TB_FABRICANTE
                                '
                                '***************************************************************************************************
                                If Trim(.Item("DSC_TABELA_AUXILIAR").ToString) = "TB_FABRICANTE" AndAlso dtAuxTab.Rows.Item(x).Item("INSERIR").ToString.IndexOf("COD_TIPO_FABRICANTE") < 0 Then

                                    i = 0
                                    ' Fabricante inserts that lack the type column get
                                    ' COD_TIPO_FABRICANTE and STATUS_FABRICANTE, both set to 'A'.
                                    ' The search includes "( " to match the auxiliary template
                                    ' layout.
                                    i = dtAuxTab.Rows.Item(x).Item("INSERIR").ToString.IndexOf(" INSERT INTO " + .Item("DSC_TABELA_AUXILIAR").ToString + "( ")
                                    i = i + (15 + .Item("DSC_TABELA_AUXILIAR").ToString.Length)
                                    dtAuxTab.Rows.Item(x).Item("INSERIR") = dtAuxTab.Rows.Item(x).Item("INSERIR").Substring(0, i) & " COD_TIPO_FABRICANTE , STATUS_FABRICANTE, " & dtAuxTab.Rows.Item(x).Item("INSERIR").Substring(i, dtAuxTab.Rows.Item(x).Item("INSERIR").Length - i)

                                    i = 0
                                    i = dtAuxTab.Rows.Item(x).Item("INSERIR").IndexOf(" ) VALUES ( ")
                                    i = i + 12
                                    dtAuxTab.Rows.Item(x).Item("INSERIR") = dtAuxTab.Rows.Item(x).Item("INSERIR").Substring(0, i) & " 'A' , 'A', " & dtAuxTab.Rows.Item(x).Item("INSERIR").Substring(i, dtAuxTab.Rows.Item(x).Item("INSERIR").Length - i)
                                End If

                            Else
                                ' The code column name comes from the auxiliary table without its
                                ' TB_ prefix, for example TB_MARCA gives COD_MARCA. When _dtCorpo
                                ' already has that column, the branch further down builds an
                                ' insert guarded by that code instead.
                                If _dtCorpo.Columns.IndexOf("COD_" + .Item("DSC_TABELA_AUXILIAR").ToString.Replace("TB_", "")) < 0 Then
                                    sCodAux = sCodAux & .Item("DSC_CAMPO_TABELA").ToString() & ";"

                                    ' A field without its own table is stored in
                                    ' TB_PRODUTO_BASICO.
                                    If .Item("DSC_TABELA").ToString = String.Empty Then
                                        sTabela = "TB_PRODUTO_BASICO"
                                    Else
                                        sTabela = .Item("DSC_TABELA").ToString
                                    End If

                                    '***************************************************************************************************
                                    '
                                    'Tratamento para inserir na Tabela Principal e adicionar os campos auxiliares (COD_)
                                    '
                                    '***************************************************************************************************

                                    If dtInsert.Rows.Count > 0 Then
                                        i = -1

                                        For y = 0 To dtInsert.Rows.Count - 1
                                            i = dtInsert.Rows(y).Item("INSERIR").IndexOf(" INSERT INTO " + sTabela + " ( ")

                                            If i >= 0 Then
                                                Exit For
                                            End If
                                        Next
                                        ' Keeps y in range after a search that found nothing. In
                                        ' that case i is negative, and nothing is added to
                                        ' dtInsert for this table.
                                        If y = dtInsert.Rows.Count Then
                                            y -= 1
                                        End If
                                        '***************************************************************************************************
                                        '
                                        'End Tratamento para inserir na Tabela Principal e adicionar os campos auxiliares (COD_)
                                        '
                                        '***************************************************************************************************

                                        If i >= 0 Then
                                            ' Prepends the COD_ column into the main table's
                                            ' column list. The subquery built next is prepended
                                            ' into VALUES at the matching position.
                                            i = i + (16 + sTabela.Length)
                                            dtInsert.Rows(y).Item("INSERIR") = dtInsert.Rows(y).Item("INSERIR").Substring(0, i) & " COD_" & .Item("DSC_TABELA_AUXILIAR").ToString.Replace("TB_", "") & ", " & dtInsert.Rows(y).Item("INSERIR").Substring(i, dtInsert.Rows(y).Item("INSERIR").Length - i)

                                            ' The code is resolved when the statement runs, by
                                            ' looking up the descriptive value in the auxiliary
                                            ' table. The trailing ", " separates it from the
                                            ' values already present.
                                            sRef = " (SELECT TOP 1  COD_" & .Item("DSC_TABELA_AUXILIAR").ToString.Replace("TB_", "") & " FROM " & _
                                                                 .Item("DSC_TABELA_AUXILIAR").ToString & " WHERE " & _
                                                                 .Item("DSC_CAMPO_TABELA").ToString & " = " & sValor & "), "

                                            i = dtInsert.Rows(y).Item("INSERIR").IndexOf(" ) VALUES ( ") + 12
                                            dtInsert.Rows(y).Item("INSERIR") = dtInsert.Rows(y).Item("INSERIR").Substring(0, i) & sRef & dtInsert.Rows(y).Item("INSERIR").Substring(i, dtInsert.Rows(y).Item("INSERIR").Length - i)
                                        End If

                                    Else
                                        '***************************************************************************************************
                                        '
                                        'Inserir Dados Principais
                                        '
                                        '***************************************************************************************************
                                        dtInsert.Rows.Add()
                                        ' A new main-table insert holds only the code and the
                                        ' timestamp. Its subquery has no trailing comma because
                                        ' the template supplies the separator.
                                        y = dtInsert.Rows.Count - 1
                                        sRef = " (SELECT TOP 1  COD_" & .Item("DSC_TABELA_AUXILIAR").ToString.Replace("TB_", "") & " FROM " & _
                                                              .Item("DSC_TABELA_AUXILIAR").ToString & " WHERE " & _
                                                              .Item("DSC_CAMPO_TABELA").ToString & " = " & sValor & ") "
                                        dtInsert.Rows(y).Item("INSERIR") = " INSERT INTO " + sTabela + " (  COD_" & .Item("DSC_TABELA_AUXILIAR").ToString.Replace("TB_", "") & ", DTA_ULT_ALTERACAO ) VALUES ( " & sRef & ", GETDATE() )"
                                    End If

                                    '***************************************************************************************************
                                    '
                                    'Tratamento para Atualizar  a Tabela Principal e adicionar os campos auxiliares (COD_)
                                    '
                                    '***************************************************************************************************
                                    If dtUpdate.Rows.Count > 0 Then
                                        i = -1

                                        For w = 0 To dtUpdate.Rows.Count - 1
                                            i = dtUpdate.Rows(w).Item("UPDATE").IndexOf(" UPDATE " + sTabela + " SET ")

                                            If i >= 0 Then
                                                Exit For
                                            End If
                                        Next
                                        If w = dtUpdate.Rows.Count Then
                                            w -= 1
                                        End If
                                        '***************************************************************************************************
                                        '
                                        'End Tratamento para inserir na Tabela Principal e adicionar os campos auxiliares (COD_)
                                        '
                                        '***************************************************************************************************
                                        sRef = " (SELECT TOP 1  COD_" & .Item("DSC_TABELA_AUXILIAR").ToString.Replace("TB_", "") & " FROM " & .Item("DSC_TABELA_AUXILIAR").ToString & " WHERE " & .Item("DSC_CAMPO_TABELA").ToString & " = " & sValor & "), "

                                        ' 13 plus the table length points just past " SET ". If no
                                        ' UPDATE for sTabela exists among the existing rows,
                                        ' dtUpdate is left unchanged.
                                        If i >= 0 Then
                                            i = i + (13 + sTabela.Length)

                                            dtUpdate.Rows(w).Item("UPDATE") = dtUpdate.Rows(w).Item("UPDATE").Substring(0, i) & " COD_" & .Item("DSC_TABELA_AUXILIAR").ToString.Replace("TB_", "") & " = " & sRef & " " & dtUpdate.Rows(w).Item("UPDATE").Substring(i, dtUpdate.Rows(w).Item("UPDATE").Length - i)

                                        End If
                                    Else
                                        ' The table was empty, so the new statement is at index 0.
                                        ' It has no WHERE, and StringUpdate adds the product
                                        ' filter after its subquery.
                                        dtUpdate.Rows.Add()
                                        w = 0

                                        sRef = " (SELECT TOP 1  COD_" & .Item("DSC_TABELA_AUXILIAR").ToString.Replace("TB_", "") & " FROM " & _
                                                              .Item("DSC_TABELA_AUXILIAR").ToString & " WHERE " & _
                                                              .Item("DSC_CAMPO_TABELA").ToString & " = " & sValor & ") "
                                        dtUpdate.Rows(w).Item("UPDATE") = " UPDATE " + sTabela + " SET  COD_" & .Item("DSC_TABELA_AUXILIAR").ToString.Replace("TB_", "") & " = " & sRef & ", DTA_ULT_ALTERACAO = GETDATE() "

                                    End If

                                    '***************************************************************************************************
                                    '
                                    'Inserir dados auxiliares (Código (COD_) da tabela principal) 
                                    '
                                    '***************************************************************************************************
                                    dtAuxTab.Rows.Item(x).Item("INSERIR") = " If Not EXISTS ( Select " & .Item("DSC_CAMPO_TABELA").ToString & " FROM " & .Item("DSC_TABELA_AUXILIAR").ToString & " WHERE " & .Item("DSC_CAMPO_TABELA").ToString & " = " & sValor & ") " & vbCrLf & " BEGIN " & vbCrLf

                                    ' The guard assigned just above replaces whatever row x held.
                                    ' The code then inserts the value only when it is not already
                                    ' in the auxiliary table.
                                    If .Item("DSC_TABELA_AUXILIAR").ToString = "TB_FABRICANTE" Then
                                        ' The new code is one more than the largest numeric code,
                                        ' and non-numeric codes are ignored. For example, codes
                                        ' '3', '7' and 'X' give 8, and an empty table gives 1
                                        ' through ISNULL.
                                        dtAuxTab.Rows.Item(x).Item("INSERIR") &= " INSERT INTO " + .Item("DSC_TABELA_AUXILIAR").ToString + "( " & vbCrLf & _
                                            " COD_" & .Item("DSC_TABELA_AUXILIAR").ToString.Replace("TB_", "") & "," & vbCrLf & _
                                            .Item("DSC_CAMPO_TABELA").ToString & ", DTA_ULT_ALTERACAO, STATUS_FABRICANTE, COD_TIPO_FABRICANTE ) VALUES ( " & vbCrLf & _
                                            "(Select ISNULL(MAX(CONVERT(BIGINT,COD_" & .Item("DSC_TABELA_AUXILIAR").ToString.Replace("TB_", "") & ")), 0) + 1 FROM " & .Item("DSC_TABELA_AUXILIAR").ToString & " WHERE ISNUMERIC(COD_" & .Item("DSC_TABELA_AUXILIAR").ToString.Replace("TB_", "") & ")=1 ), " & vbCrLf & _
                                            sValor & ", GETDATE(), 'A', 'A' )" & vbCrLf
                                    Else
                                        dtAuxTab.Rows.Item(x).Item("INSERIR") &= " INSERT INTO " + .Item("DSC_TABELA_AUXILIAR").ToString + "( " & vbCrLf & _
                                                           " COD_" & .Item("DSC_TABELA_AUXILIAR").ToString.Replace("TB_", "") & "," & vbCrLf & _
                                                           .Item("DSC_CAMPO_TABELA").ToString & ", DTA_ULT_ALTERACAO ) VALUES ( " & vbCrLf & _
                                                           "(SELECT ISNULL(MAX(CONVERT(BIGINT,COD_" & .Item("DSC_TABELA_AUXILIAR").ToString.Replace("TB_", "") & ")), 0) + 1 FROM " & .Item("DSC_TABELA_AUXILIAR").ToString & " WHERE ISNUMERIC(COD_" & .Item("DSC_TABELA_AUXILIAR").ToString.Replace("TB_", "") & ")=1 ), " & vbCrLf & _
                                                           sValor & ", GETDATE() )" & vbCrLf
                                    End If

                                    ' Closes the BEGIN block, so the guard covers exactly one
                                    ' INSERT.
                                    dtAuxTab.Rows.Item(x).Item("INSERIR") &= " END " & vbCrLf


                                Else
                                    ' Here the code column exists on the form, so the guard checks
                                    ' for the code placeholder. The insert then writes only the
                                    ' field and the timestamp, without a code column.
                                    dtAuxTab.Rows.Item(x).Item("INSERIR") = " IF NOT EXISTS ( " & _
                                       "SELECT COD_" & .Item("DSC_TABELA_AUXILIAR").ToString.Replace("TB_", "") & _
                                       " FROM " & .Item("DSC_TABELA_AUXILIAR").ToString & _
                                       " WHERE COD_" & .Item("DSC_TABELA_AUXILIAR").ToString.Replace("TB_", "") & _
                                       " = '@COD_" & .Item("DSC_TABELA_AUXILIAR").ToString.Replace("TB_", "") & "') " & vbCrLf & " BEGIN " & vbCrLf
                                    dtAuxTab.Rows.Item(x).Item("INSERIR") &= " INSERT INTO " & .Item("DSC_TABELA_AUXILIAR").ToString & "( " & vbCrLf & _
                                        .Item("DSC_CAMPO_TABELA").ToString & ", DTA_ULT_ALTERACAO ) VALUES ( " & vbCrLf & _
                                        sValor & ", GETDATE() )" & vbCrLf
                                    dtAuxTab.Rows.Item(x).Item("INSERIR") &= " END " & vbCrLf

                                End If
                                If .Item("DSC_CAMPO_TABELA").ToString.IndexOf("COD_") >= 0 Then
                                    ' When the field is itself the code, the quoted '@COD_<table>'
                                    ' token becomes the bare @field placeholder. For example,
                                    ' TB_MARCA with field COD_MARCA turns '@COD_MARCA' into
                                    ' @COD_MARCA.
                                    dtAuxTab.Rows.Item(x).Item("INSERIR") = dtAuxTab.Rows.Item(x).Item("INSERIR").REPLACE("'@COD_" & .Item("DSC_TABELA_AUXILIAR").ToString.Replace("TB_", "") & "'", "@" & .Item("DSC_CAMPO_TABELA").ToString)
                                End If
                            End If
                        Else
                            '***************************************************************************************************
                            '
                            'Inserir campos da produto fabricante
                            '
                            '***************************************************************************************************
                            dtAuxTab.Rows.Item(x).Item("INSERIR") = " INSERT INTO " + .Item("DSC_TABELA_AUXILIAR").ToString + "( " & vbCrLf & _
                                   .Item("DSC_CAMPO_TABELA").ToString & ", COD_PRODUTO, DTA_ULT_ALTERACAO ) VALUES ( " & vbCrLf & _
                                   sValor & ", '@COD_PRODUTO', GETDATE() )"

                        End If

                    End If

                End If

                '***************************************************************************************************
                '
                '*************** FIM DA TABELA **********************************************************************
                '
                '***************************************************************************************************
            End With


        Catch ex As Exception
            ' Unlike the methods in the other partial file, nothing is rolled back here. Edits
            ' made before the failure remain in the ByRef tables and in sCodAux.
            MessageBox.Show(Me, ex.Message, "Erro StringAuxiliar", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try


    End Sub
#End Region


End Class
