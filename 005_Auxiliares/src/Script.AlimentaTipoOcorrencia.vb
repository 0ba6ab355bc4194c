' Builds, but does not run, one T-SQL batch that seeds TB_TIPO_OCORRENCIA with a fixed catalogue
' of occurrence-type codes and their descriptions. The single shared function appends one
' self-contained upsert block per code to a local string: 31 letter-based codes first, then ten
' digit codes. It hands the finished text back to whichever caller sends it to SQL Server. Each
' block keys on COD_TIPO_OCORRENCIA and stamps DTA_ULT_ALTERACAO with the server clock, so running
' the batch again settles on the same descriptions and only moves the timestamps. No state
' outlives a call, no call order is required, and a failure while building yields an empty string
' instead of an exception.
Imports System.IO.Compression
Imports System.Runtime.InteropServices
Imports System.Data.SqlClient
Imports Microsoft.VisualBasic.FileIO
Imports System.Drawing.Printing
Imports System.Web.Script.Serialization
Imports Newtonsoft.Json

Partial Public Class Script

    ''' <summary>
    ''' Returns the whole seeding batch as text without opening a connection, so the caller decides
    ''' when and against which database it runs. The batch opens no transaction of its own. In
    ''' autocommit mode each INSERT or UPDATE commits on its own, so if a later block errors out,
    ''' rows written by earlier blocks stay written. A caller that needs all-or-nothing behaviour
    ''' has to wrap execution in its own transaction. Every value is embedded as a literal, so the
    ''' returned text carries no parameters to bind.
    ''' </summary>
    Public Shared Function Alimenta_Tipo_Ocorrencia() As String
        ' Everything inside this Try is concatenation of constant pieces, with no database call
        ' and no input value, so the Catch is reached only if building the text itself throws.
        ' Return Script is the only other exit and comes after the last append. A non-empty result
        ' therefore always holds all 41 blocks, never a partial script.
        Try

            ' Letter codes use a count-then-branch upsert. COUNT(*) of rows carrying the code
            ' chooses between an INSERT of code, description and GETDATE(), and an UPDATE of
            ' description and timestamp. Trace on an empty table: COUNT returns 0, so ('A',
            ' 'FECHAMENTO A PRAZO', now) is inserted. On the next run COUNT returns 1, the ELSE
            ' branch fires and, with the description unchanged, only DTA_ULT_ALTERACAO moves. If
            ' duplicate 'A' rows existed, COUNT would exceed 0 and the UPDATE would rewrite every
            ' one of them.
            Dim Script As String = " IF ((SELECT COUNT(*) FROM TB_TIPO_OCORRENCIA WHERE COD_TIPO_OCORRENCIA = 'A')=0) " & vbNewLine &
                                    " BEGIN " & vbNewLine &
                                    vbTab & vbTab & "INSERT INTO TB_TIPO_OCORRENCIA( " & vbNewLine &
                                    vbTab & vbTab & "COD_TIPO_OCORRENCIA,  " & vbNewLine &
                                    vbTab & vbTab & "DSC_TIPO_OCORRENCIA,  " & vbNewLine &
                                    vbTab & vbTab & "DTA_ULT_ALTERACAO)" & vbNewLine &
                                    vbTab & vbTab & "VALUES( " & vbNewLine &
                                    vbTab & vbTab & "'A',  " & vbNewLine &
                                    vbTab & vbTab & "'FECHAMENTO A PRAZO',  " & vbNewLine &
                                    vbTab & vbTab & "GETDATE()) " & vbNewLine &
                                    " END " & vbNewLine &
                                    " ELSE " & vbNewLine &
                                    " BEGIN " & vbNewLine &
                                    "     UPDATE TB_TIPO_OCORRENCIA SET " & vbNewLine &
                                    "     DSC_TIPO_OCORRENCIA = 'FECHAMENTO A PRAZO', " & vbNewLine &
                                    "     DTA_ULT_ALTERACAO = GETDATE() " & vbNewLine &
                                    "     WHERE " & vbNewLine &
                                    "     COD_TIPO_OCORRENCIA = 'A' " & vbNewLine &
                                    " END " & vbNewLine

            ' Codes are compared as whole string literals, so 'A1' is a key distinct from 'A' and
            ' needs its own block; the equality in WHERE never matches by prefix. The description
            ' appears twice, once in VALUES for a missing row and once in SET for an existing one.
            ' Both copies must change together, or a freshly seeded database and one that already
            ' had the row would end up with different text.
            Script = Script & " IF ((SELECT COUNT(*) FROM TB_TIPO_OCORRENCIA WHERE COD_TIPO_OCORRENCIA = 'A1')=0) " & vbNewLine &
                                    " BEGIN " & vbNewLine &
                                    vbTab & vbTab & "INSERT INTO TB_TIPO_OCORRENCIA( " & vbNewLine &
                                    vbTab & vbTab & "COD_TIPO_OCORRENCIA,  " & vbNewLine &
                                    vbTab & vbTab & "DSC_TIPO_OCORRENCIA,  " & vbNewLine &
                                    vbTab & vbTab & "DTA_ULT_ALTERACAO)" & vbNewLine &
                                    vbTab & vbTab & "VALUES( " & vbNewLine &
                                    vbTab & vbTab & "'A1',  " & vbNewLine &
                                    vbTab & vbTab & "'TABELAS AUXILIARES',  " & vbNewLine &
                                    vbTab & vbTab & "GETDATE()) " & vbNewLine &
                                    " END " & vbNewLine &
                                    " ELSE " & vbNewLine &
                                    " BEGIN " & vbNewLine &
                                    "     UPDATE TB_TIPO_OCORRENCIA SET " & vbNewLine &
                                    "     DSC_TIPO_OCORRENCIA = 'TABELAS AUXILIARES', " & vbNewLine &
                                    "     DTA_ULT_ALTERACAO = GETDATE() " & vbNewLine &
                                    "     WHERE " & vbNewLine &
                                    "     COD_TIPO_OCORRENCIA = 'A1' " & vbNewLine &
                                    " END " & vbNewLine

            ' 'CNVSQL' is stored exactly as written in both copies. The extra space before
            ' GETDATE() in this VALUES list is only whitespace inside the generated SQL and
            ' changes nothing that is inserted. T-SQL ignores the tabs, spaces and line breaks the
            ' builder adds; they only lay out the generated text.
            Script = Script & " IF ((SELECT COUNT(*) FROM TB_TIPO_OCORRENCIA WHERE COD_TIPO_OCORRENCIA = 'B')=0) " & vbNewLine &
                                    " BEGIN " & vbNewLine &
                                    vbTab & vbTab & "INSERT INTO TB_TIPO_OCORRENCIA( " & vbNewLine &
                                    vbTab & vbTab & "COD_TIPO_OCORRENCIA,  " & vbNewLine &
                                    vbTab & vbTab & "DSC_TIPO_OCORRENCIA,  " & vbNewLine &
                                    vbTab & vbTab & "DTA_ULT_ALTERACAO)" & vbNewLine &
                                    vbTab & vbTab & "VALUES( " & vbNewLine &
                                    vbTab & vbTab & "'B',  " & vbNewLine &
                                    vbTab & vbTab & "'CNVSQL',  " & vbNewLine &
                                    vbTab & vbTab & " GETDATE()) " & vbNewLine &
                                    " END " & vbNewLine &
                                    " ELSE " & vbNewLine &
                                    " BEGIN " & vbNewLine &
                                    "     UPDATE TB_TIPO_OCORRENCIA SET " & vbNewLine &
                                    "     DSC_TIPO_OCORRENCIA = 'CNVSQL', " & vbNewLine &
                                    "     DTA_ULT_ALTERACAO = GETDATE() " & vbNewLine &
                                    "     WHERE " & vbNewLine &
                                    "     COD_TIPO_OCORRENCIA = 'B' " & vbNewLine &
                                    " END " & vbNewLine

            ' Each append reassigns Script to the previous text plus the new block, so blocks
            ' execute in exactly the order they are appended. No block reads a row written by
            ' another, so reordering them changes only the sequence of timestamps, not the final
            ' contents of the table. 'NOTAS AVULSA' here and 'NOTAS AVULSOS' under D1 are separate
            ' descriptions for separate codes; nothing in the batch merges them.
            Script = Script & " IF ((SELECT COUNT(*) FROM TB_TIPO_OCORRENCIA WHERE COD_TIPO_OCORRENCIA = 'B1')=0) " & vbNewLine &
                                " BEGIN " & vbNewLine &
                                vbTab & vbTab & "INSERT INTO TB_TIPO_OCORRENCIA( " & vbNewLine &
                                vbTab & vbTab & "COD_TIPO_OCORRENCIA,  " & vbNewLine &
                                vbTab & vbTab & "DSC_TIPO_OCORRENCIA,  " & vbNewLine &
                                vbTab & vbTab & "DTA_ULT_ALTERACAO)" & vbNewLine &
                                vbTab & vbTab & "VALUES( " & vbNewLine &
                                vbTab & vbTab & "'B1',  " & vbNewLine &
                                vbTab & vbTab & "'NOTAS AVULSA',  " & vbNewLine &
                                vbTab & vbTab & " GETDATE()) " & vbNewLine &
                                " END " & vbNewLine &
                                " ELSE " & vbNewLine &
                                " BEGIN " & vbNewLine &
                                "     UPDATE TB_TIPO_OCORRENCIA SET " & vbNewLine &
                                "     DSC_TIPO_OCORRENCIA = 'NOTAS AVULSA', " & vbNewLine &
                                "     DTA_ULT_ALTERACAO = GETDATE() " & vbNewLine &
                                "     WHERE " & vbNewLine &
                                "     COD_TIPO_OCORRENCIA = 'B1' " & vbNewLine &
                                " END " & vbNewLine
            ' The IF compares a scalar subquery with 0. COUNT(*) never returns NULL, so for a
            ' missing code the comparison is true and the INSERT runs; for one or more matching
            ' rows the ELSE branch runs. Only these three columns are supplied, so every other
            ' column of TB_TIPO_OCORRENCIA must accept NULL or have a default for the INSERT to
            ' succeed.
            Script = Script & " IF ((SELECT COUNT(*) FROM TB_TIPO_OCORRENCIA WHERE COD_TIPO_OCORRENCIA = 'C')=0) " & vbNewLine &
                                " BEGIN " & vbNewLine &
                                vbTab & vbTab & "INSERT INTO TB_TIPO_OCORRENCIA( " & vbNewLine &
                                vbTab & vbTab & "COD_TIPO_OCORRENCIA,  " & vbNewLine &
                                vbTab & vbTab & "DSC_TIPO_OCORRENCIA,  " & vbNewLine &
                                vbTab & vbTab & "DTA_ULT_ALTERACAO)" & vbNewLine &
                                vbTab & vbTab & "VALUES( " & vbNewLine &
                                vbTab & vbTab & "'C',  " & vbNewLine &
                                vbTab & vbTab & "'CADASTRO DE CLIENTE',  " & vbNewLine &
                                vbTab & vbTab & "GETDATE()) " & vbNewLine &
                                " END " & vbNewLine &
                                " ELSE " & vbNewLine &
                                " BEGIN " & vbNewLine &
                                "     UPDATE TB_TIPO_OCORRENCIA SET " & vbNewLine &
                                "     DSC_TIPO_OCORRENCIA = 'CADASTRO DE CLIENTE', " & vbNewLine &
                                "     DTA_ULT_ALTERACAO = GETDATE() " & vbNewLine &
                                "     WHERE " & vbNewLine &
                                "     COD_TIPO_OCORRENCIA = 'C' " & vbNewLine &
                                " END " & vbNewLine

            ' DTA_ULT_ALTERACAO receives GETDATE(), the server's local date and time at the moment
            ' each statement runs, not a value sent from the client. GETDATE() is evaluated per
            ' statement, so the blocks of one execution carry timestamps that are close together
            ' but not guaranteed to be equal.
            Script = Script & " IF ((SELECT COUNT(*) FROM TB_TIPO_OCORRENCIA WHERE COD_TIPO_OCORRENCIA = 'C1')=0) " & vbNewLine &
                                " BEGIN " & vbNewLine &
                                vbTab & vbTab & "INSERT INTO TB_TIPO_OCORRENCIA( " & vbNewLine &
                                vbTab & vbTab & "COD_TIPO_OCORRENCIA,  " & vbNewLine &
                                vbTab & vbTab & "DSC_TIPO_OCORRENCIA,  " & vbNewLine &
                                vbTab & vbTab & "DTA_ULT_ALTERACAO)" & vbNewLine &
                                vbTab & vbTab & "VALUES( " & vbNewLine &
                                vbTab & vbTab & "'C1',  " & vbNewLine &
                                vbTab & vbTab & "'ENTREGAS',  " & vbNewLine &
                                vbTab & vbTab & "GETDATE()) " & vbNewLine &
                                " END " & vbNewLine &
                                " ELSE " & vbNewLine &
                                " BEGIN " & vbNewLine &
                                "     UPDATE TB_TIPO_OCORRENCIA SET " & vbNewLine &
                                "     DSC_TIPO_OCORRENCIA = 'ENTREGAS', " & vbNewLine &
                                "     DTA_ULT_ALTERACAO = GETDATE() " & vbNewLine &
                                "     WHERE " & vbNewLine &
                                "     COD_TIPO_OCORRENCIA = 'C1' " & vbNewLine &
                                " END " & vbNewLine

            ' As with every letter block, a second run performs no INSERT for 'D'. The existing
            ' row is found, 'PEDIDOS' is written over whatever description it holds, and the
            ' timestamp moves forward. A description edited by hand in the database is therefore
            ' overwritten the next time this script runs.
            Script = Script & " IF ((SELECT COUNT(*) FROM TB_TIPO_OCORRENCIA WHERE COD_TIPO_OCORRENCIA = 'D')=0) " & vbNewLine &
                                " BEGIN " & vbNewLine &
                                vbTab & vbTab & "INSERT INTO TB_TIPO_OCORRENCIA( " & vbNewLine &
                                vbTab & vbTab & "COD_TIPO_OCORRENCIA,  " & vbNewLine &
                                vbTab & vbTab & "DSC_TIPO_OCORRENCIA,  " & vbNewLine &
                                vbTab & vbTab & "DTA_ULT_ALTERACAO)" & vbNewLine &
                                vbTab & vbTab & "VALUES( " & vbNewLine &
                                vbTab & vbTab & "'D',  " & vbNewLine &
                                vbTab & vbTab & "'PEDIDOS',  " & vbNewLine &
                                vbTab & vbTab & "GETDATE()) " & vbNewLine &
                                " END " & vbNewLine &
                                " ELSE " & vbNewLine &
                                " BEGIN " & vbNewLine &
                                "     UPDATE TB_TIPO_OCORRENCIA SET " & vbNewLine &
                                "     DSC_TIPO_OCORRENCIA = 'PEDIDOS', " & vbNewLine &
                                "     DTA_ULT_ALTERACAO = GETDATE() " & vbNewLine &
                                "     WHERE " & vbNewLine &
                                "     COD_TIPO_OCORRENCIA = 'D' " & vbNewLine &
                                " END " & vbNewLine

            ' The text literals carry no N prefix, so SQL Server treats them as non-Unicode
            ' strings. That makes no difference for plain ASCII text such as 'NOTAS AVULSOS'. It
            ' does matter for the accented descriptions further down, whose characters are stored
            ' through the code page of the database collation.
            Script = Script & " IF ((SELECT COUNT(*) FROM TB_TIPO_OCORRENCIA WHERE COD_TIPO_OCORRENCIA = 'D1')=0) " & vbNewLine &
                                    " BEGIN " & vbNewLine &
                                    vbTab & vbTab & "INSERT INTO TB_TIPO_OCORRENCIA( " & vbNewLine &
                                    vbTab & vbTab & "COD_TIPO_OCORRENCIA,  " & vbNewLine &
                                    vbTab & vbTab & "DSC_TIPO_OCORRENCIA,  " & vbNewLine &
                                    vbTab & vbTab & "DTA_ULT_ALTERACAO)" & vbNewLine &
                                    vbTab & vbTab & "VALUES( " & vbNewLine &
                                    vbTab & vbTab & "'D1',  " & vbNewLine &
                                    vbTab & vbTab & "'NOTAS AVULSOS',  " & vbNewLine &
                                    vbTab & vbTab & "GETDATE()) " & vbNewLine &
                                    " END " & vbNewLine &
                                    " ELSE " & vbNewLine &
                                    " BEGIN " & vbNewLine &
                                    "     UPDATE TB_TIPO_OCORRENCIA SET " & vbNewLine &
                                    "     DSC_TIPO_OCORRENCIA = 'NOTAS AVULSOS', " & vbNewLine &
                                    "     DTA_ULT_ALTERACAO = GETDATE() " & vbNewLine &
                                    "     WHERE " & vbNewLine &
                                    "     COD_TIPO_OCORRENCIA = 'D1' " & vbNewLine &
                                    " END " & vbNewLine

            ' The code literal appears three times per block: in the IF test, in the VALUES list
            ' and in the final WHERE. All three must match when a code is added or renamed. If the
            ' test checked 'E' but VALUES inserted another code, the test would never find a row,
            ' and every run would insert one more row.
            Script = Script & " IF ((SELECT COUNT(*) FROM TB_TIPO_OCORRENCIA WHERE COD_TIPO_OCORRENCIA = 'E')=0) " & vbNewLine &
                                " BEGIN " & vbNewLine &
                                vbTab & vbTab & "INSERT INTO TB_TIPO_OCORRENCIA( " & vbNewLine &
                                vbTab & vbTab & "COD_TIPO_OCORRENCIA,  " & vbNewLine &
                                vbTab & vbTab & "DSC_TIPO_OCORRENCIA,  " & vbNewLine &
                                vbTab & vbTab & "DTA_ULT_ALTERACAO)" & vbNewLine &
                                vbTab & vbTab & "VALUES( " & vbNewLine &
                                vbTab & vbTab & "'E',  " & vbNewLine &
                                vbTab & vbTab & "'CADASTRO DE LOJA',  " & vbNewLine &
                                vbTab & vbTab & "GETDATE()) " & vbNewLine &
                                " END " & vbNewLine &
                                " ELSE " & vbNewLine &
                                " BEGIN " & vbNewLine &
                                "     UPDATE TB_TIPO_OCORRENCIA SET " & vbNewLine &
                                "     DSC_TIPO_OCORRENCIA = 'CADASTRO DE LOJA', " & vbNewLine &
                                "     DTA_ULT_ALTERACAO = GETDATE() " & vbNewLine &
                                "     WHERE " & vbNewLine &
                                "     COD_TIPO_OCORRENCIA = 'E' " & vbNewLine &
                                " END " & vbNewLine

            ' 'CADASTRO DE FABRICANTE' is the longest description in the batch at 22 characters. A
            ' new description wider than DSC_TIPO_OCORRENCIA would either be truncated or make its
            ' statement fail, depending on the ANSI_WARNINGS setting of the session. The batch has
            ' no length check of its own.
            Script = Script & " IF ((SELECT COUNT(*) FROM TB_TIPO_OCORRENCIA WHERE COD_TIPO_OCORRENCIA = 'F')=0) " & vbNewLine &
                                " BEGIN " & vbNewLine &
                                vbTab & vbTab & "INSERT INTO TB_TIPO_OCORRENCIA( " & vbNewLine &
                                vbTab & vbTab & "COD_TIPO_OCORRENCIA,  " & vbNewLine &
                                vbTab & vbTab & "DSC_TIPO_OCORRENCIA,  " & vbNewLine &
                                vbTab & vbTab & "DTA_ULT_ALTERACAO)" & vbNewLine &
                                vbTab & vbTab & "VALUES( " & vbNewLine &
                                vbTab & vbTab & "'F',  " & vbNewLine &
                                vbTab & vbTab & "'CADASTRO DE FABRICANTE',  " & vbNewLine &
                                vbTab & vbTab & "GETDATE()) " & vbNewLine &
                                " END " & vbNewLine &
                                " ELSE " & vbNewLine &
                                " BEGIN " & vbNewLine &
                                "     UPDATE TB_TIPO_OCORRENCIA SET " & vbNewLine &
                                "     DSC_TIPO_OCORRENCIA = 'CADASTRO DE FABRICANTE', " & vbNewLine &
                                "     DTA_ULT_ALTERACAO = GETDATE() " & vbNewLine &
                                "     WHERE " & vbNewLine &
                                "     COD_TIPO_OCORRENCIA = 'F' " & vbNewLine &
                                " END " & vbNewLine

            ' 'RECEPÇÃO' puts accented characters inside a non-Unicode literal. They are stored as
            ' written only if the code page of the database collation can represent them;
            ' otherwise SQL Server substitutes a fallback character. Keep the VALUES and SET
            ' copies character-for-character identical so that the inserted text and the updated
            ' text agree.
            Script = Script & " IF ((SELECT COUNT(*) FROM TB_TIPO_OCORRENCIA WHERE COD_TIPO_OCORRENCIA = 'G')=0) " & vbNewLine &
                                " BEGIN " & vbNewLine &
                                vbTab & vbTab & "INSERT INTO TB_TIPO_OCORRENCIA( " & vbNewLine &
                                vbTab & vbTab & "COD_TIPO_OCORRENCIA,  " & vbNewLine &
                                vbTab & vbTab & "DSC_TIPO_OCORRENCIA,  " & vbNewLine &
                                vbTab & vbTab & "DTA_ULT_ALTERACAO)" & vbNewLine &
                                vbTab & vbTab & "VALUES( " & vbNewLine &
                                vbTab & vbTab & "'G',  " & vbNewLine &
                                vbTab & vbTab & "'RECEPÇÃO',  " & vbNewLine &
                                vbTab & vbTab & "GETDATE()) " & vbNewLine &
                                " END " & vbNewLine &
                                " ELSE " & vbNewLine &
                                " BEGIN " & vbNewLine &
                                "     UPDATE TB_TIPO_OCORRENCIA SET " & vbNewLine &
                                "     DSC_TIPO_OCORRENCIA = 'RECEPÇÃO', " & vbNewLine &
                                "     DTA_ULT_ALTERACAO = GETDATE() " & vbNewLine &
                                "     WHERE " & vbNewLine &
                                "     COD_TIPO_OCORRENCIA = 'G' " & vbNewLine &
                                " END " & vbNewLine

            ' This block follows the same count-then-branch pattern, with two accented characters
            ' in 'PREÇO COMUNICAÇÃO'. The VB string holds them as Unicode characters. What ends up
            ' in the column depends on how the non-prefixed literal is converted on the server.
            Script = Script & " IF ((SELECT COUNT(*) FROM TB_TIPO_OCORRENCIA WHERE COD_TIPO_OCORRENCIA = 'H')=0) " & vbNewLine &
                                " BEGIN " & vbNewLine &
                                vbTab & vbTab & "INSERT INTO TB_TIPO_OCORRENCIA( " & vbNewLine &
                                vbTab & vbTab & "COD_TIPO_OCORRENCIA,  " & vbNewLine &
                                vbTab & vbTab & "DSC_TIPO_OCORRENCIA,  " & vbNewLine &
                                vbTab & vbTab & "DTA_ULT_ALTERACAO)" & vbNewLine &
                                vbTab & vbTab & "VALUES( " & vbNewLine &
                                vbTab & vbTab & "'H',  " & vbNewLine &
                                vbTab & vbTab & "'PREÇO COMUNICAÇÃO',  " & vbNewLine &
                                vbTab & vbTab & "GETDATE()) " & vbNewLine &
                                " END " & vbNewLine &
                                " ELSE " & vbNewLine &
                                " BEGIN " & vbNewLine &
                                "     UPDATE TB_TIPO_OCORRENCIA SET " & vbNewLine &
                                "     DSC_TIPO_OCORRENCIA = 'PREÇO COMUNICAÇÃO', " & vbNewLine &
                                "     DTA_ULT_ALTERACAO = GETDATE() " & vbNewLine &
                                "     WHERE " & vbNewLine &
                                "     COD_TIPO_OCORRENCIA = 'H' " & vbNewLine &
                                " END " & vbNewLine

            ' No block depends on the outcome of an earlier one. If this block fails on a given
            ' server, the codes before it have already been written. Whether the blocks after it
            ' still run depends on whether SQL Server treats that error as aborting the whole
            ' batch or only the failing statement.
            Script = Script & " IF ((SELECT COUNT(*) FROM TB_TIPO_OCORRENCIA WHERE COD_TIPO_OCORRENCIA = 'I')=0) " & vbNewLine &
                                " BEGIN " & vbNewLine &
                                vbTab & vbTab & "INSERT INTO TB_TIPO_OCORRENCIA( " & vbNewLine &
                                vbTab & vbTab & "COD_TIPO_OCORRENCIA,  " & vbNewLine &
                                vbTab & vbTab & "DSC_TIPO_OCORRENCIA,  " & vbNewLine &
                                vbTab & vbTab & "DTA_ULT_ALTERACAO)" & vbNewLine &
                                vbTab & vbTab & "VALUES( " & vbNewLine &
                                vbTab & vbTab & "'I',  " & vbNewLine &
                                vbTab & vbTab & "'COMPRA MANUTENÇÃO',  " & vbNewLine &
                                vbTab & vbTab & "GETDATE()) " & vbNewLine &
                                " END " & vbNewLine &
                                " ELSE " & vbNewLine &
                                " BEGIN " & vbNewLine &
                                "     UPDATE TB_TIPO_OCORRENCIA SET " & vbNewLine &
                                "     DSC_TIPO_OCORRENCIA = 'COMPRA MANUTENÇÃO', " & vbNewLine &
                                "     DTA_ULT_ALTERACAO = GETDATE() " & vbNewLine &
                                "     WHERE " & vbNewLine &
                                "     COD_TIPO_OCORRENCIA = 'I' " & vbNewLine &
                                " END " & vbNewLine

            ' When the ELSE branch finds the row, it rewrites DSC_TIPO_OCORRENCIA even if the
            ' value is unchanged. Every run therefore modifies each existing row once, and that
            ' write is what refreshes DTA_ULT_ALTERACAO even when the description is already
            ' correct.
            Script = Script & " IF ((SELECT COUNT(*) FROM TB_TIPO_OCORRENCIA WHERE COD_TIPO_OCORRENCIA = 'J')=0) " & vbNewLine &
                                " BEGIN " & vbNewLine &
                                vbTab & vbTab & "INSERT INTO TB_TIPO_OCORRENCIA( " & vbNewLine &
                                vbTab & vbTab & "COD_TIPO_OCORRENCIA,  " & vbNewLine &
                                vbTab & vbTab & "DSC_TIPO_OCORRENCIA,  " & vbNewLine &
                                vbTab & vbTab & "DTA_ULT_ALTERACAO)" & vbNewLine &
                                vbTab & vbTab & "VALUES( " & vbNewLine &
                                vbTab & vbTab & "'J',  " & vbNewLine &
                                vbTab & vbTab & "'CONCILIAÇÃO',  " & vbNewLine &
                                vbTab & vbTab & "GETDATE()) " & vbNewLine &
                                " END " & vbNewLine &
                                " ELSE " & vbNewLine &
                                " BEGIN " & vbNewLine &
                                "     UPDATE TB_TIPO_OCORRENCIA SET " & vbNewLine &
                                "     DSC_TIPO_OCORRENCIA = 'CONCILIAÇÃO', " & vbNewLine &
                                "     DTA_ULT_ALTERACAO = GETDATE() " & vbNewLine &
                                "     WHERE " & vbNewLine &
                                "     COD_TIPO_OCORRENCIA = 'J' " & vbNewLine &
                                " END " & vbNewLine

            ' The hyphen in 'CHECK-OUT' needs no escaping inside a single-quoted T-SQL literal.
            ' Only an apostrophe would, and it would have to be doubled ('') in both copies,
            ' because descriptions are spliced directly into the SQL text rather than passed as
            ' parameters.
            Script = Script & " IF ((SELECT COUNT(*) FROM TB_TIPO_OCORRENCIA WHERE COD_TIPO_OCORRENCIA = 'K')=0) " & vbNewLine &
                                " BEGIN " & vbNewLine &
                                vbTab & vbTab & "INSERT INTO TB_TIPO_OCORRENCIA( " & vbNewLine &
                                vbTab & vbTab & "COD_TIPO_OCORRENCIA,  " & vbNewLine &
                                vbTab & vbTab & "DSC_TIPO_OCORRENCIA,  " & vbNewLine &
                                vbTab & vbTab & "DTA_ULT_ALTERACAO)" & vbNewLine &
                                vbTab & vbTab & "VALUES( " & vbNewLine &
                                vbTab & vbTab & "'K',  " & vbNewLine &
                                vbTab & vbTab & "'CHECK-OUT',  " & vbNewLine &
                                vbTab & vbTab & "GETDATE()) " & vbNewLine &
                                " END " & vbNewLine &
                                " ELSE " & vbNewLine &
                                " BEGIN " & vbNewLine &
                                "     UPDATE TB_TIPO_OCORRENCIA SET " & vbNewLine &
                                "     DSC_TIPO_OCORRENCIA = 'CHECK-OUT', " & vbNewLine &
                                "     DTA_ULT_ALTERACAO = GETDATE() " & vbNewLine &
                                "     WHERE " & vbNewLine &
                                "     COD_TIPO_OCORRENCIA = 'K' " & vbNewLine &
                                " END " & vbNewLine

            ' 'LIMPEZA DE OCORRENCIA' under 'L' and 'LIMPEZA NO BANCO' under '0' are separate
            ' rows. The batch keys solely on COD_TIPO_OCORRENCIA, so two codes may carry similar
            ' or even identical descriptions without conflict, unless the table itself enforces
            ' uniqueness on the description column.
            Script = Script & " IF ((SELECT COUNT(*) FROM TB_TIPO_OCORRENCIA WHERE COD_TIPO_OCORRENCIA = 'L')=0) " & vbNewLine &
                                " BEGIN " & vbNewLine &
                                vbTab & vbTab & "INSERT INTO TB_TIPO_OCORRENCIA( " & vbNewLine &
                                vbTab & vbTab & "COD_TIPO_OCORRENCIA,  " & vbNewLine &
                                vbTab & vbTab & "DSC_TIPO_OCORRENCIA,  " & vbNewLine &
                                vbTab & vbTab & "DTA_ULT_ALTERACAO)" & vbNewLine &
                                vbTab & vbTab & "VALUES( " & vbNewLine &
                                vbTab & vbTab & "'L',  " & vbNewLine &
                                vbTab & vbTab & "'LIMPEZA DE OCORRENCIA',  " & vbNewLine &
                                vbTab & vbTab & "GETDATE()) " & vbNewLine &
                                " END " & vbNewLine &
                                " ELSE " & vbNewLine &
                                " BEGIN " & vbNewLine &
                                "     UPDATE TB_TIPO_OCORRENCIA SET " & vbNewLine &
                                "     DSC_TIPO_OCORRENCIA = 'LIMPEZA DE OCORRENCIA', " & vbNewLine &
                                "     DTA_ULT_ALTERACAO = GETDATE() " & vbNewLine &
                                "     WHERE " & vbNewLine &
                                "     COD_TIPO_OCORRENCIA = 'L' " & vbNewLine &
                                " END " & vbNewLine

            ' 'PROMOCAO' is written without accents, unlike some other descriptions. The script
            ' stores exactly the characters given, so any lookup of these rows by description
            ' would have to use this spelling.
            Script = Script & " IF ((SELECT COUNT(*) FROM TB_TIPO_OCORRENCIA WHERE COD_TIPO_OCORRENCIA = 'M')=0) " & vbNewLine &
                               " BEGIN " & vbNewLine &
                               vbTab & vbTab & "INSERT INTO TB_TIPO_OCORRENCIA( " & vbNewLine &
                               vbTab & vbTab & "COD_TIPO_OCORRENCIA,  " & vbNewLine &
                               vbTab & vbTab & "DSC_TIPO_OCORRENCIA,  " & vbNewLine &
                               vbTab & vbTab & "DTA_ULT_ALTERACAO)" & vbNewLine &
                               vbTab & vbTab & "VALUES( " & vbNewLine &
                               vbTab & vbTab & "'M',  " & vbNewLine &
                               vbTab & vbTab & "'PROMOCAO',  " & vbNewLine &
                               vbTab & vbTab & "GETDATE()) " & vbNewLine &
                               " END " & vbNewLine &
                               " ELSE " & vbNewLine &
                               " BEGIN " & vbNewLine &
                               "     UPDATE TB_TIPO_OCORRENCIA SET " & vbNewLine &
                               "     DSC_TIPO_OCORRENCIA = 'PROMOCAO', " & vbNewLine &
                               "     DTA_ULT_ALTERACAO = GETDATE() " & vbNewLine &
                               "     WHERE " & vbNewLine &
                               "     COD_TIPO_OCORRENCIA = 'M' " & vbNewLine &
                               " END " & vbNewLine

            ' 'N' is the 18th of the 31 letter blocks. On a table missing all letter codes, this
            ' section inserts 31 rows; on a fully seeded table it updates 31 rows. Each letter
            ' block writes exactly one statement per run.
            Script = Script & " IF ((SELECT COUNT(*) FROM TB_TIPO_OCORRENCIA WHERE COD_TIPO_OCORRENCIA = 'N')=0) " & vbNewLine &
                               " BEGIN " & vbNewLine &
                               vbTab & vbTab & "INSERT INTO TB_TIPO_OCORRENCIA( " & vbNewLine &
                               vbTab & vbTab & "COD_TIPO_OCORRENCIA,  " & vbNewLine &
                               vbTab & vbTab & "DSC_TIPO_OCORRENCIA,  " & vbNewLine &
                               vbTab & vbTab & "DTA_ULT_ALTERACAO)" & vbNewLine &
                               vbTab & vbTab & "VALUES( " & vbNewLine &
                               vbTab & vbTab & "'N',  " & vbNewLine &
                               vbTab & vbTab & "'ESTOQUE ONLINE',  " & vbNewLine &
                               vbTab & vbTab & "GETDATE()) " & vbNewLine &
                               " END " & vbNewLine &
                               " ELSE " & vbNewLine &
                               " BEGIN " & vbNewLine &
                               "     UPDATE TB_TIPO_OCORRENCIA SET " & vbNewLine &
                               "     DSC_TIPO_OCORRENCIA = 'ESTOQUE ONLINE', " & vbNewLine &
                               "     DTA_ULT_ALTERACAO = GETDATE() " & vbNewLine &
                               "     WHERE " & vbNewLine &
                               "     COD_TIPO_OCORRENCIA = 'N' " & vbNewLine &
                               " END " & vbNewLine

            ' Each letter block is one IF...ELSE statement whose branches are wrapped in
            ' BEGIN...END, so no statement terminators are needed between blocks. A second
            ' statement added to either branch must stay inside that branch's BEGIN...END, or it
            ' would fall outside the IF and run on every execution.
            Script = Script & " IF ((SELECT COUNT(*) FROM TB_TIPO_OCORRENCIA WHERE COD_TIPO_OCORRENCIA = 'O')=0) " & vbNewLine &
                               " BEGIN " & vbNewLine &
                               vbTab & vbTab & "INSERT INTO TB_TIPO_OCORRENCIA( " & vbNewLine &
                               vbTab & vbTab & "COD_TIPO_OCORRENCIA,  " & vbNewLine &
                               vbTab & vbTab & "DSC_TIPO_OCORRENCIA,  " & vbNewLine &
                               vbTab & vbTab & "DTA_ULT_ALTERACAO)" & vbNewLine &
                               vbTab & vbTab & "VALUES( " & vbNewLine &
                               vbTab & vbTab & "'O',  " & vbNewLine &
                               vbTab & vbTab & "'ESTOQUE MOVIMENTACAO',  " & vbNewLine &
                               vbTab & vbTab & "GETDATE()) " & vbNewLine &
                               " END " & vbNewLine &
                               " ELSE " & vbNewLine &
                               " BEGIN " & vbNewLine &
                               "     UPDATE TB_TIPO_OCORRENCIA SET " & vbNewLine &
                               "     DSC_TIPO_OCORRENCIA = 'ESTOQUE MOVIMENTACAO', " & vbNewLine &
                               "     DTA_ULT_ALTERACAO = GETDATE() " & vbNewLine &
                               "     WHERE " & vbNewLine &
                               "     COD_TIPO_OCORRENCIA = 'O' " & vbNewLine &
                               " END " & vbNewLine

            ' Every letter block has the same shape and differs only in its code and description
            ' literals. To add a letter code, copy a block, change all three code literals and
            ' both description literals, and append it before Return Script so that it is included
            ' in the returned text.
            Script = Script & " IF ((SELECT COUNT(*) FROM TB_TIPO_OCORRENCIA WHERE COD_TIPO_OCORRENCIA = 'P')=0) " & vbNewLine &
                               " BEGIN " & vbNewLine &
                               vbTab & vbTab & "INSERT INTO TB_TIPO_OCORRENCIA( " & vbNewLine &
                               vbTab & vbTab & "COD_TIPO_OCORRENCIA,  " & vbNewLine &
                               vbTab & vbTab & "DSC_TIPO_OCORRENCIA,  " & vbNewLine &
                               vbTab & vbTab & "DTA_ULT_ALTERACAO)" & vbNewLine &
                               vbTab & vbTab & "VALUES( " & vbNewLine &
                               vbTab & vbTab & "'P',  " & vbNewLine &
                               vbTab & vbTab & "'CADASTRO DE PRODUTO',  " & vbNewLine &
                               vbTab & vbTab & "GETDATE()) " & vbNewLine &
                               " END " & vbNewLine &
                               " ELSE " & vbNewLine &
                               " BEGIN " & vbNewLine &
                               "     UPDATE TB_TIPO_OCORRENCIA SET " & vbNewLine &
                               "     DSC_TIPO_OCORRENCIA = 'CADASTRO DE PRODUTO', " & vbNewLine &
                               "     DTA_ULT_ALTERACAO = GETDATE() " & vbNewLine &
                               "     WHERE " & vbNewLine &
                               "     COD_TIPO_OCORRENCIA = 'P' " & vbNewLine &
                               " END " & vbNewLine

            ' This block is placed right after 'P' only for readability. Blocks execute in append
            ' order, and 'P1' does not rely on a 'P' row existing; the equality test on 'P' never
            ' matches 'P1', so neither block touches the other's row.
            Script = Script & " IF ((SELECT COUNT(*) FROM TB_TIPO_OCORRENCIA WHERE COD_TIPO_OCORRENCIA = 'P1')=0) " & vbNewLine &
                               " BEGIN " & vbNewLine &
                               vbTab & vbTab & "INSERT INTO TB_TIPO_OCORRENCIA( " & vbNewLine &
                               vbTab & vbTab & "COD_TIPO_OCORRENCIA,  " & vbNewLine &
                               vbTab & vbTab & "DSC_TIPO_OCORRENCIA,  " & vbNewLine &
                               vbTab & vbTab & "DTA_ULT_ALTERACAO)" & vbNewLine &
                               vbTab & vbTab & "VALUES( " & vbNewLine &
                               vbTab & vbTab & "'P1',  " & vbNewLine &
                               vbTab & vbTab & "'RENTABILIDADE',  " & vbNewLine &
                               vbTab & vbTab & "GETDATE()) " & vbNewLine &
                               " END " & vbNewLine &
                               " ELSE " & vbNewLine &
                               " BEGIN " & vbNewLine &
                               "     UPDATE TB_TIPO_OCORRENCIA SET " & vbNewLine &
                               "     DSC_TIPO_OCORRENCIA = 'RENTABILIDADE', " & vbNewLine &
                               "     DTA_ULT_ALTERACAO = GETDATE() " & vbNewLine &
                               "     WHERE " & vbNewLine &
                               "     COD_TIPO_OCORRENCIA = 'P1' " & vbNewLine &
                               " END " & vbNewLine

            ' If this description is ever changed, the next run rewrites 'Q' to the new text
            ' through the ELSE branch. Existing databases therefore pick up the change as well as
            ' new ones, but only while both copies of 'LIBERAR CAIXA' are edited together.
            Script = Script & " IF ((SELECT COUNT(*) FROM TB_TIPO_OCORRENCIA WHERE COD_TIPO_OCORRENCIA = 'Q')=0) " & vbNewLine &
                               " BEGIN " & vbNewLine &
                               vbTab & vbTab & "INSERT INTO TB_TIPO_OCORRENCIA( " & vbNewLine &
                               vbTab & vbTab & "COD_TIPO_OCORRENCIA,  " & vbNewLine &
                               vbTab & vbTab & "DSC_TIPO_OCORRENCIA,  " & vbNewLine &
                               vbTab & vbTab & "DTA_ULT_ALTERACAO)" & vbNewLine &
                               vbTab & vbTab & "VALUES( " & vbNewLine &
                               vbTab & vbTab & "'Q',  " & vbNewLine &
                               vbTab & vbTab & "'LIBERAR CAIXA',  " & vbNewLine &
                               vbTab & vbTab & "GETDATE()) " & vbNewLine &
                               " END " & vbNewLine &
                               " ELSE " & vbNewLine &
                               " BEGIN " & vbNewLine &
                               "     UPDATE TB_TIPO_OCORRENCIA SET " & vbNewLine &
                               "     DSC_TIPO_OCORRENCIA = 'LIBERAR CAIXA', " & vbNewLine &
                               "     DTA_ULT_ALTERACAO = GETDATE() " & vbNewLine &
                               "     WHERE " & vbNewLine &
                               "     COD_TIPO_OCORRENCIA = 'Q' " & vbNewLine &
                               " END " & vbNewLine

            ' 'CREDIÁRIO' carries an acute accent inside a non-Unicode literal. As with the other
            ' accented descriptions, the character actually stored depends on the code page of the
            ' target database's collation.
            Script = Script & " IF ((SELECT COUNT(*) FROM TB_TIPO_OCORRENCIA WHERE COD_TIPO_OCORRENCIA = 'R')=0) " & vbNewLine &
                                " BEGIN " & vbNewLine &
                                vbTab & vbTab & "INSERT INTO TB_TIPO_OCORRENCIA( " & vbNewLine &
                                vbTab & vbTab & "COD_TIPO_OCORRENCIA,  " & vbNewLine &
                                vbTab & vbTab & "DSC_TIPO_OCORRENCIA,  " & vbNewLine &
                                vbTab & vbTab & "DTA_ULT_ALTERACAO)" & vbNewLine &
                                vbTab & vbTab & "VALUES( " & vbNewLine &
                                vbTab & vbTab & "'R',  " & vbNewLine &
                                vbTab & vbTab & "'CREDIÁRIO',  " & vbNewLine &
                                vbTab & vbTab & "GETDATE()) " & vbNewLine &
                                " END " & vbNewLine &
                                " ELSE " & vbNewLine &
                                " BEGIN " & vbNewLine &
                                "     UPDATE TB_TIPO_OCORRENCIA SET " & vbNewLine &
                                "     DSC_TIPO_OCORRENCIA = 'CREDIÁRIO', " & vbNewLine &
                                "     DTA_ULT_ALTERACAO = GETDATE() " & vbNewLine &
                                "     WHERE " & vbNewLine &
                                "     COD_TIPO_OCORRENCIA = 'R' " & vbNewLine &
                                " END " & vbNewLine

            ' OBDALIN is stored exactly as written, in both the VALUES list and the SET clause.
            Script = Script & " IF ((SELECT COUNT(*) FROM TB_TIPO_OCORRENCIA WHERE COD_TIPO_OCORRENCIA = 'S')=0) " & vbNewLine &
                               " BEGIN " & vbNewLine &
                               vbTab & vbTab & "INSERT INTO TB_TIPO_OCORRENCIA( " & vbNewLine &
                               vbTab & vbTab & "COD_TIPO_OCORRENCIA,  " & vbNewLine &
                               vbTab & vbTab & "DSC_TIPO_OCORRENCIA,  " & vbNewLine &
                               vbTab & vbTab & "DTA_ULT_ALTERACAO)" & vbNewLine &
                               vbTab & vbTab & "VALUES( " & vbNewLine &
                               vbTab & vbTab & "'S',  " & vbNewLine &
                               vbTab & vbTab & "'OBDALIN',  " & vbNewLine &
                               vbTab & vbTab & "GETDATE()) " & vbNewLine &
                               " END " & vbNewLine &
                               " ELSE " & vbNewLine &
                               " BEGIN " & vbNewLine &
                               "     UPDATE TB_TIPO_OCORRENCIA SET " & vbNewLine &
                               "     DSC_TIPO_OCORRENCIA = 'OBDALIN', " & vbNewLine &
                               "     DTA_ULT_ALTERACAO = GETDATE() " & vbNewLine &
                               "     WHERE " & vbNewLine &
                               "     COD_TIPO_OCORRENCIA = 'S' " & vbNewLine &
                               " END " & vbNewLine

            ' The IF/ELSE picks exactly one branch, so a run issues exactly one data-modifying
            ' statement for 'T', whatever state the table is in. The blocks for 'S' and 'U' on
            ' either side have the same structure.
            Script = Script & " IF ((SELECT COUNT(*) FROM TB_TIPO_OCORRENCIA WHERE COD_TIPO_OCORRENCIA = 'T')=0) " & vbNewLine &
                               " BEGIN " & vbNewLine &
                               vbTab & vbTab & "INSERT INTO TB_TIPO_OCORRENCIA( " & vbNewLine &
                               vbTab & vbTab & "COD_TIPO_OCORRENCIA,  " & vbNewLine &
                               vbTab & vbTab & "DSC_TIPO_OCORRENCIA,  " & vbNewLine &
                               vbTab & vbTab & "DTA_ULT_ALTERACAO)" & vbNewLine &
                               vbTab & vbTab & "VALUES( " & vbNewLine &
                               vbTab & vbTab & "'T',  " & vbNewLine &
                               vbTab & vbTab & "'TERMINAL',  " & vbNewLine &
                               vbTab & vbTab & "GETDATE()) " & vbNewLine &
                               " END " & vbNewLine &
                               " ELSE " & vbNewLine &
                               " BEGIN " & vbNewLine &
                               "     UPDATE TB_TIPO_OCORRENCIA SET " & vbNewLine &
                               "     DSC_TIPO_OCORRENCIA = 'TERMINAL', " & vbNewLine &
                               "     DTA_ULT_ALTERACAO = GETDATE() " & vbNewLine &
                               "     WHERE " & vbNewLine &
                               "     COD_TIPO_OCORRENCIA = 'T' " & vbNewLine &
                               " END " & vbNewLine

            ' VALNEVIK is stored exactly as written, in both copies.
            Script = Script & " IF ((SELECT COUNT(*) FROM TB_TIPO_OCORRENCIA WHERE COD_TIPO_OCORRENCIA = 'U')=0) " & vbNewLine &
                               " BEGIN " & vbNewLine &
                               vbTab & vbTab & "INSERT INTO TB_TIPO_OCORRENCIA( " & vbNewLine &
                               vbTab & vbTab & "COD_TIPO_OCORRENCIA,  " & vbNewLine &
                               vbTab & vbTab & "DSC_TIPO_OCORRENCIA,  " & vbNewLine &
                               vbTab & vbTab & "DTA_ULT_ALTERACAO)" & vbNewLine &
                               vbTab & vbTab & "VALUES( " & vbNewLine &
                               vbTab & vbTab & "'U',  " & vbNewLine &
                               vbTab & vbTab & "'VALNEVIK',  " & vbNewLine &
                               vbTab & vbTab & "GETDATE()) " & vbNewLine &
                               " END " & vbNewLine &
                               " ELSE " & vbNewLine &
                               " BEGIN " & vbNewLine &
                               "     UPDATE TB_TIPO_OCORRENCIA SET " & vbNewLine &
                               "     DSC_TIPO_OCORRENCIA = 'VALNEVIK', " & vbNewLine &
                               "     DTA_ULT_ALTERACAO = GETDATE() " & vbNewLine &
                               "     WHERE " & vbNewLine &
                               "     COD_TIPO_OCORRENCIA = 'U' " & vbNewLine &
                               " END " & vbNewLine

            ' This is the last tab-indented letter block. From 'W' onward the generated SQL is
            ' laid out with spaces instead of tabs, which only changes the look of the text and
            ' not how SQL Server parses it.
            Script = Script & " IF ((SELECT COUNT(*) FROM TB_TIPO_OCORRENCIA WHERE COD_TIPO_OCORRENCIA = 'V')=0) " & vbNewLine &
                               " BEGIN " & vbNewLine &
                               vbTab & vbTab & "INSERT INTO TB_TIPO_OCORRENCIA( " & vbNewLine &
                               vbTab & vbTab & "COD_TIPO_OCORRENCIA,  " & vbNewLine &
                               vbTab & vbTab & "DSC_TIPO_OCORRENCIA,  " & vbNewLine &
                               vbTab & vbTab & "DTA_ULT_ALTERACAO)" & vbNewLine &
                               vbTab & vbTab & "VALUES( " & vbNewLine &
                               vbTab & vbTab & "'V',  " & vbNewLine &
                               vbTab & vbTab & "'CONTROLADO',  " & vbNewLine &
                               vbTab & vbTab & "GETDATE()) " & vbNewLine &
                               " END " & vbNewLine &
                               " ELSE " & vbNewLine &
                               " BEGIN " & vbNewLine &
                               "     UPDATE TB_TIPO_OCORRENCIA SET " & vbNewLine &
                               "     DSC_TIPO_OCORRENCIA = 'CONTROLADO', " & vbNewLine &
                               "     DTA_ULT_ALTERACAO = GETDATE() " & vbNewLine &
                               "     WHERE " & vbNewLine &
                               "     COD_TIPO_OCORRENCIA = 'V' " & vbNewLine &
                               " END " & vbNewLine

            ' 'RALRAROWEB' is stored as written in both copies. This INSERT puts a space before
            ' the column list and after VALUES, which T-SQL accepts exactly like the tighter
            ' layout used earlier; the upsert logic is the same as in the letter blocks above.
            Script = Script & " IF ((SELECT COUNT(*) FROM TB_TIPO_OCORRENCIA WHERE COD_TIPO_OCORRENCIA = 'W')=0) " & vbNewLine &
                               " BEGIN " & vbNewLine &
                               "      INSERT INTO TB_TIPO_OCORRENCIA ( " & vbNewLine &
                               "      COD_TIPO_OCORRENCIA," & vbNewLine &
                               "      DSC_TIPO_OCORRENCIA," & vbNewLine &
                               "      DTA_ULT_ALTERACAO) " & vbNewLine &
                               "      VALUES (" & vbNewLine &
                               "      'W', " & vbNewLine &
                               "      'RALRAROWEB'," & vbNewLine &
                               "      GETDATE()) " & vbNewLine &
                               " END " & vbNewLine &
                               " ELSE " & vbNewLine &
                               " BEGIN " & vbNewLine &
                               "     UPDATE TB_TIPO_OCORRENCIA SET " & vbNewLine &
                               "     DSC_TIPO_OCORRENCIA = 'RALRAROWEB', " & vbNewLine &
                               "     DTA_ULT_ALTERACAO = GETDATE() " & vbNewLine &
                               "     WHERE " & vbNewLine &
                               "     COD_TIPO_OCORRENCIA = 'W' " & vbNewLine &
                               " END " & vbNewLine

            ' The continuation lines in this block and the next two are indented less in the VB
            ' source. That indentation matters only to VB's implicit line continuation and has no
            ' effect on the SQL text produced.
            Script = Script & " IF ((SELECT COUNT(*) FROM TB_TIPO_OCORRENCIA WHERE COD_TIPO_OCORRENCIA = 'X')=0) " & vbNewLine &
                   " BEGIN " & vbNewLine &
                   "      INSERT INTO TB_TIPO_OCORRENCIA ( " & vbNewLine &
                   "      COD_TIPO_OCORRENCIA," & vbNewLine &
                   "      DSC_TIPO_OCORRENCIA," & vbNewLine &
                   "      DTA_ULT_ALTERACAO) " & vbNewLine &
                   "      VALUES (" & vbNewLine &
                   "      'X', " & vbNewLine &
                   "      'INVENTARIO'," & vbNewLine &
                   "      GETDATE()) " & vbNewLine &
                   " END " & vbNewLine &
                   " ELSE " & vbNewLine &
                   " BEGIN " & vbNewLine &
                   "     UPDATE TB_TIPO_OCORRENCIA SET " & vbNewLine &
                   "     DSC_TIPO_OCORRENCIA = 'INVENTARIO', " & vbNewLine &
                   "     DTA_ULT_ALTERACAO = GETDATE() " & vbNewLine &
                   "     WHERE " & vbNewLine &
                   "     COD_TIPO_OCORRENCIA = 'X' " & vbNewLine &
                   " END " & vbNewLine

            ' Trace for a table that already holds 'Y' with a different description: COUNT returns
            ' 1, the IF is false, and the UPDATE sets DSC_TIPO_OCORRENCIA to 'ATENDIMENTO' and
            ' refreshes DTA_ULT_ALTERACAO. COD_TIPO_OCORRENCIA and any other columns are left
            ' untouched.
            Script = Script & " IF ((SELECT COUNT(*) FROM TB_TIPO_OCORRENCIA WHERE COD_TIPO_OCORRENCIA = 'Y')=0) " & vbNewLine &
                   " BEGIN " & vbNewLine &
                   "      INSERT INTO TB_TIPO_OCORRENCIA ( " & vbNewLine &
                   "      COD_TIPO_OCORRENCIA," & vbNewLine &
                   "      DSC_TIPO_OCORRENCIA," & vbNewLine &
                   "      DTA_ULT_ALTERACAO) " & vbNewLine &
                   "      VALUES (" & vbNewLine &
                   "      'Y', " & vbNewLine &
                   "      'ATENDIMENTO'," & vbNewLine &
                   "      GETDATE()) " & vbNewLine &
                   " END " & vbNewLine &
                   " ELSE " & vbNewLine &
                   " BEGIN " & vbNewLine &
                   "     UPDATE TB_TIPO_OCORRENCIA SET " & vbNewLine &
                   "     DSC_TIPO_OCORRENCIA = 'ATENDIMENTO', " & vbNewLine &
                   "     DTA_ULT_ALTERACAO = GETDATE() " & vbNewLine &
                   "     WHERE " & vbNewLine &
                   "     COD_TIPO_OCORRENCIA = 'Y' " & vbNewLine &
                   " END " & vbNewLine

            ' Final letter block. After it the script holds 31 letter-code blocks, and each issues
            ' exactly one INSERT or one UPDATE per run, so this section contributes 31
            ' data-modifying statements to every execution.
            Script = Script & " IF ((SELECT COUNT(*) FROM TB_TIPO_OCORRENCIA WHERE COD_TIPO_OCORRENCIA = 'Z')=0) " & vbNewLine &
                   " BEGIN " & vbNewLine &
                   "      INSERT INTO TB_TIPO_OCORRENCIA ( " & vbNewLine &
                   "      COD_TIPO_OCORRENCIA," & vbNewLine &
                   "      DSC_TIPO_OCORRENCIA," & vbNewLine &
                   "      DTA_ULT_ALTERACAO) " & vbNewLine &
                   "      VALUES (" & vbNewLine &
                   "      'Z', " & vbNewLine &
                   "      'RESTAURACAO'," & vbNewLine &
                   "      GETDATE()) " & vbNewLine &
                   " END " & vbNewLine &
                   " ELSE " & vbNewLine &
                   " BEGIN " & vbNewLine &
                   "     UPDATE TB_TIPO_OCORRENCIA SET " & vbNewLine &
                   "     DSC_TIPO_OCORRENCIA = 'RESTAURACAO', " & vbNewLine &
                   "     DTA_ULT_ALTERACAO = GETDATE() " & vbNewLine &
                   "     WHERE " & vbNewLine &
                   "     COD_TIPO_OCORRENCIA = 'Z' " & vbNewLine &
                   " END " & vbNewLine

            ' Digit codes switch to IF NOT EXISTS, which stops at the first matching row instead
            ' of counting them all. Unlike the letter blocks they have no ELSE: the IF governs
            ' only the first BEGIN...END, so the UPDATE block after it runs on every execution.
            ' Trace on a table without '0': the INSERT adds ('0', 'LIMPEZA NO BANCO', now), then
            ' the UPDATE rewrites that same row with the same description and a fresh GETDATE().
            ' With '0' present, only the UPDATE runs. Either way the row ends up with this
            ' description.
            Script = Script & " IF NOT EXISTS (SELECT COD_TIPO_OCORRENCIA FROM TB_TIPO_OCORRENCIA WHERE COD_TIPO_OCORRENCIA = '0') " & vbNewLine &
               " BEGIN " & vbNewLine &
               " " & vbTab & vbTab & "INSERT INTO TB_TIPO_OCORRENCIA( " & vbNewLine &
               " " & vbTab & vbTab & vbTab & vbTab & vbTab & "COD_TIPO_OCORRENCIA, " & vbNewLine &
               " " & vbTab & vbTab & vbTab & vbTab & vbTab & "DSC_TIPO_OCORRENCIA, " & vbNewLine &
               " " & vbTab & vbTab & vbTab & vbTab & vbTab & "DTA_ULT_ALTERACAO) " & vbNewLine &
               " " & vbTab & vbTab & vbTab & vbTab & vbTab & "VALUES( " & vbNewLine &
               " " & vbTab & vbTab & vbTab & vbTab & vbTab & "'0', " & vbNewLine &
               " " & vbTab & vbTab & vbTab & vbTab & vbTab & "'LIMPEZA NO BANCO', " & vbNewLine &
               " " & vbTab & vbTab & vbTab & vbTab & vbTab & "GETDATE()) " & vbNewLine &
               " END " & vbNewLine &
               " BEGIN " & vbNewLine &
               "       UPDATE TB_TIPO_OCORRENCIA SET " & vbNewLine &
               "       DSC_TIPO_OCORRENCIA = 'LIMPEZA NO BANCO', " & vbNewLine &
               "       DTA_ULT_ALTERACAO = GETDATE() " & vbNewLine &
               "       WHERE " & vbNewLine &
               "       COD_TIPO_OCORRENCIA = '0' " & vbNewLine &
               " END " & vbNewLine

            ' Because the UPDATE block sits outside the IF, a missing '1' costs two statements and
            ' an existing one costs one. Across the ten digit blocks that is 20 statements on an
            ' empty table and 10 on a seeded one. Added to the 31 from the letter section, a full
            ' run issues 51 data-modifying statements on an empty table and 41 on a seeded one.
            Script = Script & " IF NOT EXISTS (SELECT COD_TIPO_OCORRENCIA FROM TB_TIPO_OCORRENCIA WHERE COD_TIPO_OCORRENCIA = '1') " & vbNewLine &
               " BEGIN " & vbNewLine &
               " " & vbTab & vbTab & "INSERT INTO TB_TIPO_OCORRENCIA( " & vbNewLine &
               " " & vbTab & vbTab & vbTab & vbTab & vbTab & "COD_TIPO_OCORRENCIA, " & vbNewLine &
               " " & vbTab & vbTab & vbTab & vbTab & vbTab & "DSC_TIPO_OCORRENCIA, " & vbNewLine &
               " " & vbTab & vbTab & vbTab & vbTab & vbTab & "DTA_ULT_ALTERACAO) " & vbNewLine &
               " " & vbTab & vbTab & vbTab & vbTab & vbTab & "VALUES( " & vbNewLine &
               " " & vbTab & vbTab & vbTab & vbTab & vbTab & "'1', " & vbNewLine &
               " " & vbTab & vbTab & vbTab & vbTab & vbTab & "'PREÇO AUTOMATICO', " & vbNewLine &
               " " & vbTab & vbTab & vbTab & vbTab & vbTab & "GETDATE()) " & vbNewLine &
               " END " & vbNewLine &
               " BEGIN " & vbNewLine &
               "       UPDATE TB_TIPO_OCORRENCIA SET " & vbNewLine &
               "       DSC_TIPO_OCORRENCIA = 'PREÇO AUTOMATICO', " & vbNewLine &
               "       DTA_ULT_ALTERACAO = GETDATE() " & vbNewLine &
               "       WHERE " & vbNewLine &
               "       COD_TIPO_OCORRENCIA = '1' " & vbNewLine &
               " END " & vbNewLine

            ' The digits are quoted, so '2' is a text value compared against the column just like
            ' the letter codes, and digit and letter codes share one key space. If the same code
            ' were given two blocks, the later block would win, because both end by writing the
            ' description.
            Script = Script & " IF NOT EXISTS (SELECT COD_TIPO_OCORRENCIA FROM TB_TIPO_OCORRENCIA WHERE COD_TIPO_OCORRENCIA = '2') " & vbNewLine &
               " BEGIN " & vbNewLine &
               " " & vbTab & vbTab & "INSERT INTO TB_TIPO_OCORRENCIA( " & vbNewLine &
               " " & vbTab & vbTab & vbTab & vbTab & vbTab & "COD_TIPO_OCORRENCIA, " & vbNewLine &
               " " & vbTab & vbTab & vbTab & vbTab & vbTab & "DSC_TIPO_OCORRENCIA, " & vbNewLine &
               " " & vbTab & vbTab & vbTab & vbTab & vbTab & "DTA_ULT_ALTERACAO) " & vbNewLine &
               " " & vbTab & vbTab & vbTab & vbTab & vbTab & "VALUES( " & vbNewLine &
               " " & vbTab & vbTab & vbTab & vbTab & vbTab & "'2', " & vbNewLine &
               " " & vbTab & vbTab & vbTab & vbTab & vbTab & "'BACKUP', " & vbNewLine &
               " " & vbTab & vbTab & vbTab & vbTab & vbTab & "GETDATE()) " & vbNewLine &
               " END " & vbNewLine &
               " BEGIN " & vbNewLine &
               "       UPDATE TB_TIPO_OCORRENCIA SET " & vbNewLine &
               "       DSC_TIPO_OCORRENCIA = 'BACKUP', " & vbNewLine &
               "       DTA_ULT_ALTERACAO = GETDATE() " & vbNewLine &
               "       WHERE " & vbNewLine &
               "       COD_TIPO_OCORRENCIA = '2' " & vbNewLine &
               " END " & vbNewLine

            ' The leading " " and the five tabs on these lines are layout inside the generated
            ' text only and leave the parsed statement unchanged. 'RESTAUROU BACKUP' is
            ' independent of the 'BACKUP' row under '2'; nothing in the batch links the two.
            Script = Script & " IF NOT EXISTS (SELECT COD_TIPO_OCORRENCIA FROM TB_TIPO_OCORRENCIA WHERE COD_TIPO_OCORRENCIA = '3') " & vbNewLine &
              " BEGIN " & vbNewLine &
              " " & vbTab & vbTab & "INSERT INTO TB_TIPO_OCORRENCIA( " & vbNewLine &
              " " & vbTab & vbTab & vbTab & vbTab & vbTab & "COD_TIPO_OCORRENCIA, " & vbNewLine &
              " " & vbTab & vbTab & vbTab & vbTab & vbTab & "DSC_TIPO_OCORRENCIA, " & vbNewLine &
              " " & vbTab & vbTab & vbTab & vbTab & vbTab & "DTA_ULT_ALTERACAO) " & vbNewLine &
              " " & vbTab & vbTab & vbTab & vbTab & vbTab & "VALUES( " & vbNewLine &
              " " & vbTab & vbTab & vbTab & vbTab & vbTab & "'3', " & vbNewLine &
              " " & vbTab & vbTab & vbTab & vbTab & vbTab & "'RESTAUROU BACKUP', " & vbNewLine &
              " " & vbTab & vbTab & vbTab & vbTab & vbTab & "GETDATE()) " & vbNewLine &
              " END " & vbNewLine &
              " BEGIN " & vbNewLine &
              "       UPDATE TB_TIPO_OCORRENCIA SET " & vbNewLine &
              "       DSC_TIPO_OCORRENCIA = 'RESTAUROU BACKUP', " & vbNewLine &
              "       DTA_ULT_ALTERACAO = GETDATE() " & vbNewLine &
              "       WHERE " & vbNewLine &
              "       COD_TIPO_OCORRENCIA = '3' " & vbNewLine &
              " END " & vbNewLine

            ' On an empty table this block affects one row through the INSERT and the same row
            ' again through the UPDATE. Unless the session has SET NOCOUNT ON, both counts are
            ' reported back, so a caller that totals affected rows, as SqlCommand.ExecuteNonQuery
            ' does, would count this single new code twice.
            Script = Script & " IF NOT EXISTS (SELECT COD_TIPO_OCORRENCIA FROM TB_TIPO_OCORRENCIA WHERE COD_TIPO_OCORRENCIA = '4') " & vbNewLine &
              " BEGIN " & vbNewLine &
              " " & vbTab & vbTab & "INSERT INTO TB_TIPO_OCORRENCIA( " & vbNewLine &
              " " & vbTab & vbTab & vbTab & vbTab & vbTab & "COD_TIPO_OCORRENCIA, " & vbNewLine &
              " " & vbTab & vbTab & vbTab & vbTab & vbTab & "DSC_TIPO_OCORRENCIA, " & vbNewLine &
              " " & vbTab & vbTab & vbTab & vbTab & vbTab & "DTA_ULT_ALTERACAO) " & vbNewLine &
              " " & vbTab & vbTab & vbTab & vbTab & vbTab & "VALUES( " & vbNewLine &
              " " & vbTab & vbTab & vbTab & vbTab & vbTab & "'4', " & vbNewLine &
              " " & vbTab & vbTab & vbTab & vbTab & vbTab & "'FECHAMENTO DIARIO', " & vbNewLine &
              " " & vbTab & vbTab & vbTab & vbTab & vbTab & "GETDATE()) " & vbNewLine &
              " END " & vbNewLine &
              " BEGIN " & vbNewLine &
              "       UPDATE TB_TIPO_OCORRENCIA SET " & vbNewLine &
              "       DSC_TIPO_OCORRENCIA = 'FECHAMENTO DIARIO', " & vbNewLine &
              "       DTA_ULT_ALTERACAO = GETDATE() " & vbNewLine &
              "       WHERE " & vbNewLine &
              "       COD_TIPO_OCORRENCIA = '4' " & vbNewLine &
              " END " & vbNewLine

            ' EXISTS asks only whether any row matches, so selecting COD_TIPO_OCORRENCIA rather
            ' than * in the subquery makes no difference. The select list inside EXISTS is never
            ' returned as output.
            Script = Script & " IF NOT EXISTS (SELECT COD_TIPO_OCORRENCIA FROM TB_TIPO_OCORRENCIA WHERE COD_TIPO_OCORRENCIA = '5') " & vbNewLine &
              " BEGIN " & vbNewLine &
              " " & vbTab & vbTab & "INSERT INTO TB_TIPO_OCORRENCIA( " & vbNewLine &
              " " & vbTab & vbTab & vbTab & vbTab & vbTab & "COD_TIPO_OCORRENCIA, " & vbNewLine &
              " " & vbTab & vbTab & vbTab & vbTab & vbTab & "DSC_TIPO_OCORRENCIA, " & vbNewLine &
              " " & vbTab & vbTab & vbTab & vbTab & vbTab & "DTA_ULT_ALTERACAO) " & vbNewLine &
              " " & vbTab & vbTab & vbTab & vbTab & vbTab & "VALUES( " & vbNewLine &
              " " & vbTab & vbTab & vbTab & vbTab & vbTab & "'5', " & vbNewLine &
              " " & vbTab & vbTab & vbTab & vbTab & vbTab & "'PONTO', " & vbNewLine &
              " " & vbTab & vbTab & vbTab & vbTab & vbTab & "GETDATE()) " & vbNewLine &
              " END " & vbNewLine &
              " BEGIN " & vbNewLine &
              "       UPDATE TB_TIPO_OCORRENCIA SET " & vbNewLine &
              "       DSC_TIPO_OCORRENCIA = 'PONTO', " & vbNewLine &
              "       DTA_ULT_ALTERACAO = GETDATE() " & vbNewLine &
              "       WHERE " & vbNewLine &
              "       COD_TIPO_OCORRENCIA = '5' " & vbNewLine &
              " END " & vbNewLine

            ' If the table held several '6' rows, this UPDATE would give every one of them
            ' 'SISTEMA' and a new timestamp, because the WHERE filters on the code alone. The
            ' INSERT would not run in that case, since NOT EXISTS would be false.
            Script = Script & " IF NOT EXISTS (SELECT COD_TIPO_OCORRENCIA FROM TB_TIPO_OCORRENCIA WHERE COD_TIPO_OCORRENCIA = '6') " & vbNewLine &
              " BEGIN " & vbNewLine &
              " " & vbTab & vbTab & "INSERT INTO TB_TIPO_OCORRENCIA( " & vbNewLine &
              " " & vbTab & vbTab & vbTab & vbTab & vbTab & "COD_TIPO_OCORRENCIA, " & vbNewLine &
              " " & vbTab & vbTab & vbTab & vbTab & vbTab & "DSC_TIPO_OCORRENCIA, " & vbNewLine &
              " " & vbTab & vbTab & vbTab & vbTab & vbTab & "DTA_ULT_ALTERACAO) " & vbNewLine &
              " " & vbTab & vbTab & vbTab & vbTab & vbTab & "VALUES( " & vbNewLine &
              " " & vbTab & vbTab & vbTab & vbTab & vbTab & "'6', " & vbNewLine &
              " " & vbTab & vbTab & vbTab & vbTab & vbTab & "'SISTEMA', " & vbNewLine &
              " " & vbTab & vbTab & vbTab & vbTab & vbTab & "GETDATE()) " & vbNewLine &
              " END " & vbNewLine &
              " BEGIN " & vbNewLine &
              "       UPDATE TB_TIPO_OCORRENCIA SET " & vbNewLine &
              "       DSC_TIPO_OCORRENCIA = 'SISTEMA', " & vbNewLine &
              "       DTA_ULT_ALTERACAO = GETDATE() " & vbNewLine &
              "       WHERE " & vbNewLine &
              "       COD_TIPO_OCORRENCIA = '6' " & vbNewLine &
              " END " & vbNewLine

            ' GETDATE() is evaluated separately in the INSERT and again in the UPDATE. For a newly
            ' inserted '7', the timestamp that remains is therefore the one written by the UPDATE,
            ' a moment later than the INSERT's.
            Script = Script & " IF NOT EXISTS (SELECT COD_TIPO_OCORRENCIA FROM TB_TIPO_OCORRENCIA WHERE COD_TIPO_OCORRENCIA = '7') " & vbNewLine &
              " BEGIN " & vbNewLine &
              " " & vbTab & vbTab & "INSERT INTO TB_TIPO_OCORRENCIA( " & vbNewLine &
              " " & vbTab & vbTab & vbTab & vbTab & vbTab & "COD_TIPO_OCORRENCIA, " & vbNewLine &
              " " & vbTab & vbTab & vbTab & vbTab & vbTab & "DSC_TIPO_OCORRENCIA, " & vbNewLine &
              " " & vbTab & vbTab & vbTab & vbTab & vbTab & "DTA_ULT_ALTERACAO) " & vbNewLine &
              " " & vbTab & vbTab & vbTab & vbTab & vbTab & "VALUES( " & vbNewLine &
              " " & vbTab & vbTab & vbTab & vbTab & vbTab & "'7', " & vbNewLine &
              " " & vbTab & vbTab & vbTab & vbTab & vbTab & "'CAIXA', " & vbNewLine &
              " " & vbTab & vbTab & vbTab & vbTab & vbTab & "GETDATE()) " & vbNewLine &
              " END " & vbNewLine &
              " BEGIN " & vbNewLine &
              "       UPDATE TB_TIPO_OCORRENCIA SET " & vbNewLine &
              "       DSC_TIPO_OCORRENCIA = 'CAIXA', " & vbNewLine &
              "       DTA_ULT_ALTERACAO = GETDATE() " & vbNewLine &
              "       WHERE " & vbNewLine &
              "       COD_TIPO_OCORRENCIA = '7' " & vbNewLine &
              " END " & vbNewLine

            ' 'ESCRITORIO' is spelled without an accent. The script writes exactly this spelling
            ' on both insert and update, so it replaces any differently accented text already held
            ' in the row.
            Script = Script & " IF NOT EXISTS (SELECT COD_TIPO_OCORRENCIA FROM TB_TIPO_OCORRENCIA WHERE COD_TIPO_OCORRENCIA = '8') " & vbNewLine &
              " BEGIN " & vbNewLine &
              " " & vbTab & vbTab & "INSERT INTO TB_TIPO_OCORRENCIA( " & vbNewLine &
              " " & vbTab & vbTab & vbTab & vbTab & vbTab & "COD_TIPO_OCORRENCIA, " & vbNewLine &
              " " & vbTab & vbTab & vbTab & vbTab & vbTab & "DSC_TIPO_OCORRENCIA, " & vbNewLine &
              " " & vbTab & vbTab & vbTab & vbTab & vbTab & "DTA_ULT_ALTERACAO) " & vbNewLine &
              " " & vbTab & vbTab & vbTab & vbTab & vbTab & "VALUES( " & vbNewLine &
              " " & vbTab & vbTab & vbTab & vbTab & vbTab & "'8', " & vbNewLine &
              " " & vbTab & vbTab & vbTab & vbTab & vbTab & "'ESCRITORIO', " & vbNewLine &
              " " & vbTab & vbTab & vbTab & vbTab & vbTab & "GETDATE()) " & vbNewLine &
              " END " & vbNewLine &
              " BEGIN " & vbNewLine &
              "       UPDATE TB_TIPO_OCORRENCIA SET " & vbNewLine &
              "       DSC_TIPO_OCORRENCIA = 'ESCRITORIO', " & vbNewLine &
              "       DTA_ULT_ALTERACAO = GETDATE() " & vbNewLine &
              "       WHERE " & vbNewLine &
              "       COD_TIPO_OCORRENCIA = '8' " & vbNewLine &
              " END " & vbNewLine

            ' Last block appended. The closing vbNewLine after END leaves the script ending on a
            ' line break, so any SQL a caller appends to the returned text starts on a new line.
            ' The text contains no GO separators, so it has to be sent to the server as a single
            ' batch.
            Script = Script & " IF NOT EXISTS (SELECT COD_TIPO_OCORRENCIA FROM TB_TIPO_OCORRENCIA WHERE COD_TIPO_OCORRENCIA = '9') " & vbNewLine &
              " BEGIN " & vbNewLine &
              " " & vbTab & vbTab & "INSERT INTO TB_TIPO_OCORRENCIA( " & vbNewLine &
              " " & vbTab & vbTab & vbTab & vbTab & vbTab & "COD_TIPO_OCORRENCIA, " & vbNewLine &
              " " & vbTab & vbTab & vbTab & vbTab & vbTab & "DSC_TIPO_OCORRENCIA, " & vbNewLine &
              " " & vbTab & vbTab & vbTab & vbTab & vbTab & "DTA_ULT_ALTERACAO) " & vbNewLine &
              " " & vbTab & vbTab & vbTab & vbTab & vbTab & "VALUES( " & vbNewLine &
              " " & vbTab & vbTab & vbTab & vbTab & vbTab & "'9', " & vbNewLine &
              " " & vbTab & vbTab & vbTab & vbTab & vbTab & "'OPERACAO FISCAL', " & vbNewLine &
              " " & vbTab & vbTab & vbTab & vbTab & vbTab & "GETDATE()) " & vbNewLine &
              " END " & vbNewLine &
              " BEGIN " & vbNewLine &
              "       UPDATE TB_TIPO_OCORRENCIA SET " & vbNewLine &
              "       DSC_TIPO_OCORRENCIA = 'OPERACAO FISCAL', " & vbNewLine &
              "       DTA_ULT_ALTERACAO = GETDATE() " & vbNewLine &
              "       WHERE " & vbNewLine &
              "       COD_TIPO_OCORRENCIA = '9' " & vbNewLine &
              " END " & vbNewLine

            ' Returns the accumulated batch of all 41 blocks. This is the only path that yields
            ' SQL, and it is reached only after every append above has completed.
            Return Script
        Catch ex As Exception
            ' The exception is swallowed and its details are discarded, so a caller receives
            ' neither SQL nor an error message. The empty result is the only sign that building
            ' the script failed.
            Return String.Empty
        End Try
    End Function

End Class
