' Builds T-SQL text for SQL Server that brings five lookup tables to a known shape and can be run
' again without failing. Each function returns one script. The script creates its table when
' SYS.TABLES lacks it, and otherwise adds each column that SYS.COLUMNS does not list for that
' table. For four of the five tables it then adds a named primary key when no object of that name
' exists yet. The functions only build and return strings and never touch a database themselves.
' They share no state, so they can be called in any order. Each returned script is made of
' IF/BEGIN/END blocks only and has no GO separators.
Partial Public Class Script

#Region "Métodos estáticos"
    ''' <summary>
    ''' Returns the script for TB_TIPO_OBS, a two-column table keyed on the two-character code
    ''' column.
    ''' </summary>
    Private Shared Function Tipo_Obs() As String
        Try
            ' This first part is one IF…ELSE. A database without the table takes the CREATE TABLE
            ' branch. An existing table goes to the ELSE branch, where each column is checked on
            ' its own by matching its name in SYS.COLUMNS against the table's OBJECT_ID, so only
            ' absent columns get added. The column types written here must stay equal to those in
            ' CREATE TABLE, or the two paths produce different tables.
            Tipo_Obs = " IF NOT EXISTS (SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_TIPO_OBS')  " & vbCrLf &
                        "BEGIN " & vbCrLf &
                        "CREATE TABLE TB_TIPO_OBS (  " & vbCrLf &
                        vbTab & vbTab & vbTab & " COD_TIPO_OBS varchar(2) not null, " & vbCrLf &
                        vbTab & vbTab & vbTab & " DESC_TIPO_OBS varchar(25) not null)  " & vbCrLf &
                        " " & vbCrLf &
                        "END " & vbCrLf &
                        "ELSE " & vbCrLf &
                        "BEGIN " & vbCrLf &
                        vbTab & vbTab & "IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf &
                        vbTab & vbTab & vbTab & vbTab & vbTab & "WHERE OBJECT_ID =  " & vbCrLf &
                        vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TIPO_OBS') AND  " & vbCrLf &
                        vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "  NAME = 'COD_TIPO_OBS') " & vbCrLf &
                        "        BEGIN " & vbCrLf &
                        vbTab & vbTab & vbTab & "ALTER TABLE TB_TIPO_OBS " & vbCrLf &
                        vbTab & vbTab & vbTab & vbTab & "ADD  COD_TIPO_OBS varchar(2) not null  " & vbCrLf &
                        " " & vbCrLf &
                        "        END " & vbCrLf &
                        vbTab & vbTab & "IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                        vbTab & vbTab & vbTab & vbTab & vbTab & "WHERE OBJECT_ID =  " & vbCrLf &
                        vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TIPO_OBS') AND " & vbCrLf &
                        vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "  NAME = 'DESC_TIPO_OBS') " & vbCrLf &
                        "        BEGIN " & vbCrLf &
                        vbTab & vbTab & vbTab & "ALTER TABLE TB_TIPO_OBS " & vbCrLf &
                        vbTab & vbTab & vbTab & vbTab & "ADD  DESC_TIPO_OBS varchar(25) not null " & vbCrLf &
                        " " & vbCrLf &
                        "        END " & vbCrLf &
                        "END " & vbCrLf
            ' The key is added outside the IF…ELSE, so it runs on both paths, at a point where the
            ' table and COD_TIPO_OBS are sure to exist. The test looks up SYS.OBJECTS by the
            ' constraint name alone. Renaming the constraint here would make an already-keyed
            ' table get a second ADD PRIMARY KEY, which SQL Server rejects because a table holds
            ' only one primary key.
            Tipo_Obs &= " IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_TIPO_OBS_PK') " & vbCrLf &
                        " BEGIN " & vbCrLf &
                        "     ALTER TABLE TB_TIPO_OBS " & vbCrLf &
                        vbTab & "      ADD CONSTRAINT TB_TIPO_OBS_PK PRIMARY KEY (COD_TIPO_OBS) " & vbCrLf &
                        " END " & vbCrLf
        Catch ex As Exception
            ' This is reached only if building the string throws. The empty result replaces any
            ' partly built text, so the caller gets nothing to execute instead of a truncated
            ' script.
            Tipo_Obs = String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Returns the script for TB_TIPO_SANGRIA, which has five columns and is keyed on
    ''' COD_TIPO_SANGRIA. The key is the only NOT NULL column and carries DEFAULT ''. When it is
    ''' added by ALTER to a table that already has rows, SQL Server fills those rows with an empty
    ''' string instead of refusing the new column.
    ''' </summary>
    Private Shared Function Tipo_Sangria() As String
        Try
            ' The script is built in three appends that together form one IF…ELSE followed by the
            ' key block. The CREATE branch must end directly before the ELSE text appended next.
            ' The trailing vbCrLf on each piece keeps keywords such as END and ELSE from running
            ' together across appends.
            Tipo_Sangria = "IF NOT EXISTS( SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_TIPO_SANGRIA')" & vbCrLf &
                            "BEGIN" & vbCrLf &
                            vbTab & vbTab & "CREATE TABLE TB_TIPO_SANGRIA(" & vbCrLf &
                            vbTab & vbTab & vbTab & vbTab & vbTab & "COD_TIPO_SANGRIA VARCHAR(3) NOT NULL DEFAULT ''," & vbCrLf &
                            vbTab & vbTab & vbTab & vbTab & vbTab & "DSC_TIPO_SANGRIA VARCHAR(30)," & vbCrLf &
                            vbTab & vbTab & vbTab & vbTab & vbTab & "COD_TIPO_PAGAMENTO VARCHAR(2)," & vbCrLf &
                            vbTab & vbTab & vbTab & vbTab & vbTab & "DSC_AUXILIAR VARCHAR(7)," & vbCrLf &
                            vbTab & vbTab & vbTab & vbTab & vbTab & "DTA_ULT_ALTERACAO DATETIME)" & vbCrLf &
                            "END" & vbCrLf
            ' Example: if the table already holds only COD_TIPO_SANGRIA and DSC_TIPO_SANGRIA, this
            ' branch skips the first two checks. It then runs three ALTER TABLE statements that
            ' add COD_TIPO_PAGAMENTO, DSC_AUXILIAR and DTA_ULT_ALTERACAO, in that order. On a
            ' table that already has all five columns, it changes nothing.
            Tipo_Sangria &= "ELSE" & vbCrLf &
                            "BEGIN" & vbCrLf &
                            vbTab & vbTab & "IF NOT EXISTS ( SELECT NAME FROM SYS.COLUMNS " & vbCrLf &
                            vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " WHERE NAME = 'COD_TIPO_SANGRIA' AND " & vbCrLf &
                            vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TIPO_SANGRIA'))" & vbCrLf &
                            vbTab & vbTab & "BEGIN" & vbCrLf &
                            vbTab & vbTab & vbTab & "   ALTER TABLE TB_TIPO_SANGRIA" & vbCrLf &
                            vbTab & vbTab & vbTab & vbTab & "  ADD COD_TIPO_SANGRIA VARCHAR(3) NOT NULL DEFAULT ''" & vbCrLf &
                            vbTab & vbTab & "END" & vbCrLf &
                            vbTab & vbTab & "IF NOT EXISTS ( SELECT NAME FROM SYS.COLUMNS " & vbCrLf &
                            vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " WHERE NAME = 'DSC_TIPO_SANGRIA' AND " & vbCrLf &
                            vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TIPO_SANGRIA'))" & vbCrLf &
                            vbTab & vbTab & "BEGIN" & vbCrLf &
                            vbTab & vbTab & vbTab & "   ALTER TABLE TB_TIPO_SANGRIA" & vbCrLf &
                            vbTab & vbTab & vbTab & vbTab & "  ADD DSC_TIPO_SANGRIA VARCHAR(30)" & vbCrLf &
                            vbTab & vbTab & "END" & vbCrLf &
                            vbTab & vbTab & "IF NOT EXISTS ( SELECT NAME FROM SYS.COLUMNS " & vbCrLf &
                            vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " WHERE NAME = 'COD_TIPO_PAGAMENTO' AND " & vbCrLf &
                            vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TIPO_SANGRIA'))" & vbCrLf &
                            vbTab & vbTab & "BEGIN" & vbCrLf &
                            vbTab & vbTab & vbTab & "   ALTER TABLE TB_TIPO_SANGRIA" & vbCrLf &
                            vbTab & vbTab & vbTab & vbTab & "  ADD COD_TIPO_PAGAMENTO VARCHAR(2)" & vbCrLf &
                            vbTab & vbTab & "END" & vbCrLf &
                            vbTab & vbTab & "IF NOT EXISTS ( SELECT NAME FROM SYS.COLUMNS " & vbCrLf &
                            vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " WHERE NAME = 'DSC_AUXILIAR' AND " & vbCrLf &
                            vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TIPO_SANGRIA'))" & vbCrLf &
                            vbTab & vbTab & "BEGIN" & vbCrLf &
                            vbTab & vbTab & vbTab & "   ALTER TABLE TB_TIPO_SANGRIA" & vbCrLf &
                            vbTab & vbTab & vbTab & vbTab & "  ADD DSC_AUXILIAR VARCHAR(7)" & vbCrLf &
                            vbTab & vbTab & "END" & vbCrLf &
                            vbTab & vbTab & "IF NOT EXISTS ( SELECT NAME FROM SYS.COLUMNS " & vbCrLf &
                            vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " WHERE NAME = 'DTA_ULT_ALTERACAO' AND " & vbCrLf &
                            vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TIPO_SANGRIA'))" & vbCrLf &
                            vbTab & vbTab & "BEGIN" & vbCrLf &
                            vbTab & vbTab & vbTab & "   ALTER TABLE TB_TIPO_SANGRIA" & vbCrLf &
                            vbTab & vbTab & vbTab & vbTab & "  ADD DTA_ULT_ALTERACAO DATETIME" & vbCrLf &
                            vbTab & vbTab & "END" & vbCrLf &
                            "END" & vbCrLf
            ' This block runs after either branch. It is skipped when any object named
            ' TB_TIPO_SANGRIA_PK is in SYS.OBJECTS, whatever that object's type or table. Matching
            ' on this name is what lets a second run leave the key alone.
            Tipo_Sangria &= "IF NOT EXISTS ( SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_TIPO_SANGRIA_PK')" & vbCrLf &
                            "BEGIN" & vbCrLf &
                            vbTab & vbTab & "ALTER TABLE TB_TIPO_SANGRIA" & vbCrLf &
                            vbTab & vbTab & vbTab & "ADD CONSTRAINT TB_TIPO_SANGRIA_PK PRIMARY KEY (COD_TIPO_SANGRIA)" & vbCrLf &
                            "END" & vbCrLf
        Catch ex As Exception
            ' Same fallback as in Tipo_Obs: an exception while concatenating yields an empty
            ' script.
            Tipo_Sangria = String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Returns the script for TB_TIPO_SEQUENCIAL and its three columns. Unlike Tipo_Obs,
    ''' Tipo_Sangria and Tipo_Servico, it has no Try block, so any exception raised while building
    ''' the text goes straight to the caller.
    ''' </summary>
    Private Shared Function Tipo_Sequencial() As String
        ' DTA_ULT_ALTERACAO gets DEFAULT(GETDATE()) in both the CREATE and the ALTER path, so a
        ' row inserted without that column takes the server's current date and time. When the
        ' column is added by ALTER, it is nullable and has no WITH VALUES, so rows already in the
        ' table keep NULL in it. The leading spaces and tabs only indent the generated SQL.
        Tipo_Sequencial = " IF NOT EXISTS(SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_TIPO_SEQUENCIAL') " & vbCrLf &
                          " BEGIN " & vbCrLf &
                          " " & vbTab & vbTab & "CREATE TABLE TB_TIPO_SEQUENCIAL( " & vbCrLf &
                          " " & vbTab & vbTab & vbTab & vbTab & vbTab & " COD_TIPO_SEQUENCIAL VARCHAR(2) NOT NULL, " & vbCrLf &
                          " " & vbTab & vbTab & vbTab & vbTab & vbTab & " DSC_TIPO_SEQUENCIAL VARCHAR(100), " & vbCrLf &
                          " " & vbTab & vbTab & vbTab & vbTab & vbTab & " DTA_ULT_ALTERACAO DATETIME DEFAULT(GETDATE()))  " & vbCrLf &
                          " END " & vbCrLf &
                          " ELSE " & vbCrLf &
                          " BEGIN " & vbCrLf &
                          " " & vbTab & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_TIPO_SEQUENCIAL' AND " & vbCrLf &
                          " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TIPO_SEQUENCIAL')) " & vbCrLf &
                          " " & vbTab & vbTab & "BEGIN " & vbCrLf &
                          " " & vbTab & vbTab & vbTab & vbTab & "ALTER TABLE TB_TIPO_SEQUENCIAL " & vbCrLf &
                          " " & vbTab & vbTab & vbTab & vbTab & vbTab & "ADD COD_TIPO_SEQUENCIAL VARCHAR(2) NOT NULL " & vbCrLf &
                          " " & vbTab & vbTab & "END " & vbCrLf &
                          " " & vbTab & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DSC_TIPO_SEQUENCIAL' AND " & vbCrLf &
                          " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TIPO_SEQUENCIAL')) " & vbCrLf &
                          " " & vbTab & vbTab & "BEGIN " & vbCrLf &
                          " " & vbTab & vbTab & vbTab & vbTab & "ALTER TABLE TB_TIPO_SEQUENCIAL " & vbCrLf &
                          " " & vbTab & vbTab & vbTab & vbTab & vbTab & "ADD DSC_TIPO_SEQUENCIAL VARCHAR(100) " & vbCrLf &
                          " " & vbTab & vbTab & "END " & vbCrLf &
                          " " & vbTab & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DTA_ULT_ALTERACAO' AND " & vbCrLf &
                          " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TIPO_SEQUENCIAL')) " & vbCrLf &
                          " " & vbTab & vbTab & "BEGIN " & vbCrLf &
                          " " & vbTab & vbTab & vbTab & vbTab & "ALTER TABLE TB_TIPO_SEQUENCIAL " & vbCrLf &
                          " " & vbTab & vbTab & vbTab & vbTab & vbTab & "ADD DTA_ULT_ALTERACAO DATETIME DEFAULT(GETDATE()) " & vbCrLf &
                          " " & vbTab & vbTab & "END " & vbCrLf &
                          " END " & vbCrLf
    End Function
    ''' <summary>
    ''' Returns the script for TB_TIPO_SERVICO, which has three columns and is keyed on
    ''' COD_TIPO_SERVICO. It uses the same three-part layout and empty-string fallback as
    ''' Tipo_Sangria.
    ''' </summary>
    Private Shared Function Tipo_Servico() As String
        Try
            ' In the CREATE branch, COD_TIPO_SERVICO is NOT NULL with DEFAULT ''. The other two
            ' columns are nullable and have no defaults.
            Tipo_Servico = "IF NOT EXISTS( SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_TIPO_SERVICO')" & vbCrLf &
                           "BEGIN" & vbCrLf &
                           vbTab & vbTab & "CREATE TABLE TB_TIPO_SERVICO(" & vbCrLf &
                           vbTab & vbTab & vbTab & vbTab & vbTab & " COD_TIPO_SERVICO VARCHAR(2) NOT NULL DEFAULT ''," & vbCrLf &
                           vbTab & vbTab & vbTab & vbTab & vbTab & " DSC_TIPO_SERVICO VARCHAR(30)," & vbCrLf &
                           vbTab & vbTab & vbTab & vbTab & vbTab & " DTA_ULT_ALTERACAO DATETIME)" & vbCrLf &
                           "END" & vbCrLf
            ' This ELSE branch belongs to the IF in the previous append, so nothing may be
            ' inserted between the two pieces. Example: a table holding only COD_TIPO_SERVICO gets
            ' DSC_TIPO_SERVICO and then DTA_ULT_ALTERACAO added. The ADD for COD_TIPO_SERVICO
            ' keeps DEFAULT '' so existing rows receive a value.
            Tipo_Servico &= "ELSE" & vbCrLf &
                            "BEGIN" & vbCrLf &
                            vbTab & vbTab & "IF NOT EXISTS ( SELECT NAME FROM SYS.COLUMNS " & vbCrLf &
                            vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " WHERE NAME = 'COD_TIPO_SERVICO' AND " & vbCrLf &
                            vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TIPO_SERVICO'))" & vbCrLf &
                            vbTab & vbTab & "BEGIN" & vbCrLf &
                            vbTab & vbTab & vbTab & "   ALTER TABLE TB_TIPO_SERVICO" & vbCrLf &
                            vbTab & vbTab & vbTab & vbTab & "  ADD COD_TIPO_SERVICO VARCHAR(2) NOT NULL DEFAULT ''" & vbCrLf &
                            vbTab & vbTab & "END" & vbCrLf &
                            vbTab & vbTab & "IF NOT EXISTS ( SELECT NAME FROM SYS.COLUMNS " & vbCrLf &
                            vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " WHERE NAME = 'DSC_TIPO_SERVICO' AND " & vbCrLf &
                            vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TIPO_SERVICO'))" & vbCrLf &
                            vbTab & vbTab & "BEGIN" & vbCrLf &
                            vbTab & vbTab & vbTab & "   ALTER TABLE TB_TIPO_SERVICO" & vbCrLf &
                            vbTab & vbTab & vbTab & vbTab & "  ADD DSC_TIPO_SERVICO VARCHAR(30)" & vbCrLf &
                            vbTab & vbTab & "END" & vbCrLf &
                            vbTab & vbTab & "IF NOT EXISTS ( SELECT NAME FROM SYS.COLUMNS " & vbCrLf &
                            vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " WHERE NAME = 'DTA_ULT_ALTERACAO' AND " & vbCrLf &
                            vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TIPO_SERVICO'))" & vbCrLf &
                            vbTab & vbTab & "BEGIN" & vbCrLf &
                            vbTab & vbTab & vbTab & "   ALTER TABLE TB_TIPO_SERVICO" & vbCrLf &
                            vbTab & vbTab & vbTab & vbTab & "  ADD DTA_ULT_ALTERACAO DATETIME" & vbCrLf &
                            vbTab & vbTab & "END" & vbCrLf &
                            "END" & vbCrLf
            ' The key block runs on both paths, after COD_TIPO_SERVICO is sure to exist. It is
            ' skipped if SYS.OBJECTS already has any object named TB_TIPO_SERVICO_PK.
            Tipo_Servico &= "IF NOT EXISTS ( SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_TIPO_SERVICO_PK')" & vbCrLf &
                            "BEGIN" & vbCrLf &
                            vbTab & vbTab & "ALTER TABLE TB_TIPO_SERVICO" & vbCrLf &
                            vbTab & vbTab & vbTab & "ADD CONSTRAINT TB_TIPO_SERVICO_PK PRIMARY KEY (COD_TIPO_SERVICO)" & vbCrLf &
                            "END" & vbCrLf
        Catch ex As Exception
            Tipo_Servico = String.Empty
        End Try
    End Function
    ''' <summary>
    ''' Returns the script for TB_TIPO_TERMINAL, where both columns are NOT NULL and neither has a
    ''' default. Like Tipo_Sequencial, it has no Try block, so exceptions reach the caller.
    ''' </summary>
    Private Shared Function Tipo_Terminal() As String
        ' The CREATE path defines no key; the key comes only from the block appended next. On a
        ' new database, one run of the returned text therefore creates the table and then keys it.
        Tipo_Terminal = " IF NOT EXISTS(SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_TIPO_TERMINAL') " & vbCrLf &
                        " BEGIN " & vbCrLf &
                        " " & vbTab & vbTab & "CREATE TABLE TB_TIPO_TERMINAL( " & vbCrLf &
                        " " & vbTab & vbTab & vbTab & vbTab & vbTab & " COD_TIPO_TERMINAL VARCHAR(2) NOT NULL, " & vbCrLf &
                        " " & vbTab & vbTab & vbTab & vbTab & vbTab & " DSC_TIPO_TERMINAL VARCHAR(50) NOT NULL) " & vbCrLf &
                        " END " & vbCrLf &
                        " ELSE " & vbCrLf &
                        " BEGIN " & vbCrLf &
                        " " & vbTab & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME='COD_TIPO_TERMINAL' AND " & vbCrLf &
                        " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TIPO_TERMINAL')) " & vbCrLf &
                        " " & vbTab & vbTab & "BEGIN " & vbCrLf &
                        " " & vbTab & vbTab & vbTab & "ALTER TABLE TB_TIPO_TERMINAL " & vbCrLf &
                        " " & vbTab & vbTab & vbTab & vbTab & "ADD COD_TIPO_TERMINAL VARCHAR(2) NOT NULL " & vbCrLf &
                        " " & vbTab & vbTab & "END " & vbCrLf &
                        " " & vbTab & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME='DSC_TIPO_TERMINAL' AND " & vbCrLf &
                        " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_TIPO_TERMINAL')) " & vbCrLf &
                        " " & vbTab & vbTab & "BEGIN " & vbCrLf &
                        " " & vbTab & vbTab & vbTab & "ALTER TABLE TB_TIPO_TERMINAL " & vbCrLf &
                        " " & vbTab & vbTab & vbTab & vbTab & "ADD DSC_TIPO_TERMINAL VARCHAR(50) NOT NULL " & vbCrLf &
                        " " & vbTab & vbTab & "END " & vbCrLf &
                        " END " & vbCrLf
        ' This closes the script by adding TB_TIPO_TERMINAL_PK on COD_TIPO_TERMINAL unless an
        ' object with that name already exists. Because the IF…ELSE above has already ended, this
        ' check runs whether the table was just created or only given its missing columns.
        Tipo_Terminal &= " IF NOT EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_TIPO_TERMINAL_PK') " & vbCrLf &
                         " BEGIN " & vbCrLf &
                         " " & vbTab & " ALTER TABLE TB_TIPO_TERMINAL " & vbCrLf &
                         " " & vbTab & vbTab & "ADD CONSTRAINT TB_TIPO_TERMINAL_PK PRIMARY KEY (COD_TIPO_TERMINAL) " & vbCrLf &
                         " END " & vbCrLf
    End Function
#End Region
End Class
