' Builds one T-SQL batch, returned as a string, that brings the SQL Server table TB_NOTA to a
' fixed column layout and adds its primary key. If the table is missing, the batch creates it with
' every column at once. Otherwise it adds, one by one, only the columns that SYS.COLUMNS does not
' already list. After that IF/ELSE it adds the TB_NOTA_PK constraint when no object of that name
' exists. The text is built by assigning and then appending to the function's return variable, so
' the pieces only form valid T-SQL in the order they are joined.
Imports Auxiliares.Utilitario
Imports System.Security.Cryptography
Imports Auxiliares.EXTENSAO
Imports System.Drawing.Imaging

Partial Public Class Script

    ''' <summary>
    ''' Returns the full schema script for TB_NOTA as one string and does not run it. Each step is
    ''' guarded by an existence test, so the same text can run again on a database that is already
    ''' current and changes nothing. For example, on a second run the table exists, every column
    ''' check finds its column, the key already exists, and no statement runs. The result goes
    ''' through the function's implicit return variable, Nota, which the later statements append to
    ''' with +=.
    ''' </summary>
    Private Shared Function Nota() As String

        ' The Try covers only building the string; no database call is made here. If any step
        ' throws, the Catch below replaces the whole result, so the caller never gets a script
        ' that was only partly built.
        Try
            ' Starts the CREATE branch, which runs only when SYS.TABLES has no row named TB_NOTA.
            ' The five columns later used in TB_NOTA_PK are COD_LOJA, COD_RELACIONA, DTA_HRA_NOTA,
            ' NRO_CNPJ and NRO_NOTA, and all five are declared NOT NULL here, as a primary key
            ' requires. IDE_NOTA is an INT IDENTITY(1,1) column, so SQL Server fills it with 1, 2,
            ' 3 and so on, and inserts must leave it out. This string ends with END and no
            ' semicolon so that the Else at the start of the next piece joins it into one IF/ELSE.
            Nota = "IF NOT EXISTS (SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_NOTA')  " & vbCrLf &
               "BEGIN " & vbCrLf &
               "CREATE TABLE TB_NOTA( " & vbCrLf &
               "			 COD_LOJA varchaR(10) NOT NULL, " & vbCrLf &
               "			 COD_RELACIONA varchar(7) NOT NULL, " & vbCrLf &
               "			 COD_FRETE varchar(3), " & vbCrLf &
               "			 COD_MAQ varchar(3), " & vbCrLf &
               "			 DSC_ADICIONAL text, " & vbCrLf &
               "			 DSC_BAIRRO varchar(30), " & vbCrLf &
               "			 DSC_COMPLEMENTO_TRANS varchar(30), " & vbCrLf &
               "			 DSC_ENDERECO_TRANS varchar(100), " & vbCrLf &
               "			 DSC_FANTASIA_TRANS varchar(100) , " & vbCrLf &
               "			 DSC_INSCRICAO_TRANS varchar(20), " & vbCrLf &
               "			 DSC_MARCA_TRANS varchar(20), " & vbCrLf &
               "			 DSC_MUNICIPIO_TRANS varchar(50), " & vbCrLf &
               "			 DTA_EMISSAO datetime, " & vbCrLf &
               "			 DTA_HRA_NOTA datetime NOT NULL, " & vbCrLf &
               "			 DTA_VENCIMENTO datetime, " & vbCrLf &
               "			 FLAG_SITUACAO VARCHAR(1), " & vbCrLf &
               "			 FLAG_RELACIONA VARCHAR(1), " & vbCrLf &
               "        FLAG_OPERACAO VARCHAR(1), " & vbCrLf &
               "			 IDE_PEDIDO numeric(15, 0) NULL, " & vbCrLf &
               "			 IDE_NOTA INT IDENTITY (1,1), " & vbCrLf &
               "			 KEY_ELETRONICA varchar(100) NULL, " & vbCrLf &
               "			 KEY_VALIDACAO varchar(100) NULL, " & vbCrLf &
               "			 NRO_CEP varchar(8) NULL, " & vbCrLf &
               "			 NRO_CFOP varchar(4) NULL, " & vbCrLf &
               "			 NRO_CNPJ varchar(15) NOT NULL, " & vbCrLf &
               "			 NRO_CNPJ_TRANS varchar(15) NULL, " & vbCrLf &
               "			 NRO_FONE_TRANS varchar(15) NULL, " & vbCrLf &
               "			 NRO_MODELO varchar(2) NULL, " & vbCrLf &
               "			 NRO_NOTA varchar(15) NOT NULL, " & vbCrLf &
               "			 NRO_PERIODO numeric(5, 0) NULL, " & vbCrLf &
               "			 NRO_SERIE varchar(3) NULL, " & vbCrLf &
               "			 NRO_SSERIE varchar(2) NULL, " & vbCrLf &
               "			 NRO_TRANS varchar(15) NULL, " & vbCrLf &
               "			 PLC_VEICULO varchar(8) NULL, " & vbCrLf &
               "			 QTA_PRODUTO decimal(10,0) NULL, " & vbCrLf &
               "			 QTA_ITENS decimal(15,3) NULL, " & vbCrLf &
               "			 QTA_PARCELA numeric(5,0) NULL, " & vbCrLf &
               "			 QTA_TRANS decimal(18,3) NULL, " & vbCrLf &
               "			 QTA_PESO_LIQUIDO decimal(18,3) NULL, " & vbCrLf &
               "			 QTA_PESO_BRUTO decimal(18,3) NULL, " & vbCrLf &
               "			 UF_NOTA varchar(2) NULL, " & vbCrLf &
               "			 UF_TRANS varchar(2) NULL, " & vbCrLf &
               "			 UF_ENDERECO varchar(2) NULL, " & vbCrLf &
               "			 VLR_BASE numeric(13,3) NULL, " & vbCrLf &
               "			 VLR_BASE_RETIDA decimal(13,3) NULL, " & vbCrLf &
               "			 VLR_BRUTO decimal(18,3) NULL, " & vbCrLf &
               "			 VLR_DESCONTO decimal(18,3) NULL, " & vbCrLf &
               "			 VLR_DESPESAS decimal(18,3) NULL, " & vbCrLf &
               "			 VLR_FRETE decimal(13,3) NULL, " & vbCrLf &
               "			 VLR_FRETE_TRANS decimal(13,3) NULL, " & vbCrLf &
               "			 VLR_LIQUIDO decimal(18,3) NULL, " & vbCrLf &
               "			 VLR_ICMS numeric(13,3) NULL, " & vbCrLf &
               "			 VLR_ISENTO numeric(13,3) NULL, " & vbCrLf &
               "			 VLR_NOTA numeric(13,3) NULL, " & vbCrLf &
               "			 VLR_OUTROS numeric(13,3) NULL, " & vbCrLf &
               "			 VLR_PARCELA decimal(18,3) NULL, " & vbCrLf &
               "			 VLR_REPASSE decimal(13,3) NULL, " & vbCrLf &
               "			 VLR_SUBSTITUICAO decimal(13,3) NULL, " & vbCrLf &
               "			 VLR_SEGU decimal(18, 3) NULL,  " & vbCrLf &
               "			 VLR_SUBSTITUIDO DECIMAL(13,3), " & vbCrLf &
               "        COD_USUARIO_SISTEMA VARCHAR(5), " & vbCrLf &
               "        DTA_ULT_ALTERACAO DATETIME, " & vbCrLf &
               "        VLR_DESCONTO_GERAL decimal(18, 3) NULL, " & vbCrLf &
               "        VLR_IPI decimal(18, 3) NULL, " & vbCrLf &
               "        VLR_FCP decimal(18, 4), " & vbCrLf &
               "        NRO_PROTOCOLO varchar(20) NULL, " & vbCrLf &
               "        NRO_PROTOCOLO_COMPROVANTE varchar(20) NULL " & vbCrLf &
               "        )  " & vbCrLf &
               " " & vbCrLf &
               "END " & vbCrLf

            ' The Else branch runs when the table already exists. In it, each IF NOT EXISTS looks
            ' up the table's OBJECT_ID by name and checks SYS.COLUMNS for one column name, adding
            ' that column only if it is missing. The test matches the name only. A column that
            ' already exists with a different type or size is left as it is, so changing a size in
            ' the CREATE text or here does not alter existing databases. COD_RELACIONA is added
            ' with a DEFAULT, which gives rows that already exist a value for the new NOT NULL
            ' column.
            Nota += "Else " & vbCrLf &
                "BEGIN " & vbCrLf &
                " " & vbCrLf &
                "	IF Not EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                "					WHERE OBJECT_ID =  " & vbCrLf &
                "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_NOTA') AND " & vbCrLf &
                "						  NAME = 'COD_LOJA') " & vbCrLf &
                "        BEGIN " & vbCrLf &
                "			ALTER TABLE TB_NOTA " & vbCrLf &
                "				ADD  COD_LOJA varchaR(10) NOT NULL " & vbCrLf &
                " " & vbCrLf &
                "        END " & vbCrLf &
                "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                "					WHERE OBJECT_ID =  " & vbCrLf &
                "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_NOTA') AND " & vbCrLf &
                "						  NAME = 'COD_RELACIONA') " & vbCrLf &
                "        BEGIN " & vbCrLf &
                "			ALTER TABLE TB_NOTA " & vbCrLf &
                "				ADD  COD_RELACIONA varchar(7) NOT NULL DEFAULT ('')" & vbCrLf &
                " " & vbCrLf &
                "        END " & vbCrLf &
                "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                "					WHERE OBJECT_ID =  " & vbCrLf &
                "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_NOTA') AND " & vbCrLf &
                "						  NAME = 'COD_FRETE') " & vbCrLf &
                "        BEGIN " & vbCrLf &
                "			ALTER TABLE TB_NOTA " & vbCrLf &
                "				ADD  COD_FRETE varchar(3) " & vbCrLf &
                " " & vbCrLf &
                "        END " & vbCrLf &
                "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                "					WHERE OBJECT_ID =  " & vbCrLf &
                "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_NOTA') AND " & vbCrLf &
                "						  NAME = 'COD_MAQ') " & vbCrLf &
                "        BEGIN " & vbCrLf &
                "			ALTER TABLE TB_NOTA " & vbCrLf &
                "				ADD  COD_MAQ varchar(3) " & vbCrLf &
                " " & vbCrLf &
                "        END " & vbCrLf &
                "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                "					WHERE OBJECT_ID =  " & vbCrLf &
                "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_NOTA') AND " & vbCrLf &
                "						  NAME = 'DSC_ADICIONAL') " & vbCrLf &
                "        BEGIN " & vbCrLf &
                "			ALTER TABLE TB_NOTA " & vbCrLf &
                "				ADD  DSC_ADICIONAL text " & vbCrLf &
                " " & vbCrLf &
                "        END " & vbCrLf &
                "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                "					WHERE OBJECT_ID =  " & vbCrLf &
                "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_NOTA') AND " & vbCrLf &
                "						  NAME = 'DSC_BAIRRO') " & vbCrLf &
                "        BEGIN " & vbCrLf &
                "			ALTER TABLE TB_NOTA " & vbCrLf &
                "				ADD  DSC_BAIRRO varchar(30) " & vbCrLf &
                " " & vbCrLf &
                "        END " & vbCrLf &
                "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                "					WHERE OBJECT_ID =  " & vbCrLf &
                "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_NOTA') AND  " & vbCrLf &
                "						  NAME = 'DSC_COMPLEMENTO_TRANS') " & vbCrLf &
                "        BEGIN " & vbCrLf &
                "			ALTER TABLE TB_NOTA " & vbCrLf &
                "				ADD  DSC_COMPLEMENTO_TRANS varchar(30) " & vbCrLf &
                " " & vbCrLf &
                "        END " & vbCrLf

            ' Continues the same Else branch. The checks in this piece cover the remaining
            ' transport text columns, the date columns (DTA_EMISSAO, DTA_HRA_NOTA,
            ' DTA_VENCIMENTO), the one-character flags, the identifier and key columns, and the
            ' CNPJ columns. Each block stands alone, so their order among themselves does not
            ' matter. However, the BEGIN/END pair inside each block has to stay balanced, or the
            ' outer Else block will close early. The IDE_NOTA block adds an IDENTITY column only
            ' when none by that name exists; SQL Server allows a single identity column per table.
            Nota += "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                "					WHERE OBJECT_ID =  " & vbCrLf &
                "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_NOTA') AND " & vbCrLf &
                "						  NAME = 'DSC_ENDERECO_TRANS') " & vbCrLf &
                "        BEGIN " & vbCrLf &
                "			ALTER TABLE TB_NOTA " & vbCrLf &
                "				ADD  DSC_ENDERECO_TRANS varchar(100) " & vbCrLf &
                " " & vbCrLf &
                "        END " & vbCrLf &
                "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                "					WHERE OBJECT_ID =  " & vbCrLf &
                "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_NOTA') AND " & vbCrLf &
                "						  NAME = 'DSC_FANTASIA_TRANS') " & vbCrLf &
                "        BEGIN " & vbCrLf &
                "			ALTER TABLE TB_NOTA " & vbCrLf &
                "				ADD  DSC_FANTASIA_TRANS varchar(100) " & vbCrLf &
                " " & vbCrLf &
                "        END " & vbCrLf &
                "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf &
                "					WHERE OBJECT_ID =  " & vbCrLf &
                "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_NOTA') AND  " & vbCrLf &
                "						  NAME = 'DSC_INSCRICAO_TRANS') " & vbCrLf &
                "        BEGIN " & vbCrLf &
                "			ALTER TABLE TB_NOTA " & vbCrLf &
                "				ADD  DSC_INSCRICAO_TRANS varchar(20) " & vbCrLf &
                " " & vbCrLf &
                "        END " & vbCrLf &
                "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                "					WHERE OBJECT_ID =  " & vbCrLf &
                "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_NOTA') AND " & vbCrLf &
                "						  NAME = 'DSC_MARCA_TRANS') " & vbCrLf &
                "        BEGIN " & vbCrLf &
                "			ALTER TABLE TB_NOTA " & vbCrLf &
                "				ADD  DSC_MARCA_TRANS varchar(20) " & vbCrLf &
                " " & vbCrLf &
                "        END " & vbCrLf &
                "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                "					WHERE OBJECT_ID =  " & vbCrLf &
                "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_NOTA') AND " & vbCrLf &
                "						  NAME = 'DSC_MUNICIPIO_TRANS') " & vbCrLf &
                "        BEGIN " & vbCrLf &
                "			ALTER TABLE TB_NOTA " & vbCrLf &
                "				ADD  DSC_MUNICIPIO_TRANS varchar(50) " & vbCrLf &
                " " & vbCrLf &
                "        END " & vbCrLf &
                "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                "					WHERE OBJECT_ID =  " & vbCrLf &
                "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_NOTA') AND " & vbCrLf &
                "						  NAME = 'DTA_EMISSAO') " & vbCrLf &
                "        BEGIN " & vbCrLf &
                "			ALTER TABLE TB_NOTA " & vbCrLf &
                "				ADD  DTA_EMISSAO datetime " & vbCrLf &
                " " & vbCrLf &
                "        END " & vbCrLf &
                "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                "					WHERE OBJECT_ID =  " & vbCrLf &
                "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_NOTA') AND " & vbCrLf &
                "						  NAME = 'DTA_HRA_NOTA') " & vbCrLf &
                "        BEGIN " & vbCrLf &
                "			ALTER TABLE TB_NOTA " & vbCrLf &
                "				ADD  DTA_HRA_NOTA datetime NOT NULL " & vbCrLf &
                " " & vbCrLf &
                "        END " & vbCrLf &
                "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                "					WHERE OBJECT_ID =  " & vbCrLf &
                "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_NOTA') AND " & vbCrLf &
                "						  NAME = 'DTA_VENCIMENTO') " & vbCrLf &
                "        BEGIN " & vbCrLf &
                "			ALTER TABLE TB_NOTA " & vbCrLf &
                "				ADD  DTA_VENCIMENTO datetime " & vbCrLf &
                " " & vbCrLf &
                "        END " & vbCrLf &
                "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf &
                "					WHERE OBJECT_ID =  " & vbCrLf &
                "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_NOTA') AND " & vbCrLf &
                "						  NAME = 'FLAG_SITUACAO') " & vbCrLf &
                "        BEGIN " & vbCrLf &
                "			ALTER TABLE TB_NOTA " & vbCrLf &
                "				ADD  FLAG_SITUACAO VARCHAR(1) " & vbCrLf &
                " " & vbCrLf &
                "        END " & vbCrLf &
                "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf &
                "					WHERE OBJECT_ID =  " & vbCrLf &
                "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_NOTA') AND " & vbCrLf &
                "						  NAME = 'FLAG_RELACIONA') " & vbCrLf &
                "        BEGIN " & vbCrLf &
                "			ALTER TABLE TB_NOTA " & vbCrLf &
                "				ADD  FLAG_RELACIONA VARCHAR(1) " & vbCrLf &
                " " & vbCrLf &
                "        END " & vbCrLf &
                "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf &
                "					WHERE OBJECT_ID =  " & vbCrLf &
                "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_NOTA') AND " & vbCrLf &
                "						  NAME = 'FLAG_OPERACAO') " & vbCrLf &
                "        BEGIN " & vbCrLf &
                "			ALTER TABLE TB_NOTA " & vbCrLf &
                "				ADD  FLAG_OPERACAO VARCHAR(1) " & vbCrLf &
                " " & vbCrLf &
                "        END " & vbCrLf &
                "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                "					WHERE OBJECT_ID =  " & vbCrLf &
                "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_NOTA') AND " & vbCrLf &
                "						  NAME = 'IDE_PEDIDO') " & vbCrLf &
                "        BEGIN " & vbCrLf &
                "			ALTER TABLE TB_NOTA " & vbCrLf &
                "				ADD  IDE_PEDIDO numeric(15, 0) NULL " & vbCrLf &
                " " & vbCrLf &
                "        END " & vbCrLf &
                "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf &
                "					WHERE OBJECT_ID =  " & vbCrLf &
                "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_NOTA') AND " & vbCrLf &
                "						  NAME = 'IDE_NOTA') " & vbCrLf &
                "        BEGIN " & vbCrLf &
                "			ALTER TABLE TB_NOTA " & vbCrLf &
                "				ADD  IDE_NOTA INT IDENTITY (1,1) " & vbCrLf &
                " " & vbCrLf &
                "        END " & vbCrLf &
                "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf &
                "					WHERE OBJECT_ID =  " & vbCrLf &
                "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_NOTA') AND " & vbCrLf &
                "						  NAME = 'KEY_ELETRONICA') " & vbCrLf &
                "        BEGIN " & vbCrLf &
                "			ALTER TABLE TB_NOTA " & vbCrLf &
                "				ADD  KEY_ELETRONICA varchar(100) NULL " & vbCrLf &
                " " & vbCrLf &
                "        END " & vbCrLf &
                "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                "					WHERE OBJECT_ID =  " & vbCrLf &
                "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_NOTA') AND  " & vbCrLf &
                "						  NAME = 'KEY_VALIDACAO') " & vbCrLf &
                "        BEGIN " & vbCrLf &
                "			ALTER TABLE TB_NOTA " & vbCrLf &
                "				ADD  KEY_VALIDACAO varchar(100) NULL " & vbCrLf &
                " " & vbCrLf &
                "        END " & vbCrLf &
                "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                "					WHERE OBJECT_ID =  " & vbCrLf &
                "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_NOTA') AND " & vbCrLf &
                "						  NAME = 'NRO_CEP') " & vbCrLf &
                "        BEGIN " & vbCrLf &
                "			ALTER TABLE TB_NOTA " & vbCrLf &
                "				ADD  NRO_CEP varchar(8) NULL " & vbCrLf &
                " " & vbCrLf &
                "        END " & vbCrLf &
                "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                "					WHERE OBJECT_ID =  " & vbCrLf &
                "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_NOTA') AND " & vbCrLf &
                "						  NAME = 'NRO_CFOP') " & vbCrLf &
                "        BEGIN " & vbCrLf &
                "			ALTER TABLE TB_NOTA " & vbCrLf &
                "				ADD  NRO_CFOP varchar(4) NULL " & vbCrLf &
                " " & vbCrLf &
                "        END " & vbCrLf &
                "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                "					WHERE OBJECT_ID =  " & vbCrLf &
                "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_NOTA') AND " & vbCrLf &
                "						  NAME = 'NRO_CNPJ') " & vbCrLf &
                "        BEGIN " & vbCrLf &
                "			ALTER TABLE TB_NOTA " & vbCrLf &
                "				ADD  NRO_CNPJ varchar(15) NOT NULL " & vbCrLf &
                " " & vbCrLf &
                "        END " & vbCrLf &
                "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf &
                "					WHERE OBJECT_ID =  " & vbCrLf &
                "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_NOTA') AND  " & vbCrLf &
                "						  NAME = 'NRO_CNPJ_TRANS') " & vbCrLf &
                "        BEGIN " & vbCrLf &
                "			ALTER TABLE TB_NOTA " & vbCrLf &
                "				ADD  NRO_CNPJ_TRANS varchar(15) NULL " & vbCrLf &
                " " & vbCrLf &
                "        END " & vbCrLf

            ' Continues the Else branch with the number-style text columns, which include model,
            ' series, sub-series, transport number and vehicle plate. It also holds QTA_PRODUTO.
            ' Each ALTER repeats the type used in the CREATE text, so a database upgraded column
            ' by column ends up with the same definitions as one created fresh. If a maintainer
            ' adds a column, both places must receive the same definition for the two paths to
            ' stay alike.
            Nota += "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                "					WHERE OBJECT_ID =  " & vbCrLf &
                "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_NOTA') AND " & vbCrLf &
                "						  NAME = 'NRO_FONE_TRANS') " & vbCrLf &
                "        BEGIN " & vbCrLf &
                "			ALTER TABLE TB_NOTA " & vbCrLf &
                "				ADD  NRO_FONE_TRANS varchar(15) NULL " & vbCrLf &
                " " & vbCrLf &
                "        END " & vbCrLf &
                "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                "					WHERE OBJECT_ID =  " & vbCrLf &
                "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_NOTA') AND " & vbCrLf &
                "						  NAME = 'NRO_MODELO') " & vbCrLf &
                "        BEGIN " & vbCrLf &
                "			ALTER TABLE TB_NOTA " & vbCrLf &
                "				ADD  NRO_MODELO varchar(2) NULL " & vbCrLf &
                " " & vbCrLf &
                "        END " & vbCrLf &
                "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                "					WHERE OBJECT_ID =  " & vbCrLf &
                "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_NOTA') AND " & vbCrLf &
                "						  NAME = 'NRO_NOTA') " & vbCrLf &
                "        BEGIN " & vbCrLf &
                "			ALTER TABLE TB_NOTA " & vbCrLf &
                "				ADD  NRO_NOTA varchar(15) NOT NULL " & vbCrLf &
                " " & vbCrLf &
                "        END " & vbCrLf &
                "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                "					WHERE OBJECT_ID =  " & vbCrLf &
                "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_NOTA') AND " & vbCrLf &
                "						  NAME = 'NRO_PERIODO') " & vbCrLf &
                "        BEGIN " & vbCrLf &
                "			ALTER TABLE TB_NOTA " & vbCrLf &
                "				ADD  NRO_PERIODO numeric(5, 0) NULL " & vbCrLf &
                " " & vbCrLf &
                "        END " & vbCrLf &
                "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                "					WHERE OBJECT_ID =  " & vbCrLf &
                "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_NOTA') AND " & vbCrLf &
                "						  NAME = 'NRO_SERIE') " & vbCrLf &
                "        BEGIN " & vbCrLf &
                "			ALTER TABLE TB_NOTA " & vbCrLf &
                "				ADD  NRO_SERIE varchar(3) NULL " & vbCrLf &
                " " & vbCrLf &
                "        END " & vbCrLf &
                "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                "					WHERE OBJECT_ID =  " & vbCrLf &
                "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_NOTA') AND " & vbCrLf &
                "						  NAME = 'NRO_SSERIE') " & vbCrLf &
                "        BEGIN " & vbCrLf &
                "			ALTER TABLE TB_NOTA " & vbCrLf &
                "				ADD  NRO_SSERIE varchar(2) NULL " & vbCrLf &
                " " & vbCrLf &
                "        END " & vbCrLf &
                "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                "					WHERE OBJECT_ID =  " & vbCrLf &
                "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_NOTA') AND " & vbCrLf &
                "						  NAME = 'NRO_TRANS') " & vbCrLf &
                "        BEGIN " & vbCrLf &
                "			ALTER TABLE TB_NOTA " & vbCrLf &
                "				ADD  NRO_TRANS varchar(15) NULL " & vbCrLf &
                " " & vbCrLf &
                "        END " & vbCrLf &
                "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                "					WHERE OBJECT_ID =  " & vbCrLf &
                "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_NOTA') AND " & vbCrLf &
                "						  NAME = 'PLC_VEICULO') " & vbCrLf &
                "        BEGIN " & vbCrLf &
                "			ALTER TABLE TB_NOTA " & vbCrLf &
                "				ADD  PLC_VEICULO varchar(8) NULL " & vbCrLf &
                " " & vbCrLf &
                "        END " & vbCrLf &
                "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                "					WHERE OBJECT_ID =  " & vbCrLf &
                "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_NOTA') AND " & vbCrLf &
                "						  NAME = 'QTA_PRODUTO') " & vbCrLf &
                "        BEGIN " & vbCrLf &
                "			ALTER TABLE TB_NOTA " & vbCrLf &
                "				ADD  QTA_PRODUTO decimal(10,0) NULL " & vbCrLf &
                " " & vbCrLf &
                "        END " & vbCrLf

            ' Continues the Else branch with the quantity, weight, state (UF) and the first value
            ' columns. Some blocks close with End in mixed case; T-SQL keywords are not case
            ' sensitive, so these close their blocks just as END does. The decimal(p,s) types
            ' bound each value. For example, decimal(13,3) keeps three digits after the point and
            ' up to ten before it, so 9999999999.999 fits, and a value with eleven whole digits
            ' raises an overflow error on insert.
            Nota += "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                "					WHERE OBJECT_ID =  " & vbCrLf &
                "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_NOTA') AND " & vbCrLf &
                "						  NAME = 'QTA_ITENS') " & vbCrLf &
                "        BEGIN " & vbCrLf &
                "			ALTER TABLE TB_NOTA " & vbCrLf &
                "				ADD  QTA_ITENS decimal(15,3) NULL " & vbCrLf &
                " " & vbCrLf &
                "        END " & vbCrLf &
                "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                "					WHERE OBJECT_ID =  " & vbCrLf &
                "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_NOTA') AND " & vbCrLf &
                "						  NAME = 'QTA_PARCELA') " & vbCrLf &
                "        BEGIN " & vbCrLf &
                "			ALTER TABLE TB_NOTA " & vbCrLf &
                "				ADD  QTA_PARCELA numeric(5,0) NULL " & vbCrLf &
                " " & vbCrLf &
                "        END " & vbCrLf &
                "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                "					WHERE OBJECT_ID =  " & vbCrLf &
                "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_NOTA') AND " & vbCrLf &
                "						  NAME = 'QTA_TRANS') " & vbCrLf &
                "        BEGIN " & vbCrLf &
                "			ALTER TABLE TB_NOTA " & vbCrLf &
                "				ADD  QTA_TRANS decimal(18,3) NULL " & vbCrLf &
                " " & vbCrLf &
                "        End " & vbCrLf &
                "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                "					WHERE OBJECT_ID =  " & vbCrLf &
                "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_NOTA') AND " & vbCrLf &
                "						  NAME = 'QTA_PESO_LIQUIDO') " & vbCrLf &
                "        BEGIN " & vbCrLf &
                "			ALTER TABLE TB_NOTA " & vbCrLf &
                "				ADD  QTA_PESO_LIQUIDO decimal(18,3) NULL " & vbCrLf &
                " " & vbCrLf &
                "        END " & vbCrLf &
                "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                "					WHERE OBJECT_ID =  " & vbCrLf &
                "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_NOTA') AND " & vbCrLf &
                "						  NAME = 'QTA_PESO_BRUTO') " & vbCrLf &
                "        BEGIN " & vbCrLf &
                "			ALTER TABLE TB_NOTA " & vbCrLf &
                "				ADD  QTA_PESO_BRUTO decimal(18,3) NULL " & vbCrLf &
                " " & vbCrLf &
                "        END " & vbCrLf &
                "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                "					WHERE OBJECT_ID =  " & vbCrLf &
                "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_NOTA') AND " & vbCrLf &
                "						  NAME = 'UF_NOTA') " & vbCrLf &
                "        BEGIN " & vbCrLf &
                "			ALTER TABLE TB_NOTA " & vbCrLf &
                "				ADD  UF_NOTA varchar(2) NULL " & vbCrLf &
                " " & vbCrLf &
                "        END " & vbCrLf &
                "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                "					WHERE OBJECT_ID =  " & vbCrLf &
                "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_NOTA') AND " & vbCrLf &
                "						  NAME = 'UF_TRANS') " & vbCrLf &
                "        BEGIN " & vbCrLf &
                "			ALTER TABLE TB_NOTA " & vbCrLf &
                "				ADD  UF_TRANS varchar(2) NULL " & vbCrLf &
                " " & vbCrLf &
                "        END " & vbCrLf &
                "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf &
                "					WHERE OBJECT_ID =  " & vbCrLf &
                "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_NOTA') AND  " & vbCrLf &
                "						  NAME = 'UF_ENDERECO') " & vbCrLf &
                "        BEGIN " & vbCrLf &
                "			ALTER TABLE TB_NOTA " & vbCrLf &
                "				ADD  UF_ENDERECO varchar(2) NULL " & vbCrLf &
                " " & vbCrLf &
                "        END " & vbCrLf &
                "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf &
                "					WHERE OBJECT_ID =  " & vbCrLf &
                "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_NOTA') AND  " & vbCrLf &
                "						  NAME = 'VLR_BASE') " & vbCrLf &
                "        BEGIN " & vbCrLf &
                "			ALTER TABLE TB_NOTA " & vbCrLf &
                "				ADD  VLR_BASE numeric(13,3) NULL " & vbCrLf &
                " " & vbCrLf &
                "        END " & vbCrLf &
                "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf &
                "					WHERE OBJECT_ID =  " & vbCrLf &
                "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_NOTA') AND  " & vbCrLf &
                "						  NAME = 'VLR_BASE_RETIDA') " & vbCrLf &
                "        BEGIN " & vbCrLf &
                "			ALTER TABLE TB_NOTA " & vbCrLf &
                "				ADD  VLR_BASE_RETIDA decimal(13,3) NULL " & vbCrLf &
                " " & vbCrLf &
                "        END " & vbCrLf &
                "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf &
                "					WHERE OBJECT_ID =  " & vbCrLf &
                "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_NOTA') AND  " & vbCrLf &
                "						  NAME = 'VLR_BRUTO') " & vbCrLf &
                "        BEGIN " & vbCrLf &
                "			ALTER TABLE TB_NOTA " & vbCrLf &
                "				ADD  VLR_BRUTO decimal(18,3) NULL " & vbCrLf &
                " " & vbCrLf &
                "        END " & vbCrLf &
                "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf &
                "					WHERE OBJECT_ID =  " & vbCrLf &
                "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_NOTA') AND " & vbCrLf &
                "						  NAME = 'VLR_DESCONTO') " & vbCrLf &
                "        BEGIN " & vbCrLf &
                "			ALTER TABLE TB_NOTA " & vbCrLf &
                "				ADD  VLR_DESCONTO decimal(18,3) NULL " & vbCrLf &
                " " & vbCrLf &
                "        END " & vbCrLf &
                "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf &
                "					WHERE OBJECT_ID =  " & vbCrLf &
                "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_NOTA') AND  " & vbCrLf &
                "						  NAME = 'VLR_DESPESAS') " & vbCrLf &
                "        BEGIN " & vbCrLf &
                "			ALTER TABLE TB_NOTA " & vbCrLf &
                "				ADD  VLR_DESPESAS decimal(18,3) NULL " & vbCrLf &
                " " & vbCrLf &
                "        END " & vbCrLf &
                "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf &
                "					WHERE OBJECT_ID =  " & vbCrLf &
                "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_NOTA') AND " & vbCrLf &
                "						  NAME = 'VLR_FRETE') " & vbCrLf &
                "        BEGIN " & vbCrLf &
                "			ALTER TABLE TB_NOTA " & vbCrLf &
                "				ADD  VLR_FRETE decimal(13,3) NULL " & vbCrLf &
                " " & vbCrLf &
                "        END " & vbCrLf

            ' Holds the last column checks, from VLR_FRETE_TRANS to NRO_PROTOCOLO_COMPROVANTE, and
            ' ends with the END that closes the Else opened in an earlier piece. A new column
            ' check must go before that final END. If it goes after it, the check runs outside the
            ' IF/ELSE on every execution, including right after CREATE TABLE, where it would find
            ' the column already present only if it was also added to the CREATE text. VLR_FCP
            ' keeps four decimal places, while the other value columns keep three.
            Nota += "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf &
                "					WHERE OBJECT_ID =  " & vbCrLf &
                "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_NOTA') AND  " & vbCrLf &
                "						  NAME = 'VLR_FRETE_TRANS') " & vbCrLf &
                "        BEGIN " & vbCrLf &
                "			ALTER TABLE TB_NOTA " & vbCrLf &
                "				ADD  VLR_FRETE_TRANS decimal(13,3) NULL " & vbCrLf &
                " " & vbCrLf &
                "        END " & vbCrLf &
                "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf &
                "					WHERE OBJECT_ID =  " & vbCrLf &
                "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_NOTA') AND  " & vbCrLf &
                "						  NAME = 'VLR_LIQUIDO') " & vbCrLf &
                "        BEGIN " & vbCrLf &
                "			ALTER TABLE TB_NOTA " & vbCrLf &
                "				ADD  VLR_LIQUIDO decimal(18,3) NULL " & vbCrLf &
                " " & vbCrLf &
                "        END " & vbCrLf &
                "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf &
                "					WHERE OBJECT_ID =  " & vbCrLf &
                "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_NOTA') AND " & vbCrLf &
                "						  NAME = 'VLR_ICMS') " & vbCrLf &
                "        BEGIN " & vbCrLf &
                "			ALTER TABLE TB_NOTA " & vbCrLf &
                "				ADD  VLR_ICMS numeric(13,3) NULL " & vbCrLf &
                " " & vbCrLf &
                "        END " & vbCrLf &
                "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf &
                "					WHERE OBJECT_ID =  " & vbCrLf &
                "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_NOTA') AND " & vbCrLf &
                "						  NAME = 'VLR_ISENTO') " & vbCrLf &
                "        BEGIN " & vbCrLf &
                "			ALTER TABLE TB_NOTA " & vbCrLf &
                "				ADD  VLR_ISENTO numeric(13,3) NULL " & vbCrLf &
                " " & vbCrLf &
                "        END " & vbCrLf &
                "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf &
                "					WHERE OBJECT_ID =  " & vbCrLf &
                "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_NOTA') AND  " & vbCrLf &
                "						  NAME = 'VLR_NOTA') " & vbCrLf &
                "        BEGIN " & vbCrLf &
                "			ALTER TABLE TB_NOTA " & vbCrLf &
                "				ADD  VLR_NOTA numeric(13,3) NULL " & vbCrLf &
                " " & vbCrLf &
                "        END " & vbCrLf &
                "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf &
                "					WHERE OBJECT_ID =  " & vbCrLf &
                "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_NOTA') AND " & vbCrLf &
                "						  NAME = 'VLR_OUTROS') " & vbCrLf &
                "        BEGIN " & vbCrLf &
                "			ALTER TABLE TB_NOTA " & vbCrLf &
                "				ADD  VLR_OUTROS numeric(13,3) NULL " & vbCrLf &
                " " & vbCrLf &
                "        END " & vbCrLf &
                "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf &
                "					WHERE OBJECT_ID =  " & vbCrLf &
                "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_NOTA') AND " & vbCrLf &
                "						  NAME = 'VLR_PARCELA') " & vbCrLf &
                "        BEGIN " & vbCrLf &
                "			ALTER TABLE TB_NOTA " & vbCrLf &
                "				ADD  VLR_PARCELA decimal(18,3) NULL " & vbCrLf &
                " " & vbCrLf &
                "        END " & vbCrLf &
                "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf &
                "					WHERE OBJECT_ID =  " & vbCrLf &
                "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_NOTA') AND " & vbCrLf &
                "						  NAME = 'VLR_REPASSE') " & vbCrLf &
                "        BEGIN " & vbCrLf &
                "			ALTER TABLE TB_NOTA " & vbCrLf &
                "				ADD  VLR_REPASSE decimal(13,3) NULL " & vbCrLf &
                " " & vbCrLf &
                "        END " & vbCrLf &
                "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf &
                "					WHERE OBJECT_ID =  " & vbCrLf &
                "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_NOTA') AND " & vbCrLf &
                "						  NAME = 'VLR_SUBSTITUICAO') " & vbCrLf &
                "        BEGIN " & vbCrLf &
                "			ALTER TABLE TB_NOTA " & vbCrLf &
                "				ADD  VLR_SUBSTITUICAO decimal(13,3) NULL " & vbCrLf &
                " " & vbCrLf &
                "        END " & vbCrLf &
                "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf &
                "					WHERE OBJECT_ID =  " & vbCrLf &
                "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_NOTA') AND " & vbCrLf &
                "						  NAME = 'VLR_SEGU') " & vbCrLf &
                "        BEGIN " & vbCrLf &
                "			ALTER TABLE TB_NOTA " & vbCrLf &
                "				ADD  VLR_SEGU decimal(18, 3) NULL " & vbCrLf &
                " " & vbCrLf &
                "        END " & vbCrLf &
                "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf &
                "					WHERE OBJECT_ID =  " & vbCrLf &
                "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_NOTA') AND " & vbCrLf &
                "						  NAME = 'VLR_SUBSTITUIDO') " & vbCrLf &
                "        BEGIN " & vbCrLf &
                "			ALTER TABLE TB_NOTA " & vbCrLf &
                "				ADD  VLR_SUBSTITUIDO DECIMAL(13,3) " & vbCrLf &
                " " & vbCrLf &
                "        END " & vbCrLf &
                "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf &
                "					WHERE OBJECT_ID =  " & vbCrLf &
                "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_NOTA') AND " & vbCrLf &
                "						  NAME = 'COD_USUARIO_SISTEMA') " & vbCrLf &
                "        BEGIN " & vbCrLf &
                "			ALTER TABLE TB_NOTA " & vbCrLf &
                "				ADD  COD_USUARIO_SISTEMA VARCHAR(5) " & vbCrLf &
                " " & vbCrLf &
                "        END " & vbCrLf &
                "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf &
                "					WHERE OBJECT_ID =  " & vbCrLf &
                "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_NOTA') AND " & vbCrLf &
                "						  NAME = 'DTA_ULT_ALTERACAO') " & vbCrLf &
                "        BEGIN " & vbCrLf &
                "			ALTER TABLE TB_NOTA " & vbCrLf &
                "				ADD  DTA_ULT_ALTERACAO DATETIME " & vbCrLf &
                " " & vbCrLf &
                "        End " & vbCrLf &
                "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf &
                "					WHERE OBJECT_ID =  " & vbCrLf &
                "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_NOTA') AND " & vbCrLf &
                "						  NAME = 'VLR_DESCONTO_GERAL') " & vbCrLf &
                "        BEGIN " & vbCrLf &
                "			ALTER TABLE TB_NOTA " & vbCrLf &
                "				ADD  VLR_DESCONTO_GERAL decimal(18,3) NULL " & vbCrLf &
                " " & vbCrLf &
                "        END " & vbCrLf &
                "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf &
                "					WHERE OBJECT_ID =  " & vbCrLf &
                "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_NOTA') AND " & vbCrLf &
                "						  NAME = 'VLR_IPI') " & vbCrLf &
                "        BEGIN " & vbCrLf &
                "			ALTER TABLE TB_NOTA " & vbCrLf &
                "				ADD  VLR_IPI decimal(18,3) NULL " & vbCrLf &
                " " & vbCrLf &
                "        END " & vbCrLf &
                "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf &
                "					WHERE OBJECT_ID =  " & vbCrLf &
                "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_NOTA') AND " & vbCrLf &
                "						  NAME = 'VLR_FCP') " & vbCrLf &
                "        BEGIN " & vbCrLf &
                "			ALTER TABLE TB_NOTA " & vbCrLf &
                "				ADD  VLR_FCP decimal(18,4) NULL " & vbCrLf &
                "        END " & vbCrLf &
                "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf &
                "        WHERE OBJECT_ID =  " & vbCrLf &
                "           (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_NOTA') AND " & vbCrLf &
                "           NAME = 'NRO_PROTOCOLO') " & vbCrLf &
                "  BEGIN " & vbCrLf &
                "        ALTER TABLE TB_NOTA " & vbCrLf &
                "           ADD NRO_PROTOCOLO varchar(20) NULL " & vbCrLf &
                "  END " & vbCrLf &
                "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf &
                "        WHERE OBJECT_ID =  " & vbCrLf &
                "           (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_NOTA') AND " & vbCrLf &
                "           NAME = 'NRO_PROTOCOLO_COMPROVANTE') " & vbCrLf &
                "  BEGIN " & vbCrLf &
                "        ALTER TABLE TB_NOTA " & vbCrLf &
                "           ADD NRO_PROTOCOLO_COMPROVANTE varchar(20) NULL " & vbCrLf &
                "  END " & vbCrLf &
                "END " & vbCrLf

            ' Placed after the whole IF/ELSE so it runs for both a freshly created table and an
            ' upgraded one. It tests SYS.OBJECTS by name alone, so any object already called
            ' TB_NOTA_PK, on any table, makes it skip. The key is the combination of NRO_NOTA,
            ' DTA_HRA_NOTA, NRO_CNPJ, COD_LOJA and COD_RELACIONA. On an existing table, the ALTER
            ' raises an error if any of those columns allows NULL or holds NULL, or if two rows
            ' repeat the same combination.
            Nota += " IF NOT EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_NOTA_PK') " & vbCrLf &
                 " BEGIN" & vbCrLf &
                 "     ALTER TABLE TB_NOTA " & vbCrLf &
                 "		      ADD CONSTRAINT TB_NOTA_PK PRIMARY KEY (NRO_NOTA,DTA_HRA_NOTA,NRO_CNPJ,COD_LOJA, COD_RELACIONA) " & vbCrLf &
                 " END " & vbCrLf

        Catch ex As Exception
            ' On any exception while building the text, the method returns an empty string instead
            ' of throwing. A caller cannot tell this apart from a script that has nothing to do
            ' unless it checks for the empty result.
            Nota = String.Empty
        End Try

    End Function


End Class
