' Builds the SQL Server script that brings the TB_ITENS_ORCAMENTO table to one fixed shape and
' hands it back as text without running it. The script runs in three stages. If the table is
' missing, it creates the table with every column. If the table exists, it adds each missing
' column and drops a set of retired columns, so an old table ends up with the same columns as a
' new one. Last, on either path, it adds the composite primary key if no object with that
' constraint name exists. Every step first checks the system catalogs, so running the script again
' changes nothing. The only state is the local string that the function builds and returns.
Partial Public Class Script

#Region "Scripts de Atualização"

#Region "Tabelas"

    ''' <summary>
    ''' Takes no input and returns the same text on every call, because the whole script is built
    ''' from fixed literals. It only assembles a string: it opens no connection and runs nothing, so
    ''' the caller must execute the result. Being Private Shared, it can be called inside Script
    ''' without an instance. The text has no GO separators, so it can be sent as one command. Its
    ''' steps are guarded by catalog checks, so it suits both a brand-new database and one that
    ''' already holds an older form of the table.
    ''' </summary>
    Private Shared Function Itens_Orcamento() As String
        ' Holds the script as it grows. Each later += appends a chunk in order, and the T-SQL is
        ' only valid as a whole: the ELSE block opened in the second chunk is closed only at the
        ' end of the fifth chunk. Chunks must therefore stay contiguous and in this order.
        ' Reordering or dropping one would leave a BEGIN without its END, or push statements out
        ' of the ELSE branch.
        Dim DDL As String

        ' First branch: the table is created only when SYS.TABLES has no row with this name. The
        ' table is found by name alone, with no schema filter. On this path the table gets its
        ' full column list at once, and the five key columns are declared NOT NULL, which the
        ' primary key added at the end requires. None of the columns dropped in the ELSE branch
        ' appear here, so a fresh table needs no cleanup. For scale, DECIMAL(5,2) holds up to
        ' 999.99, which suits the PER_ percentages. DECIMAL(12,4) holds up to 99,999,999.9999,
        ' used for the money and quantity columns. The vbNewLine after each fragment keeps the
        ' generated script one SQL line per source line.
        DDL = " IF NOT EXISTS ( SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_ITENS_ORCAMENTO') " & vbNewLine &
              " BEGIN " & vbNewLine &
              " 		CREATE TABLE TB_ITENS_ORCAMENTO( " & vbNewLine &
              " 					COD_LOJA VARCHAR(10) NOT NULL,  " & vbNewLine &
              " 					COD_PRODUTO VARCHAR(14) NOT NULL,  " & vbNewLine &
              " 					NRO_ORCAMENTO VARCHAR(15) NOT NULL,    " & vbNewLine &
              " 					DTA_ORCAMENTO DATETIME NOT NULL,  " & vbNewLine &
              " 					IDE_SEQFIS INT NOT NULL,  " & vbNewLine &
              " 					DSC_PRODUTO VARCHAR(50),  " & vbNewLine &
              " 					PER_DESC_1 DECIMAL(5,2),  " & vbNewLine &
              " 					PER_DESC_2 DECIMAL(5,2),  " & vbNewLine &
              " 					PER_DESC_3 DECIMAL(5,2),  " & vbNewLine &
              " 					VLR_DESC_1 DECIMAL(12,4),  " & vbNewLine &
              " 					VLR_DESC_2 DECIMAL(12,4),  " & vbNewLine &
              " 					VLR_DESC_3 DECIMAL(12,4),  " & vbNewLine &
              " 					COD_VENDEDOR VARCHAR(5),   " & vbNewLine &
              " 					VLR_ITEM DECIMAL(12,4),  " & vbNewLine &
              " 					VLR_LIQUIDO DECIMAL(12,4),  " & vbNewLine &
              " 					VLR_REEMBOLSO DECIMAL(12,4),  " & vbNewLine &
              " 					STS_ITEM_ORCAMENTO VARCHAR(1),   " & vbNewLine &
              " 					DIA_DURACAO INT,  " & vbNewLine &
              " 					DTA_DURACAO DATETIME,   " & vbNewLine &
              " 					QTD_ATENDIDO DECIMAL(12,4),  " & vbNewLine &
              " 					QTD_PEDIDO DECIMAL(12,4),   " & vbNewLine &
              " 					NRO_LOTE VARCHAR(20),  " & vbNewLine &
              " 					DTA_ULT_ALTERACAO DATETIME,  " & vbNewLine &
              "              COD_CPG VARCHAR(3), " & vbNewLine &
              " 					COD_ADMINISTRADOR VARCHAR(10),   " & vbNewLine &
              " 					COD_PROMOCAO VARCHAR(7), " & vbNewLine &
              " 					NRO_TROCA VARCHAR(15), " & vbNewLine &
              "              DTA_VENCIMENTO DATETIME, " & vbNewLine &
              "              DTA_FABRICACAO DATETIME, " & vbNewLine &
              "              STS_PBM VARCHAR(2), " & vbNewLine &
              "              DTA_TRANSACAO DATETIME, " & vbNewLine &
              "              DSC_OPERADORA VARCHAR(30), " & vbNewLine &
              "              DSC_ADMINISTRACAO VARCHAR(30), " & vbNewLine &
              "              FLG_OPERACAO VARCHAR(2), " & vbNewLine &
              "              NRO_CARTAO VARCHAR(50), " & vbNewLine &
              "              NRO_NSU VARCHAR(50), " & vbNewLine &
              "              NRO_AUTORIZACAO VARCHAR(50), " & vbNewLine &
              "              VLR_LIMITE DECIMAL(12,3), " & vbNewLine &
              "              COD_LOJA_TROCA VARCHAR(10), " & vbNewLine &
              "              DTA_TROCA DATETIME, " & vbNewLine &
              "              QTD_IMPRIME INT, " & vbNewLine &
              "              PER_FCP DECIMAL (5,2), " & vbNewLine &
              "              NRO_MOV_LOTE VARCHAR(15), " & vbNewLine &
              "              DTA_MOV_LOTE DATETIME) " & vbNewLine &
              " End " & vbNewLine
        ' ELSE branch: this runs only when the table already exists, and it brings the table up to
        ' the CREATE list column by column. Each guard looks up the table's OBJECT_ID by name,
        ' then looks for the column in SYS.COLUMNS, and runs ALTER TABLE ... ADD only if the
        ' column is absent. Existing columns and their data are never touched. Each column in the
        ' CREATE statement above has a guard in this branch with the same type and nullability, so
        ' both paths end with the same definitions. For example, a table that lacks only
        ' DSC_PRODUTO gets exactly one ADD DSC_PRODUTO VARCHAR(50), and every other guard
        ' evaluates false.
        DDL += " Else " & vbNewLine &
               " BEGIN " & vbNewLine &
               " 	  If Not EXISTS(Select NAME FROM SYS.COLUMNS WHERE NAME = 'COD_LOJA' AND OBJECT_ID =  " & vbNewLine &
               " 						   (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ITENS_ORCAMENTO')) " & vbNewLine &
               " 	  BEGIN " & vbNewLine &
               " 			ALTER TABLE TB_ITENS_ORCAMENTO " & vbNewLine &
               " 				ADD COD_LOJA VARCHAR(10) NOT NULL " & vbNewLine &
               " 	  END " & vbNewLine &
               " 	  IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_PRODUTO' AND OBJECT_ID =  " & vbNewLine &
               " 						   (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ITENS_ORCAMENTO')) " & vbNewLine &
               " 	  BEGIN " & vbNewLine &
               " 			ALTER TABLE TB_ITENS_ORCAMENTO " & vbNewLine &
               " 				ADD COD_PRODUTO VARCHAR(14) NOT NULL " & vbNewLine &
               " 	  END " & vbNewLine &
               " 	  IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'NRO_ORCAMENTO' AND OBJECT_ID =  " & vbNewLine &
               " 						   (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ITENS_ORCAMENTO')) " & vbNewLine &
               " 	  BEGIN " & vbNewLine &
               " 			ALTER TABLE TB_ITENS_ORCAMENTO " & vbNewLine &
               " 				ADD NRO_ORCAMENTO VARCHAR(15) NOT NULL   " & vbNewLine &
               " 	  END " & vbNewLine &
               " 	  IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DTA_ORCAMENTO' AND OBJECT_ID =  " & vbNewLine &
               " 						   (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ITENS_ORCAMENTO')) " & vbNewLine &
               " 	  BEGIN " & vbNewLine &
               " 			ALTER TABLE TB_ITENS_ORCAMENTO " & vbNewLine &
               " 				ADD DTA_ORCAMENTO DATETIME NOT NULL " & vbNewLine &
               " 	  END " & vbNewLine &
               " 	  IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'IDE_SEQFIS' AND OBJECT_ID =  " & vbNewLine &
               " 						   (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ITENS_ORCAMENTO')) " & vbNewLine &
               " 	  BEGIN " & vbNewLine &
               " 			ALTER TABLE TB_ITENS_ORCAMENTO " & vbNewLine &
               " 				ADD IDE_SEQFIS INT NOT NULL " & vbNewLine &
               " 	  END " & vbNewLine &
               " 	  IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DSC_PRODUTO' AND OBJECT_ID =  " & vbNewLine &
               " 						   (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ITENS_ORCAMENTO')) " & vbNewLine &
               " 	  BEGIN " & vbNewLine &
               "  			ALTER TABLE TB_ITENS_ORCAMENTO " & vbNewLine &
               "  				ADD DSC_PRODUTO VARCHAR(50) " & vbNewLine &
               "  	  END " & vbNewLine &
               " 	  IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'PER_DESC_1' AND OBJECT_ID =  " & vbNewLine &
               " 						   (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ITENS_ORCAMENTO')) " & vbNewLine &
               " 	  BEGIN " & vbNewLine &
               " 			ALTER TABLE TB_ITENS_ORCAMENTO " & vbNewLine &
               " 				ADD PER_DESC_1 DECIMAL(5,2)  " & vbNewLine &
               " 	  END " & vbNewLine &
               " 	  IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'PER_DESC_2' AND OBJECT_ID =  " & vbNewLine &
               " 						   (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ITENS_ORCAMENTO')) " & vbNewLine &
               " 	  BEGIN " & vbNewLine &
               " 			ALTER TABLE TB_ITENS_ORCAMENTO " & vbNewLine &
               " 				ADD PER_DESC_2 DECIMAL(5,2) " & vbNewLine &
               " 	  END " & vbNewLine &
               " 	  IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'PER_DESC_3' AND OBJECT_ID =  " & vbNewLine &
               " 						   (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ITENS_ORCAMENTO')) " & vbNewLine &
               " 	  BEGIN " & vbNewLine &
               " 			ALTER TABLE TB_ITENS_ORCAMENTO " & vbNewLine &
               " 				ADD PER_DESC_3 DECIMAL(5,2) " & vbNewLine &
               " 	  END " & vbNewLine &
               " 	  IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'VLR_DESC_1' AND OBJECT_ID =  " & vbNewLine &
               " 						   (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ITENS_ORCAMENTO')) " & vbNewLine &
               " 	  BEGIN " & vbNewLine &
               " 			ALTER TABLE TB_ITENS_ORCAMENTO " & vbNewLine &
               " 				ADD VLR_DESC_1 DECIMAL(12,4) " & vbNewLine &
               " 	  END " & vbNewLine &
               " 	  IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'VLR_DESC_2' AND OBJECT_ID =  " & vbNewLine &
               " 						   (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ITENS_ORCAMENTO')) " & vbNewLine &
               " 	  BEGIN " & vbNewLine &
               " 			ALTER TABLE TB_ITENS_ORCAMENTO " & vbNewLine &
               " 				ADD VLR_DESC_2 DECIMAL(12,4) " & vbNewLine &
               " 	  END " & vbNewLine &
               " 	  IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'VLR_DESC_3' AND OBJECT_ID =  " & vbNewLine &
               " 						   (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ITENS_ORCAMENTO')) " & vbNewLine &
               " 	  BEGIN " & vbNewLine &
               " 			ALTER TABLE TB_ITENS_ORCAMENTO " & vbNewLine &
               " 				ADD VLR_DESC_3 DECIMAL(12,4) " & vbNewLine &
               " 	  END " & vbNewLine &
               " 	  IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_VENDEDOR' AND OBJECT_ID =  " & vbNewLine &
               " 						   (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ITENS_ORCAMENTO')) " & vbNewLine &
               " 	  BEGIN " & vbNewLine &
               " 			ALTER TABLE TB_ITENS_ORCAMENTO " & vbNewLine &
               " 				ADD COD_VENDEDOR VARCHAR(5) " & vbNewLine &
               " 	  END " & vbNewLine &
               " 	  IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'VLR_ITEM' AND OBJECT_ID =  " & vbNewLine &
               " 						   (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ITENS_ORCAMENTO')) " & vbNewLine &
               " 	  BEGIN " & vbNewLine &
               " 			ALTER TABLE TB_ITENS_ORCAMENTO " & vbNewLine &
               " 				ADD VLR_ITEM DECIMAL(12,4) " & vbNewLine &
               " 	  END " & vbNewLine &
               " 	  IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'VLR_LIQUIDO' AND OBJECT_ID =  " & vbNewLine &
               " 						   (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ITENS_ORCAMENTO')) " & vbNewLine &
               " 	  BEGIN " & vbNewLine &
               " 			ALTER TABLE TB_ITENS_ORCAMENTO " & vbNewLine &
               " 				ADD VLR_LIQUIDO DECIMAL(12,4)  " & vbNewLine &
               " 	  END " & vbNewLine
        ' Still inside the ELSE branch. From here on, the adds are mixed with IF EXISTS ... DROP
        ' COLUMN steps. The drops target columns that are not in the CREATE list, so an upgraded
        ' table loses them and matches a freshly created one. Each guard tests a single column and
        ' no step depends on another, so their relative order does not change the outcome. Traced
        ' example: on a table that still has NRO_CRM and lacks STS_ITEM_ORCAMENTO, the first run
        ' drops NRO_CRM and adds STS_ITEM_ORCAMENTO. A second run finds both guards false and does
        ' nothing.
        DDL += " 	  IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'VLR_REEMBOLSO' AND OBJECT_ID =  " & vbNewLine &
               " 						   (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ITENS_ORCAMENTO')) " & vbNewLine &
               " 	  BEGIN " & vbNewLine &
               " 			ALTER TABLE TB_ITENS_ORCAMENTO " & vbNewLine &
               " 				ADD VLR_REEMBOLSO DECIMAL(12,4)  " & vbNewLine &
               " 	  END " & vbNewLine &
               " 	  IF EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'NRO_CRM' AND OBJECT_ID =  " & vbNewLine &
               " 						   (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ITENS_ORCAMENTO')) " & vbNewLine &
               " 	  BEGIN " & vbNewLine &
               " 			ALTER TABLE TB_ITENS_ORCAMENTO " & vbNewLine &
               " 				DROP COLUMN NRO_CRM " & vbNewLine &
               " 	  END " & vbNewLine &
               " 	  IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'STS_ITEM_ORCAMENTO' AND OBJECT_ID =  " & vbNewLine &
               " 						   (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ITENS_ORCAMENTO')) " & vbNewLine &
               " 	  BEGIN " & vbNewLine &
               " 			ALTER TABLE TB_ITENS_ORCAMENTO " & vbNewLine &
               " 				ADD STS_ITEM_ORCAMENTO VARCHAR(1) " & vbNewLine &
               " 	  END " & vbNewLine &
               " 	  IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DIA_DURACAO' AND OBJECT_ID =  " & vbNewLine &
               " 						   (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ITENS_ORCAMENTO')) " & vbNewLine &
               " 	  BEGIN " & vbNewLine &
               " 			ALTER TABLE TB_ITENS_ORCAMENTO " & vbNewLine &
               " 				ADD DIA_DURACAO INT " & vbNewLine &
               " 	  END " & vbNewLine &
               " 	  IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DTA_DURACAO' AND OBJECT_ID =  " & vbNewLine &
               " 						   (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ITENS_ORCAMENTO')) " & vbNewLine &
               " 	  BEGIN " & vbNewLine &
               " 			ALTER TABLE TB_ITENS_ORCAMENTO " & vbNewLine &
               " 				ADD DTA_DURACAO DATETIME " & vbNewLine &
               " 	  END " & vbNewLine &
               " 	  IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'QTD_ATENDIDO' AND OBJECT_ID =  " & vbNewLine &
               " 						   (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ITENS_ORCAMENTO')) " & vbNewLine &
               " 	  BEGIN " & vbNewLine &
               " 			ALTER TABLE TB_ITENS_ORCAMENTO " & vbNewLine &
               " 				ADD QTD_ATENDIDO DECIMAL(12,4) " & vbNewLine &
               " 	  END " & vbNewLine &
               " 	  IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'QTD_PEDIDO' AND OBJECT_ID =  " & vbNewLine &
               " 						   (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ITENS_ORCAMENTO')) " & vbNewLine &
               " 	  BEGIN " & vbNewLine &
               " 			ALTER TABLE TB_ITENS_ORCAMENTO " & vbNewLine &
               " 				ADD QTD_PEDIDO DECIMAL(12,4)   " & vbNewLine &
               " 	  END " & vbNewLine &
               " 	  IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'NRO_LOTE' AND OBJECT_ID =  " & vbNewLine &
               " 						   (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ITENS_ORCAMENTO')) " & vbNewLine &
               " 	  BEGIN " & vbNewLine &
               " 			ALTER TABLE TB_ITENS_ORCAMENTO " & vbNewLine &
               " 				ADD NRO_LOTE VARCHAR(20) " & vbNewLine &
               " 	  END " & vbNewLine &
               " 	  IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DTA_ULT_ALTERACAO' AND OBJECT_ID =  " & vbNewLine &
               " 						   (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ITENS_ORCAMENTO')) " & vbNewLine &
               " 	  BEGIN " & vbNewLine &
               " 			ALTER TABLE TB_ITENS_ORCAMENTO " & vbNewLine &
               " 				ADD DTA_ULT_ALTERACAO DATETIME " & vbNewLine &
               " 	  END " & vbNewLine &
               " 	  IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_ADMINISTRADOR' AND OBJECT_ID =  " & vbNewLine &
               " 						   (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ITENS_ORCAMENTO')) " & vbNewLine &
               " 	  BEGIN " & vbNewLine &
               " 			ALTER TABLE TB_ITENS_ORCAMENTO " & vbNewLine &
               " 				ADD COD_ADMINISTRADOR VARCHAR(10)   " & vbNewLine &
               " 	  END " & vbNewLine &
               " 	  IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_PROMOCAO' AND OBJECT_ID =  " & vbNewLine &
               " 						   (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ITENS_ORCAMENTO')) " & vbNewLine &
               " 	  BEGIN " & vbNewLine &
               " 			ALTER TABLE TB_ITENS_ORCAMENTO " & vbNewLine &
               " 				ADD COD_PROMOCAO VARCHAR(7) " & vbNewLine &
               " 	  END " & vbNewLine &
               " 	  IF EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'NRO_RECEITA' AND OBJECT_ID =  " & vbNewLine &
               " 						   (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ITENS_ORCAMENTO')) " & vbNewLine &
               " 	  BEGIN " & vbNewLine &
               " 			ALTER TABLE TB_ITENS_ORCAMENTO " & vbNewLine &
               " 				DROP COLUMN NRO_RECEITA  " & vbNewLine &
               " 	  END " & vbNewLine &
               " 	  IF EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DTA_RECEITA' AND OBJECT_ID =  " & vbNewLine &
               " 						   (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ITENS_ORCAMENTO')) " & vbNewLine &
               " 	  BEGIN " & vbNewLine &
               " 			ALTER TABLE TB_ITENS_ORCAMENTO " & vbNewLine &
               " 				DROP COLUMN DTA_RECEITA " & vbNewLine &
               " 	  END " & vbNewLine &
               " 	  IF EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DSC_COMPRADOR' AND OBJECT_ID =  " & vbNewLine &
               " 						   (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ITENS_ORCAMENTO')) " & vbNewLine &
               " 	  BEGIN " & vbNewLine &
               " 			ALTER TABLE TB_ITENS_ORCAMENTO " & vbNewLine &
               " 				DROP COLUMN DSC_COMPRADOR " & vbNewLine &
               " 	  END " & vbNewLine &
               " 	  IF EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DSC_ENDERECO_COMPRADOR' AND OBJECT_ID =  " & vbNewLine &
               " 						   (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ITENS_ORCAMENTO')) " & vbNewLine &
               " 	  BEGIN " & vbNewLine &
               " 			ALTER TABLE TB_ITENS_ORCAMENTO " & vbNewLine &
               " 				DROP COLUMN DSC_ENDERECO_COMPRADOR  " & vbNewLine &
               " 	  END " & vbNewLine &
               " 	  IF EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'NRO_COMPRADOR' AND OBJECT_ID =  " & vbNewLine &
               " 						   (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ITENS_ORCAMENTO')) " & vbNewLine &
               " 	  BEGIN " & vbNewLine &
               " 			ALTER TABLE TB_ITENS_ORCAMENTO " & vbNewLine &
               " 				DROP COLUMN NRO_COMPRADOR " & vbNewLine &
               " 	  END " & vbNewLine &
               " 	  IF EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'FLG_SEXO_PACIENTE' AND OBJECT_ID =  " & vbNewLine &
               " 						   (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ITENS_ORCAMENTO')) " & vbNewLine &
               " 	  BEGIN " & vbNewLine &
               " 			ALTER TABLE TB_ITENS_ORCAMENTO " & vbNewLine &
               " 				DROP COLUMN  FLG_SEXO_PACIENTE " & vbNewLine &
               " 	  END " & vbNewLine &
               " 	  IF EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DSC_PACIENTE' AND OBJECT_ID =  " & vbNewLine &
               " 						   (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ITENS_ORCAMENTO')) " & vbNewLine &
               " 	  BEGIN " & vbNewLine &
               " 			ALTER TABLE TB_ITENS_ORCAMENTO " & vbNewLine &
               " 				DROP COLUMN DSC_PACIENTE " & vbNewLine &
               " 	  END " & vbNewLine &
               " 	  IF EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_DOENCA' AND OBJECT_ID =  " & vbNewLine &
               " 						   (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ITENS_ORCAMENTO')) " & vbNewLine &
               " 	  BEGIN " & vbNewLine &
               " 			ALTER TABLE TB_ITENS_ORCAMENTO " & vbNewLine &
               " 				DROP COLUMN COD_DOENCA " & vbNewLine &
               " 	  END " & vbNewLine &
               " 	  IF EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'FLG_PROLONGADO' AND OBJECT_ID =  " & vbNewLine &
               " 						   (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ITENS_ORCAMENTO')) " & vbNewLine &
               " 	  BEGIN " & vbNewLine &
               " 			ALTER TABLE TB_ITENS_ORCAMENTO " & vbNewLine &
               " 				DROP COLUMN FLG_PROLONGADO  " & vbNewLine &
               " 	  END " & vbNewLine &
               " 	  IF EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'NRO_IDADE' AND OBJECT_ID =  " & vbNewLine &
               " 						   (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ITENS_ORCAMENTO')) " & vbNewLine &
               " 	  BEGIN " & vbNewLine &
               " 			ALTER TABLE TB_ITENS_ORCAMENTO " & vbNewLine &
               " 				DROP COLUMN NRO_IDADE  " & vbNewLine &
               " 	  END " & vbNewLine
        ' Continues the ELSE branch with more drops of retired columns. In between are the adds
        ' for COD_CPG, NRO_TROCA, DTA_VENCIMENTO and DTA_FABRICACAO, which sit in the CREATE list
        ' in a different order than here. Column order only matters for a fresh table, because ADD
        ' always appends at the end. The fragment that drops DSC_ORGAO_COMPRADOR has no trailing
        ' space, so the vbNewLine after it is what separates the column name from the END that
        ' follows.
        DDL += " 	  IF EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'UF_COMPRADOR' AND OBJECT_ID =  " & vbNewLine &
               " 						   (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ITENS_ORCAMENTO')) " & vbNewLine &
               " 	  BEGIN " & vbNewLine &
               " 			ALTER TABLE TB_ITENS_ORCAMENTO " & vbNewLine &
               " 				DROP COLUMN UF_COMPRADOR  " & vbNewLine &
               " 	  END " & vbNewLine &
               " 	  IF EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DSC_ORGAO_COMPRADOR' AND OBJECT_ID =  " & vbNewLine &
               " 						   (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ITENS_ORCAMENTO')) " & vbNewLine &
               " 	  BEGIN " & vbNewLine &
               " 			ALTER TABLE TB_ITENS_ORCAMENTO " & vbNewLine &
               " 				DROP COLUMN DSC_ORGAO_COMPRADOR" & vbNewLine &
               " 	  END " & vbNewLine &
               " 	  IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_CPG' AND OBJECT_ID =  " & vbNewLine &
               " 						   (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ITENS_ORCAMENTO')) " & vbNewLine &
               " 	  BEGIN " & vbNewLine &
               " 			ALTER TABLE TB_ITENS_ORCAMENTO " & vbNewLine &
               " 				ADD COD_CPG VARCHAR(3) " & vbNewLine &
               " 	  END " & vbNewLine &
               " 	  IF EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_TIPO_DOCUMENTO' AND OBJECT_ID =  " & vbNewLine &
               " 						   (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ITENS_ORCAMENTO')) " & vbNewLine &
               " 	  BEGIN " & vbNewLine &
               " 			ALTER TABLE TB_ITENS_ORCAMENTO " & vbNewLine &
               " 				DROP COLUMN COD_TIPO_DOCUMENTO " & vbNewLine &
               " 	  END " & vbNewLine &
               " 	  IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'NRO_TROCA' AND OBJECT_ID =  " & vbNewLine &
               " 						   (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ITENS_ORCAMENTO')) " & vbNewLine &
               " 	  BEGIN " & vbNewLine &
               " 			ALTER TABLE TB_ITENS_ORCAMENTO " & vbNewLine &
               " 				ADD NRO_TROCA VARCHAR(15) " & vbNewLine &
               " 	  END " & vbNewLine &
               " 	  IF EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'QTD_RECEITA' AND OBJECT_ID =  " & vbNewLine &
               " 						   (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ITENS_ORCAMENTO')) " & vbNewLine &
               " 	  BEGIN " & vbNewLine &
               " 			ALTER TABLE TB_ITENS_ORCAMENTO " & vbNewLine &
               " 				DROP COLUMN QTD_RECEITA " & vbNewLine &
               " 	  END " & vbNewLine &
               " 	  IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DTA_VENCIMENTO' AND OBJECT_ID =  " & vbNewLine &
               " 						   (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ITENS_ORCAMENTO')) " & vbNewLine &
               " 	  BEGIN " & vbNewLine &
               " 			ALTER TABLE TB_ITENS_ORCAMENTO " & vbNewLine &
               " 				ADD DTA_VENCIMENTO DATETIME   " & vbNewLine &
               " 	  END " & vbNewLine &
               " 	  IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DTA_FABRICACAO' AND OBJECT_ID =  " & vbNewLine &
               " 						   (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ITENS_ORCAMENTO')) " & vbNewLine &
               " 	  BEGIN " & vbNewLine &
               " 			ALTER TABLE TB_ITENS_ORCAMENTO " & vbNewLine &
               " 				ADD DTA_FABRICACAO DATETIME   " & vbNewLine &
               " 	  END " & vbNewLine
        ' Same guard-then-add pattern for the STS_PBM to VLR_LIMITE columns, written with
        ' different indentation. SQL Server ignores that whitespace, so the layout has no effect
        ' on the result. VLR_LIMITE uses DECIMAL(12,3) on both paths: three decimal places and up
        ' to 999,999,999.999. The other value columns use four decimal places with a maximum of
        ' 99,999,999.9999. A type change must be made in both places, because an existing column
        ' is never altered, only added when missing.
        DDL += "      IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'STS_PBM' AND  " & vbNewLine &
               " 					 OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ITENS_ORCAMENTO')) " & vbNewLine &
               "      BEGIN " & vbNewLine &
               " 		     ALTER TABLE TB_ITENS_ORCAMENTO " & vbNewLine &
               " 			      ADD STS_PBM VARCHAR(2) " & vbNewLine &
               "      END " & vbNewLine &
               "      IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DTA_TRANSACAO' AND  " & vbNewLine &
               " 		  			 OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ITENS_ORCAMENTO')) " & vbNewLine &
               "      BEGIN " & vbNewLine &
               " 		     ALTER TABLE TB_ITENS_ORCAMENTO " & vbNewLine &
               " 			     ADD DTA_TRANSACAO DATETIME " & vbNewLine &
               "      END " & vbNewLine &
               "      IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DSC_OPERADORA' AND  " & vbNewLine &
               " 					 OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ITENS_ORCAMENTO')) " & vbNewLine &
               "      BEGIN " & vbNewLine &
               " 		     ALTER TABLE TB_ITENS_ORCAMENTO " & vbNewLine &
               " 			     ADD DSC_OPERADORA VARCHAR(30) " & vbNewLine &
               "      END " & vbNewLine &
               "      IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DSC_ADMINISTRACAO' AND  " & vbNewLine &
               " 					 OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ITENS_ORCAMENTO')) " & vbNewLine &
               "      BEGIN " & vbNewLine &
               " 		     ALTER TABLE TB_ITENS_ORCAMENTO " & vbNewLine &
               " 			     ADD DSC_ADMINISTRACAO VARCHAR(30) " & vbNewLine &
               "      END " & vbNewLine &
               "      IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'FLG_OPERACAO' AND  " & vbNewLine &
               " 					 OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ITENS_ORCAMENTO')) " & vbNewLine &
               "      BEGIN " & vbNewLine &
               " 		     ALTER TABLE TB_ITENS_ORCAMENTO " & vbNewLine &
               " 			     ADD FLG_OPERACAO VARCHAR(2) " & vbNewLine &
               "      END " & vbNewLine &
               "      IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'NRO_CARTAO' AND  " & vbNewLine &
               " 					 OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ITENS_ORCAMENTO')) " & vbNewLine &
               "      BEGIN " & vbNewLine &
               " 		     ALTER TABLE TB_ITENS_ORCAMENTO " & vbNewLine &
               " 			     ADD NRO_CARTAO VARCHAR(50) " & vbNewLine &
               "      END " & vbNewLine &
               "      IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'NRO_NSU' AND  " & vbNewLine &
               " 					 OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ITENS_ORCAMENTO')) " & vbNewLine &
               "      BEGIN " & vbNewLine &
               " 		     ALTER TABLE TB_ITENS_ORCAMENTO " & vbNewLine &
               " 			     ADD NRO_NSU VARCHAR(50) " & vbNewLine &
               "      END " & vbNewLine &
               "      IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'NRO_AUTORIZACAO' AND  " & vbNewLine &
               " 					 OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ITENS_ORCAMENTO')) " & vbNewLine &
               "      BEGIN " & vbNewLine &
               " 		     ALTER TABLE TB_ITENS_ORCAMENTO " & vbNewLine &
               " 			     ADD NRO_AUTORIZACAO VARCHAR(50) " & vbNewLine &
               "      END " & vbNewLine &
               "      IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'VLR_LIMITE' AND  " & vbNewLine &
               " 					 OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ITENS_ORCAMENTO')) " & vbNewLine &
               "      BEGIN " & vbNewLine &
               " 	      	ALTER TABLE TB_ITENS_ORCAMENTO " & vbNewLine &
               " 			     ADD VLR_LIMITE DECIMAL(12,3) " & vbNewLine &
               "      END " & vbNewLine
        ' Last adds of the ELSE branch. The final END closes the BEGIN opened after ELSE in the
        ' second chunk. Any new guarded column belongs before that END. A statement placed after
        ' it would run on both paths, including right after CREATE TABLE. A column added to the
        ' CREATE list also needs a matching guarded ADD here, or existing databases will never
        ' receive it.
        DDL += "      IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_LOJA_TROCA' AND  " & vbNewLine &
               " 					 OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ITENS_ORCAMENTO')) " & vbNewLine &
               "      BEGIN " & vbNewLine &
               " 	      	ALTER TABLE TB_ITENS_ORCAMENTO " & vbNewLine &
               " 			     ADD COD_LOJA_TROCA VARCHAR(10) " & vbNewLine &
               "      END " & vbNewLine &
               "      IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DTA_TROCA' AND  " & vbNewLine &
               " 					 OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ITENS_ORCAMENTO')) " & vbNewLine &
               "      BEGIN " & vbNewLine &
               " 	      	ALTER TABLE TB_ITENS_ORCAMENTO " & vbNewLine &
               " 			     ADD DTA_TROCA DATETIME " & vbNewLine &
               "      END " & vbNewLine &
               "      IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'QTD_IMPRIME' AND  " & vbNewLine &
               " 					 OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ITENS_ORCAMENTO')) " & vbNewLine &
               "      BEGIN " & vbNewLine &
               " 	      	ALTER TABLE TB_ITENS_ORCAMENTO " & vbNewLine &
               " 			     ADD QTD_IMPRIME INT " & vbNewLine &
               "      END " & vbNewLine &
               "      IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'PER_FCP' AND  " & vbNewLine &
               " 					 OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ITENS_ORCAMENTO')) " & vbNewLine &
               "      BEGIN " & vbNewLine &
               " 	      	ALTER TABLE TB_ITENS_ORCAMENTO " & vbNewLine &
               " 			     ADD PER_FCP DECIMAL(5,2) " & vbNewLine &
               "      END " & vbNewLine &
               "      IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'NRO_MOV_LOTE' AND  " & vbNewLine &
               " 					 OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ITENS_ORCAMENTO')) " & vbNewLine &
               "      BEGIN " & vbNewLine &
               " 	      	ALTER TABLE TB_ITENS_ORCAMENTO " & vbNewLine &
               " 			     ADD NRO_MOV_LOTE VARCHAR(15) " & vbNewLine &
               "      END " & vbNewLine &
               "      IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DTA_MOV_LOTE' AND  " & vbNewLine &
               " 					 OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ITENS_ORCAMENTO')) " & vbNewLine &
               "      BEGIN " & vbNewLine &
               " 	      	ALTER TABLE TB_ITENS_ORCAMENTO " & vbNewLine &
               " 			     ADD DTA_MOV_LOTE DATETIME " & vbNewLine &
               "      END " & vbNewLine &
               " END " & vbNewLine
        ' Runs after the IF/ELSE on both paths. It is placed last so that the five key columns
        ' exist before the constraint that uses them is created. The guard searches SYS.OBJECTS by
        ' constraint name only, not by table. Any object already named TB_ITENS_ORCAMENTO_PK
        ' therefore skips this step. The key spans store, product, quote number, quote date and
        ' IDE_SEQFIS, so the same product can appear in one quote on several rows if IDE_SEQFIS
        ' differs. Traced example: on an empty database the first run creates the table and then
        ' the key. A second run skips the CREATE, all column guards and this step.
        DDL += " IF NOT EXISTS( SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_ITENS_ORCAMENTO_PK') " & vbNewLine &
               "  BEGIN " & vbNewLine &
               "  		ALTER TABLE TB_ITENS_ORCAMENTO " & vbNewLine &
               "  			ADD CONSTRAINT TB_ITENS_ORCAMENTO_PK PRIMARY KEY (COD_LOJA,  " & vbNewLine &
               "  															     COD_PRODUTO,  " & vbNewLine &
               "  															     NRO_ORCAMENTO,  " & vbNewLine &
               "  															     DTA_ORCAMENTO, " & vbNewLine &
               "  															     IDE_SEQFIS) " & vbNewLine &
               " END " & vbNewLine

        ' Returns the complete script as one string. Nothing has touched the database at this
        ' point. The result only takes effect when the caller executes it, and because every step
        ' is guarded, the same text can be executed repeatedly.
        Return DDL
    End Function

#End Region


#End Region

End Class
