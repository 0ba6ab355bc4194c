' Builds T-SQL seed scripts as strings for five lookup tables: TB_PBM, TB_RAMO, TB_REGIME,
' TB_RECEITUARIO and TB_SITUACAO, one shared function per table. Each function only concatenates
' text and returns it for the caller to run. Most rows are guarded by IF NOT EXISTS on the key
' column, so running a script again adds only the missing codes and leaves existing rows and their
' descriptions as they are. TB_REGIME code '2' and the GETNET row under code 'O' are the rows
' whose description is actively rewritten. In TB_SITUACAO the first group of codes is inserted
' only when the table is empty, so the order of its blocks matters. The functions share no state
' and can be called in any order; four of them return an empty string if building the text throws,
' while Alimenta_PBM lets exceptions reach its caller.
Partial Public Class Script

    ''' <summary>
    ''' Returns one batch for TB_PBM in three parts: nine hand-written guarded INSERT blocks, then
    ''' an UPDATE that renames code 'O' when its description is 'GETNET', then text from
    ''' UpdateInsertDefault.StringInsert for five more codes. Nothing is executed here. There is no
    ''' Try block, so an exception from UpdateInsertDefault or Publicas.objSTR reaches the caller
    ''' instead of becoming an empty string as it does in the other functions.
    ''' </summary>
    Public Shared Function Alimenta_PBM() As String

        ' Accumulates the whole script. Every block below is appended to the end of it, so the
        ' statements run in the order they are concatenated here.
        Dim strSql As String
        ' Holds one UpdateInsertDefault per extra PBM code. Despite its name it is a List, and its
        ' element order is the order in which the entries are passed to StringInsert.
        Dim dic As New List(Of UpdateInsertDefault)

        ' Guarded insert of code 'B'. The EXISTS test looks only at COD_PBM, so an existing 'B'
        ' row with a different description is left unchanged, and a second run inserts nothing.
        ' STATUS_PBM is written as 'I' for every hand-written code in this function.
        ' DTA_ULT_ALTERACAO takes the server time from GETDATE() when the batch runs, not when
        ' this string is built. The vbTab and vbNewLine pieces only lay out the text; the SQL
        ' meaning does not depend on them.
        strSql = " IF NOT EXISTS(SELECT COD_PBM FROM TB_PBM WHERE COD_PBM = 'B') " & vbNewLine &
                 " BEGIN " & vbNewLine &
                 " " & vbTab & vbTab & "INSERT INTO TB_PBM( " & vbNewLine &
                 " " & vbTab & vbTab & vbTab & vbTab & vbTab & "COD_PBM, " & vbNewLine &
                 " " & vbTab & vbTab & vbTab & vbTab & vbTab & "DSC_PBM, " & vbNewLine &
                 " " & vbTab & vbTab & vbTab & vbTab & vbTab & "STATUS_PBM, " & vbNewLine &
                 " " & vbTab & vbTab & vbTab & vbTab & vbTab & "DTA_ULT_ALTERACAO) " & vbNewLine &
                 " " & vbTab & vbTab & vbTab & vbTab & vbTab & "VALUES( " & vbNewLine &
                 " " & vbTab & vbTab & vbTab & vbTab & vbTab & "'B', " & vbNewLine &
                 " " & vbTab & vbTab & vbTab & vbTab & vbTab & "'CONVENIO WS', " & vbNewLine &
                 " " & vbTab & vbTab & vbTab & vbTab & vbTab & "'I', " & vbNewLine &
                 " " & vbTab & vbTab & vbTab & vbTab & vbTab & "GETDATE()) " & vbNewLine &
                 " END " & vbNewLine

        ' Same guarded pattern for code 'E'. Each block opens with its own IF NOT EXISTS, so a
        ' code that is already present does not stop the other codes from being inserted.
        strSql = strSql & " IF NOT EXISTS(SELECT COD_PBM FROM TB_PBM WHERE COD_PBM = 'E') " & vbNewLine &
                 " BEGIN " & vbNewLine &
                 " " & vbTab & vbTab & "INSERT INTO TB_PBM( " & vbNewLine &
                 " " & vbTab & vbTab & vbTab & vbTab & vbTab & "COD_PBM, " & vbNewLine &
                 " " & vbTab & vbTab & vbTab & vbTab & vbTab & "DSC_PBM, " & vbNewLine &
                 " " & vbTab & vbTab & vbTab & vbTab & vbTab & "STATUS_PBM, " & vbNewLine &
                 " " & vbTab & vbTab & vbTab & vbTab & vbTab & "DTA_ULT_ALTERACAO) " & vbNewLine &
                 " " & vbTab & vbTab & vbTab & vbTab & vbTab & "VALUES( " & vbNewLine &
                 " " & vbTab & vbTab & vbTab & vbTab & vbTab & "'E', " & vbNewLine &
                 " " & vbTab & vbTab & vbTab & vbTab & vbTab & "'EPHARMA', " & vbNewLine &
                 " " & vbTab & vbTab & vbTab & vbTab & vbTab & "'I', " & vbNewLine &
                 " " & vbTab & vbTab & vbTab & vbTab & vbTab & "GETDATE()) " & vbNewLine &
                 " END " & vbNewLine

        ' Code 'F'. To add a code with this pattern, copy a whole block from IF to END and change
        ' the key in both the EXISTS test and the VALUES list. If the keys differed, for example
        ' 'F' in the test and 'G' in VALUES, the test would keep failing and 'G' would be inserted
        ' on every run.
        strSql = strSql & " IF NOT EXISTS(SELECT COD_PBM FROM TB_PBM WHERE COD_PBM = 'F') " & vbNewLine &
                 " BEGIN " & vbNewLine &
                 " " & vbTab & vbTab & "INSERT INTO TB_PBM( " & vbNewLine &
                 " " & vbTab & vbTab & vbTab & vbTab & vbTab & "COD_PBM, " & vbNewLine &
                 " " & vbTab & vbTab & vbTab & vbTab & vbTab & "DSC_PBM, " & vbNewLine &
                 " " & vbTab & vbTab & vbTab & vbTab & vbTab & "STATUS_PBM, " & vbNewLine &
                 " " & vbTab & vbTab & vbTab & vbTab & vbTab & "DTA_ULT_ALTERACAO) " & vbNewLine &
                 " " & vbTab & vbTab & vbTab & vbTab & vbTab & "VALUES( " & vbNewLine &
                 " " & vbTab & vbTab & vbTab & vbTab & vbTab & "'F', " & vbNewLine &
                 " " & vbTab & vbTab & vbTab & vbTab & vbTab & "'FARMACIA POPULAR', " & vbNewLine &
                 " " & vbTab & vbTab & vbTab & vbTab & vbTab & "'I', " & vbNewLine &
                 " " & vbTab & vbTab & vbTab & vbTab & vbTab & "GETDATE()) " & vbNewLine &
                 " END " & vbNewLine

        ' Code 'L'. The leading space before IF and the newline after END keep the keywords of
        ' adjacent blocks from running together once they are concatenated.
        strSql = strSql & " IF NOT EXISTS(SELECT COD_PBM FROM TB_PBM WHERE COD_PBM = 'L') " & vbNewLine &
                 " BEGIN " & vbNewLine &
                 " " & vbTab & vbTab & "INSERT INTO TB_PBM( " & vbNewLine &
                 " " & vbTab & vbTab & vbTab & vbTab & vbTab & "COD_PBM, " & vbNewLine &
                 " " & vbTab & vbTab & vbTab & vbTab & vbTab & "DSC_PBM, " & vbNewLine &
                 " " & vbTab & vbTab & vbTab & vbTab & vbTab & "STATUS_PBM, " & vbNewLine &
                 " " & vbTab & vbTab & vbTab & vbTab & vbTab & "DTA_ULT_ALTERACAO) " & vbNewLine &
                 " " & vbTab & vbTab & vbTab & vbTab & vbTab & "VALUES( " & vbNewLine &
                 " " & vbTab & vbTab & vbTab & vbTab & vbTab & "'L', " & vbNewLine &
                 " " & vbTab & vbTab & vbTab & vbTab & vbTab & "'PHARMALINK', " & vbNewLine &
                 " " & vbTab & vbTab & vbTab & vbTab & vbTab & "'I', " & vbNewLine &
                 " " & vbTab & vbTab & vbTab & vbTab & vbTab & "GETDATE()) " & vbNewLine &
                 " END " & vbNewLine

        ' Code 'N', described as 'FUNCIONAL CARD'. Code 'C', added later through
        ' UpdateInsertDefault, has its own description and key, so the two are separate rows.
        strSql = strSql & " IF NOT EXISTS(SELECT COD_PBM FROM TB_PBM WHERE COD_PBM = 'N') " & vbNewLine &
                 " BEGIN " & vbNewLine &
                 " " & vbTab & vbTab & "INSERT INTO TB_PBM( " & vbNewLine &
                 " " & vbTab & vbTab & vbTab & vbTab & vbTab & "COD_PBM, " & vbNewLine &
                 " " & vbTab & vbTab & vbTab & vbTab & vbTab & "DSC_PBM, " & vbNewLine &
                 " " & vbTab & vbTab & vbTab & vbTab & vbTab & "STATUS_PBM, " & vbNewLine &
                 " " & vbTab & vbTab & vbTab & vbTab & vbTab & "DTA_ULT_ALTERACAO) " & vbNewLine &
                 " " & vbTab & vbTab & vbTab & vbTab & vbTab & "VALUES( " & vbNewLine &
                 " " & vbTab & vbTab & vbTab & vbTab & vbTab & "'N', " & vbNewLine &
                 " " & vbTab & vbTab & vbTab & vbTab & vbTab & "'FUNCIONAL CARD', " & vbNewLine &
                 " " & vbTab & vbTab & vbTab & vbTab & vbTab & "'I', " & vbNewLine &
                 " " & vbTab & vbTab & vbTab & vbTab & vbTab & "GETDATE()) " & vbNewLine &
                 " END " & vbNewLine

        ' Code 'S'. Code 'D' near the end has a similar description, but the guards compare only
        ' COD_PBM, so each key gets its own row.
        strSql = strSql & " IF NOT EXISTS(SELECT COD_PBM FROM TB_PBM WHERE COD_PBM = 'S') " & vbNewLine &
                 " BEGIN " & vbNewLine &
                 " " & vbTab & vbTab & "INSERT INTO TB_PBM( " & vbNewLine &
                 " " & vbTab & vbTab & vbTab & vbTab & vbTab & "COD_PBM, " & vbNewLine &
                 " " & vbTab & vbTab & vbTab & vbTab & vbTab & "DSC_PBM, " & vbNewLine &
                 " " & vbTab & vbTab & vbTab & vbTab & vbTab & "STATUS_PBM, " & vbNewLine &
                 " " & vbTab & vbTab & vbTab & vbTab & vbTab & "DTA_ULT_ALTERACAO) " & vbNewLine &
                 " " & vbTab & vbTab & vbTab & vbTab & vbTab & "VALUES( " & vbNewLine &
                 " " & vbTab & vbTab & vbTab & vbTab & vbTab & "'S', " & vbNewLine &
                 " " & vbTab & vbTab & vbTab & vbTab & vbTab & "'PREVSAUDE', " & vbNewLine &
                 " " & vbTab & vbTab & vbTab & vbTab & vbTab & "'I', " & vbNewLine &
                 " " & vbTab & vbTab & vbTab & vbTab & vbTab & "GETDATE()) " & vbNewLine &
                 " END " & vbNewLine

        ' Code 'T'. The description literals here are plain quoted strings without an N prefix;
        ' they contain only ASCII letters, so no character conversion affects them.
        strSql = strSql & " IF NOT EXISTS(SELECT COD_PBM FROM TB_PBM WHERE COD_PBM = 'T') " & vbNewLine &
                 " BEGIN " & vbNewLine &
                 " " & vbTab & vbTab & "INSERT INTO TB_PBM( " & vbNewLine &
                 " " & vbTab & vbTab & vbTab & vbTab & vbTab & "COD_PBM, " & vbNewLine &
                 " " & vbTab & vbTab & vbTab & vbTab & vbTab & "DSC_PBM, " & vbNewLine &
                 " " & vbTab & vbTab & vbTab & vbTab & vbTab & "STATUS_PBM, " & vbNewLine &
                 " " & vbTab & vbTab & vbTab & vbTab & vbTab & "DTA_ULT_ALTERACAO) " & vbNewLine &
                 " " & vbTab & vbTab & vbTab & vbTab & vbTab & "VALUES( " & vbNewLine &
                 " " & vbTab & vbTab & vbTab & vbTab & vbTab & "'T', " & vbNewLine &
                 " " & vbTab & vbTab & vbTab & vbTab & vbTab & "'TRANSACTION CENTRE', " & vbNewLine &
                 " " & vbTab & vbTab & vbTab & vbTab & vbTab & "'I', " & vbNewLine &
                 " " & vbTab & vbTab & vbTab & vbTab & vbTab & "GETDATE()) " & vbNewLine &
                 " END " & vbNewLine

        ' Code 'X', same pattern as the blocks above.
        strSql = strSql & " IF NOT EXISTS(SELECT COD_PBM FROM TB_PBM WHERE COD_PBM = 'X') " & vbNewLine &
                 " BEGIN " & vbNewLine &
                 " " & vbTab & vbTab & "INSERT INTO TB_PBM( " & vbNewLine &
                 " " & vbTab & vbTab & vbTab & vbTab & vbTab & "COD_PBM, " & vbNewLine &
                 " " & vbTab & vbTab & vbTab & vbTab & vbTab & "DSC_PBM, " & vbNewLine &
                 " " & vbTab & vbTab & vbTab & vbTab & vbTab & "STATUS_PBM, " & vbNewLine &
                 " " & vbTab & vbTab & vbTab & vbTab & vbTab & "DTA_ULT_ALTERACAO) " & vbNewLine &
                 " " & vbTab & vbTab & vbTab & vbTab & vbTab & "VALUES( " & vbNewLine &
                 " " & vbTab & vbTab & vbTab & vbTab & vbTab & "'X', " & vbNewLine &
                 " " & vbTab & vbTab & vbTab & vbTab & vbTab & "'COMUNIX', " & vbNewLine &
                 " " & vbTab & vbTab & vbTab & vbTab & vbTab & "'I', " & vbNewLine &
                 " " & vbTab & vbTab & vbTab & vbTab & vbTab & "GETDATE()) " & vbNewLine &
                 " END " & vbNewLine

        ' Code '4' is written as a quoted literal like the letter keys, so the guard compares it
        ' the same way. The UPDATE appended right after this block renames code 'O' only when its
        ' current description is exactly 'GETNET'. A row 'O' with any other description, or no row
        ' 'O' at all, is not touched by that statement.
        strSql = strSql & " IF NOT EXISTS(SELECT COD_PBM FROM TB_PBM WHERE COD_PBM = '4') " & vbNewLine &
                 " BEGIN " & vbNewLine &
                 " " & vbTab & vbTab & "INSERT INTO TB_PBM( " & vbNewLine &
                 " " & vbTab & vbTab & vbTab & vbTab & vbTab & "COD_PBM, " & vbNewLine &
                 " " & vbTab & vbTab & vbTab & vbTab & vbTab & "DSC_PBM, " & vbNewLine &
                 " " & vbTab & vbTab & vbTab & vbTab & vbTab & "STATUS_PBM, " & vbNewLine &
                 " " & vbTab & vbTab & vbTab & vbTab & vbTab & "DTA_ULT_ALTERACAO) " & vbNewLine &
                 " " & vbTab & vbTab & vbTab & vbTab & vbTab & "VALUES( " & vbNewLine &
                 " " & vbTab & vbTab & vbTab & vbTab & vbTab & "'4', " & vbNewLine &
                 " " & vbTab & vbTab & vbTab & vbTab & vbTab & "'VIDALINK', " & vbNewLine &
                 " " & vbTab & vbTab & vbTab & vbTab & vbTab & "'I', " & vbNewLine &
                 " " & vbTab & vbTab & vbTab & vbTab & vbTab & "GETDATE()) " & vbNewLine &
                 " END " & vbNewLine

        'GetNet deve ser OMEGA
        strSql = strSql & " IF EXISTS(SELECT COD_PBM FROM TB_PBM WHERE COD_PBM = 'O' AND DSC_PBM = 'GETNET') " & vbNewLine &
                 " BEGIN " & vbNewLine &
                 "    UPDATE " & vbNewLine &
                 "          TB_PBM " & vbNewLine &
                 "       SET " & vbNewLine &
                 "          DSC_PBM = 'OMEGA', " & vbNewLine &
                 "          DTA_ULT_ALTERACAO = GETDATE() " & vbNewLine &
                 "       WHERE " & vbNewLine &
                 "          COD_PBM = 'O' " & vbNewLine &
                 "          AND DSC_PBM = 'GETNET' " & vbNewLine &
                 " END " & vbNewLine

        ' Each UpdateInsertDefault entry describes one row. A new instance is added first, and the
        ' following AddRegistro calls reach it through dic(dic.Count() - 1), the last element. If
        ' the instance were added after its AddRegistro calls, those columns would attach to the
        ' previous code's entry instead.
        dic.Add(New UpdateInsertDefault)
        ' Only the key column gets a third argument: the condition text "COD_PBM = " joined to the
        ' value Publicas.objSTR.QuotedStr returns for "M". The same QuotedStr result is also
        ' passed as the column value.
        dic(dic.Count() - 1).AddRegistro("COD_PBM", Publicas.objSTR.QuotedStr("M", True), "COD_PBM = " & Publicas.objSTR.QuotedStr("M", True))
        ' The value strings are SQL expressions, which is why text values such as 'ELLOMAIS' carry
        ' their own single quotes while GETDATE() has none.
        dic(dic.Count() - 1).AddRegistro("DSC_PBM", "'ELLOMAIS'")
        dic(dic.Count() - 1).AddRegistro("STATUS_PBM", "'I'")
        ' GETDATE() is passed as text, so the timestamp is taken on the server when the generated
        ' statement runs.
        dic(dic.Count() - 1).AddRegistro("DTA_ULT_ALTERACAO", "GETDATE()")

        ' Entry for code 'D', with the same four columns in the same order as the 'M' entry, so
        ' all five entries share one column layout.
        dic.Add(New UpdateInsertDefault)
        dic(dic.Count() - 1).AddRegistro("COD_PBM", Publicas.objSTR.QuotedStr("D", True), "COD_PBM = " & Publicas.objSTR.QuotedStr("D", True))
        dic(dic.Count() - 1).AddRegistro("DSC_PBM", "'PREVSAUDEWS'")
        dic(dic.Count() - 1).AddRegistro("STATUS_PBM", "'I'")
        dic(dic.Count() - 1).AddRegistro("DTA_ULT_ALTERACAO", "GETDATE()")

        ' Entry for code 'U', built the same way. The key goes through QuotedStr and the other
        ' three columns are literal SQL text.
        dic.Add(New UpdateInsertDefault)
        dic(dic.Count() - 1).AddRegistro("COD_PBM", Publicas.objSTR.QuotedStr("U", True), "COD_PBM = " & Publicas.objSTR.QuotedStr("U", True))
        dic(dic.Count() - 1).AddRegistro("DSC_PBM", "'ULTRACARD'")
        dic(dic.Count() - 1).AddRegistro("STATUS_PBM", "'I'")
        dic(dic.Count() - 1).AddRegistro("DTA_ULT_ALTERACAO", "GETDATE()")

        ' Entry for code 'C'. Its description 'FUNCIONALCARD WS' is separate from code 'N', which
        ' was inserted above by the hand-written block.
        dic.Add(New UpdateInsertDefault)
        dic(dic.Count() - 1).AddRegistro("COD_PBM", Publicas.objSTR.QuotedStr("C", True), "COD_PBM = " & Publicas.objSTR.QuotedStr("C", True))
        dic(dic.Count() - 1).AddRegistro("DSC_PBM", "'FUNCIONALCARD WS'")
        dic(dic.Count() - 1).AddRegistro("STATUS_PBM", "'I'")
        dic(dic.Count() - 1).AddRegistro("DTA_ULT_ALTERACAO", "GETDATE()")

        'Atualizando nome da OMEGA
        dic.Add(New UpdateInsertDefault)
        ' Code 'O' appears both here and in the conditional GETNET rename above. The rename text
        ' comes before StringInsert's output in the batch, so it runs first.
        dic(dic.Count() - 1).AddRegistro("COD_PBM", Publicas.objSTR.QuotedStr("O", True), "COD_PBM = " & Publicas.objSTR.QuotedStr("O", True))
        dic(dic.Count() - 1).AddRegistro("DSC_PBM", "'OMEGA'")
        dic(dic.Count() - 1).AddRegistro("STATUS_PBM", "'I'")
        dic(dic.Count() - 1).AddRegistro("DTA_ULT_ALTERACAO", "GETDATE()")

        ' StringInsert receives the table name, an empty second argument, True and the list of
        ' five entries, and its returned text is appended after all the hand-written blocks. That
        ' makes it the last part of the batch to run.
        strSql = strSql & UpdateInsertDefault.StringInsert("TB_PBM", "", True, dic)

        ' Returns the concatenated batch unexecuted; running it is left to the caller.
        Return strSql

    End Function

    ''' <summary>
    ''' Returns a batch that inserts each missing TB_RAMO code among eleven codes, from 'A' to 'X',
    ''' with its description and GETDATE(). Rows whose code already exists keep their current
    ''' description and timestamp.
    ''' </summary>
    Public Shared Function Alimenta_Ramo() As String

        ' Stays unassigned if the Try body throws before assignment. The Catch then sets it to
        ' String.Empty, so the Return always has a value.
        Dim strSql As String

        Try

            ' All eleven guarded blocks are built in one concatenation expression, each using a
            ' single-line VALUES list with three columns. Descriptions such as
            ' 'CALÇADOS/ROUPAS/ACES' and 'MÓVEIS' contain accented letters without the N prefix,
            ' so SQL Server treats them as non-Unicode literals in the database's default code
            ' page. Changing one description here does not update a row that already exists,
            ' because the guard sees the code and skips the insert.
            strSql = " IF NOT EXISTS(SELECT COD_RAMO FROM TB_RAMO WHERE COD_RAMO = 'A') " & vbNewLine &
                     " BEGIN " & vbNewLine &
                     " " & vbTab & vbTab & "INSERT INTO TB_RAMO(COD_RAMO, DSC_RAMO,DTA_ULT_ALTERACAO) " & vbNewLine &
                     " " & vbTab & vbTab & vbTab & vbTab & vbTab & "VALUES  " & vbNewLine &
                     " " & vbTab & vbTab & vbTab & vbTab & vbTab & "('A','ALIMENTOS',GETDATE()) " & vbNewLine &
                     " END " & vbNewLine &
                     "  " & vbNewLine &
                     " IF NOT EXISTS(SELECT COD_RAMO FROM TB_RAMO WHERE COD_RAMO = 'C') " & vbNewLine &
                     " BEGIN " & vbNewLine &
                     " " & vbTab & vbTab & "INSERT INTO TB_RAMO(COD_RAMO, DSC_RAMO,DTA_ULT_ALTERACAO) " & vbNewLine &
                     " " & vbTab & vbTab & vbTab & vbTab & vbTab & "VALUES  " & vbNewLine &
                     " " & vbTab & vbTab & vbTab & vbTab & vbTab & "('C','CALÇADOS/ROUPAS/ACES',GETDATE()) " & vbNewLine &
                     " END " & vbNewLine &
                     "  " & vbNewLine &
                     " IF NOT EXISTS(SELECT COD_RAMO FROM TB_RAMO WHERE COD_RAMO = 'F') " & vbNewLine &
                     " BEGIN " & vbNewLine &
                     " " & vbTab & vbTab & "INSERT INTO TB_RAMO(COD_RAMO, DSC_RAMO,DTA_ULT_ALTERACAO) " & vbNewLine &
                     " " & vbTab & vbTab & vbTab & vbTab & vbTab & "VALUES  " & vbNewLine &
                     " " & vbTab & vbTab & vbTab & vbTab & vbTab & "('F','FOTOGRAFIA',GETDATE()) " & vbNewLine &
                     " END " & vbNewLine &
                     "  " & vbNewLine &
                     " IF NOT EXISTS(SELECT COD_RAMO FROM TB_RAMO WHERE COD_RAMO = 'L') " & vbNewLine &
                     " BEGIN " & vbNewLine &
                     " " & vbTab & vbTab & "INSERT INTO TB_RAMO(COD_RAMO, DSC_RAMO,DTA_ULT_ALTERACAO) " & vbNewLine &
                     " " & vbTab & vbTab & vbTab & vbTab & vbTab & "VALUES  " & vbNewLine &
                     " " & vbTab & vbTab & vbTab & vbTab & vbTab & "('L','PAPELARIA/LIVRARIA',GETDATE()) " & vbNewLine &
                     " END " & vbNewLine &
                     "  " & vbNewLine &
                     " IF NOT EXISTS(SELECT COD_RAMO FROM TB_RAMO WHERE COD_RAMO = 'M') " & vbNewLine &
                     " BEGIN " & vbNewLine &
                     " " & vbTab & vbTab & "INSERT INTO TB_RAMO(COD_RAMO, DSC_RAMO,DTA_ULT_ALTERACAO) " & vbNewLine &
                     " " & vbTab & vbTab & vbTab & vbTab & vbTab & "VALUES  " & vbNewLine &
                     " " & vbTab & vbTab & vbTab & vbTab & vbTab & "('M','MEDICAMENTOS',GETDATE()) " & vbNewLine &
                     " END " & vbNewLine &
                     "  " & vbNewLine &
                     " IF NOT EXISTS(SELECT COD_RAMO FROM TB_RAMO WHERE COD_RAMO = 'O') " & vbNewLine &
                     " BEGIN " & vbNewLine &
                     " " & vbTab & vbTab & "INSERT INTO TB_RAMO(COD_RAMO, DSC_RAMO,DTA_ULT_ALTERACAO) " & vbNewLine &
                     " " & vbTab & vbTab & vbTab & vbTab & vbTab & "VALUES  " & vbNewLine &
                     " " & vbTab & vbTab & vbTab & vbTab & vbTab & "('O','OUTROS',GETDATE()) " & vbNewLine &
                     " END " & vbNewLine &
                     "  " & vbNewLine &
                     " IF NOT EXISTS(SELECT COD_RAMO FROM TB_RAMO WHERE COD_RAMO = 'R') " & vbNewLine &
                     " BEGIN " & vbNewLine &
                     " " & vbTab & vbTab & "INSERT INTO TB_RAMO(COD_RAMO, DSC_RAMO,DTA_ULT_ALTERACAO) " & vbNewLine &
                     " " & vbTab & vbTab & vbTab & vbTab & vbTab & "VALUES  " & vbNewLine &
                     " " & vbTab & vbTab & vbTab & vbTab & vbTab & "('R','RESTAURANTE',GETDATE()) " & vbNewLine &
                     " END " & vbNewLine &
                     "  " & vbNewLine &
                     " IF NOT EXISTS(SELECT COD_RAMO FROM TB_RAMO WHERE COD_RAMO = 'T') " & vbNewLine &
                     " BEGIN " & vbNewLine &
                     " " & vbTab & vbTab & "INSERT INTO TB_RAMO(COD_RAMO, DSC_RAMO,DTA_ULT_ALTERACAO) " & vbNewLine &
                     " " & vbTab & vbTab & vbTab & vbTab & vbTab & "VALUES  " & vbNewLine &
                     " " & vbTab & vbTab & vbTab & vbTab & vbTab & "('T','MAT. DE CONSTRUÇÃO',GETDATE()) " & vbNewLine &
                     " END " & vbNewLine &
                     "  " & vbNewLine &
                     " IF NOT EXISTS(SELECT COD_RAMO FROM TB_RAMO WHERE COD_RAMO = 'U') " & vbNewLine &
                     " BEGIN " & vbNewLine &
                     " " & vbTab & vbTab & "INSERT INTO TB_RAMO(COD_RAMO, DSC_RAMO,DTA_ULT_ALTERACAO) " & vbNewLine &
                     " " & vbTab & vbTab & vbTab & vbTab & vbTab & "VALUES  " & vbNewLine &
                     " " & vbTab & vbTab & vbTab & vbTab & vbTab & "('U','COMBUSTÍVEIS',GETDATE()) " & vbNewLine &
                     " END " & vbNewLine &
                     "  " & vbNewLine &
                     " IF NOT EXISTS(SELECT COD_RAMO FROM TB_RAMO WHERE COD_RAMO = 'V') " & vbNewLine &
                     " BEGIN " & vbNewLine &
                     " " & vbTab & vbTab & "INSERT INTO TB_RAMO(COD_RAMO, DSC_RAMO,DTA_ULT_ALTERACAO) " & vbNewLine &
                     " " & vbTab & vbTab & vbTab & vbTab & vbTab & "VALUES  " & vbNewLine &
                     " " & vbTab & vbTab & vbTab & vbTab & vbTab & "('V','AUTOMOTIVO',GETDATE()) " & vbNewLine &
                     " END " & vbNewLine &
                     " IF NOT EXISTS(SELECT COD_RAMO FROM TB_RAMO WHERE COD_RAMO = 'X') " & vbNewLine &
                     " BEGIN " & vbNewLine &
                     " " & vbTab & vbTab & "INSERT INTO TB_RAMO(COD_RAMO, DSC_RAMO,DTA_ULT_ALTERACAO) " & vbNewLine &
                     " " & vbTab & vbTab & vbTab & vbTab & vbTab & "VALUES  " & vbNewLine &
                     " " & vbTab & vbTab & vbTab & vbTab & vbTab & "('X','MÓVEIS',GETDATE()) " & vbNewLine &
                     " END " & vbNewLine

        Catch ex As Exception

            ' On failure the caller receives an empty string instead of an exception. A caller
            ' that needs to know the seeding failed must test for an empty result.
            strSql = String.Empty

        End Try

        ' Either the full script or String.Empty, never a partly built script.
        Return strSql

    End Function

    ''' <summary>
    ''' Returns a batch for the three TB_REGIME codes '1', '2' and '3'. Codes '1' and '3' are only
    ''' inserted when missing. Code '2' is inserted when missing; otherwise its description is reset
    ''' to 'LUCRO PRESUMIDO' and its DTA_ULT_ALTERACAO refreshed on every run.
    ''' </summary>
    Public Shared Function Alimenta_Regime() As String

        Dim strSql As String

        Try

            ' The ELSE after the second block belongs to the IF NOT EXISTS for code '2', because
            ' T-SQL pairs ELSE with the IF whose BEGIN...END has just closed. Example: on an empty
            ' table the first run inserts '2'. A second run finds it and takes the ELSE branch, so
            ' a manual edit to that description is overwritten and its date moves to the time of
            ' the new run. Codes '1' and '3' have no ELSE, so their edited descriptions survive
            ' reruns.
            strSql = " IF NOT EXISTS(SELECT COD_REGIME FROM TB_REGIME WHERE COD_REGIME = '1')" & vbNewLine &
                     " BEGIN" & vbNewLine &
                     " " & vbTab & vbTab & "INSERT INTO TB_REGIME(" & vbNewLine &
                     " " & vbTab & vbTab & vbTab & vbTab & vbTab & "COD_REGIME, " & vbNewLine &
                     " " & vbTab & vbTab & vbTab & vbTab & vbTab & "DSC_REGIME," & vbNewLine &
                     " " & vbTab & vbTab & vbTab & vbTab & vbTab & "DTA_ULT_ALTERACAO)" & vbNewLine &
                     " " & vbTab & vbTab & vbTab & vbTab & vbTab & "VALUES(" & vbNewLine &
                     " " & vbTab & vbTab & vbTab & vbTab & vbTab & "'1'," & vbNewLine &
                     " " & vbTab & vbTab & vbTab & vbTab & vbTab & "'SIMPLES NACIONAL'," & vbNewLine &
                     " " & vbTab & vbTab & vbTab & vbTab & vbTab & "GETDATE())" & vbNewLine &
                     " END" & vbNewLine &
                     " IF NOT EXISTS(SELECT COD_REGIME FROM TB_REGIME WHERE COD_REGIME = '2')" & vbNewLine &
                     " BEGIN" & vbNewLine &
                     " " & vbTab & vbTab & "INSERT INTO TB_REGIME(" & vbNewLine &
                     " " & vbTab & vbTab & vbTab & vbTab & vbTab & "COD_REGIME, " & vbNewLine &
                     " " & vbTab & vbTab & vbTab & vbTab & vbTab & "DSC_REGIME," & vbNewLine &
                     " " & vbTab & vbTab & vbTab & vbTab & vbTab & "DTA_ULT_ALTERACAO)" & vbNewLine &
                     " " & vbTab & vbTab & vbTab & vbTab & vbTab & "VALUES(" & vbNewLine &
                     " " & vbTab & vbTab & vbTab & vbTab & vbTab & "'2'," & vbNewLine &
                     " " & vbTab & vbTab & vbTab & vbTab & vbTab & "'LUCRO PRESUMIDO'," & vbNewLine &
                     " " & vbTab & vbTab & vbTab & vbTab & vbTab & "GETDATE())" & vbNewLine &
                     " END" & vbNewLine &
                     " ELSE" & vbNewLine &
                     " BEGIN" & vbNewLine &
                     "     UPDATE TB_REGIME SET" & vbNewLine &
                     "        DSC_REGIME='LUCRO PRESUMIDO'," & vbNewLine &
                     "        DTA_ULT_ALTERACAO=GETDATE()" & vbNewLine &
                     "     WHERE COD_REGIME = '2'" & vbNewLine &
                     " END" & vbNewLine &
                     " IF NOT EXISTS(SELECT COD_REGIME FROM TB_REGIME WHERE COD_REGIME = '3')" & vbNewLine &
                     " BEGIN" & vbNewLine &
                     " " & vbTab & vbTab & "INSERT INTO TB_REGIME(" & vbNewLine &
                     " " & vbTab & vbTab & vbTab & vbTab & vbTab & "COD_REGIME, " & vbNewLine &
                     " " & vbTab & vbTab & vbTab & vbTab & vbTab & "DSC_REGIME," & vbNewLine &
                     " " & vbTab & vbTab & vbTab & vbTab & vbTab & "DTA_ULT_ALTERACAO)" & vbNewLine &
                     " " & vbTab & vbTab & vbTab & vbTab & vbTab & "VALUES(" & vbNewLine &
                     " " & vbTab & vbTab & vbTab & vbTab & vbTab & "'3'," & vbNewLine &
                     " " & vbTab & vbTab & vbTab & vbTab & vbTab & "'LUCRO REAL'," & vbNewLine &
                     " " & vbTab & vbTab & vbTab & vbTab & vbTab & "GETDATE())" & vbNewLine &
                     " END" & vbNewLine

        Catch ex As Exception

            ' Same failure convention as Alimenta_Ramo: an empty string instead of an exception.
            strSql = String.Empty

        End Try

        ' The returned text has no transaction statements, so each IF block takes effect on its
        ' own when the caller runs it.
        Return strSql

    End Function


    ''' <summary>
    ''' Returns a batch that adds the missing TB_RECEITUARIO codes '01' to '05'. Each code is
    ''' appended as a separate guarded block, so an existing code does not affect the others, and
    ''' existing descriptions are not changed.
    ''' </summary>
    Public Shared Function Alimenta_Receituario() As String


        Dim strSql As String

        Try

            ' Keys are two-digit text with a leading zero, and the guard compares COD_RECEITUARIO
            ' with the exact literal '01'. A key must therefore be written identically in the
            ' EXISTS test and in VALUES. The deeper tab indentation in this method has no effect
            ' on the SQL.
            strSql = " IF NOT EXISTS (SELECT COD_RECEITUARIO FROM TB_RECEITUARIO WHERE COD_RECEITUARIO = '01') " & vbNewLine &
                     " BEGIN " & vbNewLine &
                     " " & vbTab & vbTab & vbTab & "INSERT INTO TB_RECEITUARIO( " & vbNewLine &
                     " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "COD_RECEITUARIO, " & vbNewLine &
                     " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "DSC_RECEITUARIO, " & vbNewLine &
                     " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "DTA_ULT_ALTERACAO) " & vbNewLine &
                     " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "VALUES( " & vbNewLine &
                     " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "'01', " & vbNewLine &
                     " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "'Branca 2 Vias', " & vbNewLine &
                     " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "GETDATE()) " & vbNewLine &
                     " END " & vbNewLine

            ' Code '02'. The descriptions in this table are mixed case, unlike the upper-case text
            ' of the other tables, and are stored exactly as written.
            strSql = strSql & " IF NOT EXISTS (SELECT COD_RECEITUARIO FROM TB_RECEITUARIO WHERE COD_RECEITUARIO = '02') " & vbNewLine &
                     " BEGIN " & vbNewLine &
                     " " & vbTab & vbTab & vbTab & "INSERT INTO TB_RECEITUARIO( " & vbNewLine &
                     " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "COD_RECEITUARIO, " & vbNewLine &
                     " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "DSC_RECEITUARIO, " & vbNewLine &
                     " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "DTA_ULT_ALTERACAO) " & vbNewLine &
                     " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "VALUES( " & vbNewLine &
                     " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "'02', " & vbNewLine &
                     " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "'Notif. B (Azul)', " & vbNewLine &
                     " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "GETDATE()) " & vbNewLine &
                     " END " & vbNewLine

            ' Code '03'. Each block is appended with strSql = strSql & ..., so reordering these
            ' statements changes only the order of the inserts, not which rows exist afterwards.
            strSql = strSql & " IF NOT EXISTS (SELECT COD_RECEITUARIO FROM TB_RECEITUARIO WHERE COD_RECEITUARIO = '03') " & vbNewLine &
                     " BEGIN " & vbNewLine &
                     " " & vbTab & vbTab & vbTab & "INSERT INTO TB_RECEITUARIO( " & vbNewLine &
                     " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "COD_RECEITUARIO, " & vbNewLine &
                     " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "DSC_RECEITUARIO, " & vbNewLine &
                     " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "DTA_ULT_ALTERACAO) " & vbNewLine &
                     " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "VALUES( " & vbNewLine &
                     " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "'03', " & vbNewLine &
                     " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "'Especial (Branca)', " & vbNewLine &
                     " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "GETDATE()) " & vbNewLine &
                     " END " & vbNewLine

            ' Code '04', same guarded pattern with the four-column layout used by every block in
            ' this method.
            strSql = strSql & " IF NOT EXISTS (SELECT COD_RECEITUARIO FROM TB_RECEITUARIO WHERE COD_RECEITUARIO = '04') " & vbNewLine &
                     " BEGIN " & vbNewLine &
                     " " & vbTab & vbTab & vbTab & "INSERT INTO TB_RECEITUARIO( " & vbNewLine &
                     " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "COD_RECEITUARIO, " & vbNewLine &
                     " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "DSC_RECEITUARIO, " & vbNewLine &
                     " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "DTA_ULT_ALTERACAO) " & vbNewLine &
                     " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "VALUES( " & vbNewLine &
                     " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "'04', " & vbNewLine &
                     " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "'Notif. A (Amarela)', " & vbNewLine &
                     " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "GETDATE()) " & vbNewLine &
                     " END " & vbNewLine

            ' Code '05', the last block. A sixth code would be appended after it in the same form.
            strSql = strSql & " IF NOT EXISTS (SELECT COD_RECEITUARIO FROM TB_RECEITUARIO WHERE COD_RECEITUARIO = '05') " & vbNewLine &
                     " BEGIN " & vbNewLine &
                     " " & vbTab & vbTab & vbTab & "INSERT INTO TB_RECEITUARIO( " & vbNewLine &
                     " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "COD_RECEITUARIO, " & vbNewLine &
                     " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "DSC_RECEITUARIO, " & vbNewLine &
                     " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "DTA_ULT_ALTERACAO) " & vbNewLine &
                     " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "VALUES( " & vbNewLine &
                     " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "'05', " & vbNewLine &
                     " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "'AntiMicrobianos', " & vbNewLine &
                     " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "GETDATE()) " & vbNewLine &
                     " END " & vbNewLine

        Catch ex As Exception

            ' On failure the partly built strSql is discarded and String.Empty returned, so this
            ' method never hands back a truncated script.
            strSql = String.Empty

        End Try

        Return strSql

    End Function

    ''' <summary>
    ''' Returns a batch for TB_SITUACAO in two stages. First come eleven codes from '000' to '090',
    ''' inserted together only when the table has no rows at all. Then come ten three-digit codes
    ''' from '101' to '900', each behind its own IF NOT EXISTS guard.
    ''' </summary>
    Public Shared Function Alimenta_Situacao() As String

        Dim strSql As String

        ' The first block tests COUNT(*) = 0 on the whole table instead of checking each key.
        ' Example: if the table holds only '101' from an earlier run, the count is 1, so none of
        ' '000' to '090' is inserted, and only the missing guarded codes are added. On an empty
        ' table all eleven rows go in under one BEGIN...END.
        Try

            'Permitidos credito redução base
            '101 (simples) CST 0030/0020
            '201 (presumido regra geral) CST 0060/0020

            strSql = "IF ((SELECT COUNT(*) FROM TB_SITUACAO) = 0) " & vbNewLine &
                     "BEGIN " & vbNewLine &
                     vbTab & vbTab & "INSERT INTO TB_SITUACAO(" & vbNewLine &
                     vbTab & vbTab & "COD_SITUACAO,  " & vbNewLine &
                     vbTab & vbTab & "DSC_SITUACAO, " & vbNewLine &
                     "      DTA_ULT_ALTERACAO )" & vbNewLine &
                     vbTab & vbTab & "VALUES( " & vbNewLine &
                     vbTab & vbTab & "'000',  " & vbNewLine &
                     vbTab & vbTab & "'TRIBUTADA INTEGRAL',  " & vbNewLine &
                     "       GETDATE()) " & vbNewLine &
                     " " & vbNewLine &
                     vbTab & vbTab & "INSERT INTO TB_SITUACAO(" & vbNewLine &
                     vbTab & vbTab & "COD_SITUACAO,  " & vbNewLine &
                     vbTab & vbTab & "DSC_SITUACAO, " & vbNewLine &
                     "      DTA_ULT_ALTERACAO )" & vbNewLine &
                     vbTab & vbTab & "VALUES( " & vbNewLine &
                     vbTab & vbTab & "'010',  " & vbNewLine &
                     vbTab & vbTab & "'TRIBUTADA C/ SUBST.',  " & vbNewLine &
                     "       GETDATE()) " & vbNewLine &
                     " " & vbNewLine &
                     vbTab & vbTab & "INSERT INTO TB_SITUACAO(" & vbNewLine &
                     vbTab & vbTab & "COD_SITUACAO,  " & vbNewLine &
                     vbTab & vbTab & "DSC_SITUACAO, " & vbNewLine &
                     "      DTA_ULT_ALTERACAO )" & vbNewLine &
                     vbTab & vbTab & "VALUES( " & vbNewLine &
                     vbTab & vbTab & "'020',  " & vbNewLine &
                     vbTab & vbTab & "'REDUÇÃO DE BASE',  " & vbNewLine &
                     "       GETDATE()) " & vbNewLine &
                     " " & vbNewLine &
                     vbTab & vbTab & "INSERT INTO TB_SITUACAO(" & vbNewLine &
                     vbTab & vbTab & "COD_SITUACAO,  " & vbNewLine &
                     vbTab & vbTab & "DSC_SITUACAO, " & vbNewLine &
                     "      DTA_ULT_ALTERACAO )" & vbNewLine &
                     vbTab & vbTab & "VALUES( " & vbNewLine &
                     vbTab & vbTab & "'030',  " & vbNewLine &
                     vbTab & vbTab & "'ISENTA C/ SUBST.',  " & vbNewLine &
                     "       GETDATE()) " & vbNewLine &
                     " " & vbNewLine &
                     vbTab & vbTab & "INSERT INTO TB_SITUACAO(" & vbNewLine &
                     vbTab & vbTab & "COD_SITUACAO,  " & vbNewLine &
                     vbTab & vbTab & "DSC_SITUACAO, " & vbNewLine &
                     "      DTA_ULT_ALTERACAO )" & vbNewLine &
                     vbTab & vbTab & "VALUES( " & vbNewLine &
                     vbTab & vbTab & "'040',  " & vbNewLine &
                     vbTab & vbTab & "'ISENTA',  " & vbNewLine &
                     "       GETDATE()) " & vbNewLine &
                     " " & vbNewLine &
                     vbTab & vbTab & "INSERT INTO TB_SITUACAO(" & vbNewLine &
                     vbTab & vbTab & "COD_SITUACAO,  " & vbNewLine &
                     vbTab & vbTab & "DSC_SITUACAO, " & vbNewLine &
                     "      DTA_ULT_ALTERACAO )" & vbNewLine &
                     vbTab & vbTab & "VALUES( " & vbNewLine &
                     vbTab & vbTab & "'041',  " & vbNewLine &
                     vbTab & vbTab & "'NÃO TRIBUTADA',  " & vbNewLine &
                     "       GETDATE()) " & vbNewLine &
                     " " & vbNewLine &
                     vbTab & vbTab & "INSERT INTO TB_SITUACAO(" & vbNewLine &
                     vbTab & vbTab & "COD_SITUACAO,  " & vbNewLine &
                     vbTab & vbTab & "DSC_SITUACAO, " & vbNewLine &
                     "      DTA_ULT_ALTERACAO )" & vbNewLine &
                     vbTab & vbTab & "VALUES( " & vbNewLine &
                     vbTab & vbTab & "'050',  " & vbNewLine &
                     vbTab & vbTab & "'SUSPENSÃO',  " & vbNewLine &
                     "       GETDATE()) " & vbNewLine &
                     " " & vbNewLine &
                     vbTab & vbTab & "INSERT INTO TB_SITUACAO(" & vbNewLine &
                     vbTab & vbTab & "COD_SITUACAO,  " & vbNewLine &
                     vbTab & vbTab & "DSC_SITUACAO, " & vbNewLine &
                     "      DTA_ULT_ALTERACAO )" & vbNewLine &
                     vbTab & vbTab & "VALUES( " & vbNewLine &
                     vbTab & vbTab & "'051',  " & vbNewLine &
                     vbTab & vbTab & "'DIFERIMENTO',  " & vbNewLine &
                     "       GETDATE()) " & vbNewLine &
                     " " & vbNewLine &
                     vbTab & vbTab & "INSERT INTO TB_SITUACAO(" & vbNewLine &
                     vbTab & vbTab & "COD_SITUACAO,  " & vbNewLine &
                     vbTab & vbTab & "DSC_SITUACAO, " & vbNewLine &
                     "      DTA_ULT_ALTERACAO )" & vbNewLine &
                     vbTab & vbTab & "VALUES( " & vbNewLine &
                     vbTab & vbTab & "'060',  " & vbNewLine &
                     vbTab & vbTab & "'SUBST. TRIBUTÁRIA',  " & vbNewLine &
                     "       GETDATE()) " & vbNewLine &
                     " " & vbNewLine &
                     vbTab & vbTab & "INSERT INTO TB_SITUACAO(" & vbNewLine &
                     vbTab & vbTab & "COD_SITUACAO,  " & vbNewLine &
                     vbTab & vbTab & "DSC_SITUACAO, " & vbNewLine &
                     "      DTA_ULT_ALTERACAO )" & vbNewLine &
                     vbTab & vbTab & "VALUES( " & vbNewLine &
                     vbTab & vbTab & "'070',  " & vbNewLine &
                     vbTab & vbTab & "'REDUÇÃO C/ SUBST.',  " & vbNewLine &
                     "       GETDATE()) " & vbNewLine &
                     " " & vbNewLine &
                     vbTab & vbTab & "INSERT INTO TB_SITUACAO(" & vbNewLine &
                     vbTab & vbTab & "COD_SITUACAO,  " & vbNewLine &
                     vbTab & vbTab & "DSC_SITUACAO, " & vbNewLine &
                     "      DTA_ULT_ALTERACAO )" & vbNewLine &
                     vbTab & vbTab & "VALUES( " & vbNewLine &
                     vbTab & vbTab & "'090',  " & vbNewLine &
                     vbTab & vbTab & "'OUTRAS',  " & vbNewLine &
                     "       GETDATE()) " & vbNewLine &
                     "END " & vbNewLine

            ' This group is appended after the COUNT block, and that order matters. On an empty
            ' table the count test runs first, sees zero, and both stages insert. If these guarded
            ' inserts came first, the table would no longer be empty and the '000' to '090' rows
            ' would be skipped. Code '400' has the same description 'NÃO TRIBUTADA' as '041', but
            ' the guards check only the code, so both rows exist.
            strSql = strSql & " IF NOT EXISTS(SELECT COD_SITUACAO FROM TB_SITUACAO WHERE COD_SITUACAO = '101') " & vbNewLine &
                     " BEGIN " & vbNewLine &
                     " " & vbTab & vbTab & " INSERT INTO TB_SITUACAO( " & vbNewLine &
                     "                      COD_SITUACAO, " & vbNewLine &
                     "                      DSC_SITUACAO, " & vbNewLine &
                     "                      DTA_ULT_ALTERACAO )" & vbNewLine &
                     "                      VALUES( " & vbNewLine &
                     "                      '101', " & vbNewLine &
                     "                      'TRIB. COM PERMISSÃO', " & vbNewLine &
                     "                       GETDATE()) " & vbNewLine &
                     " END " & vbNewLine &
                     "  " & vbNewLine &
                     " IF NOT EXISTS(SELECT COD_SITUACAO FROM TB_SITUACAO WHERE COD_SITUACAO = '102') " & vbNewLine &
                     " BEGIN " & vbNewLine &
                     " " & vbTab & vbTab & " INSERT INTO TB_SITUACAO( " & vbNewLine &
                     "                      COD_SITUACAO, " & vbNewLine &
                     "                      DSC_SITUACAO, " & vbNewLine &
                     "                      DTA_ULT_ALTERACAO )" & vbNewLine &
                     "                      VALUES( " & vbNewLine &
                     "                      '102', " & vbNewLine &
                     "                      'TRIB. SEM PERMISSÃO', " & vbNewLine &
                     "                      GETDATE()) " & vbNewLine &
                     " END " & vbNewLine &
                     "  " & vbNewLine &
                     " IF NOT EXISTS(SELECT COD_SITUACAO FROM TB_SITUACAO WHERE COD_SITUACAO = '103') " & vbNewLine &
                     " BEGIN " & vbNewLine &
                     " " & vbTab & vbTab & " INSERT INTO TB_SITUACAO( " & vbNewLine &
                     "                      COD_SITUACAO, " & vbNewLine &
                     "                      DSC_SITUACAO, " & vbNewLine &
                     "                      DTA_ULT_ALTERACAO )" & vbNewLine &
                     "                      VALUES( " & vbNewLine &
                     "                      '103', " & vbNewLine &
                     "                      'ISENÇÃO ICMS (RB)', " & vbNewLine &
                     "                      GETDATE()) " & vbNewLine &
                     " END " & vbNewLine &
                     "  " & vbNewLine &
                     " IF NOT EXISTS(SELECT COD_SITUACAO FROM TB_SITUACAO WHERE COD_SITUACAO = '201') " & vbNewLine &
                     " BEGIN " & vbNewLine &
                     " " & vbTab & vbTab & " INSERT INTO TB_SITUACAO( " & vbNewLine &
                     "                      COD_SITUACAO, " & vbNewLine &
                     "                      DSC_SITUACAO, " & vbNewLine &
                     "                      DTA_ULT_ALTERACAO )" & vbNewLine &
                     "                      VALUES( " & vbNewLine &
                     "                      '201', " & vbNewLine &
                     "                      'TRIB C/ PERM ICMSST', " & vbNewLine &
                     "                      GETDATE()) " & vbNewLine &
                     " END " & vbNewLine &
                     "  " & vbNewLine &
                     " IF NOT EXISTS(SELECT COD_SITUACAO FROM TB_SITUACAO WHERE COD_SITUACAO = '202') " & vbNewLine &
                     " BEGIN " & vbNewLine &
                     " " & vbTab & vbTab & " INSERT INTO TB_SITUACAO( " & vbNewLine &
                     "                      COD_SITUACAO, " & vbNewLine &
                     "                      DSC_SITUACAO, " & vbNewLine &
                     "                      DTA_ULT_ALTERACAO )" & vbNewLine &
                     "                      VALUES( " & vbNewLine &
                     "                      '202', " & vbNewLine &
                     "                      'TRIB S/ PERM ICMSST', " & vbNewLine &
                     "                      GETDATE()) " & vbNewLine &
                     " END " & vbNewLine &
                     "  " & vbNewLine &
                     " IF NOT EXISTS(SELECT COD_SITUACAO FROM TB_SITUACAO WHERE COD_SITUACAO = '203') " & vbNewLine &
                     " BEGIN " & vbNewLine &
                     " " & vbTab & vbTab & " INSERT INTO TB_SITUACAO( " & vbNewLine &
                     "                      COD_SITUACAO, " & vbNewLine &
                     "                      DSC_SITUACAO, " & vbNewLine &
                     "                      DTA_ULT_ALTERACAO )" & vbNewLine &
                     "                      VALUES( " & vbNewLine &
                     "                      '203', " & vbNewLine &
                     "                      'ISENÇÃO ICMS+ICMSST', " & vbNewLine &
                     "                      GETDATE()) " & vbNewLine &
                     " END " & vbNewLine &
                     "  " & vbNewLine &
                     " IF NOT EXISTS(SELECT COD_SITUACAO FROM TB_SITUACAO WHERE COD_SITUACAO = '300') " & vbNewLine &
                     " BEGIN " & vbNewLine &
                     " " & vbTab & vbTab & " INSERT INTO TB_SITUACAO( " & vbNewLine &
                     "                      COD_SITUACAO, " & vbNewLine &
                     "                      DSC_SITUACAO, " & vbNewLine &
                     "                      DTA_ULT_ALTERACAO )" & vbNewLine &
                     "                      VALUES( " & vbNewLine &
                     "                      '300', " & vbNewLine &
                     "                      'IMUNE', " & vbNewLine &
                     "                      GETDATE()) " & vbNewLine &
                     " END " & vbNewLine &
                     " IF NOT EXISTS(SELECT COD_SITUACAO FROM TB_SITUACAO WHERE COD_SITUACAO = '400') " & vbNewLine &
                     " BEGIN " & vbNewLine &
                     " " & vbTab & vbTab & " INSERT INTO TB_SITUACAO( " & vbNewLine &
                     "                      COD_SITUACAO, " & vbNewLine &
                     "                      DSC_SITUACAO, " & vbNewLine &
                     "                      DTA_ULT_ALTERACAO )" & vbNewLine &
                     "                      VALUES( " & vbNewLine &
                     "                      '400', " & vbNewLine &
                     "                      'NÃO TRIBUTADA', " & vbNewLine &
                     "                      GETDATE()) " & vbNewLine &
                     " END " & vbNewLine &
                     "  " & vbNewLine &
                     " IF NOT EXISTS(SELECT COD_SITUACAO FROM TB_SITUACAO WHERE COD_SITUACAO = '500') " & vbNewLine &
                     " BEGIN " & vbNewLine &
                     " " & vbTab & vbTab & " INSERT INTO TB_SITUACAO( " & vbNewLine &
                     "                      COD_SITUACAO, " & vbNewLine &
                     "                      DSC_SITUACAO, " & vbNewLine &
                     "                      DTA_ULT_ALTERACAO )" & vbNewLine &
                     "                      VALUES( " & vbNewLine &
                     "                      '500', " & vbNewLine &
                     "                      'ICMS COBRADO', " & vbNewLine &
                     "                      GETDATE()) " & vbNewLine &
                     " END " & vbNewLine

            ' Code '900' is appended as its own statement after the group above but uses the same
            ' kind of guard. It is inserted whenever it is missing, whatever the other codes are.
            strSql = strSql & " IF NOT EXISTS(SELECT COD_SITUACAO FROM TB_SITUACAO WHERE COD_SITUACAO = '900') " & vbNewLine &
                     " BEGIN " & vbNewLine &
                     " " & vbTab & vbTab & " INSERT INTO TB_SITUACAO( " & vbNewLine &
                     "                      COD_SITUACAO, " & vbNewLine &
                     "                      DSC_SITUACAO, " & vbNewLine &
                     "                      DTA_ULT_ALTERACAO )" & vbNewLine &
                     "                      VALUES( " & vbNewLine &
                     "                      '900', " & vbNewLine &
                     "                      'OUTROS', " & vbNewLine &
                     "                      GETDATE()) " & vbNewLine &
                     " END " & vbNewLine

        Catch ex As Exception

            ' Same convention as the other functions: any exception yields String.Empty instead of
            ' a partial script.
            strSql = String.Empty

        End Try

        ' Returns the combined text. When the caller runs it, the COUNT stage runs before the
        ' per-code stage, in the order built here.
        Return strSql

    End Function

End Class
