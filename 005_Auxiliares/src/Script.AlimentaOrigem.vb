' Builds, as plain text, a T-SQL batch that seeds the TB_ORIGEM lookup table with the eight origin
' codes '0' through '7' and their descriptions. The batch runs against a table that has COD_ORIGEM
' and DSC_ORIGEM columns. If the table is empty, it inserts all eight rows in one pass. Otherwise
' it inserts only the codes that are missing. Running it again therefore does not add more rows
' for these codes. Alimenta_Origem only returns the text and never opens a connection, so whoever
' receives the string has to execute it.
Partial Public Class Script

    ''' <summary>
    ''' The result is one fixed string with two branches. The first branch counts every row in
    ''' TB_ORIGEM, whatever its code. When that count is zero, the eight INSERTs run without any
    ''' checks. When the count is above zero, each code gets its own IF NOT EXISTS guard. For
    ''' example, if the table holds only '0' and '3', the count is 2, so the ELSE branch runs and
    ''' inserts '1', '2', '4', '5', '6' and '7', skipping the two present codes. Rows that already
    ''' exist are never updated, so a changed description for an existing code is not applied.
    ''' </summary>
    Public Shared Function Alimenta_Origem() As String
        ' The body only joins string literals and constants, so the Try guards a concatenation
        ' with no external input. The Catch branch below is the only way the method can return
        ' anything other than the full script.
        Try
            ' The vbTab and vbNewLine pieces only lay out the text for reading. SQL Server treats
            ' them as whitespace, so changing the indentation does not change what the batch does.
            ' Each code is written as a quoted character literal, such as '0'. The EXISTS tests
            ' compare COD_ORIGEM against those same literals, so a new code needs a matching entry
            ' in both branches, or the empty-table path and the partial-fill path will produce
            ' different contents. The description literals have no N prefix, so how the accented
            ' characters and the dash in code '2' are stored depends on the column's type and
            ' collation. The whole batch ends with the END of the ELSE block, and it has no GO
            ' separators, so it can be sent as a single command.
            Return "IF (SELECT COUNT(*) FROM TB_ORIGEM) = 0 " & vbNewLine &
            "BEGIN " & vbNewLine &
            "     INSERT INTO TB_ORIGEM( " & vbNewLine &
            vbTab & "               COD_ORIGEM, " & vbNewLine &
            vbTab & vbTab & "            DSC_ORIGEM) " & vbNewLine &
            vbTab & vbTab & "            VALUES( " & vbNewLine &
            "                 '0', " & vbNewLine &
            "                 'Nacional') " & vbNewLine &
            " " & vbNewLine &
            vbTab & "   INSERT INTO TB_ORIGEM( " & vbNewLine &
            vbTab & vbTab & vbTab & vbTab & "      COD_ORIGEM, " & vbNewLine &
            vbTab & vbTab & vbTab & vbTab & "      DSC_ORIGEM) " & vbNewLine &
            vbTab & vbTab & vbTab & vbTab & "      VALUES( " & vbNewLine &
            "                 '1', " & vbNewLine &
            "                 'Estrangeira - Importação Direta') " & vbNewLine &
            " " & vbNewLine &
            vbTab & "   INSERT INTO TB_ORIGEM( " & vbNewLine &
            vbTab & vbTab & vbTab & vbTab & "      COD_ORIGEM, " & vbNewLine &
            vbTab & vbTab & vbTab & vbTab & "      DSC_ORIGEM) " & vbNewLine &
            vbTab & vbTab & vbTab & vbTab & "      VALUES( " & vbNewLine &
            "                 '2', " & vbNewLine &
            "                 'Estrangeira – Adquirida no Mercado Interno') " & vbNewLine &
            " " & vbNewLine &
            vbTab & "   INSERT INTO TB_ORIGEM( " & vbNewLine &
            vbTab & vbTab & vbTab & vbTab & "      COD_ORIGEM, " & vbNewLine &
            vbTab & vbTab & vbTab & vbTab & "      DSC_ORIGEM) " & vbNewLine &
            vbTab & vbTab & vbTab & vbTab & "      VALUES( " & vbNewLine &
            "                 '3', " & vbNewLine &
            "                 'Nacional com Importação Maior que 40%') " & vbNewLine &
            " " & vbNewLine &
            vbTab & "   INSERT INTO TB_ORIGEM( " & vbNewLine &
            vbTab & vbTab & vbTab & vbTab & "      COD_ORIGEM, " & vbNewLine &
            vbTab & vbTab & vbTab & vbTab & "      DSC_ORIGEM) " & vbNewLine &
            vbTab & vbTab & vbTab & vbTab & "      VALUES( " & vbNewLine &
            "                 '4', " & vbNewLine &
            "                 'Nacional Produção Conforme Decreto/Leis') " & vbNewLine &
            " " & vbNewLine &
            vbTab & "   INSERT INTO TB_ORIGEM( " & vbNewLine &
            vbTab & vbTab & vbTab & vbTab & "      COD_ORIGEM, " & vbNewLine &
            vbTab & vbTab & vbTab & vbTab & "      DSC_ORIGEM) " & vbNewLine &
            vbTab & vbTab & vbTab & vbTab & "      VALUES( " & vbNewLine &
            "                 '5', " & vbNewLine &
            "                 'Nacional com Importação Menor que 40%') " & vbNewLine &
            " " & vbNewLine &
            vbTab & "   INSERT INTO TB_ORIGEM( " & vbNewLine &
            vbTab & vbTab & vbTab & vbTab & "      COD_ORIGEM, " & vbNewLine &
            vbTab & vbTab & vbTab & vbTab & "      DSC_ORIGEM) " & vbNewLine &
            vbTab & vbTab & vbTab & vbTab & "      VALUES( " & vbNewLine &
            "                 '6', " & vbNewLine &
            "                 'Estrangeira de Importação Direta Sem Similar') " & vbNewLine &
            " " & vbNewLine &
            vbTab & "   INSERT INTO TB_ORIGEM( " & vbNewLine &
            vbTab & vbTab & vbTab & vbTab & "      COD_ORIGEM, " & vbNewLine &
            vbTab & vbTab & vbTab & vbTab & "      DSC_ORIGEM) " & vbNewLine &
            vbTab & vbTab & vbTab & vbTab & "      VALUES( " & vbNewLine &
            "                 '7', " & vbNewLine &
            "                 'Estrangeira Adquirida Sem Similar') " & vbNewLine &
            " " & vbNewLine &
            "END " & vbNewLine &
            "ELSE " & vbNewLine &
            "BEGIN " & vbNewLine &
            vbTab & "   IF NOT EXISTS(SELECT DSC_ORIGEM FROM TB_ORIGEM WHERE COD_ORIGEM = '0') " & vbNewLine &
            "     BEGIN " & vbNewLine &
            vbTab & vbTab & "      INSERT INTO TB_ORIGEM( " & vbNewLine &
            vbTab & vbTab & vbTab & vbTab & "            COD_ORIGEM, " & vbNewLine &
            vbTab & vbTab & vbTab & vbTab & "            DSC_ORIGEM) " & vbNewLine &
            vbTab & vbTab & vbTab & vbTab & "            VALUES( " & vbNewLine &
            "                       '0', " & vbNewLine &
            "                       'Nacional') " & vbNewLine &
            "     END " & vbNewLine &
            vbTab & "   IF NOT EXISTS(SELECT DSC_ORIGEM FROM TB_ORIGEM WHERE COD_ORIGEM = '1') " & vbNewLine &
            "     BEGIN " & vbNewLine &
            vbTab & vbTab & "      INSERT INTO TB_ORIGEM( " & vbNewLine &
            vbTab & vbTab & vbTab & vbTab & "            COD_ORIGEM, " & vbNewLine &
            vbTab & vbTab & vbTab & vbTab & "            DSC_ORIGEM) " & vbNewLine &
            vbTab & vbTab & vbTab & vbTab & "            VALUES( " & vbNewLine &
            "                       '1', " & vbNewLine &
            "                       'Estrangeira - Importação Direta ') " & vbNewLine &
            "     END " & vbNewLine &
            vbTab & "   IF NOT EXISTS(SELECT DSC_ORIGEM FROM TB_ORIGEM WHERE COD_ORIGEM = '2') " & vbNewLine &
            "     BEGIN " & vbNewLine &
            vbTab & vbTab & "     INSERT INTO TB_ORIGEM( " & vbNewLine &
            vbTab & vbTab & vbTab & vbTab & "            COD_ORIGEM, " & vbNewLine &
            vbTab & vbTab & vbTab & vbTab & "            DSC_ORIGEM) " & vbNewLine &
            vbTab & vbTab & vbTab & vbTab & "            VALUES( " & vbNewLine &
            "                       '2', " & vbNewLine &
            "                       'Estrangeira – Adquirida no Mercado Interno') " & vbNewLine &
            "     END " & vbNewLine &
            vbTab & "   IF NOT EXISTS(SELECT DSC_ORIGEM FROM TB_ORIGEM WHERE COD_ORIGEM = '3') " & vbNewLine &
            "     BEGIN " & vbNewLine &
            vbTab & vbTab & "     INSERT INTO TB_ORIGEM( " & vbNewLine &
            vbTab & vbTab & vbTab & vbTab & "            COD_ORIGEM, " & vbNewLine &
            vbTab & vbTab & vbTab & vbTab & "            DSC_ORIGEM) " & vbNewLine &
            vbTab & vbTab & vbTab & vbTab & "            VALUES( " & vbNewLine &
            "                       '3', " & vbNewLine &
            "                       'Nacional com Importação Maior que 40%') " & vbNewLine &
            "     END " & vbNewLine &
            vbTab & "   IF NOT EXISTS(SELECT DSC_ORIGEM FROM TB_ORIGEM WHERE COD_ORIGEM = '4') " & vbNewLine &
            "     BEGIN " & vbNewLine &
            vbTab & vbTab & "     INSERT INTO TB_ORIGEM( " & vbNewLine &
            vbTab & vbTab & vbTab & vbTab & "            COD_ORIGEM, " & vbNewLine &
            vbTab & vbTab & vbTab & vbTab & "            DSC_ORIGEM) " & vbNewLine &
            vbTab & vbTab & vbTab & vbTab & "            VALUES( " & vbNewLine &
            "                       '4', " & vbNewLine &
            "                       'Nacional Produção Conforme Decreto/Leis') " & vbNewLine &
            "     END " & vbNewLine &
            vbTab & "   IF NOT EXISTS(SELECT DSC_ORIGEM FROM TB_ORIGEM WHERE COD_ORIGEM = '5') " & vbNewLine &
            "     BEGIN " & vbNewLine &
            vbTab & vbTab & "     INSERT INTO TB_ORIGEM( " & vbNewLine &
            vbTab & vbTab & vbTab & vbTab & "            COD_ORIGEM, " & vbNewLine &
            vbTab & vbTab & vbTab & vbTab & "            DSC_ORIGEM) " & vbNewLine &
            vbTab & vbTab & vbTab & vbTab & "            VALUES( " & vbNewLine &
            "                       '5', " & vbNewLine &
            "                       'Nacional com Importação Menor que 40%') " & vbNewLine &
            "     END " & vbNewLine &
            vbTab & "   IF NOT EXISTS(SELECT DSC_ORIGEM FROM TB_ORIGEM WHERE COD_ORIGEM = '6') " & vbNewLine &
            "     BEGIN " & vbNewLine &
            vbTab & vbTab & "     INSERT INTO TB_ORIGEM( " & vbNewLine &
            vbTab & vbTab & vbTab & vbTab & "            COD_ORIGEM, " & vbNewLine &
            vbTab & vbTab & vbTab & vbTab & "            DSC_ORIGEM) " & vbNewLine &
            vbTab & vbTab & vbTab & vbTab & "            VALUES( " & vbNewLine &
            "                       '6', " & vbNewLine &
            "                       'Estrangeira de Importação Direta Sem Similar') " & vbNewLine &
            "     END " & vbNewLine &
            vbTab & "   IF NOT EXISTS(SELECT DSC_ORIGEM FROM TB_ORIGEM WHERE COD_ORIGEM = '7') " & vbNewLine &
            "     BEGIN " & vbNewLine &
            vbTab & vbTab & "     INSERT INTO TB_ORIGEM( " & vbNewLine &
            vbTab & vbTab & vbTab & vbTab & "            COD_ORIGEM, " & vbNewLine &
            vbTab & vbTab & vbTab & vbTab & "            DSC_ORIGEM) " & vbNewLine &
            vbTab & vbTab & vbTab & vbTab & "            VALUES( " & vbNewLine &
            "                       '7', " & vbNewLine &
            "                       'Estrangeira Adquirida Sem Similar') " & vbNewLine &
            "     END " & vbNewLine &
            "END  " & vbNewLine

        Catch ex As Exception
            ' If the concatenation throws, the method returns String.Empty instead of passing the
            ' exception on. The caller then gets text with no statements in it, and no error is
            ' raised.
            Return String.Empty
        End Try
    End Function

End Class
