' Builds SQL Server schema scripts as plain strings and returns them without running anything.
' Each function returns one idempotent script for one table. If the table is missing, the script
' creates it. If it exists, the script adds any columns it lacks, checking each one in
' sys.columns. It then adds a named primary key only if no object with that name is found in
' sys.objects. The functions share no state and do not call one another. Within each script the
' key step must come after the table and column step, because the key relies on the key columns
' already existing.
Partial Public Class Script

    ''' <summary>
    ''' Returns the script for TB_ENTREGAS, a table keyed by store code, budget date and budget
    ''' number. The function has no Try block, so any exception reaches the caller. Estado_Titulo
    ''' and Etiqueta instead swallow exceptions and return an empty string.
    ''' </summary>
    Private Shared Function Entregas() As String

        ' The IF NOT EXISTS / ELSE split makes the script safe to run again. On a database without
        ' the table it creates all 18 columns at once. Otherwise it checks each of the same 18
        ' columns by name in sys.columns, scoped to the table's object_id, and adds only the
        ' missing ones. The CREATE list and the ALTER blocks must stay in step: a column added to
        ' only one of them appears on fresh databases or on upgraded ones, but not on both. Each
        ' fragment starts with a space or tab and ends with vbNewLine, so keywords from
        ' neighbouring fragments cannot run together (for example END and IF becoming ENDIF). The
        ' tabs only lay out the text; SQL Server ignores them.
        Dim strScript As String = " IF NOT EXISTS(SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_ENTREGAS') " & vbNewLine &
                                  " BEGIN " & vbNewLine &
                                  " " & vbTab & vbTab & "CREATE TABLE TB_ENTREGAS( " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & vbTab & vbTab & " COD_LOJA VARCHAR(10) NOT NULL, " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & vbTab & vbTab & " DTA_ORCAMENTO DATETIME NOT NULL, " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & vbTab & vbTab & " NRO_ORCAMENTO VARCHAR(15) NOT NULL, " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & vbTab & vbTab & " DSC_VEICULO VARCHAR(100), " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & vbTab & vbTab & " DSC_ENDERECO VARCHAR(100),  " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & vbTab & vbTab & " NRO_IMOVEL VARCHAR(10), " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & vbTab & vbTab & " DSC_COMPLEMENTO VARCHAR(50),     " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & vbTab & vbTab & " NRO_CEP VARCHAR(10), " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & vbTab & vbTab & " DSC_BAIRRO VARCHAR(50), " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & vbTab & vbTab & " NRO_DDD VARCHAR(3), " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & vbTab & vbTab & " NRO_TELEFONE VARCHAR(20), " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & vbTab & vbTab & " DSC_MUNICIPIO VARCHAR(50), " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & vbTab & vbTab & " UF VARCHAR(2), " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & vbTab & vbTab & " DSC_REFERENCIA VARCHAR(200), " & vbNewLine &
                                  "                NRO_CELULAR VARCHAR(20), " & vbNewLine &
                                  "                COD_MEIO_PAGTO DECIMAL(2,0), " & vbNewLine &
                                  "                DSC_BANDEIRA VARCHAR(50), " & vbNewLine &
                                  "                DTA_ENTREGA DATETIME ) " & vbNewLine &
                                  " End " & vbNewLine &
                                  " Else " & vbNewLine &
                                  " BEGIN " & vbNewLine &
                                  " " & vbTab & vbTab & "If Not EXISTS(Select NAME FROM SYS.COLUMNS WHERE NAME = 'COD_LOJA' AND  " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ENTREGAS')) " & vbNewLine &
                                  " " & vbTab & vbTab & "BEGIN " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & "ALTER TABLE TB_ENTREGAS " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & vbTab & "ADD COD_LOJA VARCHAR(10) NOT NULL " & vbNewLine &
                                  " " & vbTab & vbTab & "END " & vbNewLine &
                                  " " & vbTab & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DTA_ORCAMENTO' AND  " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & "OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ENTREGAS')) " & vbNewLine &
                                  " " & vbTab & vbTab & "BEGIN " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & "ALTER TABLE TB_ENTREGAS " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & vbTab & "ADD DTA_ORCAMENTO DATETIME NOT NULL " & vbNewLine &
                                  " " & vbTab & vbTab & "END " & vbNewLine &
                                  " " & vbTab & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'NRO_ORCAMENTO' AND  " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ENTREGAS')) " & vbNewLine &
                                  " " & vbTab & vbTab & "BEGIN " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & "ALTER TABLE TB_ENTREGAS " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & vbTab & "ADD NRO_ORCAMENTO VARCHAR(15) NOT NULL " & vbNewLine &
                                  " " & vbTab & vbTab & "END " & vbNewLine &
                                  " " & vbTab & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DSC_VEICULO' AND  " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & "OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ENTREGAS')) " & vbNewLine &
                                  " " & vbTab & vbTab & "BEGIN " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & "ALTER TABLE TB_ENTREGAS " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & vbTab & "ADD DSC_VEICULO VARCHAR(100) " & vbNewLine &
                                  " " & vbTab & vbTab & "END " & vbNewLine &
                                  " " & vbTab & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DSC_ENDERECO' AND  " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ENTREGAS')) " & vbNewLine &
                                  " " & vbTab & vbTab & "BEGIN " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & "ALTER TABLE TB_ENTREGAS " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & vbTab & "ADD  DSC_ENDERECO VARCHAR(100) " & vbNewLine &
                                  " " & vbTab & vbTab & "END " & vbNewLine &
                                  " " & vbTab & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'NRO_IMOVEL' AND  " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & "OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ENTREGAS')) " & vbNewLine &
                                  " " & vbTab & vbTab & "BEGIN " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & "ALTER TABLE TB_ENTREGAS " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & vbTab & "ADD NRO_IMOVEL VARCHAR(10) " & vbNewLine &
                                  " " & vbTab & vbTab & "END " & vbNewLine &
                                  " " & vbTab & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DSC_COMPLEMENTO' AND  " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ENTREGAS')) " & vbNewLine &
                                  " " & vbTab & vbTab & "BEGIN " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & "ALTER TABLE TB_ENTREGAS " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & vbTab & "ADD DSC_COMPLEMENTO VARCHAR(50)     " & vbNewLine &
                                  " " & vbTab & vbTab & "END " & vbNewLine &
                                  " " & vbTab & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'NRO_CEP' AND  " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & "OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ENTREGAS')) " & vbNewLine &
                                  " " & vbTab & vbTab & "BEGIN " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & "ALTER TABLE TB_ENTREGAS " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & vbTab & "ADD NRO_CEP VARCHAR(10) " & vbNewLine &
                                  " " & vbTab & vbTab & "END " & vbNewLine &
                                  " " & vbTab & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DSC_BAIRRO' AND  " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ENTREGAS')) " & vbNewLine &
                                  " " & vbTab & vbTab & "BEGIN " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & "ALTER TABLE TB_ENTREGAS " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & vbTab & "ADD DSC_BAIRRO VARCHAR(50) " & vbNewLine &
                                  " " & vbTab & vbTab & "END " & vbNewLine &
                                  " " & vbTab & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'NRO_DDD' AND  " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & "OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ENTREGAS')) " & vbNewLine &
                                  " " & vbTab & vbTab & "BEGIN " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & "ALTER TABLE TB_ENTREGAS " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & vbTab & "ADD NRO_DDD VARCHAR(3) " & vbNewLine &
                                  " " & vbTab & vbTab & "END " & vbNewLine &
                                  " " & vbTab & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'NRO_TELEFONE' AND  " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ENTREGAS')) " & vbNewLine &
                                  " " & vbTab & vbTab & "BEGIN " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & "ALTER TABLE TB_ENTREGAS " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & vbTab & "ADD NRO_TELEFONE VARCHAR(20) " & vbNewLine &
                                  " " & vbTab & vbTab & "END " & vbNewLine &
                                  " " & vbTab & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DSC_MUNICIPIO' AND  " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & "OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ENTREGAS')) " & vbNewLine &
                                  " " & vbTab & vbTab & "BEGIN " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & "ALTER TABLE TB_ENTREGAS " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & vbTab & "ADD DSC_MUNICIPIO VARCHAR(50) " & vbNewLine &
                                  " " & vbTab & vbTab & "END " & vbNewLine &
                                  " " & vbTab & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'UF' AND  " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ENTREGAS')) " & vbNewLine &
                                  " " & vbTab & vbTab & "BEGIN " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & "ALTER TABLE TB_ENTREGAS " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & vbTab & "ADD UF VARCHAR(2) " & vbNewLine &
                                  " " & vbTab & vbTab & "END " & vbNewLine &
                                  " " & vbTab & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DSC_REFERENCIA' AND  " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & "OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ENTREGAS')) " & vbNewLine &
                                  " " & vbTab & vbTab & "BEGIN " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & "ALTER TABLE TB_ENTREGAS " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & vbTab & "ADD DSC_REFERENCIA VARCHAR(200) " & vbNewLine &
                                  " " & vbTab & vbTab & "END " & vbNewLine &
                                  " " & vbTab & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'NRO_CELULAR' AND  " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ENTREGAS')) " & vbNewLine &
                                  " " & vbTab & vbTab & "BEGIN " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & "ALTER TABLE TB_ENTREGAS " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & vbTab & "ADD NRO_CELULAR VARCHAR(20) " & vbNewLine &
                                  " " & vbTab & vbTab & "END " & vbNewLine &
                                  " " & vbTab & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_MEIO_PAGTO' AND  " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ENTREGAS')) " & vbNewLine &
                                  " " & vbTab & vbTab & "BEGIN " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & "ALTER TABLE TB_ENTREGAS " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & vbTab & "ADD COD_MEIO_PAGTO DECIMAL(2,0) " & vbNewLine &
                                  " " & vbTab & vbTab & "END " & vbNewLine &
                                  " " & vbTab & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DSC_BANDEIRA' AND  " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ENTREGAS')) " & vbNewLine &
                                  " " & vbTab & vbTab & "BEGIN " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & "ALTER TABLE TB_ENTREGAS " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & vbTab & "ADD DSC_BANDEIRA VARCHAR(50) " & vbNewLine &
                                  " " & vbTab & vbTab & "END " & vbNewLine &
                                  " " & vbTab & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DTA_ENTREGA' AND  " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & "OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ENTREGAS')) " & vbNewLine &
                                  " " & vbTab & vbTab & "BEGIN " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & "ALTER TABLE TB_ENTREGAS " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & vbTab & "ADD DTA_ENTREGA DATETIME " & vbNewLine &
                                  " " & vbTab & vbTab & "END " & vbNewLine &
                                  " END " & vbNewLine

        ' The key is added in a separate block after the create-or-alter block, so COD_LOJA,
        ' DTA_ORCAMENTO and NRO_ORCAMENTO already exist when it runs. The existence test looks up
        ' the constraint name in sys.objects without filtering by table, so any object named
        ' TB_ENTREGAS_PK in the database causes this step to be skipped. With this composite key,
        ' two rows with the same store and number but different budget dates are distinct, while a
        ' repeat of all three values is rejected. Creating the key fails if existing rows already
        ' hold duplicate or null key values.
        strScript &= " IF NOT EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_ENTREGAS_PK') " & vbNewLine &
                     " BEGIN " & vbNewLine &
                     " " & vbTab & " ALTER TABLE TB_ENTREGAS " & vbNewLine &
                     " " & vbTab & vbTab & "ADD CONSTRAINT TB_ENTREGAS_PK PRIMARY KEY (COD_LOJA, DTA_ORCAMENTO, NRO_ORCAMENTO) " & vbNewLine &
                     " END " & vbNewLine

        ' The result is a single batch with no GO separators, so the caller must send the whole
        ' string as one command text.
        Return strScript

    End Function

    ''' <summary>
    ''' Returns the script for TB_ENTREGAS_REMOTA, built the same way as Entregas: create the table
    ''' if it is absent, otherwise add the missing columns, then add the primary key if its name is
    ''' not found. Like Entregas, it has no exception handling.
    ''' </summary>
    Private Shared Function Entregas_Remota() As String

        ' The column set is the one in Entregas minus DTA_ENTREGA, so this table has 17 columns in
        ' both the CREATE list and the ALTER blocks. COD_MEIO_PAGTO is DECIMAL(2,0), which holds
        ' only whole numbers from -99 to 99. For example, 5 is stored as 5, while 100 is rejected
        ' as an arithmetic overflow. Every column check is scoped by the object_id of
        ' TB_ENTREGAS_REMOTA. Without that scope, a column of the same name in TB_ENTREGAS or any
        ' other table would satisfy the test and the ADD would be skipped.
        Dim strScript As String = " IF NOT EXISTS(SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_ENTREGAS_REMOTA') " & vbNewLine &
                                  " BEGIN " & vbNewLine &
                                  " " & vbTab & vbTab & "CREATE TABLE TB_ENTREGAS_REMOTA( " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & vbTab & vbTab & " COD_LOJA VARCHAR(10) NOT NULL, " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & vbTab & vbTab & " DTA_ORCAMENTO DATETIME NOT NULL, " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & vbTab & vbTab & " NRO_ORCAMENTO VARCHAR(15) NOT NULL, " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & vbTab & vbTab & " DSC_VEICULO VARCHAR(100), " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & vbTab & vbTab & " DSC_ENDERECO VARCHAR(100),  " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & vbTab & vbTab & " NRO_IMOVEL VARCHAR(10), " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & vbTab & vbTab & " DSC_COMPLEMENTO VARCHAR(50),     " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & vbTab & vbTab & " NRO_CEP VARCHAR(10), " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & vbTab & vbTab & " DSC_BAIRRO VARCHAR(50), " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & vbTab & vbTab & " NRO_DDD VARCHAR(3), " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & vbTab & vbTab & " NRO_TELEFONE VARCHAR(20), " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & vbTab & vbTab & " DSC_MUNICIPIO VARCHAR(50), " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & vbTab & vbTab & " UF VARCHAR(2), " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & vbTab & vbTab & " DSC_REFERENCIA VARCHAR(200), " & vbNewLine &
                                  "                NRO_CELULAR VARCHAR(20), " & vbNewLine &
                                  "                COD_MEIO_PAGTO DECIMAL(2,0), " & vbNewLine &
                                  "                DSC_BANDEIRA VARCHAR(50)) " & vbNewLine &
                                  " End " & vbNewLine &
                                  " Else " & vbNewLine &
                                  " BEGIN " & vbNewLine &
                                  " " & vbTab & vbTab & "If Not EXISTS(Select NAME FROM SYS.COLUMNS WHERE NAME = 'COD_LOJA' AND  " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ENTREGAS_REMOTA')) " & vbNewLine &
                                  " " & vbTab & vbTab & "BEGIN " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & "ALTER TABLE TB_ENTREGAS_REMOTA " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & vbTab & "ADD COD_LOJA VARCHAR(10) NOT NULL " & vbNewLine &
                                  " " & vbTab & vbTab & "END " & vbNewLine &
                                  " " & vbTab & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DTA_ORCAMENTO' AND  " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & "OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ENTREGAS_REMOTA')) " & vbNewLine &
                                  " " & vbTab & vbTab & "BEGIN " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & "ALTER TABLE TB_ENTREGAS_REMOTA " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & vbTab & "ADD DTA_ORCAMENTO DATETIME NOT NULL " & vbNewLine &
                                  " " & vbTab & vbTab & "END " & vbNewLine &
                                  " " & vbTab & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'NRO_ORCAMENTO' AND  " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ENTREGAS_REMOTA')) " & vbNewLine &
                                  " " & vbTab & vbTab & "BEGIN " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & "ALTER TABLE TB_ENTREGAS_REMOTA " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & vbTab & "ADD NRO_ORCAMENTO VARCHAR(15) NOT NULL " & vbNewLine &
                                  " " & vbTab & vbTab & "END " & vbNewLine &
                                  " " & vbTab & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DSC_VEICULO' AND  " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & "OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ENTREGAS_REMOTA')) " & vbNewLine &
                                  " " & vbTab & vbTab & "BEGIN " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & "ALTER TABLE TB_ENTREGAS_REMOTA " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & vbTab & "ADD DSC_VEICULO VARCHAR(100) " & vbNewLine &
                                  " " & vbTab & vbTab & "END " & vbNewLine &
                                  " " & vbTab & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DSC_ENDERECO' AND  " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ENTREGAS_REMOTA')) " & vbNewLine &
                                  " " & vbTab & vbTab & "BEGIN " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & "ALTER TABLE TB_ENTREGAS_REMOTA " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & vbTab & "ADD  DSC_ENDERECO VARCHAR(100) " & vbNewLine &
                                  " " & vbTab & vbTab & "END " & vbNewLine &
                                  " " & vbTab & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'NRO_IMOVEL' AND  " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & "OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ENTREGAS_REMOTA')) " & vbNewLine &
                                  " " & vbTab & vbTab & "BEGIN " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & "ALTER TABLE TB_ENTREGAS_REMOTA " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & vbTab & "ADD NRO_IMOVEL VARCHAR(10) " & vbNewLine &
                                  " " & vbTab & vbTab & "END " & vbNewLine &
                                  " " & vbTab & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DSC_COMPLEMENTO' AND  " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ENTREGAS_REMOTA')) " & vbNewLine &
                                  " " & vbTab & vbTab & "BEGIN " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & "ALTER TABLE TB_ENTREGAS_REMOTA " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & vbTab & "ADD DSC_COMPLEMENTO VARCHAR(50)     " & vbNewLine &
                                  " " & vbTab & vbTab & "END " & vbNewLine &
                                  " " & vbTab & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'NRO_CEP' AND  " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & "OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ENTREGAS_REMOTA')) " & vbNewLine &
                                  " " & vbTab & vbTab & "BEGIN " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & "ALTER TABLE TB_ENTREGAS_REMOTA " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & vbTab & "ADD NRO_CEP VARCHAR(10) " & vbNewLine &
                                  " " & vbTab & vbTab & "END " & vbNewLine &
                                  " " & vbTab & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DSC_BAIRRO' AND  " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ENTREGAS_REMOTA')) " & vbNewLine &
                                  " " & vbTab & vbTab & "BEGIN " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & "ALTER TABLE TB_ENTREGAS_REMOTA " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & vbTab & "ADD DSC_BAIRRO VARCHAR(50) " & vbNewLine &
                                  " " & vbTab & vbTab & "END " & vbNewLine &
                                  " " & vbTab & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'NRO_DDD' AND  " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & "OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ENTREGAS_REMOTA')) " & vbNewLine &
                                  " " & vbTab & vbTab & "BEGIN " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & "ALTER TABLE TB_ENTREGAS_REMOTA " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & vbTab & "ADD NRO_DDD VARCHAR(3) " & vbNewLine &
                                  " " & vbTab & vbTab & "END " & vbNewLine &
                                  " " & vbTab & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'NRO_TELEFONE' AND  " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ENTREGAS_REMOTA')) " & vbNewLine &
                                  " " & vbTab & vbTab & "BEGIN " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & "ALTER TABLE TB_ENTREGAS_REMOTA " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & vbTab & "ADD NRO_TELEFONE VARCHAR(20) " & vbNewLine &
                                  " " & vbTab & vbTab & "END " & vbNewLine &
                                  " " & vbTab & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DSC_MUNICIPIO' AND  " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & "OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ENTREGAS_REMOTA')) " & vbNewLine &
                                  " " & vbTab & vbTab & "BEGIN " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & "ALTER TABLE TB_ENTREGAS_REMOTA " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & vbTab & "ADD DSC_MUNICIPIO VARCHAR(50) " & vbNewLine &
                                  " " & vbTab & vbTab & "END " & vbNewLine &
                                  " " & vbTab & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'UF' AND  " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ENTREGAS_REMOTA')) " & vbNewLine &
                                  " " & vbTab & vbTab & "BEGIN " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & "ALTER TABLE TB_ENTREGAS_REMOTA " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & vbTab & "ADD UF VARCHAR(2) " & vbNewLine &
                                  " " & vbTab & vbTab & "END " & vbNewLine &
                                  " " & vbTab & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DSC_REFERENCIA' AND  " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & "OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ENTREGAS_REMOTA')) " & vbNewLine &
                                  " " & vbTab & vbTab & "BEGIN " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & "ALTER TABLE TB_ENTREGAS_REMOTA " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & vbTab & "ADD DSC_REFERENCIA VARCHAR(200) " & vbNewLine &
                                  " " & vbTab & vbTab & "END " & vbNewLine &
                                  " " & vbTab & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'NRO_CELULAR' AND  " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ENTREGAS_REMOTA')) " & vbNewLine &
                                  " " & vbTab & vbTab & "BEGIN " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & "ALTER TABLE TB_ENTREGAS_REMOTA " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & vbTab & "ADD NRO_CELULAR VARCHAR(20) " & vbNewLine &
                                  " " & vbTab & vbTab & "END " & vbNewLine &
                                  " " & vbTab & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_MEIO_PAGTO' AND  " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ENTREGAS_REMOTA')) " & vbNewLine &
                                  " " & vbTab & vbTab & "BEGIN " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & "ALTER TABLE TB_ENTREGAS_REMOTA " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & vbTab & "ADD COD_MEIO_PAGTO DECIMAL(2,0) " & vbNewLine &
                                  " " & vbTab & vbTab & "END " & vbNewLine &
                                  " " & vbTab & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DSC_BANDEIRA' AND  " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ENTREGAS_REMOTA')) " & vbNewLine &
                                  " " & vbTab & vbTab & "BEGIN " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & "ALTER TABLE TB_ENTREGAS_REMOTA " & vbNewLine &
                                  " " & vbTab & vbTab & vbTab & vbTab & "ADD DSC_BANDEIRA VARCHAR(50) " & vbNewLine &
                                  " " & vbTab & vbTab & "END " & vbNewLine &
                                  " END " & vbNewLine

        ' Same three-column composite key as TB_ENTREGAS, but under its own constraint name.
        ' Constraint names must be unique within a schema, so the two tables cannot share a name.
        ' The check matches TB_ENTREGAS_REMOTA_PK only by name in sys.objects.
        strScript &= " IF NOT EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_ENTREGAS_REMOTA_PK') " & vbNewLine &
                     " BEGIN " & vbNewLine &
                     " " & vbTab & " ALTER TABLE TB_ENTREGAS_REMOTA " & vbNewLine &
                     " " & vbTab & vbTab & "ADD CONSTRAINT TB_ENTREGAS_REMOTA_PK PRIMARY KEY (COD_LOJA, DTA_ORCAMENTO, NRO_ORCAMENTO) " & vbNewLine &
                     " END " & vbNewLine

        ' The returned text holds the whole create-or-alter block followed by the key block, to be
        ' executed together in that order.
        Return strScript

    End Function

    ''' <summary>
    ''' Returns the script for TB_ESTADO_TITULO, a two-column lookup table whose primary key is a
    ''' single-character code. It follows the same create, add-missing-columns, add-key sequence as
    ''' the other functions. Its text is built in two concatenations and wrapped in Try so that a
    ''' failure yields an empty string instead of an exception.
    ''' </summary>
    Private Shared Function Estado_Titulo() As String
        ' Any exception raised while building the string is caught at the end of the function and
        ' turned into String.Empty. A caller that runs the result without checking it therefore
        ' gets nothing executed rather than an error.
        Try
            Dim strScript As String

            ' Holds a tab only to shorten the repeated indentation below; it has no effect on the
            ' SQL.
            Dim strVb As String = vbTab

            ' Both columns are declared NOT NULL. The ELSE branch uses SELECT * in EXISTS, which
            ' tests only for a matching row, so it behaves the same as the SELECT NAME checks in
            ' the other functions. Each check is scoped to the object_id of TB_ESTADO_TITULO.
            ' Whether the name comparisons are case-sensitive depends on the database collation,
            ' not on this code.
            strScript = " IF NOT EXISTS (SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_ESTADO_TITULO')  " & vbNewLine &
                        "BEGIN " & vbNewLine &
                        "CREATE TABLE TB_ESTADO_TITULO (  " & vbNewLine &
                        strVb & strVb & strVb & " COD_ESTADO_TITULO char(1) not null, " & vbNewLine &
                        strVb & strVb & strVb & " DSC_ESTADO_TITULO varchar(20) not null)   " & vbNewLine &
                        " " & vbNewLine &
                        "END " & vbNewLine &
                        "ELSE " & vbNewLine &
                        "BEGIN " & vbNewLine &
                        strVb & strVb & "IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbNewLine &
                        strVb & strVb & strVb & strVb & strVb & "WHERE OBJECT_ID =  " & vbNewLine &
                        strVb & strVb & strVb & strVb & strVb & strVb & " (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ESTADO_TITULO') AND  " & vbNewLine &
                        strVb & strVb & strVb & strVb & strVb & strVb & "  NAME = 'COD_ESTADO_TITULO') " & vbNewLine &
                        "        BEGIN " & vbNewLine &
                        strVb & strVb & strVb & "ALTER TABLE TB_ESTADO_TITULO " & vbNewLine &
                        strVb & strVb & strVb & strVb & "ADD   COD_ESTADO_TITULO char(1) not null " & vbNewLine &
                        " " & vbNewLine &
                        "        END " & vbNewLine &
                        strVb & strVb & "IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbNewLine &
                        strVb & strVb & strVb & strVb & strVb & "WHERE OBJECT_ID =  " & vbNewLine &
                        strVb & strVb & strVb & strVb & strVb & strVb & " (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ESTADO_TITULO') AND  " & vbNewLine &
                        strVb & strVb & strVb & strVb & strVb & strVb & "  NAME = 'DSC_ESTADO_TITULO')  " & vbNewLine &
                        "        BEGIN  " & vbNewLine &
                        strVb & strVb & strVb & "ALTER TABLE TB_ESTADO_TITULO  " & vbNewLine &
                        strVb & strVb & strVb & strVb & "ADD  DSC_ESTADO_TITULO varchar(20) not null  " & vbNewLine &
                        "  " & vbNewLine &
                        "        END  " & vbNewLine &
                        "END  " & vbNewLine

            ' The key step runs after the column step, so COD_ESTADO_TITULO exists when the
            ' constraint is added. Because the key is one CHAR(1) column, the table can hold at
            ' most one row per distinct code character. For example, 'A' and 'B' are two rows, and
            ' a second 'A' is rejected.
            strScript &= " IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_ESTADO_TITULO_PK') " & vbNewLine &
                         " BEGIN " & vbNewLine &
                         "      ALTER TABLE TB_ESTADO_TITULO " & vbNewLine &
                         strVb & "         ADD CONSTRAINT TB_ESTADO_TITULO_PK PRIMARY KEY (COD_ESTADO_TITULO) " & vbNewLine &
                         " END " & vbNewLine

            ' The string is returned only when both concatenations finish. Otherwise control goes
            ' to the Catch block.
            Return strScript

        Catch ex As Exception
            ' The exception object is not used or logged. An empty string is the only failure
            ' signal the caller receives.
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Returns the script for TB_ETIQUETAS, keyed by NRO_ETIQUETA. Unlike the other functions, it
    ''' builds the text in steps with &amp;=: one statement for the CREATE branch, one that opens
    ''' the ELSE, one per column check, one that closes the ELSE, and one for the key. The order of
    ''' these appends is what keeps the IF/ELSE structure valid.
    ''' </summary>
    Private Shared Function Etiqueta() As String
        ' Any exception raised while building the text is caught below and returns String.Empty,
        ' the same convention as Estado_Titulo.
        Try
            ' Starts unassigned and is first set by the CREATE branch; every later statement
            ' appends to it.
            Dim strScript As String

            ' This first fragment ends with END and no ELSE; the ELSE is appended by the next
            ' statement. On a fresh database, FLG_BARRA is created with DEFAULT('N'), so inserts
            ' that leave that column out store 'N'. NRO_ETIQUETA is NOT NULL here, which the
            ' primary key added at the end requires.
            strScript = " IF NOT EXISTS (SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_ETIQUETAS') " & vbNewLine &
                        " BEGIN " & vbNewLine &
                        " " & vbTab & vbTab & "CREATE TABLE TB_ETIQUETAS( " & vbNewLine &
                        " " & vbTab & vbTab & vbTab & vbTab & vbTab & " NRO_ETIQUETA VARCHAR(10) NOT NULL, " & vbNewLine &
                        " " & vbTab & vbTab & vbTab & vbTab & vbTab & " DSC_TAMANHO VARCHAR(50), " & vbNewLine &
                        " " & vbTab & vbTab & vbTab & vbTab & vbTab & " DSC_IMPRESSORA VARCHAR(50), " & vbNewLine &
                        " " & vbTab & vbTab & vbTab & vbTab & vbTab & " DSC_OBSERVACAO VARCHAR(100), " & vbNewLine &
                        " " & vbTab & vbTab & vbTab & vbTab & vbTab & " FLG_ETIQUETA VARCHAR(2), " & vbNewLine &
                        " " & vbTab & vbTab & vbTab & vbTab & vbTab & " QTD_ETIQUETAS INT, " & vbNewLine &
                        "                FLG_BARRA VARCHAR(2) DEFAULT('N'), " & vbNewLine &
                        " " & vbTab & vbTab & vbTab & vbTab & vbTab & " DTA_ULT_ALTERACAO DATETIME) " & vbNewLine &
                        " END " & vbNewLine

            ' ELSE must come straight after the END of the CREATE branch for T-SQL to pair it with
            ' the IF. Anything appended between the two statements would break that pairing. The
            ' BEGIN opened here stays open until the closing END appended near the end of the
            ' function.
            strScript &= " ELSE " & vbNewLine &
                         " BEGIN " & vbNewLine

            ' Each column block follows one pattern: look up the name in sys.columns for
            ' TB_ETIQUETAS's object_id, and add the column only if the lookup finds nothing.
            ' Running the script twice therefore adds each column at most once. New column blocks
            ' must be appended between the ELSE and its closing END, and the same column must also
            ' be added to the CREATE list above.
            strScript &= " " & vbTab & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'NRO_ETIQUETA' AND  " & vbNewLine &
                         " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ETIQUETAS')) " & vbNewLine &
                         " " & vbTab & vbTab & "BEGIN " & vbNewLine &
                         " " & vbTab & vbTab & vbTab & vbTab & "ALTER TABLE TB_ETIQUETAS " & vbNewLine &
                         " " & vbTab & vbTab & vbTab & vbTab & vbTab & "ADD NRO_ETIQUETA VARCHAR(10) NOT NULL " & vbNewLine &
                         " " & vbTab & vbTab & "END " & vbNewLine

            ' Adds DSC_TAMANHO as a nullable VARCHAR(50) when it is missing. Rows that already
            ' exist get NULL in it.
            strScript &= " " & vbTab & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DSC_TAMANHO' AND  " & vbNewLine &
                         " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ETIQUETAS')) " & vbNewLine &
                         " " & vbTab & vbTab & "BEGIN " & vbNewLine &
                         " " & vbTab & vbTab & vbTab & vbTab & "ALTER TABLE TB_ETIQUETAS " & vbNewLine &
                         " " & vbTab & vbTab & vbTab & vbTab & vbTab & "ADD DSC_TAMANHO VARCHAR(50) " & vbNewLine &
                         " " & vbTab & vbTab & "END " & vbNewLine

            ' Adds DSC_IMPRESSORA as a nullable VARCHAR(50), matching its definition in the CREATE
            ' branch.
            strScript &= " " & vbTab & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DSC_IMPRESSORA' AND  " & vbNewLine &
                         " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ETIQUETAS')) " & vbNewLine &
                         " " & vbTab & vbTab & "BEGIN " & vbNewLine &
                         " " & vbTab & vbTab & vbTab & vbTab & "ALTER TABLE TB_ETIQUETAS " & vbNewLine &
                         " " & vbTab & vbTab & vbTab & vbTab & vbTab & "ADD DSC_IMPRESSORA VARCHAR(50) " & vbNewLine &
                         " " & vbTab & vbTab & "END " & vbNewLine

            ' Adds DSC_OBSERVACAO as a nullable VARCHAR(100), the same width as in the CREATE
            ' list.
            strScript &= " " & vbTab & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DSC_OBSERVACAO' AND  " & vbNewLine &
                         " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ETIQUETAS')) " & vbNewLine &
                         " " & vbTab & vbTab & "BEGIN " & vbNewLine &
                         " " & vbTab & vbTab & vbTab & vbTab & "ALTER TABLE TB_ETIQUETAS " & vbNewLine &
                         " " & vbTab & vbTab & vbTab & vbTab & vbTab & "ADD DSC_OBSERVACAO VARCHAR(100) " & vbNewLine &
                         " " & vbTab & vbTab & "END " & vbNewLine


            ' Adds FLG_ETIQUETA as a nullable VARCHAR(2), the same definition as in the CREATE
            ' branch.
            strScript &= " " & vbTab & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'FLG_ETIQUETA' AND  " & vbNewLine &
                         " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ETIQUETAS')) " & vbNewLine &
                         " " & vbTab & vbTab & "BEGIN " & vbNewLine &
                         " " & vbTab & vbTab & vbTab & vbTab & "ALTER TABLE TB_ETIQUETAS " & vbNewLine &
                         " " & vbTab & vbTab & vbTab & vbTab & vbTab & "ADD FLG_ETIQUETA VARCHAR(2) " & vbNewLine &
                         " " & vbTab & vbTab & "END " & vbNewLine


            ' Adds QTD_ETIQUETAS as a nullable INT, so existing rows hold NULL rather than zero
            ' after the column is added.
            strScript &= " " & vbTab & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'QTD_ETIQUETAS' AND  " & vbNewLine &
                         " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ETIQUETAS')) " & vbNewLine &
                         " " & vbTab & vbTab & "BEGIN " & vbNewLine &
                         " " & vbTab & vbTab & vbTab & vbTab & "ALTER TABLE TB_ETIQUETAS " & vbNewLine &
                         " " & vbTab & vbTab & vbTab & vbTab & vbTab & "ADD QTD_ETIQUETAS INT " & vbNewLine &
                         " " & vbTab & vbTab & "END " & vbNewLine


            ' When this column is added to a table that already has rows, SQL Server puts NULL in
            ' the existing rows, because the column is nullable and no WITH VALUES is given. Only
            ' later inserts that omit the column get 'N'. For example, a row inserted before the
            ' upgrade reads NULL, and one inserted afterwards without FLG_BARRA reads 'N'.
            strScript &= " " & vbTab & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'FLG_BARRA' AND  " & vbNewLine &
                         " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ETIQUETAS')) " & vbNewLine &
                         " " & vbTab & vbTab & "BEGIN " & vbNewLine &
                         " " & vbTab & vbTab & vbTab & vbTab & "ALTER TABLE TB_ETIQUETAS " & vbNewLine &
                         " " & vbTab & vbTab & vbTab & vbTab & vbTab & "ADD FLG_BARRA VARCHAR(2) DEFAULT('N') " & vbNewLine &
                         " " & vbTab & vbTab & "END " & vbNewLine


            ' Adds DTA_ULT_ALTERACAO as a nullable DATETIME. This is the last check inside the
            ' ELSE branch, so a new column block should be appended after it and before the
            ' closing END.
            strScript &= " " & vbTab & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DTA_ULT_ALTERACAO' AND  " & vbNewLine &
                         " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ETIQUETAS')) " & vbNewLine &
                         " " & vbTab & vbTab & "BEGIN " & vbNewLine &
                         " " & vbTab & vbTab & vbTab & vbTab & "ALTER TABLE TB_ETIQUETAS " & vbNewLine &
                         " " & vbTab & vbTab & vbTab & vbTab & vbTab & "ADD DTA_ULT_ALTERACAO DATETIME " & vbNewLine &
                         " " & vbTab & vbTab & "END " & vbNewLine

            ' Closes the BEGIN opened after ELSE. Any code appended after this line runs whether
            ' or not the table already existed.
            strScript &= " END " & vbNewLine


            ' Runs after the table and column blocks so that NRO_ETIQUETA exists before the key is
            ' added. The key means each label number can appear in only one row. Creating it fails
            ' if current rows repeat a number or leave it null. The check looks up only the
            ' constraint name in sys.objects.
            strScript &= " IF NOT EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_ETIQUETAS_PK') " & vbNewLine &
                         " BEGIN " & vbNewLine &
                         " " & vbTab & vbTab & "ALTER TABLE TB_ETIQUETAS " & vbNewLine &
                         " " & vbTab & vbTab & vbTab & "ADD CONSTRAINT TB_ETIQUETAS_PK PRIMARY KEY(NRO_ETIQUETA) " & vbNewLine &
                         " END " & vbNewLine

            ' Returns the script built from all the appended pieces, in the order they were
            ' appended.
            Return strScript

        Catch ex As Exception
            ' The exception is discarded, and the caller receives an empty script, as in
            ' Estado_Titulo.
            Return String.Empty
        End Try
    End Function

End Class
