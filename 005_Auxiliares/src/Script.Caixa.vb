' Builds T-SQL scripts that bring five SQL Server tables to an expected set of columns and a
' primary key, leaving parts that already match alone. Each private shared function of the Script
' partial class returns one script string in the same three-step pattern. First it creates the
' table with every column when SYS.TABLES has no table of that name. Otherwise it adds each column
' SYS.COLUMNS lacks. Last, it adds a named primary key when SYS.OBJECTS holds no object of that
' name. Every step sits behind an existence test, so a second run of the same script changes
' nothing the first run already did; the functions only build text and leave running it to the
' caller.
Imports Auxiliares.Constantes
Imports Newtonsoft.Json

Partial Public Class Script

    ''' <summary>
    ''' Returns the script for TB_CAIXA. The CREATE list and the ELSE list name the same fourteen
    ''' columns with the same types, so a freshly created table and a patched older one end up with
    ''' identical columns. Any column added or retyped here has to be changed in both lists, and in
    ''' the key constraint below if it belongs to the key.
    ''' </summary>
    Private Shared Function Caixa() As String

        ' Holds the script as it grows across the three assignments; on an exception it is
        ' replaced by an empty string before being returned.
        Dim sql As String

        ' Only string concatenation runs inside the Try, and any exception it raises is swallowed
        ' by the Catch. The caller then receives an empty string instead of an exception.
        Try

            ' First step: the test matches a table named TB_CAIXA in any schema, by name only.
            ' Every fragment ends in a space or vbNewLine, and that separator is what keeps
            ' keywords apart once the pieces are joined. Dropping it would, for example, turn
            ' "END" followed by "ELSE" into "ENDELSE", which SQL Server rejects. The tabs are
            ' cosmetic, since T-SQL ignores the extra whitespace. The DEFAULT(GETDATE()) on
            ' DTA_ULT_ALTERACAO fills that column with the current server time on any insert that
            ' leaves it out.
            sql = "IF NOT EXISTS (SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_CAIXA') " & vbNewLine &
                    " BEGIN " & vbNewLine &
                    vbTab & "CREATE TABLE TB_CAIXA( " & vbNewLine &
                    vbTab & vbTab & vbTab & vbTab & " COD_LOJA VARCHAR(4) NOT NULL, " & vbNewLine &
                    vbTab & vbTab & vbTab & vbTab & " DTA_HRA_VENDA DATETIME NOT NULL, " & vbNewLine &
                    vbTab & vbTab & vbTab & vbTab & " DTA_HRA_MOVCAIXA DATETIME NOT NULL, " & vbNewLine &
                    vbTab & vbTab & vbTab & vbTab & " NRO_MOVCAIXA VARCHAR(15) NULL, " & vbNewLine &
                    vbTab & vbTab & vbTab & vbTab & " COD_CAIXA VARCHAR(5) NOT NULL, " & vbNewLine &
                    vbTab & vbTab & vbTab & vbTab & " COD_CLIENTE VARCHAR(7) NULL, " & vbNewLine &
                    vbTab & vbTab & vbTab & vbTab & " DSC_MOVCAIXA VARCHAR(20) NOT NULL, " & vbNewLine &
                    vbTab & vbTab & vbTab & vbTab & " TIPO_MOVCAIXA CHAR(1) NOT NULL, " & vbNewLine &
                    vbTab & vbTab & vbTab & vbTab & " VLR_MOVCAIXA DECIMAL(12, 3) NOT NULL,            COD_MEIO_PAGAMENTO DECIMAL(2, 0) NOT NULL, " & vbNewLine &
                    "           DTA_ULT_ALTERACAO DATETIME DEFAULT(GETDATE()), " & vbNewLine &
                    "           COD_RELACIONADO VARCHAR(7), " & vbNewLine &
                    "           FLG_RELACIONADO VARCHAR(2), " & vbNewLine &
                    "           FLG_SANGRIA VARCHAR(1)) " & vbNewLine &
                    " END " & vbNewLine

            ' This ELSE binds to the IF NOT EXISTS that opens the previous assignment, so the two
            ' fragments form a single statement and must reach the server together in one batch.
            ' The branch runs only when the table exists, so each subquery on SYS.TABLES yields
            ' that table's id and each block adds just the column it names. If two schemas each
            ' held a TB_CAIXA, the scalar subquery would return two rows and SQL Server would
            ' raise an error. DTA_ULT_ALTERACAO is added as a nullable column with a default: rows
            ' already present get NULL, and only later inserts get GETDATE().
            sql &= " ELSE " & vbNewLine &
                    " BEGIN " & vbNewLine &
                    " " & vbTab & vbTab & "IF Not EXISTS (SELECT * FROM SYS.COLUMNS  " & vbNewLine &
                    vbTab & vbTab & vbTab & vbTab & vbTab & "WHERE OBJECT_ID =  " & vbNewLine &
                    vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CAIXA') AND  " & vbNewLine &
                    vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "  NAME = 'COD_LOJA') " & vbNewLine &
                    "         BEGIN " & vbNewLine &
                    vbTab & vbTab & vbTab & "ALTER TABLE TB_CAIXA " & vbNewLine &
                    vbTab & vbTab & vbTab & vbTab & "ADD  COD_LOJA VARCHAR(4) NOT NULL " & vbNewLine &
                    "        END " & vbNewLine &
                    " " & vbTab & vbTab & "IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbNewLine &
                    vbTab & vbTab & vbTab & vbTab & vbTab & "WHERE OBJECT_ID =  " & vbNewLine &
                    vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CAIXA') AND  " & vbNewLine &
                    vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "  NAME = 'DTA_HRA_VENDA') " & vbNewLine &
                    "         BEGIN " & vbNewLine &
                    vbTab & vbTab & vbTab & "ALTER TABLE TB_CAIXA " & vbNewLine &
                    vbTab & vbTab & vbTab & vbTab & "ADD DTA_HRA_VENDA DATETIME NOT NULL  " & vbNewLine &
                    "        END " & vbNewLine &
                    " " & vbTab & vbTab & "IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbNewLine &
                    vbTab & vbTab & vbTab & vbTab & vbTab & "WHERE OBJECT_ID =  " & vbNewLine &
                    vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CAIXA') AND  " & vbNewLine &
                    vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "  NAME = 'DTA_HRA_MOVCAIXA') " & vbNewLine &
                    "         BEGIN " & vbNewLine &
                    vbTab & vbTab & vbTab & "ALTER TABLE TB_CAIXA " & vbNewLine &
                    vbTab & vbTab & vbTab & vbTab & "ADD  DTA_HRA_MOVCAIXA DATETIME NOT NULL " & vbNewLine &
                    "        END " & vbNewLine &
                    " " & vbTab & vbTab & "IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbNewLine &
                    vbTab & vbTab & vbTab & vbTab & vbTab & "WHERE OBJECT_ID =  " & vbNewLine &
                    vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CAIXA') AND  " & vbNewLine &
                    vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "  NAME = 'NRO_MOVCAIXA') " & vbNewLine &
                    "         BEGIN " & vbNewLine &
                    vbTab & vbTab & vbTab & "ALTER TABLE TB_CAIXA " & vbNewLine &
                    vbTab & vbTab & vbTab & vbTab & "ADD NRO_MOVCAIXA VARCHAR(15) NULL  " & vbNewLine &
                    "        END " & vbNewLine &
                    " " & vbTab & vbTab & "IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbNewLine &
                    vbTab & vbTab & vbTab & vbTab & vbTab & "WHERE OBJECT_ID =  " & vbNewLine &
                    vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CAIXA') AND  " & vbNewLine &
                    vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "  NAME = 'COD_CAIXA') " & vbNewLine &
                    "         BEGIN " & vbNewLine &
                    vbTab & vbTab & vbTab & "ALTER TABLE TB_CAIXA " & vbNewLine &
                    vbTab & vbTab & vbTab & vbTab & "ADD COD_CAIXA VARCHAR(5) NOT NULL  " & vbNewLine &
                    "        END " & vbNewLine &
                    " " & vbTab & vbTab & "IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbNewLine &
                    vbTab & vbTab & vbTab & vbTab & vbTab & "WHERE OBJECT_ID =  " & vbNewLine &
                    vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CAIXA') AND  " & vbNewLine &
                    vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "  NAME = 'COD_CLIENTE') " & vbNewLine &
                    "         BEGIN " & vbNewLine &
                    vbTab & vbTab & vbTab & "ALTER TABLE TB_CAIXA " & vbNewLine &
                    vbTab & vbTab & vbTab & vbTab & "ADD COD_CLIENTE VARCHAR(7) NULL  " & vbNewLine &
                    "        END " & vbNewLine &
                    " " & vbTab & vbTab & "IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbNewLine &
                    vbTab & vbTab & vbTab & vbTab & vbTab & "WHERE OBJECT_ID =  " & vbNewLine &
                    vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CAIXA') AND  " & vbNewLine &
                    vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "  NAME = 'DSC_MOVCAIXA') " & vbNewLine &
                    "         BEGIN " & vbNewLine &
                    vbTab & vbTab & vbTab & "ALTER TABLE TB_CAIXA " & vbNewLine &
                    vbTab & vbTab & vbTab & vbTab & "ADD DSC_MOVCAIXA VARCHAR(20) NOT NULL  " & vbNewLine &
                    "        END " & vbNewLine &
                    " " & vbTab & vbTab & "IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbNewLine &
                    vbTab & vbTab & vbTab & vbTab & vbTab & "WHERE OBJECT_ID =  " & vbNewLine &
                    vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CAIXA') AND  " & vbNewLine &
                    vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "  NAME = 'TIPO_MOVCAIXA') " & vbNewLine &
                    "         BEGIN " & vbNewLine &
                    vbTab & vbTab & vbTab & "ALTER TABLE TB_CAIXA " & vbNewLine &
                    vbTab & vbTab & vbTab & vbTab & "ADD TIPO_MOVCAIXA CHAR(1) NOT NULL  " & vbNewLine &
                    "        END " & vbNewLine &
                    " " & vbTab & vbTab & "IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbNewLine &
                    vbTab & vbTab & vbTab & vbTab & vbTab & "WHERE OBJECT_ID =  " & vbNewLine &
                    vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CAIXA') AND  " & vbNewLine &
                    vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "  NAME = 'VLR_MOVCAIXA') " & vbNewLine &
                    "         BEGIN " & vbNewLine &
                    vbTab & vbTab & vbTab & "ALTER TABLE TB_CAIXA " & vbNewLine &
                    vbTab & vbTab & vbTab & vbTab & "ADD VLR_MOVCAIXA DECIMAL(12, 3) NOT NULL  " & vbNewLine &
                    "        END " & vbNewLine &
                    " " & vbTab & vbTab & "IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbNewLine &
                    vbTab & vbTab & vbTab & vbTab & vbTab & "WHERE OBJECT_ID =  " & vbNewLine &
                    vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CAIXA') AND  " & vbNewLine &
                    vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "  NAME = 'COD_MEIO_PAGAMENTO') " & vbNewLine &
                    "         BEGIN " & vbNewLine &
                    vbTab & vbTab & vbTab & "ALTER TABLE TB_CAIXA " & vbNewLine &
                    vbTab & vbTab & vbTab & vbTab & "ADD  COD_MEIO_PAGAMENTO DECIMAL(2, 0) NOT NULL " & vbNewLine &
                    "        END " & vbNewLine &
                    " " & vbTab & vbTab & "IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbNewLine &
                    vbTab & vbTab & vbTab & vbTab & vbTab & "WHERE OBJECT_ID =  " & vbNewLine &
                    vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CAIXA') AND  " & vbNewLine &
                    vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "  NAME = 'DTA_ULT_ALTERACAO') " & vbNewLine &
                    "         BEGIN " & vbNewLine &
                    vbTab & vbTab & vbTab & "ALTER TABLE TB_CAIXA " & vbNewLine &
                    vbTab & vbTab & vbTab & vbTab & "ADD DTA_ULT_ALTERACAO DATETIME DEFAULT(GETDATE()) " & vbNewLine &
                    "        END " & vbNewLine &
                    " " & vbTab & vbTab & "IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbNewLine &
                    vbTab & vbTab & vbTab & vbTab & vbTab & "WHERE OBJECT_ID =  " & vbNewLine &
                    vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CAIXA') AND  " & vbNewLine &
                    vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "  NAME = 'COD_RELACIONADO') " & vbNewLine &
                    "         BEGIN " & vbNewLine &
                    vbTab & vbTab & vbTab & "ALTER TABLE TB_CAIXA " & vbNewLine &
                    vbTab & vbTab & vbTab & vbTab & "ADD COD_RELACIONADO VARCHAR(7)  " & vbNewLine &
                    "        END " & vbNewLine &
                    " " & vbTab & vbTab & "IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbNewLine &
                    vbTab & vbTab & vbTab & vbTab & vbTab & "WHERE OBJECT_ID =  " & vbNewLine &
                    vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CAIXA') AND  " & vbNewLine &
                    vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "  NAME = 'FLG_RELACIONADO') " & vbNewLine &
                    "         BEGIN " & vbNewLine &
                    vbTab & vbTab & vbTab & "ALTER TABLE TB_CAIXA " & vbNewLine &
                    vbTab & vbTab & vbTab & vbTab & "ADD FLG_RELACIONADO VARCHAR(2)  " & vbNewLine &
                    "        END " & vbNewLine &
                    " " & vbTab & vbTab & "IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbNewLine &
                    vbTab & vbTab & vbTab & vbTab & vbTab & "WHERE OBJECT_ID =  " & vbNewLine &
                    vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CAIXA') AND  " & vbNewLine &
                    vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "  NAME = 'FLG_SANGRIA') " & vbNewLine &
                    "         BEGIN " & vbNewLine &
                    vbTab & vbTab & vbTab & "ALTER TABLE TB_CAIXA " & vbNewLine &
                    vbTab & vbTab & vbTab & vbTab & "ADD FLG_SANGRIA VARCHAR(1)  " & vbNewLine &
                    "        END " & vbNewLine &
                    " END " & vbNewLine


            ' Third step, which runs whether the table was just created or patched. It tests for a
            ' constraint name in SYS.OBJECTS, not for a key on the table. A table holds at most
            ' one primary key, so an existing key under another name would make this ADD fail. A
            ' primary key also needs NOT NULL columns, which the four columns used here are. For
            ' example, two movements with the same COD_LOJA and DTA_HRA_VENDA but different
            ' TIPO_MOVCAIXA can both be stored, while a second row repeating all four values is
            ' rejected.
            sql &= " IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_CAIXA_PK') " & vbNewLine &
                   " BEGIN " & vbNewLine &
                   vbTab & "   ALTER TABLE TB_CAIXA " & vbNewLine &
                   vbTab & vbTab & "   ADD CONSTRAINT TB_CAIXA_PK PRIMARY KEY (COD_LOJA, DTA_HRA_VENDA,TIPO_MOVCAIXA, COD_MEIO_PAGAMENTO ) " & vbNewLine &
                   " END " & vbNewLine

        Catch ex As Exception
            ' An empty string is the failure signal; running it against the server does nothing.
            sql = String.Empty
        End Try
        ' The returned text is the three steps in order: create-or-patch, then the key.
        Return sql
    End Function

    ''' <summary>
    ''' Returns the script for TB_CAMPANHA, a six-column table keyed on COD_CAMPANHA alone. It
    ''' follows the same create, patch, then key pattern as the other functions. The CREATE list and
    ''' the ELSE list match column for column, so either path ends with the same columns.
    ''' </summary>
    Private Shared Function Campanha() As String
        ' Receives the full script built in the Try; on an exception it is set to an empty string
        ' instead.
        Dim sql As String
        ' Only concatenation happens inside; on any exception the Catch turns the result into an
        ' empty string instead of letting the exception reach the caller.
        Try
            ' The table test is by name in any schema, and only the CREATE runs on a new database.
            ' On an existing table the ELSE adds whichever of the six columns are missing. Here
            ' the column check puts NAME first and OBJECT_ID second, the reverse of TB_CAIXA's
            ' check; the result is the same. Apart from the two NOT NULL codes, the columns are
            ' nullable, so adding them to a table that already has rows leaves NULL in those rows.
            sql = "IF NOT EXISTS(SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_CAMPANHA') " & vbNewLine &
                "BEGIN " & vbNewLine &
                vbTab & vbTab & "CREATE TABLE TB_CAMPANHA( " & vbNewLine &
                vbTab & vbTab & vbTab & vbTab & "COD_CAMPANHA VARCHAR(3) NOT NULL, " & vbNewLine &
                vbTab & vbTab & vbTab & vbTab & "DSC_CAMPANHA VARCHAR(50) NOT NULL, " & vbNewLine &
                vbTab & vbTab & vbTab & vbTab & "DTA_INICIO DATETIME, " & vbNewLine &
                vbTab & vbTab & vbTab & vbTab & "DTA_FINAL DATETIME,  " & vbNewLine &
                vbTab & vbTab & vbTab & vbTab & "DTA_ULT_ALTERACAO DATETIME,  " & vbNewLine &
                vbTab & vbTab & vbTab & vbTab & "COD_USUARIO_SISTEMA VARCHAR(5))  " & vbNewLine &
                "END " & vbNewLine &
                "ELSE " & vbNewLine &
                "BEGIN " & vbNewLine &
                vbTab & vbTab & "IF NOT EXISTS (SELECT NAME FROM SYS.COLUMNS  " & vbNewLine &
                vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "   WHERE  " & vbNewLine &
                vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "   NAME = 'COD_CAMPANHA' AND " & vbNewLine &
                vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "   OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CAMPANHA')) " & vbNewLine &
                vbTab & vbTab & "BEGIN " & vbNewLine &
                vbTab & vbTab & vbTab & vbTab & "ALTER TABLE TB_CAMPANHA " & vbNewLine &
                vbTab & vbTab & vbTab & vbTab & vbTab & "ADD COD_CAMPANHA VARCHAR(3) NOT NULL " & vbNewLine &
                vbTab & vbTab & "END " & vbNewLine &
                vbTab & vbTab & "IF NOT EXISTS (SELECT NAME FROM SYS.COLUMNS  " & vbNewLine &
                vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "   WHERE  " & vbNewLine &
                vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "   NAME = 'DSC_CAMPANHA' AND " & vbNewLine &
                vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "   OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CAMPANHA')) " & vbNewLine &
                vbTab & vbTab & "BEGIN " & vbNewLine &
                vbTab & vbTab & vbTab & vbTab & "ALTER TABLE TB_CAMPANHA " & vbNewLine &
                vbTab & vbTab & vbTab & vbTab & vbTab & "ADD DSC_CAMPANHA VARCHAR(50) NOT NULL " & vbNewLine &
                vbTab & vbTab & "END " & vbNewLine &
                vbTab & vbTab & "IF NOT EXISTS (SELECT NAME FROM SYS.COLUMNS  " & vbNewLine &
                vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "   WHERE  " & vbNewLine &
                vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "   NAME = 'DTA_INICIO' AND " & vbNewLine &
                vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "   OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CAMPANHA')) " & vbNewLine &
                vbTab & vbTab & "BEGIN " & vbNewLine &
                vbTab & vbTab & vbTab & vbTab & "ALTER TABLE TB_CAMPANHA " & vbNewLine &
                vbTab & vbTab & vbTab & vbTab & vbTab & "ADD DTA_INICIO DATETIME " & vbNewLine &
                vbTab & vbTab & "END " & vbNewLine &
                vbTab & vbTab & "IF NOT EXISTS (SELECT NAME FROM SYS.COLUMNS  " & vbNewLine &
                vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "   WHERE  " & vbNewLine &
                vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "   NAME = 'DTA_FINAL' AND " & vbNewLine &
                vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "   OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CAMPANHA')) " & vbNewLine &
                vbTab & vbTab & "BEGIN " & vbNewLine &
                vbTab & vbTab & vbTab & vbTab & "ALTER TABLE TB_CAMPANHA " & vbNewLine &
                vbTab & vbTab & vbTab & vbTab & vbTab & "ADD DTA_FINAL DATETIME " & vbNewLine &
                vbTab & vbTab & "END " & vbNewLine &
                vbTab & vbTab & "IF NOT EXISTS (SELECT NAME FROM SYS.COLUMNS  " & vbNewLine &
                vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "   WHERE  " & vbNewLine &
                vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "   NAME = 'DTA_ULT_ALTERACAO' AND " & vbNewLine &
                vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "   OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CAMPANHA')) " & vbNewLine &
                vbTab & vbTab & "BEGIN " & vbNewLine &
                vbTab & vbTab & vbTab & vbTab & "ALTER TABLE TB_CAMPANHA " & vbNewLine &
                vbTab & vbTab & vbTab & vbTab & vbTab & "ADD DTA_ULT_ALTERACAO DATETIME " & vbNewLine &
                vbTab & vbTab & "END " & vbNewLine &
                vbTab & vbTab & "IF NOT EXISTS (SELECT NAME FROM SYS.COLUMNS  " & vbNewLine &
                vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "   WHERE  " & vbNewLine &
                vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "   NAME = 'COD_USUARIO_SISTEMA' AND " & vbNewLine &
                vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "   OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CAMPANHA')) " & vbNewLine &
                vbTab & vbTab & "BEGIN " & vbNewLine &
                vbTab & vbTab & vbTab & vbTab & "ALTER TABLE TB_CAMPANHA " & vbNewLine &
                vbTab & vbTab & vbTab & vbTab & vbTab & "ADD COD_USUARIO_SISTEMA VARCHAR(5) " & vbNewLine &
                vbTab & vbTab & "END " & vbNewLine &
                "END " & vbNewLine

            ' Adds the single-column key after the create-or-patch step, so COD_CAMPANHA exists by
            ' the time this runs. As with the other keys, the test is on the constraint name in
            ' SYS.OBJECTS. With this key, a campaign code such as a three-character value can
            ' appear in only one row; a second insert with the same code is rejected.
            sql &= "IF NOT EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_CAMPANHA_PK') " & vbNewLine &
                "BEGIN " & vbNewLine &
                vbTab & vbTab & "ALTER TABLE TB_CAMPANHA " & vbNewLine &
                vbTab & vbTab & vbTab & "ADD CONSTRAINT TB_CAMPANHA_PK PRIMARY KEY(COD_CAMPANHA) " & vbNewLine &
                "END " & vbNewLine

        Catch ex As Exception
            ' An empty string is the only failure signal this method gives.
            sql = String.Empty
        End Try

        ' Returns the script text, or an empty string when building it failed.
        Return sql
    End Function

    ''' <summary>
    ''' Returns the script for TB_CAMPANHA_ATRIBUTO, a three-column table keyed on the pair
    ''' COD_CAMPANHA and COD_ATRIBUTO. COD_CAMPANHA has the same VARCHAR(3) type as in TB_CAMPANHA,
    ''' but this script declares no foreign key between the two tables. The pairing is held only by
    ''' the shared column values.
    ''' </summary>
    Private Shared Function Campanha_Atributo() As String
        ' Receives the script text, or an empty string when the Catch runs.
        Dim sql As String
        ' As in the other wrapped methods, an exception during building is swallowed and the
        ' result becomes an empty string.
        Try
            ' Creates the table when no table of that name exists; otherwise it adds any of the
            ' three columns that are missing. The IF and ELSE both live in this one assignment,
            ' and the key step is appended after the closing END, so the key step runs on both
            ' paths.
            sql = "IF NOT EXISTS(SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_CAMPANHA_ATRIBUTO') " & vbNewLine &
            "BEGIN " & vbNewLine &
            " " & vbNewLine &
            vbTab & vbTab & "CREATE TABLE TB_CAMPANHA_ATRIBUTO( " & vbNewLine &
            vbTab & vbTab & vbTab & vbTab & vbTab & "COD_CAMPANHA VARCHAR(3) NOT NULL, " & vbNewLine &
            vbTab & vbTab & vbTab & vbTab & vbTab & "COD_ATRIBUTO VARCHAR(5) NOT NULL, " & vbNewLine &
            vbTab & vbTab & vbTab & vbTab & vbTab & "DTA_ULT_ALTERACAO DATETIME) " & vbNewLine &
            "END " & vbNewLine &
            "ELSE " & vbNewLine &
            "BEGIN " & vbNewLine &
            vbTab & vbTab & "IF NOT EXISTS (SELECT NAME FROM SYS.COLUMNS  " & vbNewLine &
            vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "   WHERE  " & vbNewLine &
            vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "   NAME = 'COD_CAMPANHA' AND " & vbNewLine &
            vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "   OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CAMPANHA_ATRIBUTO')) " & vbNewLine &
            vbTab & vbTab & "BEGIN " & vbNewLine &
            vbTab & vbTab & vbTab & vbTab & "ALTER TABLE TB_CAMPANHA_ATRIBUTO " & vbNewLine &
            vbTab & vbTab & vbTab & vbTab & vbTab & "ADD COD_CAMPANHA VARCHAR(3) NOT NULL " & vbNewLine &
            vbTab & vbTab & "END " & vbNewLine &
            vbTab & vbTab & "IF NOT EXISTS (SELECT NAME FROM SYS.COLUMNS  " & vbNewLine &
            vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "   WHERE  " & vbNewLine &
            vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "   NAME = 'COD_ATRIBUTO' AND " & vbNewLine &
            vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "   OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CAMPANHA_ATRIBUTO')) " & vbNewLine &
            vbTab & vbTab & "BEGIN " & vbNewLine &
            vbTab & vbTab & vbTab & vbTab & "ALTER TABLE TB_CAMPANHA_ATRIBUTO " & vbNewLine &
            vbTab & vbTab & vbTab & vbTab & vbTab & "ADD COD_ATRIBUTO VARCHAR(5) NOT NULL " & vbNewLine &
            vbTab & vbTab & "END " & vbNewLine &
            vbTab & vbTab & "IF NOT EXISTS (SELECT NAME FROM SYS.COLUMNS  " & vbNewLine &
            vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "   WHERE  " & vbNewLine &
            vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "   NAME = 'DTA_ULT_ALTERACAO' AND " & vbNewLine &
            vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "   OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CAMPANHA_ATRIBUTO')) " & vbNewLine &
            vbTab & vbTab & "BEGIN " & vbNewLine &
            vbTab & vbTab & vbTab & vbTab & "ALTER TABLE TB_CAMPANHA_ATRIBUTO " & vbNewLine &
            vbTab & vbTab & vbTab & vbTab & vbTab & "ADD DTA_ULT_ALTERACAO DATETIME " & vbNewLine &
            vbTab & vbTab & "END " & vbNewLine &
            "END " & vbNewLine

            ' The composite key allows one campaign to carry many attributes and one attribute to
            ' belong to many campaigns, but rejects a repeated pair. For example, two rows with
            ' the same COD_CAMPANHA and two different COD_ATRIBUTO values are stored, while a
            ' second row repeating both values fails.
            sql &= "IF NOT EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_CAMPANHA_ATRIBUTO_PK') " & vbNewLine &
            "BEGIN " & vbNewLine &
            vbTab & "ALTER TABLE TB_CAMPANHA_ATRIBUTO " & vbNewLine &
            vbTab & vbTab & "ADD CONSTRAINT TB_CAMPANHA_ATRIBUTO_PK PRIMARY KEY (COD_CAMPANHA,COD_ATRIBUTO)  " & vbNewLine &
            "END " & vbNewLine

        Catch ex As Exception
            ' An empty string marks failure here as in the other methods.
            sql = String.Empty
        End Try

        ' Returns the script text, or an empty string after an exception.
        Return sql
    End Function

    ''' <summary>
    ''' Returns the script for TB_CAMPOS. The declaration gives no return type and sql is declared
    ''' without a type, so Visual Basic types both as Object. The value handed back is still the
    ''' same kind of script string, or an empty string after an exception. Unlike the other tables,
    ''' the key column COD_CAMPO is an IDENTITY column, so the server rather than the caller assigns
    ''' its values.
    ''' </summary>
    Private Shared Function Campos()
        ' Declared with no type, so this is an Object that ends up holding a String.
        Dim sql
        ' Exceptions thrown while building are caught below, and the result becomes an empty
        ' string.
        Try
            ' The CREATE starts COD_CAMPO at 1 and steps by 1, so the first three inserted rows
            ' get 1, 2 and 3 without the insert supplying them. In the ELSE branch, DSC_CAMPO,
            ' FLAG_CAMPO and FLAG_TIPO are added as NOT NULL with DEFAULT values 'A', 'A' and 'S'.
            ' SQL Server uses those defaults to fill rows already present, so the ADD can succeed
            ' on a table that has data. FLAG_CAMPO is CHAR(3), so the one-letter default is stored
            ' padded with spaces to three characters.
            sql =
                " IF NOT EXISTS ( SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_CAMPOS')" & vbNewLine &
                " BEGIN " & vbNewLine &
                vbTab & "            CREATE TABLE TB_CAMPOS( " & vbNewLine &
                vbTab & vbTab & "                        COD_CAMPO INT IDENTITY(1,1) NOT NULL, " & vbNewLine &
                vbTab & vbTab & "                        DSC_CAMPO VARCHAR(50) NOT NULL, " & vbNewLine &
                vbTab & vbTab & "                        FLAG_CAMPO CHAR(3) NOT NULL, " & vbNewLine &
                vbTab & vbTab & "                        FLAG_TIPO CHAR(1) NOT NULL, " & vbNewLine &
                vbTab & vbTab & "                        DTA_ULT_ALTERACAO DATETIME, " & vbNewLine &
                vbTab & vbTab & "                        DSC_TABELA VARCHAR(50) NULL, " & vbNewLine &
                vbTab & vbTab & "                        DSC_CAMPO_TABELA VARCHAR(50) NULL, " & vbNewLine &
                vbTab & vbTab & "                        DSC_TABELA_AUXILIAR VARCHAR(50) NULL, " & vbNewLine &
                vbTab & vbTab & "                        QTA_CAMPO INT, " & vbNewLine &
                "                             IDE_CAMPO INT ) " & vbNewLine &
                " " & vbNewLine &
                " END " & vbNewLine &
                " ELSE " & vbNewLine &
                " BEGIN " & vbNewLine &
                vbTab & "               IF NOT EXISTS ( SELECT NAME FROM SYS.COLUMNS " & vbNewLine &
                vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "                                             WHERE " & vbNewLine &
                "                                                              OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES " & vbNewLine &
                vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "                                                                                       WHERE NAME = 'TB_CAMPOS')  " & vbNewLine &
                vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "                                             AND NAME = 'COD_CAMPO') " & vbNewLine &
                vbTab & "               BEGIN " & vbNewLine &
                vbTab & vbTab & "                              ALTER TABLE TB_CAMPOS " & vbNewLine &
                vbTab & vbTab & vbTab & "                                         ADD COD_CAMPO INT IDENTITY(1,1) NOT NULL " & vbNewLine &
                vbTab & "               END " & vbNewLine &
                vbTab & "               IF NOT EXISTS ( SELECT NAME FROM SYS.COLUMNS " & vbNewLine &
                vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "                                                         WHERE " & vbNewLine &
                "                                                                          OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES " & vbNewLine &
                vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "                                                                                          WHERE NAME = 'TB_CAMPOS')  " & vbNewLine &
                vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "                                                         AND NAME = 'DSC_CAMPO') " & vbNewLine &
                vbTab & "               BEGIN " & vbNewLine &
                vbTab & vbTab & "                              ALTER TABLE TB_CAMPOS " & vbNewLine &
                vbTab & vbTab & vbTab & "                                    ADD DSC_CAMPO VARCHAR(50) NOT NULL DEFAULT('A') " & vbNewLine &
                vbTab & "               END " & vbNewLine &
                vbTab & "               IF NOT EXISTS ( SELECT NAME FROM SYS.COLUMNS " & vbNewLine &
                vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "                                                         WHERE " & vbNewLine &
                "                                                                          OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES " & vbNewLine &
                vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "                                                                                                   WHERE NAME = 'TB_CAMPOS') " & vbNewLine &
                vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "                                                         AND NAME = 'FLAG_CAMPO') " & vbNewLine &
                vbTab & "               BEGIN " & vbNewLine &
                vbTab & vbTab & "                                 ALTER TABLE TB_CAMPOS " & vbNewLine &
                vbTab & vbTab & vbTab & "                                          ADD FLAG_CAMPO CHAR(3) NOT NULL DEFAULT('A') " & vbNewLine &
                vbTab & "               END " & vbNewLine &
                vbTab & "               IF NOT EXISTS ( SELECT NAME FROM SYS.COLUMNS " & vbNewLine &
                vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "                                                         WHERE " & vbNewLine &
                "                                                                          OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES " & vbNewLine &
                vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "                                                                                                   WHERE NAME = 'TB_CAMPOS') " & vbNewLine &
                vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "                                                          AND NAME = 'FLAG_TIPO') " & vbNewLine &
                vbTab & "               BEGIN " & vbNewLine &
                vbTab & vbTab & "                                 ALTER TABLE TB_CAMPOS " & vbNewLine &
                vbTab & vbTab & vbTab & "                                                   ADD FLAG_TIPO CHAR(1) NOT NULL DEFAULT('S') " & vbNewLine &
                vbTab & "               END " & vbNewLine &
                vbTab & "               IF NOT EXISTS ( SELECT NAME FROM SYS.COLUMNS " & vbNewLine &
                " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "                                                          WHERE " & vbNewLine &
                "                                                                           OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES " & vbNewLine &
                vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "                                                                                                   WHERE NAME = 'TB_CAMPOS')  " & vbNewLine &
                vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "                                                            AND NAME = 'DTA_ULT_ALTERACAO') " & vbNewLine &
                vbTab & "               BEGIN " & vbNewLine &
                vbTab & vbTab & "                                    ALTER TABLE TB_CAMPOS " & vbNewLine &
                vbTab & vbTab & vbTab & "                                       ADD DTA_ULT_ALTERACAO DATETIME " & vbNewLine &
                vbTab & "               END " & vbNewLine &
                vbTab & "               IF NOT EXISTS ( SELECT NAME FROM SYS.COLUMNS " & vbNewLine &
                vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "                                                         WHERE " & vbNewLine &
                "                                                                          OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES " & vbNewLine &
                vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "                                                                                                   WHERE NAME = 'TB_CAMPOS') " & vbNewLine &
                vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "                                                         AND NAME = 'DSC_TABELA') " & vbNewLine &
                vbTab & "                BEGIN " & vbNewLine &
                vbTab & vbTab & "                                 ALTER TABLE TB_CAMPOS " & vbNewLine &
                vbTab & vbTab & vbTab & "                                       ADD DSC_TABELA VARCHAR(50) NULL " & vbNewLine &
                vbTab & "               END " & vbNewLine &
                vbTab & "               IF NOT EXISTS ( SELECT NAME FROM SYS.COLUMNS " & vbNewLine &
                vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "                                                         WHERE " & vbNewLine &
                "                                                                          OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES " & vbNewLine &
                vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "                                                                                                   WHERE NAME = 'TB_CAMPOS')  " & vbNewLine &
                vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "                                                         AND NAME = 'DSC_CAMPO_TABELA') " & vbNewLine &
                vbTab & "               BEGIN " & vbNewLine &
                vbTab & vbTab & "                                    ALTER TABLE TB_CAMPOS " & vbNewLine &
                vbTab & vbTab & vbTab & "                                             ADD DSC_CAMPO_TABELA VARCHAR(50) NULL " & vbNewLine &
                vbTab & "               END " & vbNewLine &
                vbTab & "               IF NOT EXISTS ( SELECT NAME FROM SYS.COLUMNS " & vbNewLine &
                vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "                                                         WHERE " & vbNewLine &
                "                                                                          OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES " & vbNewLine &
                vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "                                                                                                  WHERE NAME = 'TB_CAMPOS')  " & vbNewLine &
                vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "                                                          AND NAME = 'DSC_TABELA_AUXILIAR') " & vbNewLine &
                vbTab & "               BEGIN " & vbNewLine &
                vbTab & vbTab & "                                    ALTER TABLE TB_CAMPOS " & vbNewLine &
                vbTab & vbTab & vbTab & "                                             ADD DSC_TABELA_AUXILIAR VARCHAR(50) NULL " & vbNewLine &
                vbTab & "               END " & vbNewLine &
                vbTab & "               IF NOT EXISTS ( SELECT NAME FROM SYS.COLUMNS " & vbNewLine &
                vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "                                                          WHERE " & vbNewLine &
                "                                                                          OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES " & vbNewLine &
                vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "                                                                                                   WHERE NAME = 'TB_CAMPOS')  " & vbNewLine &
                vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "                                                          AND NAME = 'QTA_CAMPO') " & vbNewLine &
                vbTab & "               BEGIN " & vbNewLine &
                vbTab & vbTab & "                                    ALTER TABLE TB_CAMPOS " & vbNewLine &
                vbTab & vbTab & vbTab & "                                             ADD QTA_CAMPO INT " & vbNewLine &
                vbTab & "               END " & vbNewLine &
                vbTab & "               IF NOT EXISTS ( SELECT NAME FROM SYS.COLUMNS " & vbNewLine &
                vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "                                                         WHERE " & vbNewLine &
                "                                                                          OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES " & vbNewLine &
                vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "                                                                                                   WHERE NAME = 'TB_CAMPOS')  " & vbNewLine &
                vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "                                                         AND NAME = 'IDE_CAMPO') " & vbNewLine &
                vbTab & "               BEGIN " & vbNewLine &
                vbTab & vbTab & "                                    ALTER TABLE TB_CAMPOS " & vbNewLine &
                vbTab & vbTab & vbTab & "                                             ADD IDE_CAMPO INT " & vbNewLine &
                vbTab & "               END " & vbNewLine &
                " END " & vbNewLine

            ' Keys the table on the identity column once the create-or-patch step has run. Since
            ' the server assigns each COD_CAMPO in increasing order, ordinary inserts do not
            ' collide on the key. The guard again tests only the constraint name TB_CAMPOS_PK in
            ' SYS.OBJECTS.
            sql &=
                " IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_CAMPOS_PK') " & vbNewLine &
                " BEGIN " & vbNewLine &
                vbTab & vbTab & "                  ALTER TABLE TB_CAMPOS " & vbNewLine &
                vbTab & vbTab & vbTab & "                           ADD CONSTRAINT TB_CAMPOS_PK PRIMARY KEY(COD_CAMPO) " & vbNewLine &
                " END " & vbNewLine

        Catch ex As Exception
            ' Failure during building yields an empty string, the same signal the other methods
            ' use.
            sql = String.Empty
        End Try

        ' Returns the Object holding the script string, or an empty string after an exception.
        Return sql
    End Function

    ''' <summary>
    ''' Returns the script for TB_CARTAO_ORCAMENTO, keyed on NRO_CARTAO alone. This method has no
    ''' Try block, so an exception while building the string goes straight to the caller instead of
    ''' becoming an empty string.
    ''' </summary>
    Private Shared Function Cartao_Orcamento() As String
        ' Assigned once with the create-or-patch part, then extended with the key part before it
        ' is returned.
        Dim sql As String

        ' Creates the four-column table, or patches a missing column on an existing one. Each
        ' column check here filters SYS.COLUMNS by name and by the OBJECT_ID of this table.
        ' Without the OBJECT_ID filter, a column of the same name in any other table would count
        ' as present, and the ADD would be skipped. NRO_CARTAO is the only NOT NULL column, as the
        ' primary key below requires.
        sql = " IF NOT EXISTS(SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_CARTAO_ORCAMENTO') " & vbNewLine &
            " BEGIN " & vbNewLine &
            " " & vbTab & vbTab & "CREATE TABLE TB_CARTAO_ORCAMENTO( " & vbNewLine &
            " " & vbTab & vbTab & vbTab & vbTab & vbTab & " NRO_CARTAO VARCHAR(10) NOT NULL, " & vbNewLine &
            " " & vbTab & vbTab & vbTab & vbTab & vbTab & " NRO_ORCAMENTO VARCHAR(10), " & vbNewLine &
            " " & vbTab & vbTab & vbTab & vbTab & vbTab & " DTA_ORCAMENTO DATETIME, " & vbNewLine &
            " " & vbTab & vbTab & vbTab & vbTab & vbTab & " DTA_ULT_ALTERACAO DATETIME) " & vbNewLine &
            "  " & vbNewLine & " END " & vbNewLine &
            " ELSE " & vbNewLine &
            " BEGIN " & vbNewLine &
            " " & vbTab & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'NRO_CARTAO' AND " & vbNewLine &
            " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CARTAO_ORCAMENTO')) " & vbNewLine &
            " " & vbTab & vbTab & "BEGIN " & vbNewLine &
            " " & vbTab & vbTab & vbTab & "ALTER TABLE TB_CARTAO_ORCAMENTO " & vbNewLine &
            " " & vbTab & vbTab & vbTab & vbTab & "ADD NRO_CARTAO VARCHAR(10) NOT NULL " & vbNewLine &
            " " & vbTab & vbTab & "END " & vbNewLine &
            " " & vbTab & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'NRO_ORCAMENTO' AND " & vbNewLine &
            " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CARTAO_ORCAMENTO')) " & vbNewLine &
            " " & vbTab & vbTab & "BEGIN " & vbNewLine &
            " " & vbTab & vbTab & vbTab & "ALTER TABLE TB_CARTAO_ORCAMENTO " & vbNewLine &
            " " & vbTab & vbTab & vbTab & vbTab & "ADD NRO_ORCAMENTO VARCHAR(10) " & vbNewLine &
            " " & vbTab & vbTab & "END " & vbNewLine &
            " " & vbTab & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DTA_ORCAMENTO' AND " & vbNewLine &
            " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CARTAO_ORCAMENTO')) " & vbNewLine &
            " " & vbTab & vbTab & "BEGIN " & vbNewLine &
            " " & vbTab & vbTab & vbTab & "ALTER TABLE TB_CARTAO_ORCAMENTO " & vbNewLine &
            " " & vbTab & vbTab & vbTab & vbTab & "ADD DTA_ORCAMENTO DATETIME " & vbNewLine &
            " " & vbTab & vbTab & "END " & vbNewLine &
            " " & vbTab & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DTA_ULT_ALTERACAO' AND " & vbNewLine &
            " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CARTAO_ORCAMENTO')) " & vbNewLine &
            " " & vbTab & vbTab & "BEGIN " & vbNewLine &
            " " & vbTab & vbTab & vbTab & "ALTER TABLE TB_CARTAO_ORCAMENTO " & vbNewLine &
            " " & vbTab & vbTab & vbTab & vbTab & "ADD  DTA_ULT_ALTERACAO DATETIME " & vbNewLine &
            " " & vbTab & vbTab & "END " & vbNewLine &
            " END " & vbNewLine

        ' Each card number can appear in only one row under this key, so a second row with the
        ' same NRO_CARTAO but a different NRO_ORCAMENTO is rejected. As elsewhere, the guard looks
        ' only for the constraint name in SYS.OBJECTS.
        sql &=
            " IF NOT EXISTS(SELECT NAME FROM sys.OBJECTS WHERE NAME = 'TB_CARTAO_ORCAMENTO_PK') " & vbNewLine &
            " BEGIN  " & vbNewLine &
            " " & vbTab & "ALTER TABLE TB_CARTAO_ORCAMENTO " & vbNewLine &
            " " & vbTab & vbTab & "ADD CONSTRAINT TB_CARTAO_ORCAMENTO_PK PRIMARY KEY (NRO_CARTAO) " & vbNewLine &
            " END " & vbNewLine

        ' Returns the create-or-patch text followed by the key text.
        Return sql
    End Function

End Class
