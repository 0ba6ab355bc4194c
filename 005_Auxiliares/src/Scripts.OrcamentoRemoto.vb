' Returns, without running it, the text of one T-SQL script that makes sure the table
' TB_ORCAMENTOS_REMOTO exists with its full column set and a composite primary key. The script
' first checks sys.tables. On a database without the table it creates it in one CREATE TABLE;
' otherwise it walks the same columns one by one and adds each name that sys.columns does not list
' for that table. After either branch it adds the primary key on COD_LOJA, NRO_ORCAMENTO and
' DTA_ORCAMENTO unless an object with the key's name already exists. Every step is guarded by an
' existence check, so running the script again on an up-to-date database changes nothing, and the
' column list kept in two places must stay in step.
Imports System.Data
Imports System.Data.SqlClient
Imports Auxiliares.EPDV.Funcoes
Imports Auxiliares.Constantes
Imports Auxiliares.Biblioteca.Classes.Entidades
Imports Auxiliares.FuncoesGlobal

Partial Public Class Script

    ''' <summary>
    ''' Private and Shared, so it needs no Script instance and is callable only from code inside
    ''' Script; it only builds and returns the string, so the connection, transaction and error
    ''' handling for running it belong to the caller.
    ''' </summary>
    Private Shared Function Orcamento_Remoto() As String

        ' The script grows by concatenation from an empty string; each fragment starts with
        ' whitespace, so adjoining fragments never run tokens together even where one does not end
        ' with vbNewLine.
        Dim Sql As String = ""

        ' Existence is tested by table name alone in sys.tables, with no schema filter, so a table
        ' of this name in any schema of the current database sends execution to the ELSE branch.
        Sql &= " IF NOT EXISTS( SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_ORCAMENTOS_REMOTO') " & vbNewLine
        Sql &= "  BEGIN " & vbNewLine
        ' A new database gets every column in this one statement. Column order here sets the
        ' physical order only for newly created tables, while tables upgraded by the ELSE branch
        ' get each missing column appended at the end.
        Sql &= " 		CREATE TABLE TB_ORCAMENTOS_REMOTO( " & vbNewLine
        ' NRO_ORCAMENTO, DTA_ORCAMENTO and COD_LOJA are NOT NULL because together they form the
        ' primary key added at the end of the script, and SQL Server refuses a primary key over
        ' nullable columns.
        Sql &= " 					 NRO_ORCAMENTO VARCHAR(15) NOT NULL,  " & vbNewLine
        ' DTA_ORCAMENTO is a key column of type DATETIME, which keeps time in steps of .000, .003
        ' or .007 seconds, so 10:00:00.001 is stored as 10:00:00.000 and two times that round
        ' alike count as the same key value.
        Sql &= " 					 DTA_ORCAMENTO DATETIME NOT NULL,  " & vbNewLine
        Sql &= " 					 COD_LOJA VARCHAR(10) NOT NULL,  " & vbNewLine
        ' STS_ORCAMENTO holds at most one character and is required on every row; it is the only
        ' column outside the key declared NOT NULL.
        Sql &= " 					 STS_ORCAMENTO VARCHAR(1) NOT NULL,  " & vbNewLine
        Sql &= " 					 COD_ATENDENTE VARCHAR(5),    " & vbNewLine
        ' DECIMAL(12,4) leaves 8 digits before the point, so the largest storable value is
        ' 99999999.9999; VLR_TROCA and VLR_FRETE below use the same type.
        Sql &= " 					 VLR_ORCAMENTO DECIMAL(12,4),  " & vbNewLine
        Sql &= " 					 VLR_TROCA DECIMAL(12,4), " & vbNewLine
        Sql &= " 					 VLR_FRETE DECIMAL(12,4), " & vbNewLine
        ' DECIMAL(5,2) tops out at 999.99, so 100.00 fits while 1000 raises an arithmetic overflow
        ' when inserted.
        Sql &= " 					 PER_DESCONTO DECIMAL(5,2), " & vbNewLine
        ' PER_SERVICO is wider, DECIMAL(7,2), reaching 99999.99, and VLR_SERVICO keeps only 2
        ' decimals against the 4 of VLR_ORCAMENTO, so 10.12345 written to it is stored as 10.12.
        Sql &= " 					 PER_SERVICO DECIMAL(7,2),   " & vbNewLine
        Sql &= " 					 VLR_SERVICO DECIMAL(12,2),   " & vbNewLine
        Sql &= " 					 DTA_ULT_ALTERACAO DATETIME,  " & vbNewLine
        ' DECIMAL(18,3) gives 15 integer digits and 3 decimals, a different scale from
        ' VLR_ORCAMENTO, so 1.2345 written here is rounded to 1.235.
        Sql &= " 					 VLR_TROCO DECIMAL(18,3),  " & vbNewLine
        Sql &= " 					 COD_ENTREGADOR VARCHAR(5),  " & vbNewLine
        Sql &= " 					 COD_TERMINAL VARCHAR(5),  " & vbNewLine
        Sql &= " 					 TIP_PAGAMENTO VARCHAR(5),  " & vbNewLine
        Sql &= " 					 COD_CLIENTE VARCHAR(7),  " & vbNewLine
        Sql &= " 					 COD_DEPENDENTE VARCHAR(15), " & vbNewLine
        Sql &= "               DTA_DOWN DATETIME, " & vbNewLine
        Sql &= "               COD_TIPO_DESCONTO VARCHAR(5), " & vbNewLine
        Sql &= "               DSC_REFERENCIA VARCHAR(200), " & vbNewLine
        Sql &= "               DSC_OBSERVACAO VARCHAR(500), " & vbNewLine
        Sql &= "               DSC_VEICULO VARCHAR(100), " & vbNewLine
        ' DSC_ARQUIVO, DSC_COMPROVANTE and DSC_PRAZO use the TEXT type, which takes no length but
        ' cannot be compared with = or used in ORDER BY or GROUP BY.
        Sql &= "               DSC_ARQUIVO TEXT, " & vbNewLine
        Sql &= "               NRO_PEDIDO VARCHAR(10), " & vbNewLine
        Sql &= "               COD_PBM VARCHAR(2), " & vbNewLine
        Sql &= "               NRO_AUTORIZACAO VARCHAR(50), " & vbNewLine
        Sql &= "               PBM_AUX1 VARCHAR(50), " & vbNewLine
        Sql &= "               PBM_AUX2 VARCHAR(50), " & vbNewLine
        Sql &= "               NRO_GERADO VARCHAR(7), " & vbNewLine
        Sql &= "               DSC_COMPROVANTE TEXT, " & vbNewLine
        Sql &= "               DSC_MAQUINA VARCHAR(100), " & vbNewLine
        Sql &= "               NRO_DAV VARCHAR(10), "
        ' COO and CCF are plain INT, accepting values up to 2147483647, and like every column
        ' outside the key and STS_ORCAMENTO they may be NULL.
        Sql &= "               COO INT, " & vbNewLine
        Sql &= "               CCF INT, " & vbNewLine
        Sql &= "               FLG_IMPRESSAO VARCHAR(1), " & vbNewLine
        Sql &= "               NRO_CARTAO VARCHAR(30), " & vbNewLine
        Sql &= "               FLG_EXPEDICAO VARCHAR(2), " & vbNewLine
        Sql &= "               NRO_COMANDA VARCHAR(10), " & vbNewLine
        Sql &= "               COD_TIPO_FRETE VARCHAR(2), " & vbNewLine
        Sql &= "               FLG_TIPO_SERVICO VARCHAR(1), " & vbNewLine
        Sql &= "               DSC_PRAZO TEXT, " & vbNewLine
        Sql &= "               NRO_DIAS_PRAZO INT, " & vbNewLine
        Sql &= "               NRO_DIAS_ENTREGA INT, " & vbNewLine
        ' TRA_QVOL is the only BIGINT column; TRA_PESOL and TRA_PESOB below keep 12 integer digits
        ' and 3 decimals, e.g. 1234.567.
        Sql &= "               TRA_QVOL BIGINT, " & vbNewLine
        Sql &= "               TRA_NVOL VARCHAR(60), " & vbNewLine
        Sql &= "               TRA_PESOL DECIMAL(15, 3), " & vbNewLine
        Sql &= "               TRA_PESOB DECIMAL(15, 3), " & vbNewLine
        Sql &= "               DTA_DOWN_REMOTO DATETIME, " & vbNewLine
        ' COD_LOJA_ORIGEM closes the column list and so carries no trailing comma; a column added
        ' after it needs a comma put back here and also its own guarded block in the ELSE branch,
        ' or tables that already exist never receive it.
        Sql &= "               COD_LOJA_ORIGEM VARCHAR(10) " & vbNewLine
        ' No constraint is declared inline; the key comes from the shared step after the IF/ELSE,
        ' so new and upgraded tables get it through the same path.
        Sql &= "     ) " & vbNewLine
        Sql &= "  END " & vbNewLine
        ' Existing tables are upgraded column by column instead of being recreated, so their rows
        ' are kept; each block below repeats the same test against sys.columns for one column
        ' name.
        Sql &= "  ELSE " & vbNewLine
        Sql &= "  BEGIN " & vbNewLine
        ' The subquery resolves the table's object_id by name, so the test is scoped to this table
        ' and a same-named column on another table does not count. Only the name is compared, so a
        ' column that exists with another type or length is left unchanged.
        Sql &= " 		IF Not EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'NRO_ORCAMENTO' AND OBJECT_ID =  " & vbNewLine
        Sql &= " 							 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ORCAMENTOS_REMOTO')) " & vbNewLine
        Sql &= " 	    BEGIN " & vbNewLine
        Sql &= " 				ALTER TABLE TB_ORCAMENTOS_REMOTO " & vbNewLine
        ' The key columns are added with the same types and NOT NULL as in CREATE TABLE, so the
        ' primary-key step at the end finds them non-nullable with matching definitions.
        Sql &= " 					ADD NRO_ORCAMENTO VARCHAR(15) NOT NULL " & vbNewLine
        Sql &= " 	    END " & vbNewLine
        Sql &= " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DTA_ORCAMENTO' AND OBJECT_ID =  " & vbNewLine
        Sql &= " 							 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ORCAMENTOS_REMOTO')) " & vbNewLine
        Sql &= " 	    BEGIN " & vbNewLine
        Sql &= " 				ALTER TABLE TB_ORCAMENTOS_REMOTO " & vbNewLine
        Sql &= " 					ADD DTA_ORCAMENTO DATETIME NOT NULL " & vbNewLine
        Sql &= " 	    END " & vbNewLine
        Sql &= " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_LOJA' AND OBJECT_ID =  " & vbNewLine
        Sql &= " 							 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ORCAMENTOS_REMOTO')) " & vbNewLine
        Sql &= " 	    BEGIN " & vbNewLine
        Sql &= " 				ALTER TABLE TB_ORCAMENTOS_REMOTO " & vbNewLine
        ' COD_LOJA keeps the width 10 used in CREATE TABLE; it is the first column of the primary
        ' key built below.
        Sql &= " 					ADD COD_LOJA VARCHAR(10) NOT NULL " & vbNewLine
        Sql &= " 	    END " & vbNewLine
        Sql &= " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'STS_ORCAMENTO' AND OBJECT_ID =  " & vbNewLine
        Sql &= " 							 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ORCAMENTOS_REMOTO')) " & vbNewLine
        Sql &= " 	    BEGIN " & vbNewLine
        Sql &= " 				ALTER TABLE TB_ORCAMENTOS_REMOTO " & vbNewLine
        Sql &= " 					ADD STS_ORCAMENTO VARCHAR(1) NOT NULL  " & vbNewLine
        Sql &= " 	    END " & vbNewLine
        Sql &= " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_ATENDENTE' AND OBJECT_ID =  " & vbNewLine
        Sql &= " 							 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ORCAMENTOS_REMOTO')) " & vbNewLine
        Sql &= " 	    BEGIN " & vbNewLine
        Sql &= " 				ALTER TABLE TB_ORCAMENTOS_REMOTO " & vbNewLine
        ' From here on every added column is nullable, so adding one to a table that already holds
        ' rows leaves NULL in those rows.
        Sql &= " 					ADD COD_ATENDENTE VARCHAR(5)   " & vbNewLine
        Sql &= " 	    END " & vbNewLine
        Sql &= " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'VLR_ORCAMENTO' AND OBJECT_ID =  " & vbNewLine
        Sql &= " 							 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ORCAMENTOS_REMOTO')) " & vbNewLine
        Sql &= " 	    BEGIN " & vbNewLine
        Sql &= " 				ALTER TABLE TB_ORCAMENTOS_REMOTO " & vbNewLine
        ' Types in these ALTER blocks repeat the CREATE TABLE list exactly; changing one copy
        ' without the other leaves new and upgraded databases with different column definitions.
        Sql &= " 					ADD VLR_ORCAMENTO DECIMAL(12,4) " & vbNewLine
        Sql &= " 	    END " & vbNewLine
        Sql &= " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'VLR_TROCA' AND OBJECT_ID =  " & vbNewLine
        Sql &= " 							 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ORCAMENTOS_REMOTO')) " & vbNewLine
        Sql &= " 	    BEGIN " & vbNewLine
        Sql &= " 				ALTER TABLE TB_ORCAMENTOS_REMOTO " & vbNewLine
        Sql &= " 					ADD VLR_TROCA DECIMAL(12,4) " & vbNewLine
        Sql &= " 	    END " & vbNewLine
        Sql &= " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'VLR_FRETE' AND OBJECT_ID =  " & vbNewLine
        Sql &= " 							 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ORCAMENTOS_REMOTO')) " & vbNewLine
        Sql &= " 	    BEGIN " & vbNewLine
        Sql &= " 				ALTER TABLE TB_ORCAMENTOS_REMOTO " & vbNewLine
        Sql &= " 					ADD VLR_FRETE DECIMAL(12,4) " & vbNewLine
        Sql &= " 	    END " & vbNewLine
        Sql &= " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'PER_DESCONTO' AND OBJECT_ID =  " & vbNewLine
        Sql &= " 							 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ORCAMENTOS_REMOTO')) " & vbNewLine
        Sql &= " 	    BEGIN " & vbNewLine
        Sql &= " 				ALTER TABLE TB_ORCAMENTOS_REMOTO " & vbNewLine
        Sql &= " 					ADD PER_DESCONTO DECIMAL(5,2) " & vbNewLine
        Sql &= " 	    END " & vbNewLine
        Sql &= " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'PER_SERVICO' AND OBJECT_ID =  " & vbNewLine
        Sql &= " 							 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ORCAMENTOS_REMOTO')) " & vbNewLine
        Sql &= " 	    BEGIN " & vbNewLine
        Sql &= " 				ALTER TABLE TB_ORCAMENTOS_REMOTO " & vbNewLine
        Sql &= " 					ADD PER_SERVICO DECIMAL(7,2) " & vbNewLine
        Sql &= " 	    END " & vbNewLine
        Sql &= " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'VLR_SERVICO' AND OBJECT_ID =  " & vbNewLine
        Sql &= " 							 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ORCAMENTOS_REMOTO')) " & vbNewLine
        Sql &= " 	    BEGIN " & vbNewLine
        Sql &= " 				ALTER TABLE TB_ORCAMENTOS_REMOTO " & vbNewLine
        ' VLR_SERVICO keeps scale 2 here as well, so an upgraded table rounds values the same way
        ' as a newly created one.
        Sql &= " 					ADD VLR_SERVICO DECIMAL(12,2) " & vbNewLine
        Sql &= " 	    END " & vbNewLine
        Sql &= " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DTA_ULT_ALTERACAO' AND OBJECT_ID =  " & vbNewLine
        Sql &= " 							 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ORCAMENTOS_REMOTO')) " & vbNewLine
        Sql &= " 	    BEGIN " & vbNewLine
        Sql &= " 				ALTER TABLE TB_ORCAMENTOS_REMOTO " & vbNewLine
        Sql &= " 					ADD DTA_ULT_ALTERACAO DATETIME " & vbNewLine
        Sql &= " 	    END " & vbNewLine
        Sql &= " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'VLR_TROCO' AND OBJECT_ID =  " & vbNewLine
        Sql &= " 							 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ORCAMENTOS_REMOTO')) " & vbNewLine
        Sql &= " 	    BEGIN " & vbNewLine
        Sql &= " 				ALTER TABLE TB_ORCAMENTOS_REMOTO " & vbNewLine
        Sql &= " 					ADD VLR_TROCO DECIMAL(18,3) " & vbNewLine
        Sql &= " 	    END " & vbNewLine
        Sql &= " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_ENTREGADOR' AND OBJECT_ID =  " & vbNewLine
        Sql &= " 							 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ORCAMENTOS_REMOTO')) " & vbNewLine
        Sql &= " 	    BEGIN " & vbNewLine
        Sql &= " 				ALTER TABLE TB_ORCAMENTOS_REMOTO " & vbNewLine
        Sql &= " 					ADD COD_ENTREGADOR VARCHAR(5) " & vbNewLine
        Sql &= " 	    END " & vbNewLine
        Sql &= " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_TERMINAL' AND OBJECT_ID =  " & vbNewLine
        Sql &= " 							 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ORCAMENTOS_REMOTO')) " & vbNewLine
        Sql &= " 	    BEGIN " & vbNewLine
        Sql &= " 				ALTER TABLE TB_ORCAMENTOS_REMOTO " & vbNewLine
        Sql &= " 					ADD COD_TERMINAL VARCHAR(5)  " & vbNewLine
        Sql &= " 	    END " & vbNewLine
        Sql &= " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'TIP_PAGAMENTO' AND OBJECT_ID =  " & vbNewLine
        Sql &= " 							 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ORCAMENTOS_REMOTO')) " & vbNewLine
        Sql &= " 	    BEGIN " & vbNewLine
        Sql &= " 				ALTER TABLE TB_ORCAMENTOS_REMOTO " & vbNewLine
        Sql &= " 					ADD TIP_PAGAMENTO VARCHAR(5) " & vbNewLine
        Sql &= " 	    END " & vbNewLine
        Sql &= " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_CLIENTE' AND OBJECT_ID =  " & vbNewLine
        Sql &= " 							 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ORCAMENTOS_REMOTO')) " & vbNewLine
        Sql &= " 	    BEGIN " & vbNewLine
        Sql &= " 				ALTER TABLE TB_ORCAMENTOS_REMOTO " & vbNewLine
        Sql &= " 					ADD COD_CLIENTE VARCHAR(7) " & vbNewLine
        ' This whitespace-only fragment adds an empty line inside the block and has no effect on
        ' what SQL Server runs.
        Sql &= " 					  " & vbNewLine
        Sql &= " 	    END " & vbNewLine
        Sql &= " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_DEPENDENTE' AND OBJECT_ID =  " & vbNewLine
        Sql &= " 							 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ORCAMENTOS_REMOTO')) " & vbNewLine
        Sql &= " 	    BEGIN " & vbNewLine
        Sql &= " 				ALTER TABLE TB_ORCAMENTOS_REMOTO " & vbNewLine
        Sql &= " 					ADD COD_DEPENDENTE VARCHAR(15) " & vbNewLine
        Sql &= " 	    END " & vbNewLine
        Sql &= " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DTA_DOWN' AND OBJECT_ID =  " & vbNewLine
        Sql &= " 							 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ORCAMENTOS_REMOTO')) " & vbNewLine
        Sql &= " 	    BEGIN " & vbNewLine
        Sql &= " 				ALTER TABLE TB_ORCAMENTOS_REMOTO " & vbNewLine
        Sql &= " 					ADD DTA_DOWN DATETIME " & vbNewLine
        Sql &= " 	    END " & vbNewLine
        Sql &= " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_TIPO_DESCONTO' AND OBJECT_ID =  " & vbNewLine
        Sql &= " 							 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ORCAMENTOS_REMOTO')) " & vbNewLine
        Sql &= " 	    BEGIN " & vbNewLine
        Sql &= " 				ALTER TABLE TB_ORCAMENTOS_REMOTO " & vbNewLine
        Sql &= " 					ADD COD_TIPO_DESCONTO VARCHAR(5) " & vbNewLine
        Sql &= " 	    END " & vbNewLine
        Sql &= " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DSC_REFERENCIA' AND OBJECT_ID =  " & vbNewLine
        Sql &= " 							 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ORCAMENTOS_REMOTO')) " & vbNewLine
        Sql &= " 	    BEGIN " & vbNewLine
        Sql &= " 				ALTER TABLE TB_ORCAMENTOS_REMOTO " & vbNewLine
        Sql &= " 					ADD DSC_REFERENCIA VARCHAR(200) " & vbNewLine
        Sql &= " 	    END " & vbNewLine
        Sql &= " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DSC_OBSERVACAO' AND OBJECT_ID =  " & vbNewLine
        Sql &= " 							 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ORCAMENTOS_REMOTO')) " & vbNewLine
        Sql &= " 	    BEGIN " & vbNewLine
        Sql &= " 				ALTER TABLE TB_ORCAMENTOS_REMOTO " & vbNewLine
        Sql &= " 					ADD DSC_OBSERVACAO VARCHAR(500) " & vbNewLine
        Sql &= " 	    END " & vbNewLine
        Sql &= " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DSC_VEICULO' AND OBJECT_ID =  " & vbNewLine
        Sql &= " 							 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ORCAMENTOS_REMOTO')) " & vbNewLine
        Sql &= " 	    BEGIN " & vbNewLine
        Sql &= " 				ALTER TABLE TB_ORCAMENTOS_REMOTO " & vbNewLine
        Sql &= " 					ADD DSC_VEICULO VARCHAR(100) " & vbNewLine
        Sql &= " 	    END " & vbNewLine
        Sql &= " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DSC_ARQUIVO' AND OBJECT_ID =  " & vbNewLine
        Sql &= " 							 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ORCAMENTOS_REMOTO')) " & vbNewLine
        Sql &= " 	    BEGIN " & vbNewLine
        Sql &= " 				ALTER TABLE TB_ORCAMENTOS_REMOTO " & vbNewLine
        Sql &= " 					ADD DSC_ARQUIVO TEXT " & vbNewLine
        Sql &= " 	    END " & vbNewLine
        Sql &= " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'NRO_PEDIDO' AND OBJECT_ID =  " & vbNewLine
        Sql &= " 							 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ORCAMENTOS_REMOTO')) " & vbNewLine
        Sql &= " 	    BEGIN " & vbNewLine
        Sql &= " 				ALTER TABLE TB_ORCAMENTOS_REMOTO " & vbNewLine
        Sql &= " 					ADD NRO_PEDIDO VARCHAR(10) " & vbNewLine
        Sql &= " 	    END " & vbNewLine
        ' A blank line only separates groups in the generated text; the BEGIN/END nesting is
        ' unaffected.
        Sql &= "  " & vbNewLine

        ' COD_PBM, NRO_AUTORIZACAO, PBM_AUX1 and PBM_AUX2 are added as nullable VARCHAR columns
        ' whose widths (2, 50, 50, 50) must match the CREATE TABLE list.
        Sql &= " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_PBM' AND OBJECT_ID =  " & vbNewLine
        Sql &= " 							 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ORCAMENTOS_REMOTO')) " & vbNewLine
        Sql &= " 	    BEGIN " & vbNewLine
        Sql &= " 				ALTER TABLE TB_ORCAMENTOS_REMOTO " & vbNewLine
        Sql &= " 					ADD COD_PBM VARCHAR(2) " & vbNewLine
        Sql &= " 	    END " & vbNewLine
        Sql &= " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'NRO_AUTORIZACAO' AND OBJECT_ID =  " & vbNewLine
        Sql &= " 							 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ORCAMENTOS_REMOTO')) " & vbNewLine
        Sql &= " 	    BEGIN " & vbNewLine
        Sql &= " 				ALTER TABLE TB_ORCAMENTOS_REMOTO " & vbNewLine
        Sql &= " 					ADD NRO_AUTORIZACAO VARCHAR(50) " & vbNewLine
        Sql &= " 	    END " & vbNewLine
        Sql &= " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'PBM_AUX1' AND OBJECT_ID =  " & vbNewLine
        Sql &= " 							 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ORCAMENTOS_REMOTO')) " & vbNewLine
        Sql &= " 	    BEGIN " & vbNewLine
        Sql &= " 				ALTER TABLE TB_ORCAMENTOS_REMOTO " & vbNewLine
        Sql &= " 					ADD PBM_AUX1 VARCHAR(50) " & vbNewLine
        Sql &= " 	    END " & vbNewLine
        Sql &= " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'PBM_AUX2' AND OBJECT_ID =  " & vbNewLine
        Sql &= " 							 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ORCAMENTOS_REMOTO')) " & vbNewLine
        Sql &= " 	    BEGIN " & vbNewLine
        Sql &= " 				ALTER TABLE TB_ORCAMENTOS_REMOTO " & vbNewLine
        Sql &= " 					ADD PBM_AUX2 VARCHAR(50) " & vbNewLine
        Sql &= " 	    END " & vbNewLine
        Sql &= " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'NRO_GERADO' AND OBJECT_ID =  " & vbNewLine
        Sql &= " 							 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ORCAMENTOS_REMOTO')) " & vbNewLine
        Sql &= " 	    BEGIN " & vbNewLine
        Sql &= " 				ALTER TABLE TB_ORCAMENTOS_REMOTO " & vbNewLine
        Sql &= " 					ADD NRO_GERADO VARCHAR(7) " & vbNewLine
        Sql &= " 	    END " & vbNewLine
        Sql &= " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DSC_COMPROVANTE' AND OBJECT_ID =  " & vbNewLine
        Sql &= " 							 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ORCAMENTOS_REMOTO')) " & vbNewLine
        Sql &= " 	    BEGIN " & vbNewLine
        Sql &= " 				ALTER TABLE TB_ORCAMENTOS_REMOTO " & vbNewLine
        Sql &= " 					ADD DSC_COMPROVANTE TEXT " & vbNewLine
        Sql &= " 	    END " & vbNewLine
        Sql &= " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DSC_MAQUINA' AND OBJECT_ID =  " & vbNewLine
        Sql &= " 							 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ORCAMENTOS_REMOTO')) " & vbNewLine
        Sql &= " 	    BEGIN " & vbNewLine
        Sql &= " 				ALTER TABLE TB_ORCAMENTOS_REMOTO " & vbNewLine
        Sql &= " 					ADD DSC_MAQUINA VARCHAR(100) " & vbNewLine
        Sql &= " 	    END " & vbNewLine
        ' The blocks from here on carry one extra leading space on their IF line, which T-SQL
        ' treats as plain whitespace.
        Sql &= " 		 IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'NRO_DAV' AND OBJECT_ID =  " & vbNewLine
        Sql &= " 							 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ORCAMENTOS_REMOTO')) " & vbNewLine
        Sql &= " 	    BEGIN " & vbNewLine
        Sql &= " 				ALTER TABLE TB_ORCAMENTOS_REMOTO " & vbNewLine
        Sql &= " 					ADD NRO_DAV VARCHAR(10) " & vbNewLine
        Sql &= " 	    END " & vbNewLine
        Sql &= " 		 IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COO' AND OBJECT_ID =  " & vbNewLine
        Sql &= " 							 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ORCAMENTOS_REMOTO')) " & vbNewLine
        Sql &= " 	    BEGIN " & vbNewLine
        Sql &= " 				ALTER TABLE TB_ORCAMENTOS_REMOTO " & vbNewLine
        ' COO and CCF are numeric, so any value written to them must be a number or convertible to
        ' one, unlike the VARCHAR columns around them.
        Sql &= " 					ADD COO INT " & vbNewLine
        Sql &= " 	    END " & vbNewLine
        Sql &= " 		 IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'CCF' AND OBJECT_ID =  " & vbNewLine
        Sql &= " 							 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ORCAMENTOS_REMOTO')) " & vbNewLine
        Sql &= " 	    BEGIN " & vbNewLine
        Sql &= " 				ALTER TABLE TB_ORCAMENTOS_REMOTO " & vbNewLine
        Sql &= " 					ADD CCF INT " & vbNewLine
        Sql &= " 	    END " & vbNewLine
        Sql &= " 		 IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'FLG_IMPRESSAO' AND OBJECT_ID =  " & vbNewLine
        Sql &= " 							 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ORCAMENTOS_REMOTO')) " & vbNewLine
        Sql &= " 	    BEGIN " & vbNewLine
        Sql &= " 				ALTER TABLE TB_ORCAMENTOS_REMOTO " & vbNewLine
        Sql &= " 					ADD FLG_IMPRESSAO VARCHAR(1) " & vbNewLine
        Sql &= " 	    END " & vbNewLine
        Sql &= " 		 IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'NRO_CARTAO' AND OBJECT_ID =  " & vbNewLine
        Sql &= " 							 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ORCAMENTOS_REMOTO')) " & vbNewLine
        Sql &= " 	    BEGIN " & vbNewLine
        Sql &= " 				ALTER TABLE TB_ORCAMENTOS_REMOTO " & vbNewLine
        Sql &= " 					ADD NRO_CARTAO VARCHAR(30) " & vbNewLine
        Sql &= " 	    END " & vbNewLine
        Sql &= " 		 IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'FLG_EXPEDICAO' AND OBJECT_ID =  " & vbNewLine
        Sql &= " 							 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ORCAMENTOS_REMOTO')) " & vbNewLine
        Sql &= " 	    BEGIN " & vbNewLine
        Sql &= " 				ALTER TABLE TB_ORCAMENTOS_REMOTO " & vbNewLine
        ' Unlike FLG_IMPRESSAO and FLG_TIPO_SERVICO, which hold one character, FLG_EXPEDICAO holds
        ' up to two.
        Sql &= " 					ADD FLG_EXPEDICAO VARCHAR(2) " & vbNewLine
        Sql &= " 	    END " & vbNewLine
        Sql &= " 		 IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'NRO_COMANDA' AND OBJECT_ID =  " & vbNewLine
        Sql &= " 							 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ORCAMENTOS_REMOTO')) " & vbNewLine
        Sql &= " 	    BEGIN " & vbNewLine
        Sql &= " 				ALTER TABLE TB_ORCAMENTOS_REMOTO " & vbNewLine
        Sql &= " 					ADD NRO_COMANDA VARCHAR(10) " & vbNewLine
        Sql &= " 	    END " & vbNewLine
        Sql &= " 		 IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_TIPO_FRETE' AND OBJECT_ID =  " & vbNewLine
        Sql &= " 							 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ORCAMENTOS_REMOTO')) " & vbNewLine
        Sql &= " 	    BEGIN " & vbNewLine
        Sql &= " 				ALTER TABLE TB_ORCAMENTOS_REMOTO " & vbNewLine
        Sql &= " 					ADD COD_TIPO_FRETE VARCHAR(2) " & vbNewLine
        Sql &= " 	    END " & vbNewLine
        Sql &= " 		 IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'FLG_TIPO_SERVICO' AND OBJECT_ID =  " & vbNewLine
        Sql &= " 							 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ORCAMENTOS_REMOTO')) " & vbNewLine
        Sql &= " 	    BEGIN " & vbNewLine
        Sql &= " 				ALTER TABLE TB_ORCAMENTOS_REMOTO " & vbNewLine
        Sql &= " 					ADD FLG_TIPO_SERVICO VARCHAR(1) " & vbNewLine
        Sql &= " 	    END " & vbNewLine
        Sql &= " 		 IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DSC_PRAZO' AND OBJECT_ID =  " & vbNewLine
        Sql &= " 							 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ORCAMENTOS_REMOTO')) " & vbNewLine
        Sql &= " 	    BEGIN " & vbNewLine
        Sql &= " 				ALTER TABLE TB_ORCAMENTOS_REMOTO " & vbNewLine
        Sql &= " 					ADD DSC_PRAZO TEXT " & vbNewLine
        Sql &= " 	    END " & vbNewLine
        Sql &= " 		 IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'NRO_DIAS_PRAZO' AND OBJECT_ID =  " & vbNewLine
        Sql &= " 							 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ORCAMENTOS_REMOTO')) " & vbNewLine
        Sql &= " 	    BEGIN " & vbNewLine
        Sql &= " 				ALTER TABLE TB_ORCAMENTOS_REMOTO " & vbNewLine
        Sql &= " 					ADD NRO_DIAS_PRAZO INT " & vbNewLine
        Sql &= " 	    END " & vbNewLine
        Sql &= " 		 IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'NRO_DIAS_ENTREGA' AND OBJECT_ID =  " & vbNewLine
        Sql &= " 							 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ORCAMENTOS_REMOTO')) " & vbNewLine
        Sql &= " 	    BEGIN " & vbNewLine
        Sql &= " 				ALTER TABLE TB_ORCAMENTOS_REMOTO " & vbNewLine
        Sql &= " 					ADD NRO_DIAS_ENTREGA INT " & vbNewLine
        Sql &= " 	    END " & vbNewLine
        Sql &= " 		 IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'TRA_QVOL' AND OBJECT_ID =  " & vbNewLine
        Sql &= " 							 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ORCAMENTOS_REMOTO')) " & vbNewLine
        Sql &= " 	    BEGIN " & vbNewLine
        Sql &= " 				ALTER TABLE TB_ORCAMENTOS_REMOTO " & vbNewLine
        ' BIGINT here matches CREATE TABLE; if this type or the CREATE TABLE type were changed
        ' alone, the two would differ, since existing columns are never retyped by this script.
        Sql &= " 					ADD TRA_QVOL BIGINT " & vbNewLine
        Sql &= " 	    END " & vbNewLine
        Sql &= " 		 IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'TRA_NVOL' AND OBJECT_ID =  " & vbNewLine
        Sql &= " 							 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ORCAMENTOS_REMOTO')) " & vbNewLine
        Sql &= " 	    BEGIN " & vbNewLine
        Sql &= " 				ALTER TABLE TB_ORCAMENTOS_REMOTO " & vbNewLine
        Sql &= " 					ADD TRA_NVOL VARCHAR(60) " & vbNewLine
        Sql &= " 	    END " & vbNewLine
        Sql &= " 		 IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'TRA_PESOL' AND OBJECT_ID =  " & vbNewLine
        Sql &= " 							 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ORCAMENTOS_REMOTO')) " & vbNewLine
        Sql &= " 	    BEGIN " & vbNewLine
        Sql &= " 				ALTER TABLE TB_ORCAMENTOS_REMOTO " & vbNewLine
        Sql &= " 					ADD TRA_PESOL DECIMAL(15, 3) " & vbNewLine
        Sql &= " 	    END " & vbNewLine
        Sql &= " 		 IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'TRA_PESOB' AND OBJECT_ID =  " & vbNewLine
        Sql &= " 							 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ORCAMENTOS_REMOTO')) " & vbNewLine
        Sql &= " 	    BEGIN " & vbNewLine
        Sql &= " 				ALTER TABLE TB_ORCAMENTOS_REMOTO " & vbNewLine
        Sql &= " 					ADD TRA_PESOB DECIMAL(15, 3) " & vbNewLine
        Sql &= " 	    END " & vbNewLine
        Sql &= " 		 IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DTA_DOWN_REMOTO' AND OBJECT_ID =  " & vbNewLine
        Sql &= " 							 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ORCAMENTOS_REMOTO')) " & vbNewLine
        Sql &= " 	    BEGIN " & vbNewLine
        Sql &= " 				ALTER TABLE TB_ORCAMENTOS_REMOTO " & vbNewLine
        Sql &= " 					ADD DTA_DOWN_REMOTO DATETIME " & vbNewLine
        Sql &= " 	    END " & vbNewLine
        Sql &= " 		 IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_LOJA_ORIGEM' AND OBJECT_ID =  " & vbNewLine
        Sql &= " 							 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ORCAMENTOS_REMOTO')) " & vbNewLine
        Sql &= " 	    BEGIN " & vbNewLine
        Sql &= " 				ALTER TABLE TB_ORCAMENTOS_REMOTO " & vbNewLine
        ' Last guarded block; a new column needs a block of the same shape, with the same type as
        ' in CREATE TABLE, inside this ELSE branch before its closing END.
        Sql &= " 					ADD COD_LOJA_ORIGEM VARCHAR(10) " & vbNewLine
        Sql &= " 	    END " & vbNewLine
        Sql &= "  " & vbNewLine
        ' Closes the ELSE branch; everything after this point runs whether the table was just
        ' created or already existed.
        Sql &= "  END " & vbNewLine
        Sql &= "  " & vbNewLine
        ' The primary-key step sits outside the IF/ELSE and runs its own checks: the table must
        ' exist, and no object in sys.objects may already be named TB_ORCAMENTOS_REMOTO_PK.
        ' Constraints are listed in sys.objects, so once the key exists this test skips the ALTER
        ' on every later run.
        Sql &= " IF EXISTS(SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_ORCAMENTOS_REMOTO') AND" & vbNewLine
        Sql &= "   NOT EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_ORCAMENTOS_REMOTO_PK') " & vbNewLine
        Sql &= "  BEGIN" & vbNewLine
        Sql &= "        ALTER TABLE TB_ORCAMENTOS_REMOTO " & vbNewLine
        ' The key is COD_LOJA, NRO_ORCAMENTO, DTA_ORCAMENTO in that order, so one NRO_ORCAMENTO
        ' may repeat under different COD_LOJA or DTA_ORCAMENTO values: ('01','100',d1) and
        ' ('02','100',d1) are both accepted, while a second ('01','100',d1) fails with a
        ' duplicate-key error. With no NONCLUSTERED keyword SQL Server makes the key clustered
        ' when the table has no clustered index yet.
        Sql &= "  		   ADD CONSTRAINT TB_ORCAMENTOS_REMOTO_PK PRIMARY KEY (COD_LOJA,  " & vbNewLine
        Sql &= "  												               NRO_ORCAMENTO, " & vbNewLine
        Sql &= "  												               DTA_ORCAMENTO)  " & vbNewLine
        ' The text holds no GO separator, so the whole script can run as one batch, for example as
        ' the CommandText of a single SqlCommand.
        Sql &= " END " & vbNewLine

        ' Returns the complete script; nothing is executed here, and because the function reads no
        ' outside state each call builds the same text.
        Return Sql


    End Function


End Class
