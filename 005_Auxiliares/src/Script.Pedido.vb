' Builds the T-SQL that brings the TB_PEDIDO table on SQL Server up to its expected shape, and
' returns it as text for a caller to run rather than running it here. When sys.tables lists no
' TB_PEDIDO, the script creates the table with every column. Otherwise it goes through the same
' columns in the same order and adds each one that sys.columns does not show for that table. On
' both paths it then adds the TB_PEDIDO_PK primary key unless an object with that name already
' exists, so running the returned text a second time changes nothing. The Shared function keeps no
' state between calls, and because it is Private only code inside Script, including its other
' partial parts, can call it.
Partial Public Class Script

    ''' <summary>
    ''' Returns the complete script as a single batch, or String.Empty if building it raised an
    ''' exception, so an empty result means there is no script to run.
    ''' </summary>
    Private Shared Function Pedido() As String
        ' Collects the script across several += chunks. The IF/ELSE and BEGIN/END pairs only
        ' balance once every chunk up to the one that ends the ELSE block has been appended, so no
        ' single chunk is a valid script on its own.
        Dim SQL As String

        ' The Try covers only string concatenation. If anything here throws, the Catch overwrites
        ' SQL, so any partly built text is never returned.
        Try

            ' Create branch, taken only when no table named TB_PEDIDO exists. IDE_PEDIDO starts at
            ' 1 and rises by 1 per row. COD_LOJA and COD_RELACIONA are NOT NULL with no default,
            ' which works here because a new table has no rows to fill. The DECIMAL(6,2) columns
            ' hold at most 9999.99 and the DECIMAL(11,3) columns at most 99999999.999. A column
            ' added to this list reaches only new databases. Existing tables get it only through a
            ' matching IF NOT EXISTS block in the ELSE branch.
            SQL = "IF NOT EXISTS (SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_PEDIDO')  " & vbCrLf &
                  "BEGIN " & vbCrLf &
                  "CREATE TABLE TB_PEDIDO( " & vbCrLf &
                  "			 IDE_PEDIDO INT IDENTITY(1,1) NOT NULL," & vbCrLf &
                  "			 COD_LOJA VARCHAR(10) NOT NULL," & vbCrLf &
                  "			 COD_RELACIONA VARCHAR(7) NOT NULL," & vbCrLf &
                  "			 COD_USER VARCHAR(5), " & vbCrLf &
                  "			 DTA_EMISSAO DATETIME," & vbCrLf &
                  "			 DSC_CABECARIO VARCHAR(30), " & vbCrLf &
                  "			 DTA_ENTREGA DATETIME, " & vbCrLf &
                  "			 FLAG_TAB VARCHAR(3), " & vbCrLf &
                  "			 STATUS_PEDIDO CHAR(1), " & vbCrLf &
                  "			 PER_DESF DECIMAL (6,2), " & vbCrLf &
                  "			 PER_DES1 DECIMAL (6,2), " & vbCrLf &
                  "			 PER_DES2 DECIMAL (6,2), " & vbCrLf &
                  "			 PER_DES3 DECIMAL (6,2), " & vbCrLf &
                  "			 VLR_FRETE DECIMAL (11,3), " & vbCrLf &
                  "			 VLR_RETIDO DECIMAL(11,3), " & vbCrLf &
                  "			 VLR_OUTROS DECIMAL (11,3), " & vbCrLf &
                  "			 VLR_SUBSTITUICAO DECIMAL(11,3), " & vbCrLf &
                  "			 VLR_BRUTO DECIMAL (11,3), " & vbCrLf &
                  "			 VLR_LIQUIDO DECIMAL (11,3), " & vbCrLf &
                  "			 VLR_IPI DECIMAL (11,3), " & vbCrLf &
                  "			 VLR_REPASSE DECIMAL (11,3), " & vbCrLf &
                  "			 VLR_DESF DECIMAL (11,3), " & vbCrLf &
                  "			 VLR_DES1 DECIMAL (11,3), " & vbCrLf &
                  "			 VLR_DES2 DECIMAL (11,3), " & vbCrLf &
                  "			 VLR_DES3 DECIMAL (11,3), " & vbCrLf &
                  "			 FLAG_PEDIDO CHAR(1), " & vbCrLf &
                  "			 FLAG_RELACIONA CHAR(1), " & vbCrLf &
                  "			 NRO_PEDIDO VARCHAR(15), " & vbCrLf &
                  "         FLAG_TRANSMITIDO VARCHAR(2), " & vbCrLf &
                  "         DTA_PRAZO_ENTREGA DATETIME) " & vbCrLf &
                  " " & vbCrLf &
                  "END " & vbCrLf
            ' ELSE branch, taken when TB_PEDIDO already exists. Each block looks up the table's
            ' object_id in sys.tables by name and checks sys.columns for the column, so its ALTER
            ' runs only when that column is absent. COD_LOJA and COD_RELACIONA carry DEFAULT('')
            ' here, unlike in the CREATE list, because SQL Server rejects adding a NOT NULL column
            ' without a default to a table that already holds rows. The default fills those rows
            ' with an empty string. Adding IDE_PEDIDO as IDENTITY numbers the existing rows
            ' automatically.
            SQL += "ELSE " & vbCrLf &
                   "BEGIN " & vbCrLf &
                   " " & vbCrLf &
                   "	IF Not EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf &
                   "					WHERE OBJECT_ID =   " & vbCrLf &
                   "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PEDIDO') AND " & vbCrLf &
                   "						  NAME = 'IDE_PEDIDO') " & vbCrLf &
                   "		BEGIN   " & vbCrLf &
                   "			ALTER TABLE  TB_PEDIDO " & vbCrLf &
                   "				ADD  IDE_PEDIDO INT IDENTITY(1,1) NOT NULL " & vbCrLf &
                   " " & vbCrLf &
                   "		END   " & vbCrLf &
                   "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf &
                   "					WHERE OBJECT_ID =   " & vbCrLf &
                   "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PEDIDO') AND " & vbCrLf &
                   "						  NAME = 'COD_LOJA') " & vbCrLf &
                   "		BEGIN   " & vbCrLf &
                   "			ALTER TABLE  TB_PEDIDO " & vbCrLf &
                   "				ADD  COD_LOJA VARCHAR(10) NOT NULL DEFAULT('') " & vbCrLf &
                   " " & vbCrLf &
                   "		END   " & vbCrLf &
                   "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf &
                   "					WHERE OBJECT_ID =   " & vbCrLf &
                   "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PEDIDO') AND " & vbCrLf &
                   "						  NAME = 'COD_RELACIONA') " & vbCrLf &
                   "		BEGIN   " & vbCrLf &
                   "			ALTER TABLE  TB_PEDIDO " & vbCrLf &
                   "				ADD  COD_RELACIONA VARCHAR(7) NOT NULL DEFAULT('')" & vbCrLf &
                   " " & vbCrLf &
                   "		END   " & vbCrLf &
                   "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf &
                   "					WHERE OBJECT_ID =   " & vbCrLf &
                   "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PEDIDO') AND " & vbCrLf &
                   "						  NAME = 'COD_USER') " & vbCrLf &
                   "		BEGIN   " & vbCrLf &
                   "			ALTER TABLE  TB_PEDIDO " & vbCrLf &
                   "				ADD  COD_USER VARCHAR(5) " & vbCrLf &
                   " " & vbCrLf &
                   "		END   " & vbCrLf
            ' The columns in this chunk are nullable and have no default, so rows that existed
            ' before the ALTER hold NULL in them. For example, an older row gets a NULL
            ' DTA_EMISSAO and a NULL STATUS_PEDIDO. Each type and length matches its CREATE
            ' declaration exactly, so a table built by either branch ends with the same column
            ' definitions. Changing a type in only one place would give new and upgraded databases
            ' different shapes.
            SQL += "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf &
                   "					WHERE OBJECT_ID =   " & vbCrLf &
                   "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PEDIDO') AND " & vbCrLf &
                   "						  NAME = 'DTA_EMISSAO') " & vbCrLf &
                   "		BEGIN   " & vbCrLf &
                   "			ALTER TABLE  TB_PEDIDO " & vbCrLf &
                   "				ADD  DTA_EMISSAO DATETIME " & vbCrLf &
                   " " & vbCrLf &
                   "		END   " & vbCrLf &
                   "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf &
                   "					WHERE OBJECT_ID =   " & vbCrLf &
                   "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PEDIDO') AND " & vbCrLf &
                   "						  NAME = 'DSC_CABECARIO') " & vbCrLf &
                   "		BEGIN   " & vbCrLf &
                   "			ALTER TABLE  TB_PEDIDO " & vbCrLf &
                   "				ADD  DSC_CABECARIO VARCHAR(30) " & vbCrLf &
                   " " & vbCrLf &
                   "		END   " & vbCrLf &
                   "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf &
                   "					WHERE OBJECT_ID =   " & vbCrLf &
                   "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PEDIDO') AND " & vbCrLf &
                   "						  NAME = 'DTA_ENTREGA') " & vbCrLf &
                   "		BEGIN   " & vbCrLf &
                   "			ALTER TABLE  TB_PEDIDO " & vbCrLf &
                   "				ADD  DTA_ENTREGA DATETIME " & vbCrLf &
                   " " & vbCrLf &
                   "		END   " & vbCrLf &
                   "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf &
                   "					WHERE OBJECT_ID =   " & vbCrLf &
                   "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PEDIDO') AND " & vbCrLf &
                   "						  NAME = 'FLAG_TAB') " & vbCrLf &
                   "		BEGIN   " & vbCrLf &
                   "			ALTER TABLE  TB_PEDIDO " & vbCrLf &
                   "				ADD  FLAG_TAB VARCHAR(3) " & vbCrLf &
                   " " & vbCrLf &
                   "		END   " & vbCrLf &
                   "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf &
                   "					WHERE OBJECT_ID =   " & vbCrLf &
                   "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PEDIDO') AND " & vbCrLf &
                   "						  NAME = 'STATUS_PEDIDO') " & vbCrLf &
                   "		BEGIN   " & vbCrLf &
                   "			ALTER TABLE  TB_PEDIDO " & vbCrLf &
                   "				ADD  STATUS_PEDIDO CHAR(1) " & vbCrLf &
                   " " & vbCrLf &
                   "		END   " & vbCrLf
            ' The PER_ columns are DECIMAL(6,2): four digits before the point and two after. A
            ' value of 12.5 is stored as 12.50, and 10000 or more overflows and fails the
            ' statement that writes it. The VLR_FRETE block contains an extra blank line, which is
            ' only whitespace and has no effect on the batch.
            SQL += "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf &
                   "					WHERE OBJECT_ID =   " & vbCrLf &
                   "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PEDIDO') AND " & vbCrLf &
                   "						  NAME = 'PER_DESF') " & vbCrLf &
                   "		BEGIN   " & vbCrLf &
                   "			ALTER TABLE  TB_PEDIDO " & vbCrLf &
                   "				ADD  PER_DESF DECIMAL (6,2) " & vbCrLf &
                   " " & vbCrLf &
                   "		END   " & vbCrLf &
                   "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf &
                   "					WHERE OBJECT_ID =   " & vbCrLf &
                   "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PEDIDO') AND " & vbCrLf &
                   "						  NAME = 'PER_DES1') " & vbCrLf &
                   "		BEGIN   " & vbCrLf &
                   "			ALTER TABLE  TB_PEDIDO " & vbCrLf &
                   "				ADD  PER_DES1 DECIMAL (6,2) " & vbCrLf &
                   " " & vbCrLf &
                   "		END   " & vbCrLf &
                   "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf &
                   "					WHERE OBJECT_ID =   " & vbCrLf &
                   "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PEDIDO') AND " & vbCrLf &
                   "						  NAME = 'PER_DES2') " & vbCrLf &
                   "		BEGIN   " & vbCrLf &
                   "			ALTER TABLE  TB_PEDIDO " & vbCrLf &
                   "				ADD  PER_DES2 DECIMAL (6,2) " & vbCrLf &
                   " " & vbCrLf &
                   "		END   " & vbCrLf &
                   "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf &
                   "					WHERE OBJECT_ID =   " & vbCrLf &
                   "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PEDIDO') AND " & vbCrLf &
                   "						  NAME = 'PER_DES3') " & vbCrLf &
                   "		BEGIN   " & vbCrLf &
                   "			ALTER TABLE  TB_PEDIDO " & vbCrLf &
                   "				ADD  PER_DES3 DECIMAL (6,2) " & vbCrLf &
                   " " & vbCrLf &
                   "		END   " & vbCrLf &
                   "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf &
                   "					WHERE OBJECT_ID =   " & vbCrLf &
                   "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PEDIDO') AND " & vbCrLf &
                   "						  NAME = 'VLR_FRETE') " & vbCrLf &
                   "		BEGIN   " & vbCrLf &
                   "			ALTER TABLE  TB_PEDIDO " & vbCrLf &
                   "				ADD  VLR_FRETE DECIMAL (11,3) " & vbCrLf &
                   " " & vbCrLf &
                   " " & vbCrLf &
                   "		END   " & vbCrLf &
                   "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf &
                   "					WHERE OBJECT_ID =   " & vbCrLf &
                   "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PEDIDO') AND " & vbCrLf &
                   "						  NAME = 'VLR_RETIDO') " & vbCrLf &
                   "		BEGIN   " & vbCrLf &
                   "			ALTER TABLE  TB_PEDIDO " & vbCrLf &
                   "				ADD  VLR_RETIDO DECIMAL(11,3) " & vbCrLf &
                   " " & vbCrLf &
                   "		END   " & vbCrLf
            ' DECIMAL(11,3) gives eight digits before the point and three after, so the largest
            ' value is 99999999.999. A value with more decimals is rounded on storage; for
            ' example, 10.12345 becomes 10.123. All of these columns are added as nullable, so
            ' existing rows start with NULL rather than zero.
            SQL += "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf &
                   "					WHERE OBJECT_ID =   " & vbCrLf &
                   "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PEDIDO') AND " & vbCrLf &
                   "						  NAME = 'VLR_OUTROS') " & vbCrLf &
                   "		BEGIN   " & vbCrLf &
                   "			ALTER TABLE  TB_PEDIDO " & vbCrLf &
                   "				ADD  VLR_OUTROS DECIMAL (11,3) " & vbCrLf &
                   " " & vbCrLf &
                   "		END   " & vbCrLf &
                   "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf &
                   "					WHERE OBJECT_ID =   " & vbCrLf &
                   "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PEDIDO') AND " & vbCrLf &
                   "						  NAME = 'VLR_SUBSTITUICAO') " & vbCrLf &
                   "		BEGIN   " & vbCrLf &
                   "			ALTER TABLE  TB_PEDIDO " & vbCrLf &
                   "				ADD  VLR_SUBSTITUICAO DECIMAL(11,3) " & vbCrLf &
                   " " & vbCrLf &
                   "		END   " & vbCrLf &
                   "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf &
                   "					WHERE OBJECT_ID =   " & vbCrLf &
                   "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PEDIDO') AND " & vbCrLf &
                   "						  NAME = 'VLR_BRUTO') " & vbCrLf &
                   "		BEGIN   " & vbCrLf &
                   "			ALTER TABLE  TB_PEDIDO " & vbCrLf &
                   "				ADD  VLR_BRUTO DECIMAL (11,3) " & vbCrLf &
                   " " & vbCrLf &
                   "		END   " & vbCrLf &
                   "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf &
                   "					WHERE OBJECT_ID =   " & vbCrLf &
                   "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PEDIDO') AND " & vbCrLf &
                   "						  NAME = 'VLR_LIQUIDO') " & vbCrLf &
                   "		BEGIN   " & vbCrLf &
                   "			ALTER TABLE  TB_PEDIDO " & vbCrLf &
                   "				ADD  VLR_LIQUIDO DECIMAL (11,3) " & vbCrLf &
                   " " & vbCrLf &
                   "		END   " & vbCrLf &
                   "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf &
                   "					WHERE OBJECT_ID =   " & vbCrLf &
                   "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PEDIDO') AND " & vbCrLf &
                   "						  NAME = 'VLR_IPI') " & vbCrLf &
                   "		BEGIN   " & vbCrLf &
                   "			ALTER TABLE  TB_PEDIDO " & vbCrLf &
                   "				ADD  VLR_IPI DECIMAL (11,3) " & vbCrLf &
                   " " & vbCrLf &
                   "		END   " & vbCrLf &
                   "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf &
                   "					WHERE OBJECT_ID =   " & vbCrLf &
                   "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PEDIDO') AND " & vbCrLf &
                   "						  NAME = 'VLR_REPASSE') " & vbCrLf &
                   "		BEGIN   " & vbCrLf &
                   "			ALTER TABLE  TB_PEDIDO " & vbCrLf &
                   "				ADD  VLR_REPASSE DECIMAL (11,3) " & vbCrLf &
                   " " & vbCrLf &
                   "		END   " & vbCrLf &
                   "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf &
                   "					WHERE OBJECT_ID =   " & vbCrLf &
                   "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PEDIDO') AND " & vbCrLf &
                   "						  NAME = 'VLR_DESF') " & vbCrLf &
                   "		BEGIN   " & vbCrLf &
                   "			ALTER TABLE  TB_PEDIDO " & vbCrLf &
                   "				ADD  VLR_DESF DECIMAL (11,3) " & vbCrLf &
                   " " & vbCrLf &
                   "		END   " & vbCrLf &
                   "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf &
                   "					WHERE OBJECT_ID =   " & vbCrLf &
                   "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PEDIDO') AND " & vbCrLf &
                   "						  NAME = 'VLR_DES1') " & vbCrLf &
                   "		BEGIN   " & vbCrLf &
                   "			ALTER TABLE  TB_PEDIDO " & vbCrLf &
                   "				ADD  VLR_DES1 DECIMAL (11,3) " & vbCrLf &
                   " " & vbCrLf &
                   "		END   " & vbCrLf &
                   "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf &
                   "					WHERE OBJECT_ID =   " & vbCrLf &
                   "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PEDIDO') AND " & vbCrLf &
                   "						  NAME = 'VLR_DES2') " & vbCrLf &
                   "		BEGIN   " & vbCrLf &
                   "			ALTER TABLE  TB_PEDIDO " & vbCrLf &
                   "				ADD  VLR_DES2 DECIMAL (11,3) " & vbCrLf &
                   " " & vbCrLf &
                   "		END   " & vbCrLf
            ' Last chunk of the ELSE branch. The END near the close of this string closes the
            ' BEGIN opened after ELSE. A check for a new column must go before that END, and the
            ' column must also go into the CREATE list, or only one of the two paths will have it.
            ' The DTA_PRAZO_ENTREGA check puts its predicates in the other order and selects NAME
            ' instead of *. It still tests the same thing: the column is absent from that table.
            SQL += "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf &
                   "					WHERE OBJECT_ID =   " & vbCrLf &
                   "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PEDIDO') AND " & vbCrLf &
                   "						  NAME = 'VLR_DES3') " & vbCrLf &
                   "		BEGIN   " & vbCrLf &
                   "			ALTER TABLE  TB_PEDIDO " & vbCrLf &
                   "				ADD  VLR_DES3 DECIMAL (11,3) " & vbCrLf &
                   " " & vbCrLf &
                   "		END   " & vbCrLf &
                   "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf &
                   "					WHERE OBJECT_ID =   " & vbCrLf &
                   "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PEDIDO') AND " & vbCrLf &
                   "						  NAME = 'FLAG_PEDIDO') " & vbCrLf &
                   "		BEGIN   " & vbCrLf &
                   "			ALTER TABLE  TB_PEDIDO " & vbCrLf &
                   "				ADD  FLAG_PEDIDO CHAR(1) " & vbCrLf &
                   " " & vbCrLf &
                   "		END   " & vbCrLf &
                   "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf &
                   "					WHERE OBJECT_ID =   " & vbCrLf &
                   "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PEDIDO') AND " & vbCrLf &
                   "						  NAME = 'FLAG_RELACIONA') " & vbCrLf &
                   "		BEGIN   " & vbCrLf &
                   "			ALTER TABLE  TB_PEDIDO " & vbCrLf &
                   "				ADD  FLAG_RELACIONA CHAR(1) " & vbCrLf &
                   " " & vbCrLf &
                   "		END   " & vbCrLf &
                   "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf &
                   "					WHERE OBJECT_ID =   " & vbCrLf &
                   "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PEDIDO') AND " & vbCrLf &
                   "						  NAME = 'NRO_PEDIDO') " & vbCrLf &
                   "		BEGIN   " & vbCrLf &
                   "			ALTER TABLE  TB_PEDIDO " & vbCrLf &
                   "				ADD  NRO_PEDIDO VARCHAR(15) " & vbCrLf &
                   " " & vbCrLf &
                   "		END   " & vbCrLf &
                   "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf &
                   "					WHERE OBJECT_ID =   " & vbCrLf &
                   "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PEDIDO') AND " & vbCrLf &
                   "						  NAME = 'FLAG_TRANSMITIDO') " & vbCrLf &
                   "		BEGIN   " & vbCrLf &
                   "			ALTER TABLE  TB_PEDIDO " & vbCrLf &
                   "				ADD  FLAG_TRANSMITIDO VARCHAR(2) " & vbCrLf &
                   " " & vbCrLf &
                   "		END   " & vbCrLf &
                   " " & vbCrLf &
                   " IF NOT EXISTS (SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DTA_PRAZO_ENTREGA' AND " & vbCrLf &
                   "                OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PEDIDO')) " & vbCrLf &
                   " BEGIN " & vbCrLf &
                   "		ALTER TABLE TB_PEDIDO " & vbCrLf &
                   "			ADD DTA_PRAZO_ENTREGA DATETIME " & vbCrLf &
                   " END " & vbCrLf &
                   " " & vbCrLf &
                   "END " & vbCrLf
            ' Sits after the outer IF/ELSE END, so it runs whether the table was just created or
            ' only altered. All three key columns are NOT NULL on both paths, which a primary key
            ' requires. The check looks up the name in sys.objects without tying it to TB_PEDIDO,
            ' so any object called TB_PEDIDO_PK anywhere in the database makes this step skip.
            ' Uniqueness applies to the trio (IDE_PEDIDO, COD_LOJA, COD_RELACIONA) taken together.
            SQL += "IF NOT EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_PEDIDO_PK')" & vbCrLf &
                   "BEGIN " & vbCrLf &
                   "    ALTER TABLE TB_PEDIDO  " & vbCrLf &
                   "	      ADD CONSTRAINT TB_PEDIDO_PK PRIMARY KEY (IDE_PEDIDO,COD_LOJA,COD_RELACIONA)  " & vbCrLf &
                   " " & vbCrLf &
                   "END " & vbCrLf

        Catch ex As Exception
            ' Replaces whatever was already appended, so a failure produces an empty string
            ' instead of a truncated script with unbalanced BEGIN/END blocks.
            SQL = String.Empty
        End Try
        ' Returns either the full script or String.Empty from the Catch; the function has no other
        ' outcome apart from exceptions raised outside the Try.
        Return SQL

    End Function

End Class
