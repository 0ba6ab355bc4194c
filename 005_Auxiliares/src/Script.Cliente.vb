' Builds, as one text block, a SQL Server script that brings the customer table TB_CLIENTE to a
' known shape whether or not it exists yet. The script first checks sys.tables: when the table is
' absent it creates it with the full column list, and otherwise it checks sys.columns for each
' column and adds only those that are missing. A last fragment adds the primary key on COD_CLIENTE
' unless an object with the key's name already exists, so running the script again adds nothing.
' The method here only returns the text and does not run it.
Partial Public Class Script

#Region "Clientes"

    ''' <summary>
    ''' Builds the script by assigning three fragments, in order, to the function's own name, which
    ''' in Visual Basic is the value returned: the CREATE branch, the ELSE branch that adds missing
    ''' columns, and the primary-key block. The order matters, because the key block names
    ''' COD_CLIENTE, and that column must already exist through one of the first two branches. For
    ''' example, with no TB_CLIENTE present, the CREATE runs, the ELSE is skipped and the key is
    ''' then added. With the table present and only FLAG_INDIEDEST missing, only that column's
    ''' guarded ALTER runs in the ELSE branch. Being Private Shared, it can be called only from code
    ''' in the Script class, without an instance.
    ''' </summary>
    Private Shared Function Cliente() As String
        ' The Try covers only the building of the text; nothing in the method touches a database,
        ' so failures in the script itself surface later, wherever the returned text is run.
        Try
            ' First fragment: the IF NOT EXISTS test on sys.tables by bare name opens an IF whose
            ' BEGIN…END creates the table. The ELSE appended next pairs with this IF, so the
            ' fragment must end at END, with nothing after it, for the two branches to join into
            ' one statement. Any column added to this list also needs its own guarded ALTER block
            ' in the ELSE branch, and the reverse holds too. Otherwise a freshly created table and
            ' an upgraded one end up with different columns.
            Cliente = " IF NOT EXISTS (SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_CLIENTE')  " & vbCrLf _
                    & " BEGIN " & vbCrLf _
                    & " CREATE TABLE TB_CLIENTE (  " & vbCrLf _
                    & "			 COD_CLIENTE varchar(7) not null, " & vbCrLf _
                    & "			 COD_LOJA varchar(4) null, " & vbCrLf _
                    & "			 RAZAO_SOCIAL varchar(50) not null, " & vbCrLf _
                    & "			 CNPJ_CPF varchar(15) null, " & vbCrLf _
                    & "			 NOME_FANTASIA varchar(50) not null, " & vbCrLf _
                    & "			 NRO_CEP VARCHAR(8) NULL, " & vbCrLf _
                    & "			 NOME_LOGRADOURO varchar(50) null, " & vbCrLf _
                    & "			 NRO_IMOVEL VARCHAR(10), " & vbCrLf _
                    & "			 COMPLEMENTO varchar(15) null, " & vbCrLf _
                    & "			 BAIRRO varchar(25) null, " & vbCrLf _
                    & "			 MUNICIPIO varchar(30) null, " & vbCrLf _
                    & "			 UF varchar(2) null, " & vbCrLf _
                    & "			 PAIS varchar(25) null, " & vbCrLf _
                    & "			 DTA_INCLUSAO datetime not null, " & vbCrLf _
                    & "			 INSC_ESTADUAL varchar(25) null, " & vbCrLf _
                    & "			 COD_TIPO_DOCUMENTO varchar(5) null, " & vbCrLf _
                    & "			 NRO_DOCUMENTO varchar(25) null, " & vbCrLf _
                    & "			 COD_GRUPO varchar(2) null, " & vbCrLf _
                    & "			 COD_SETOR varchar(2) null, " & vbCrLf _
                    & "			 COD_TIPO_CLIENTE decimal(3,0) not null, " & vbCrLf _
                    & "			 COD_CONDICAO_CLIENTE varchar(3) null, " & vbCrLf _
                    & "			 COD_RISCO_CLIENTE varchar(2) null, " & vbCrLf _
                    & "			 STATUS_CLIENTE char(1) not null, " & vbCrLf _
                    & "			 DTA_VENCIMENTO datetime null, " & vbCrLf _
                    & "			 DIAS_CARENCIA decimal(3,0) null, " & vbCrLf _
                    & "			 PERCT_FATURA decimal(5,2) null, " & vbCrLf _
                    & "			 DESCONTO decimal(5,2) null, " & vbCrLf _
                    & "			 COD_TIPO_DESCONTO decimal(3,0) null, " & vbCrLf _
                    & "			 COD_LIMITADOR_DESCONTO char(1) null, " & vbCrLf _
                    & "			 COD_PROMOCAO VARCHAR(7) null, " & vbCrLf _
                    & "			 COD_SOBREPOSICAO_DESCONTO char(1) null, " & vbCrLf _
                    & "			 JUROS_DIA decimal(5,2) null, " & vbCrLf _
                    & "			 ENCARGOS decimal(5,2) null, " & vbCrLf _
                    & "			 FLAG_LIMITE_CREDITO char(1) null, " & vbCrLf _
                    & "			 VLR_LIMITE_CREDITO decimal(12,2) null, " & vbCrLf _
                    & "			 FLAG_VALOR_CORRIGIDO char(1) null, " & vbCrLf _
                    & "			 FLAG_DEBITO_CUPOM char(1) null, " & vbCrLf _
                    & "			 DIAS_BACKUP decimal(3,0) null, " & vbCrLf _
                    & "			 COD_RESPONSAVEL varchar(5) null, " & vbCrLf _
                    & "			 COMISSAO_VENDA decimal(5,2) null, " & vbCrLf _
                    & "			 COMISSAO_ENTREGA decimal(12,2) null, " & vbCrLf _
                    & "			 FLAG_TICKET_SIMPLIFICADO char(1) null, " & vbCrLf _
                    & "			 SENHA varchar(32) not null, " & vbCrLf _
                    & "			 NRO_FONE varchar(15) null, " & vbCrLf _
                    & "			 NRO_FAX varchar(15) null, " & vbCrLf _
                    & "			 NRO_CELULAR varchar(15) null, " & vbCrLf _
                    & "			 NRO_DDD varchar(3) null, " & vbCrLf _
                    & "			 DTA_NASCIMENTO datetime null, " & vbCrLf _
                    & "			 FLAG_FIXA_PROMOCAO char(1) null, " & vbCrLf _
                    & "			 FLAG_MILHAGEM char(1) null, " & vbCrLf _
                    & "			 COD_USER varchar(5) null, " & vbCrLf _
                    & "			 DTA_ALTERACAO datetime null, " & vbCrLf _
                    & "			 FLAG_SEXO char(1) null, " & vbCrLf _
                    & "			 FLAG_GERA_COD_DEPENDENTE char(1) not null, " & vbCrLf _
                    & "			 COD_EXTERNO varchar(20) null, " & vbCrLf _
                    & "        FLG_PBM VARCHAR(2) NULL, " & vbCrLf _
                    & "        DSC_EXTERNO VARCHAR(200), " & vbCrLf _
                    & "        DSC_PARAMETRO VARCHAR(200), " & vbCrLf _
                    & "        COD_FABRICANTE VARCHAR(7), " & vbCrLf _
                    & "        COD_FORNECEDOR VARCHAR(7), " & vbCrLf _
                    & "        COD_PBM VARCHAR(2), " & vbCrLf _
                    & "        COD_SUFRAMA VARCHAR(9), " & vbCrLf _
                    & "        IMG_CLIENTE VARCHAR(MAX),   " & vbCrLf _
                    & "        FLAG_INDIEDEST VARCHAR(2)   " & vbCrLf _
                    & "        )   " & vbCrLf _
                    & " " & vbCrLf _
                    & "END " & vbCrLf

            ' Runs only when TB_CLIENTE already exists. Each block looks up the table's OBJECT_ID
            ' by name in sys.tables and adds the column only when sys.columns has no row with that
            ' column name. This lets an older table gain new columns while existing columns and
            ' their data are left alone. The blocks follow the same column order as the CREATE
            ' list and each is independent, so any subset of missing columns is added in one pass.
            ' Only the column name is compared, so a column that exists with a different type or
            ' length is left unchanged.
            Cliente += " ELSE " & vbCrLf _
                    & " BEGIN " & vbCrLf _
                    & "		IF Not EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf _
                    & "					WHERE OBJECT_ID =  " & vbCrLf _
                    & "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CLIENTE') AND  " & vbCrLf _
                    & "						  NAME = 'COD_CLIENTE') " & vbCrLf _
                    & "        BEGIN " & vbCrLf _
                    & "			ALTER TABLE TB_CLIENTE " & vbCrLf _
                    & "				ADD  COD_CLIENTE varchar(7) not null " & vbCrLf _
                    & " " & vbCrLf _
                    & "        END " & vbCrLf _
                    & "		IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf _
                    & "					WHERE OBJECT_ID =  " & vbCrLf _
                    & "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CLIENTE') AND  " & vbCrLf _
                    & "						  NAME = 'COD_LOJA') " & vbCrLf _
                    & "        BEGIN " & vbCrLf _
                    & "			ALTER TABLE TB_CLIENTE " & vbCrLf _
                    & "				ADD  COD_LOJA varchar(4) null " & vbCrLf _
                    & " " & vbCrLf _
                    & "        END " & vbCrLf _
                    & "		IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf _
                    & "					WHERE OBJECT_ID =  " & vbCrLf _
                    & "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CLIENTE') AND  " & vbCrLf _
                    & "						  NAME = 'RAZAO_SOCIAL') " & vbCrLf _
                    & "        BEGIN " & vbCrLf _
                    & "			ALTER TABLE TB_CLIENTE " & vbCrLf _
                    & "				ADD RAZAO_SOCIAL varchar(50) not null  " & vbCrLf _
                    & " " & vbCrLf _
                    & "        END " & vbCrLf _
                    & "		IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf _
                    & "					WHERE OBJECT_ID =  " & vbCrLf _
                    & "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CLIENTE') AND " & vbCrLf _
                    & "						  NAME = 'CNPJ_CPF') " & vbCrLf _
                    & "        BEGIN " & vbCrLf _
                    & "			ALTER TABLE TB_CLIENTE " & vbCrLf _
                    & "				ADD  CNPJ_CPF varchar(15) null " & vbCrLf _
                    & " " & vbCrLf _
                    & "        END " & vbCrLf _
                    & "		IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf _
                    & "					WHERE OBJECT_ID =  " & vbCrLf _
                    & "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CLIENTE') AND  " & vbCrLf _
                    & "						  NAME = 'NOME_FANTASIA') " & vbCrLf _
                    & "        BEGIN " & vbCrLf _
                    & "			ALTER TABLE TB_CLIENTE " & vbCrLf _
                    & "				ADD  NOME_FANTASIA varchar(50) not null " & vbCrLf _
                    & " " & vbCrLf _
                    & "        END " & vbCrLf _
                    & "		IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf _
                    & "					WHERE OBJECT_ID =  " & vbCrLf _
                    & "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CLIENTE') AND " & vbCrLf _
                    & "						  NAME = 'NRO_CEP') " & vbCrLf _
                    & "        BEGIN " & vbCrLf _
                    & "			ALTER TABLE TB_CLIENTE " & vbCrLf _
                    & "				ADD  NRO_CEP VARCHAR(8) " & vbCrLf _
                    & " " & vbCrLf _
                    & "        END " & vbCrLf _
                    & "		IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf _
                    & "					WHERE OBJECT_ID =  " & vbCrLf _
                    & "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CLIENTE') AND  " & vbCrLf _
                    & "						  NAME = 'NOME_LOGRADOURO') " & vbCrLf _
                    & "        BEGIN " & vbCrLf _
                    & "			ALTER TABLE TB_CLIENTE " & vbCrLf _
                    & "				ADD   NOME_LOGRADOURO varchar(50) null " & vbCrLf _
                    & " " & vbCrLf _
                    & "        END " & vbCrLf _
                    & "		IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf _
                    & "					WHERE OBJECT_ID =  " & vbCrLf _
                    & "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CLIENTE') AND " & vbCrLf _
                    & "						  NAME = 'NRO_IMOVEL') " & vbCrLf _
                    & "        BEGIN " & vbCrLf _
                    & "			ALTER TABLE TB_CLIENTE " & vbCrLf _
                    & "				ADD  NRO_IMOVEL VARCHAR(10) " & vbCrLf _
                    & " " & vbCrLf _
                    & "        END " & vbCrLf _
                    & "		IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf _
                    & "					WHERE OBJECT_ID =  " & vbCrLf _
                    & "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CLIENTE') AND  " & vbCrLf _
                    & "						  NAME = 'COMPLEMENTO') " & vbCrLf _
                    & "        BEGIN " & vbCrLf _
                    & "			ALTER TABLE TB_CLIENTE " & vbCrLf _
                    & "				ADD  COMPLEMENTO varchar(15) null " & vbCrLf _
                    & " " & vbCrLf _
                    & "        END " & vbCrLf _
                    & "		IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf _
                    & "					WHERE OBJECT_ID =  " & vbCrLf _
                    & "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CLIENTE') AND  " & vbCrLf _
                    & "						  NAME = 'BAIRRO') " & vbCrLf _
                    & "        BEGIN " & vbCrLf _
                    & "			ALTER TABLE TB_CLIENTE " & vbCrLf _
                    & "				ADD  BAIRRO varchar(25) null " & vbCrLf _
                    & " " & vbCrLf _
                    & "        END " & vbCrLf _
                    & "		IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf _
                    & "					WHERE OBJECT_ID =  " & vbCrLf _
                    & "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CLIENTE') AND " & vbCrLf _
                    & "						  NAME = 'MUNICIPIO') " & vbCrLf _
                    & "        BEGIN " & vbCrLf _
                    & "			ALTER TABLE TB_CLIENTE " & vbCrLf _
                    & "				ADD MUNICIPIO varchar(30) null " & vbCrLf _
                    & " " & vbCrLf _
                    & "        END " & vbCrLf _
                    & "		IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf _
                    & "					WHERE OBJECT_ID =  " & vbCrLf _
                    & "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CLIENTE') AND  " & vbCrLf _
                    & "						  NAME = 'UF') " & vbCrLf _
                    & "        BEGIN " & vbCrLf _
                    & "			ALTER TABLE TB_CLIENTE " & vbCrLf _
                    & "				ADD  UF varchar(2) null " & vbCrLf _
                    & "        END " & vbCrLf _
                    & "		IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf _
                    & "					WHERE OBJECT_ID =  " & vbCrLf _
                    & "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CLIENTE') AND  " & vbCrLf _
                    & "						  NAME = 'PAIS') " & vbCrLf _
                    & "        BEGIN " & vbCrLf _
                    & "			ALTER TABLE TB_CLIENTE " & vbCrLf _
                    & "				ADD  PAIS varchar(25) null " & vbCrLf _
                    & " " & vbCrLf _
                    & "        END " & vbCrLf _
                    & "		IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf _
                    & "					WHERE OBJECT_ID =  " & vbCrLf _
                    & "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CLIENTE') AND " & vbCrLf _
                    & "						  NAME = 'DTA_INCLUSAO') " & vbCrLf _
                    & "        BEGIN " & vbCrLf _
                    & "			ALTER TABLE TB_CLIENTE " & vbCrLf _
                    & "				ADD  DTA_INCLUSAO datetime not null " & vbCrLf _
                    & " " & vbCrLf _
                    & "        END " & vbCrLf _
                    & "		IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf _
                    & "					WHERE OBJECT_ID =  " & vbCrLf _
                    & "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CLIENTE') AND  " & vbCrLf _
                    & "						  NAME = 'INSC_ESTADUAL') " & vbCrLf _
                    & "        BEGIN " & vbCrLf _
                    & "			ALTER TABLE TB_CLIENTE " & vbCrLf _
                    & "				ADD  INSC_ESTADUAL varchar(25) null " & vbCrLf _
                    & " " & vbCrLf _
                    & "        END " & vbCrLf _
                    & "		IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf _
                    & "					WHERE OBJECT_ID =  " & vbCrLf _
                    & "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CLIENTE') AND  " & vbCrLf _
                    & "						  NAME = 'COD_TIPO_DOCUMENTO') " & vbCrLf _
                    & "        BEGIN " & vbCrLf _
                    & "			ALTER TABLE TB_CLIENTE " & vbCrLf _
                    & "				ADD  COD_TIPO_DOCUMENTO varchar(5) null " & vbCrLf _
                    & " " & vbCrLf _
                    & "        END " & vbCrLf _
                    & "		IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf _
                    & "					WHERE OBJECT_ID =  " & vbCrLf _
                    & "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CLIENTE') AND " & vbCrLf _
                    & "						  NAME = 'NRO_DOCUMENTO') " & vbCrLf _
                    & "        BEGIN " & vbCrLf _
                    & "			ALTER TABLE TB_CLIENTE " & vbCrLf _
                    & "				ADD  NRO_DOCUMENTO varchar(25) null " & vbCrLf _
                    & " " & vbCrLf _
                    & "        END " & vbCrLf _
                    & "		IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf _
                    & "					WHERE OBJECT_ID =  " & vbCrLf _
                    & "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CLIENTE') AND " & vbCrLf _
                    & "						  NAME = 'COD_GRUPO') " & vbCrLf _
                    & "        BEGIN " & vbCrLf _
                    & "			ALTER TABLE TB_CLIENTE " & vbCrLf _
                    & "				ADD  COD_GRUPO varchar(2) null " & vbCrLf _
                    & " " & vbCrLf _
                    & "        END " & vbCrLf _
                    & "		IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf _
                    & "					WHERE OBJECT_ID =  " & vbCrLf _
                    & "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CLIENTE') AND  " & vbCrLf _
                    & "						  NAME = 'COD_SETOR') " & vbCrLf _
                    & "        BEGIN " & vbCrLf _
                    & "			ALTER TABLE TB_CLIENTE " & vbCrLf _
                    & "				ADD  COD_SETOR varchar(2) null " & vbCrLf _
                    & " " & vbCrLf _
                    & "        END " & vbCrLf _
                    & "		IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf _
                    & "					WHERE OBJECT_ID =  " & vbCrLf _
                    & "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CLIENTE') AND " & vbCrLf _
                    & "						  NAME = 'COD_TIPO_CLIENTE') " & vbCrLf _
                    & "        BEGIN " & vbCrLf _
                    & "			ALTER TABLE TB_CLIENTE " & vbCrLf _
                    & "				ADD  COD_TIPO_CLIENTE decimal(3,0) not null " & vbCrLf _
                    & " " & vbCrLf _
                    & "        END " & vbCrLf _
                    & "		IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf _
                    & "					WHERE OBJECT_ID =  " & vbCrLf _
                    & "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CLIENTE') AND " & vbCrLf _
                    & "						  NAME = 'COD_CONDICAO_CLIENTE') " & vbCrLf _
                    & "        BEGIN " & vbCrLf _
                    & "			ALTER TABLE TB_CLIENTE " & vbCrLf _
                    & "				ADD  COD_CONDICAO_CLIENTE varchar(3) null " & vbCrLf _
                    & " " & vbCrLf _
                    & "        END " & vbCrLf _
                    & "		IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf _
                    & "					WHERE OBJECT_ID =  " & vbCrLf _
                    & "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CLIENTE') AND " & vbCrLf _
                    & "						  NAME = 'COD_RISCO_CLIENTE') " & vbCrLf _
                    & "        BEGIN " & vbCrLf _
                    & "			ALTER TABLE TB_CLIENTE " & vbCrLf _
                    & "				ADD  COD_RISCO_CLIENTE varchar(2) null " & vbCrLf _
                    & " " & vbCrLf _
                    & "        END " & vbCrLf _
                    & "		IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf _
                    & "					WHERE OBJECT_ID =  " & vbCrLf _
                    & "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CLIENTE') AND  " & vbCrLf _
                    & "						  NAME = 'STATUS_CLIENTE') " & vbCrLf _
                    & "        BEGIN " & vbCrLf _
                    & "			ALTER TABLE TB_CLIENTE " & vbCrLf _
                    & "				ADD STATUS_CLIENTE char(1) not null  " & vbCrLf _
                    & " " & vbCrLf _
                    & "        END " & vbCrLf _
                    & "		IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf _
                    & "					WHERE OBJECT_ID =  " & vbCrLf _
                    & "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CLIENTE') AND " & vbCrLf _
                    & "						  NAME = 'DTA_VENCIMENTO') " & vbCrLf _
                    & "        BEGIN " & vbCrLf _
                    & "			ALTER TABLE TB_CLIENTE " & vbCrLf _
                    & "				ADD DTA_VENCIMENTO datetime null  " & vbCrLf _
                    & " " & vbCrLf _
                    & "        END " & vbCrLf _
                    & "		IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf _
                    & "					WHERE OBJECT_ID =  " & vbCrLf _
                    & "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CLIENTE') AND  " & vbCrLf _
                    & "						  NAME = 'DIAS_CARENCIA') " & vbCrLf _
                    & "        BEGIN " & vbCrLf _
                    & "			ALTER TABLE TB_CLIENTE " & vbCrLf _
                    & "				ADD  DIAS_CARENCIA decimal(3,0) null " & vbCrLf _
                    & " " & vbCrLf _
                    & "        END " & vbCrLf _
                    & "		IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf _
                    & "					WHERE OBJECT_ID =  " & vbCrLf _
                    & "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CLIENTE') AND  " & vbCrLf _
                    & "						  NAME = 'PERCT_FATURA') " & vbCrLf _
                    & "        BEGIN " & vbCrLf _
                    & "			ALTER TABLE TB_CLIENTE " & vbCrLf _
                    & "				ADD  PERCT_FATURA decimal(5,2) null " & vbCrLf _
                    & " " & vbCrLf _
                    & "        END " & vbCrLf _
                    & "		IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf _
                    & "					WHERE OBJECT_ID =  " & vbCrLf _
                    & "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CLIENTE') AND  " & vbCrLf _
                    & "						  NAME = 'DESCONTO') " & vbCrLf _
                    & "        BEGIN " & vbCrLf _
                    & "			ALTER TABLE TB_CLIENTE " & vbCrLf _
                    & "				ADD  DESCONTO decimal(5,2) null " & vbCrLf _
                    & " " & vbCrLf _
                    & "        END " & vbCrLf _
                    & "		IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf _
                    & "					WHERE OBJECT_ID =  " & vbCrLf _
                    & "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CLIENTE') AND " & vbCrLf _
                    & "						  NAME = 'COD_TIPO_DESCONTO') " & vbCrLf _
                    & "        BEGIN " & vbCrLf _
                    & "			ALTER TABLE TB_CLIENTE " & vbCrLf _
                    & "				ADD  COD_TIPO_DESCONTO decimal(3,0) null " & vbCrLf _
                    & " " & vbCrLf _
                    & "        END " & vbCrLf _
                    & "		IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf _
                    & "					WHERE OBJECT_ID =  " & vbCrLf _
                    & "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CLIENTE') AND  " & vbCrLf _
                    & "						  NAME = 'COD_LIMITADOR_DESCONTO') " & vbCrLf _
                    & "        BEGIN " & vbCrLf _
                    & "			ALTER TABLE TB_CLIENTE " & vbCrLf _
                    & "				ADD  COD_LIMITADOR_DESCONTO char(1) null  " & vbCrLf _
                    & " " & vbCrLf _
                    & "        END " & vbCrLf _
                    & "		IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf _
                    & "					WHERE OBJECT_ID =  " & vbCrLf _
                    & "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CLIENTE') AND  " & vbCrLf _
                    & "						  NAME = 'COD_PROMOCAO') " & vbCrLf _
                    & "        BEGIN " & vbCrLf _
                    & "			ALTER TABLE TB_CLIENTE " & vbCrLf _
                    & "				ADD  COD_PROMOCAO VARCHAR(7) null " & vbCrLf _
                    & " " & vbCrLf _
                    & "        END " & vbCrLf _
                    & "		IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf _
                    & "					WHERE OBJECT_ID =  " & vbCrLf _
                    & "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CLIENTE') AND  " & vbCrLf _
                    & "						  NAME = 'COD_SOBREPOSICAO_DESCONTO') " & vbCrLf _
                    & "        BEGIN " & vbCrLf _
                    & "			ALTER TABLE TB_CLIENTE " & vbCrLf _
                    & "				ADD  COD_SOBREPOSICAO_DESCONTO char(1) null " & vbCrLf _
                    & " " & vbCrLf _
                    & "        END " & vbCrLf _
                    & "		IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf _
                    & "					WHERE OBJECT_ID =  " & vbCrLf _
                    & "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CLIENTE') AND " & vbCrLf _
                    & "						  NAME = 'JUROS_DIA') " & vbCrLf _
                    & "        BEGIN " & vbCrLf _
                    & "			ALTER TABLE TB_CLIENTE " & vbCrLf _
                    & "				ADD  JUROS_DIA decimal(5,2) null " & vbCrLf _
                    & " " & vbCrLf _
                    & "        END " & vbCrLf _
                    & "		IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf _
                    & "					WHERE OBJECT_ID =  " & vbCrLf _
                    & "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CLIENTE') AND  " & vbCrLf _
                    & "						  NAME = 'ENCARGOS') " & vbCrLf _
                    & "        BEGIN " & vbCrLf _
                    & "			ALTER TABLE TB_CLIENTE " & vbCrLf _
                    & "				ADD ENCARGOS decimal(5,2) null " & vbCrLf _
                    & " " & vbCrLf _
                    & "        END " & vbCrLf _
                    & "		IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf _
                    & "					WHERE OBJECT_ID =  " & vbCrLf _
                    & "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CLIENTE') AND " & vbCrLf _
                    & "						  NAME = 'FLAG_LIMITE_CREDITO') " & vbCrLf _
                    & "        BEGIN " & vbCrLf _
                    & "			ALTER TABLE TB_CLIENTE " & vbCrLf _
                    & "				ADD  FLAG_LIMITE_CREDITO char(1) null " & vbCrLf _
                    & " " & vbCrLf _
                    & "        END " & vbCrLf _
                    & "		IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf _
                    & "					WHERE OBJECT_ID =  " & vbCrLf _
                    & "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CLIENTE') AND  " & vbCrLf _
                    & "						  NAME = 'VLR_LIMITE_CREDITO') " & vbCrLf _
                    & "        BEGIN " & vbCrLf _
                    & "			ALTER TABLE TB_CLIENTE " & vbCrLf _
                    & "				ADD  VLR_LIMITE_CREDITO decimal(12,2) null " & vbCrLf _
                    & " " & vbCrLf _
                    & "        END " & vbCrLf _
                    & "		IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf _
                    & "					WHERE OBJECT_ID =  " & vbCrLf _
                    & "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CLIENTE') AND  " & vbCrLf _
                    & "						  NAME = 'FLAG_VALOR_CORRIGIDO') " & vbCrLf _
                    & "        BEGIN " & vbCrLf _
                    & "			ALTER TABLE TB_CLIENTE " & vbCrLf _
                    & "				ADD  FLAG_VALOR_CORRIGIDO char(1) null " & vbCrLf _
                    & " " & vbCrLf _
                    & "        END " & vbCrLf _
                    & "		IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf _
                    & "					WHERE OBJECT_ID =  " & vbCrLf _
                    & "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CLIENTE') AND  " & vbCrLf _
                    & "						  NAME = 'FLAG_DEBITO_CUPOM') " & vbCrLf _
                    & "        BEGIN " & vbCrLf _
                    & "			ALTER TABLE TB_CLIENTE " & vbCrLf _
                    & "				ADD FLAG_DEBITO_CUPOM char(1) null " & vbCrLf _
                    & " " & vbCrLf _
                    & "        END " & vbCrLf _
                    & "		IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf _
                    & "					WHERE OBJECT_ID =  " & vbCrLf _
                    & "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CLIENTE') AND  " & vbCrLf _
                    & "						  NAME = 'DIAS_BACKUP') " & vbCrLf _
                    & "        BEGIN " & vbCrLf _
                    & "			ALTER TABLE TB_CLIENTE " & vbCrLf _
                    & "				ADD  DIAS_BACKUP decimal(3,0) null " & vbCrLf _
                    & " " & vbCrLf _
                    & "        END " & vbCrLf _
                    & "		IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf _
                    & "					WHERE OBJECT_ID =  " & vbCrLf _
                    & "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CLIENTE') AND " & vbCrLf _
                    & "						  NAME = 'COD_RESPONSAVEL') " & vbCrLf _
                    & "        BEGIN " & vbCrLf _
                    & "			ALTER TABLE TB_CLIENTE " & vbCrLf _
                    & "				ADD  COD_RESPONSAVEL varchar(5) null " & vbCrLf _
                    & " " & vbCrLf _
                    & "        END " & vbCrLf _
                    & "		IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf _
                    & "					WHERE OBJECT_ID =  " & vbCrLf _
                    & "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CLIENTE') AND  " & vbCrLf _
                    & "						  NAME = 'COMISSAO_VENDA') " & vbCrLf _
                    & "        BEGIN " & vbCrLf _
                    & "			ALTER TABLE TB_CLIENTE " & vbCrLf _
                    & "				ADD  COMISSAO_VENDA decimal(5,2) null " & vbCrLf _
                    & " " & vbCrLf _
                    & "        END " & vbCrLf _
                    & "		IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf _
                    & "					WHERE OBJECT_ID =  " & vbCrLf _
                    & "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CLIENTE') AND  " & vbCrLf _
                    & "						  NAME = 'COMISSAO_ENTREGA') " & vbCrLf _
                    & "        BEGIN " & vbCrLf _
                    & "			ALTER TABLE TB_CLIENTE " & vbCrLf _
                    & "				ADD COMISSAO_ENTREGA decimal(12,2) null " & vbCrLf _
                    & " " & vbCrLf _
                    & "        END " & vbCrLf _
                    & "		IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf _
                    & "					WHERE OBJECT_ID =  " & vbCrLf _
                    & "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CLIENTE') AND " & vbCrLf _
                    & "						  NAME = 'FLAG_TICKET_SIMPLIFICADO') " & vbCrLf _
                    & "        BEGIN " & vbCrLf _
                    & "			ALTER TABLE TB_CLIENTE " & vbCrLf _
                    & "				ADD  FLAG_TICKET_SIMPLIFICADO char(1) null " & vbCrLf _
                    & " " & vbCrLf _
                    & "        END " & vbCrLf _
                    & "		IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf _
                    & "					WHERE OBJECT_ID =  " & vbCrLf _
                    & "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CLIENTE') AND  " & vbCrLf _
                    & "						  NAME = 'SENHA') " & vbCrLf _
                    & "        BEGIN " & vbCrLf _
                    & "			ALTER TABLE TB_CLIENTE " & vbCrLf _
                    & "				ADD  SENHA varchar(32) not null " & vbCrLf _
                    & " " & vbCrLf _
                    & "        END " & vbCrLf _
                    & "		IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf _
                    & "					WHERE OBJECT_ID =  " & vbCrLf _
                    & "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CLIENTE') AND  " & vbCrLf _
                    & "						  NAME = 'NRO_FONE') " & vbCrLf _
                    & "        BEGIN " & vbCrLf _
                    & "			ALTER TABLE TB_CLIENTE " & vbCrLf _
                    & "				ADD  NRO_FONE varchar(15) null  " & vbCrLf _
                    & " " & vbCrLf _
                    & "        END " & vbCrLf _
                    & "		IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf _
                    & "					WHERE OBJECT_ID =  " & vbCrLf _
                    & "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CLIENTE') AND  " & vbCrLf _
                    & "						  NAME = 'NRO_FAX') " & vbCrLf _
                    & "        BEGIN " & vbCrLf _
                    & "			ALTER TABLE TB_CLIENTE " & vbCrLf _
                    & "				ADD  NRO_FAX varchar(15) null " & vbCrLf _
                    & " " & vbCrLf _
                    & "        END " & vbCrLf _
                    & "		IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf _
                    & "					WHERE OBJECT_ID =  " & vbCrLf _
                    & "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CLIENTE') AND  " & vbCrLf _
                    & "						  NAME = 'NRO_CELULAR') " & vbCrLf _
                    & "        BEGIN " & vbCrLf _
                    & "			ALTER TABLE TB_CLIENTE " & vbCrLf _
                    & "				ADD  NRO_CELULAR varchar(15) null " & vbCrLf _
                    & " " & vbCrLf _
                    & "        END " & vbCrLf _
                    & "		IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf _
                    & "					WHERE OBJECT_ID =  " & vbCrLf _
                    & "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CLIENTE') AND " & vbCrLf _
                    & "						  NAME = 'NRO_DDD') " & vbCrLf _
                    & "        BEGIN " & vbCrLf _
                    & "			ALTER TABLE TB_CLIENTE " & vbCrLf _
                    & "				ADD  NRO_DDD varchar(3) null " & vbCrLf _
                    & " " & vbCrLf _
                    & "        END " & vbCrLf _
                    & "		IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf _
                    & "					WHERE OBJECT_ID =  " & vbCrLf _
                    & "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CLIENTE') AND  " & vbCrLf _
                    & "						  NAME = 'DTA_NASCIMENTO') " & vbCrLf _
                    & "        BEGIN " & vbCrLf _
                    & "			ALTER TABLE TB_CLIENTE " & vbCrLf _
                    & "				ADD  DTA_NASCIMENTO datetime null " & vbCrLf _
                    & " " & vbCrLf _
                    & "        END " & vbCrLf _
                    & "		IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf _
                    & "					WHERE OBJECT_ID =  " & vbCrLf _
                    & "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CLIENTE') AND " & vbCrLf _
                    & "						  NAME = 'FLAG_FIXA_PROMOCAO') " & vbCrLf _
                    & "        BEGIN " & vbCrLf _
                    & "			ALTER TABLE TB_CLIENTE " & vbCrLf _
                    & "				ADD   FLAG_FIXA_PROMOCAO char(1) null " & vbCrLf _
                    & "          " & vbCrLf _
                    & "        END " & vbCrLf _
                    & "		IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf _
                    & "					WHERE OBJECT_ID =  " & vbCrLf _
                    & "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CLIENTE') AND  " & vbCrLf _
                    & "						  NAME = 'FLAG_MILHAGEM') " & vbCrLf _
                    & "        BEGIN " & vbCrLf _
                    & "			ALTER TABLE TB_CLIENTE " & vbCrLf _
                    & "				ADD  FLAG_MILHAGEM char(1) null " & vbCrLf _
                    & " " & vbCrLf _
                    & "        END " & vbCrLf _
                    & "		IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf _
                    & "					WHERE OBJECT_ID =  " & vbCrLf _
                    & "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CLIENTE') AND  " & vbCrLf _
                    & "						  NAME = 'COD_USER') " & vbCrLf _
                    & "        BEGIN " & vbCrLf _
                    & "			ALTER TABLE TB_CLIENTE " & vbCrLf _
                    & "				ADD  COD_USER varchar(5) null " & vbCrLf _
                    & " " & vbCrLf _
                    & "        END " & vbCrLf _
                    & "		IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf _
                    & "					WHERE OBJECT_ID =  " & vbCrLf _
                    & "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CLIENTE') AND  " & vbCrLf _
                    & "						  NAME = 'DTA_ALTERACAO') " & vbCrLf _
                    & "        BEGIN " & vbCrLf _
                    & "			ALTER TABLE TB_CLIENTE " & vbCrLf _
                    & "				ADD  DTA_ALTERACAO datetime null " & vbCrLf _
                    & " " & vbCrLf _
                    & "        END " & vbCrLf _
                    & "		IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf _
                    & "					WHERE OBJECT_ID =  " & vbCrLf _
                    & "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CLIENTE') AND  " & vbCrLf _
                    & "						  NAME = 'FLAG_SEXO') " & vbCrLf _
                    & "        BEGIN " & vbCrLf _
                    & "			ALTER TABLE TB_CLIENTE " & vbCrLf _
                    & "				ADD  FLAG_SEXO char(1) null " & vbCrLf _
                    & " " & vbCrLf _
                    & "        END " & vbCrLf _
                    & "		IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf _
                    & "					WHERE OBJECT_ID =  " & vbCrLf _
                    & "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CLIENTE') AND " & vbCrLf _
                    & "						  NAME = 'FLAG_GERA_COD_DEPENDENTE') " & vbCrLf _
                    & "         BEGIN " & vbCrLf _
                    & "			ALTER TABLE TB_CLIENTE " & vbCrLf _
                    & "				ADD FLAG_GERA_COD_DEPENDENTE char(1) not null " & vbCrLf _
                    & " " & vbCrLf _
                    & "        END " & vbCrLf _
                    & "		IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf _
                    & "					WHERE OBJECT_ID =  " & vbCrLf _
                    & "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CLIENTE') AND  " & vbCrLf _
                    & "						  NAME = 'COD_EXTERNO') " & vbCrLf _
                    & "        BEGIN " & vbCrLf _
                    & "			ALTER TABLE TB_CLIENTE " & vbCrLf _
                    & "				ADD  COD_EXTERNO varchar(20) null  " & vbCrLf _
                    & "  " & vbCrLf _
                    & "        END  " & vbCrLf _
                    & "  " & vbCrLf _
                    & "		IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf _
                    & "					WHERE OBJECT_ID =  " & vbCrLf _
                    & "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CLIENTE') AND  " & vbCrLf _
                    & "						  NAME = 'FLG_PBM') " & vbCrLf _
                    & "        BEGIN " & vbCrLf _
                    & "			ALTER TABLE TB_CLIENTE " & vbCrLf _
                    & "				ADD  FLG_PBM varchar(2) null  " & vbCrLf _
                    & "  " & vbCrLf _
                    & "        END  " & vbCrLf _
                    & "		IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf _
                    & "					WHERE OBJECT_ID =  " & vbCrLf _
                    & "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CLIENTE') AND  " & vbCrLf _
                    & "						  NAME = 'DSC_EXTERNO') " & vbCrLf _
                    & "        BEGIN " & vbCrLf _
                    & "			ALTER TABLE TB_CLIENTE " & vbCrLf _
                    & "				ADD DSC_EXTERNO varchar(200) null  " & vbCrLf _
                    & "  " & vbCrLf _
                    & "        END  " & vbCrLf _
                    & "		IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf _
                    & "					WHERE OBJECT_ID =  " & vbCrLf _
                    & "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CLIENTE') AND  " & vbCrLf _
                    & "						  NAME = 'DSC_PARAMETRO') " & vbCrLf _
                    & "        BEGIN " & vbCrLf _
                    & "			ALTER TABLE TB_CLIENTE " & vbCrLf _
                    & "				ADD DSC_PARAMETRO varchar(200) null  " & vbCrLf _
                    & "  " & vbCrLf _
                    & "        END  " & vbCrLf _
                    & "		IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf _
                    & "					WHERE OBJECT_ID =  " & vbCrLf _
                    & "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CLIENTE') AND  " & vbCrLf _
                    & "						  NAME = 'COD_FABRICANTE') " & vbCrLf _
                    & "        BEGIN " & vbCrLf _
                    & "			ALTER TABLE TB_CLIENTE " & vbCrLf _
                    & "				ADD COD_FABRICANTE VARCHAR(7)  " & vbCrLf _
                    & "  " & vbCrLf _
                    & "        END  " & vbCrLf _
                    & "		IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf _
                    & "					WHERE OBJECT_ID =  " & vbCrLf _
                    & "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CLIENTE') AND  " & vbCrLf _
                    & "						  NAME = 'COD_FORNECEDOR') " & vbCrLf _
                    & "        BEGIN " & vbCrLf _
                    & "			ALTER TABLE TB_CLIENTE " & vbCrLf _
                    & "				ADD COD_FORNECEDOR VARCHAR(7)  " & vbCrLf _
                    & "  " & vbCrLf _
                    & "        END  " & vbCrLf _
                    & "		IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf _
                    & "					WHERE OBJECT_ID =  " & vbCrLf _
                    & "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CLIENTE') AND  " & vbCrLf _
                    & "						  NAME = 'COD_PBM') " & vbCrLf _
                    & "        BEGIN " & vbCrLf _
                    & "			ALTER TABLE TB_CLIENTE " & vbCrLf _
                    & "				ADD COD_PBM VARCHAR(2)  " & vbCrLf _
                    & "  " & vbCrLf _
                    & "        END  " & vbCrLf _
                    & "		IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf _
                    & "					WHERE OBJECT_ID =  " & vbCrLf _
                    & "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CLIENTE') AND  " & vbCrLf _
                    & "						  NAME = 'COD_SUFRAMA') " & vbCrLf _
                    & "        BEGIN " & vbCrLf _
                    & "			ALTER TABLE TB_CLIENTE " & vbCrLf _
                    & "				ADD COD_SUFRAMA VARCHAR(9)  " & vbCrLf _
                    & "  " & vbCrLf _
                    & "        END  " & vbCrLf _
                    & "		IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf _
                    & "					WHERE OBJECT_ID =  " & vbCrLf _
                    & "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CLIENTE') AND  " & vbCrLf _
                    & "						  NAME = 'IMG_CLIENTE') " & vbCrLf _
                    & "        BEGIN " & vbCrLf _
                    & "			ALTER TABLE TB_CLIENTE " & vbCrLf _
                    & "				ADD IMG_CLIENTE VARCHAR(MAX)  " & vbCrLf _
                    & "        END  " & vbCrLf _
                    & "		IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbCrLf _
                    & "					WHERE OBJECT_ID =  " & vbCrLf _
                    & "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CLIENTE') AND  " & vbCrLf _
                    & "						  NAME = 'FLAG_INDIEDEST') " & vbCrLf _
                    & "        BEGIN " & vbCrLf _
                    & "			ALTER TABLE TB_CLIENTE " & vbCrLf _
                    & "				ADD FLAG_INDIEDEST VARCHAR(2)  " & vbCrLf _
                    & "        END  " & vbCrLf _
                    & "END  " & vbCrLf

            ' Appended after the IF/ELSE, so it runs on both paths. The guard matches any row in
            ' sys.objects named TB_CLIENTE_PK, without checking which table owns it, so the key is
            ' skipped whenever an object by that name already exists. On a second run the
            ' constraint is found and nothing is added, which keeps the whole script repeatable.
            ' Renaming the constraint here would make the guard miss a key created under the old
            ' name, and the ADD would then try to place a second primary key on the table.
            Cliente += " IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_CLIENTE_PK') " & vbCrLf _
                    & " BEGIN " & vbCrLf _
                    & "      ALTER TABLE TB_CLIENTE " & vbCrLf _
                    & "	         ADD CONSTRAINT TB_CLIENTE_PK PRIMARY KEY (COD_CLIENTE) " & vbCrLf _
                    & " END " & vbCrLf

        Catch ex As Exception
            ' On any exception while the text is built, the method returns String.Empty instead of
            ' a partial script or an exception. Callers therefore cannot tell a failure apart from
            ' a script with nothing in it unless they check for the empty string.
            Cliente = String.Empty
        End Try
    End Function


#End Region

End Class
