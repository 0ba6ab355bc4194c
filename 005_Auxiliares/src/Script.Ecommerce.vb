' Builds SQL Server scripts as strings that create or extend tables for fiscal reduction records
' and for e-commerce orders, order items, raw order payloads and per-store e-commerce settings.
' Each private shared function only returns text and runs nothing, so the caller must execute the
' result against the database. Ecf writes its whole script by hand. The other functions describe
' columns as CreateTableDefault entries and pass the table name, the key column list and those
' entries to CreateTableDefault.StringCreate. Criar_ECOMC and Criar_ECOMD then append
' AlterColumnName.StringSQLKey output, built from entries that repeat the same key list and a
' constraint name made from the table name plus "_PK".
Option Strict Off
Imports System.Data.SqlClient
Imports Auxiliares.Constantes
Imports System.ServiceProcess
Imports System.IO.Compression
Imports Correios
Imports Newtonsoft

Partial Public Class Script


    ''' <summary>
    ''' Returns one batch that can be run again safely. If TB_ECF is absent it is created with every
    ''' column. If it exists, each column is checked and added on its own when missing. Last, the
    ''' primary key is added unless an object named TB_ECF_PK already exists. Because every step is
    ''' guarded, a second run against an up-to-date database changes nothing.
    ''' </summary>
    Private Shared Function Ecf() As String
        Dim cmd As String = ""

        ' The existence test matches on the table name only, so a TB_ECF in any schema counts as
        ' present and sends execution to the ELSE branch.
        cmd &= " IF NOT EXISTS(SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_ECF') " & vbCrLf
        cmd &= " BEGIN " & vbCrLf
        ' The column list here and the per-column ALTER blocks in the ELSE branch must stay in
        ' step. A column added only here would reach new databases but never existing ones.
        cmd &= " 		CREATE TABLE TB_ECF( " & vbCrLf
        cmd &= " 			DTA_ECF DATETIME NOT NULL, " & vbCrLf
        ' The three NOT NULL columns DTA_ECF, NRO_TERMINAL and COD_LOJA are the ones used for the
        ' primary key at the end. A primary key needs non-null columns, so these must stay NOT
        ' NULL.
        cmd &= " 			NRO_TERMINAL VARCHAR(3) NOT NULL, " & vbCrLf
        cmd &= " 			COD_LOJA VARCHAR(10) NOT NULL, " & vbCrLf
        cmd &= " 			NRO_SERIE VARCHAR(30), " & vbCrLf
        cmd &= " 			DTA_REDUCAO DATETIME, " & vbCrLf
        cmd &= " 			NRO_REINICIO VARCHAR(6), " & vbCrLf
        cmd &= " 			COO_INICIAL VARCHAR(9), " & vbCrLf
        cmd &= " 			COO_FINAL VARCHAR(9), " & vbCrLf
        cmd &= " 			COO_REDUCAOZ VARCHAR(6), " & vbCrLf
        cmd &= " 			NRO_VENDA_INICIAL VARCHAR(7), " & vbCrLf
        cmd &= " 			NRO_VENDA_FINAL VARCHAR(7), " & vbCrLf
        ' DECIMAL(16,2) leaves 14 integer digits and 2 decimals, so the largest total it holds is
        ' 99999999999999.99.
        cmd &= " 			NRO_GTINICIAL DECIMAL(16,2), " & vbCrLf
        cmd &= " 			NRO_GTFINAL DECIMAL(16,2), " & vbCrLf
        cmd &= " 			VLR_BRUTO DECIMAL(16,2), " & vbCrLf
        cmd &= " 			VLR_NAO_FISCAL DECIMAL(16,2), " & vbCrLf
        cmd &= " 			QTD_CANCELADO INT, " & vbCrLf
        cmd &= " 			VLR_ACRESCIMO DECIMAL(16,2), " & vbCrLf
        cmd &= " 			VLR_CANCELAMENTO DECIMAL(16,2), " & vbCrLf
        cmd &= "  			VLR_DESCONTO DECIMAL(16,2), " & vbCrLf
        cmd &= " 			NRO_REDUCAOZ VARCHAR(6), " & vbCrLf
        cmd &= "          NRO_FABRICACAO VARCHAR(50), " & vbCrLf
        cmd &= " 			CCF_INICIAL VARCHAR(6), " & vbCrLf
        cmd &= " 			CCF_FINAL VARCHAR(6)) " & vbCrLf
        cmd &= " END " & vbCrLf
        cmd &= " ELSE " & vbCrLf
        cmd &= " BEGIN " & vbCrLf
        ' Each check looks for the column name limited to TB_ECF's object_id, found by a subquery.
        ' A column of the same name in another table does not stop the add.
        cmd &= " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DTA_ECF' AND  " & vbCrLf
        cmd &= " 								OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ECF')) " & vbCrLf
        cmd &= " 		BEGIN " & vbCrLf
        cmd &= " 			ALTER TABLE TB_ECF " & vbCrLf
        ' This NOT NULL column is added without a DEFAULT, so SQL Server accepts the ALTER only
        ' while TB_ECF has no rows. The same holds for NRO_TERMINAL and COD_LOJA below.
        cmd &= " 				ADD DTA_ECF DATETIME NOT NULL " & vbCrLf
        cmd &= " 		END " & vbCrLf
        cmd &= " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'NRO_TERMINAL' AND  " & vbCrLf
        cmd &= " 								OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ECF')) " & vbCrLf
        cmd &= " 		BEGIN " & vbCrLf
        cmd &= " 			ALTER TABLE TB_ECF " & vbCrLf
        cmd &= " 				ADD NRO_TERMINAL VARCHAR(3) NOT NULL " & vbCrLf
        cmd &= " 		END " & vbCrLf
        cmd &= " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_LOJA' AND  " & vbCrLf
        cmd &= " 								OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ECF')) " & vbCrLf
        cmd &= " 		BEGIN " & vbCrLf
        cmd &= " 			ALTER TABLE TB_ECF " & vbCrLf
        cmd &= " 				ADD COD_LOJA VARCHAR(10) NOT NULL " & vbCrLf
        cmd &= " 		END " & vbCrLf
        cmd &= " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'NRO_SERIE' AND  " & vbCrLf
        cmd &= " 								OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ECF')) " & vbCrLf
        cmd &= " 		BEGIN " & vbCrLf
        cmd &= " 			ALTER TABLE TB_ECF " & vbCrLf
        cmd &= " 				ADD NRO_SERIE VARCHAR(30) " & vbCrLf
        cmd &= " 		END " & vbCrLf
        cmd &= " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DTA_REDUCAO' AND  " & vbCrLf
        cmd &= " 								OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ECF')) " & vbCrLf
        cmd &= " 		BEGIN " & vbCrLf
        cmd &= " 			ALTER TABLE TB_ECF " & vbCrLf
        cmd &= " 				ADD DTA_REDUCAO DATETIME " & vbCrLf
        cmd &= " 		END " & vbCrLf
        cmd &= " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'NRO_REINICIO' AND  " & vbCrLf
        cmd &= " 								OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ECF')) " & vbCrLf
        cmd &= " 		BEGIN " & vbCrLf
        cmd &= " 			ALTER TABLE TB_ECF " & vbCrLf
        cmd &= " 				ADD NRO_REINICIO VARCHAR(6) " & vbCrLf
        cmd &= " 		END " & vbCrLf
        cmd &= " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COO_INICIAL' AND  " & vbCrLf
        cmd &= " 								OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ECF')) " & vbCrLf
        cmd &= " 		BEGIN " & vbCrLf
        cmd &= " 			ALTER TABLE TB_ECF " & vbCrLf
        cmd &= " 				ADD COO_INICIAL VARCHAR(9) " & vbCrLf
        cmd &= " 		END " & vbCrLf
        cmd &= " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COO_FINAL' AND  " & vbCrLf
        cmd &= " 								OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ECF')) " & vbCrLf
        cmd &= " 		BEGIN " & vbCrLf
        cmd &= " 			ALTER TABLE TB_ECF " & vbCrLf
        cmd &= " 				ADD COO_FINAL VARCHAR(9) " & vbCrLf
        cmd &= " 		END " & vbCrLf
        cmd &= " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COO_REDUCAOZ' AND  " & vbCrLf
        cmd &= " 								OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ECF')) " & vbCrLf
        cmd &= " 		BEGIN " & vbCrLf
        cmd &= " 			ALTER TABLE TB_ECF " & vbCrLf
        cmd &= " 				ADD COO_REDUCAOZ VARCHAR(6) " & vbCrLf
        cmd &= " 		END " & vbCrLf
        cmd &= " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'NRO_VENDA_INICIAL' AND  " & vbCrLf
        cmd &= " 								OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ECF')) " & vbCrLf
        cmd &= " 		BEGIN " & vbCrLf
        cmd &= " 			ALTER TABLE TB_ECF " & vbCrLf
        cmd &= " 				ADD NRO_VENDA_INICIAL VARCHAR(7) " & vbCrLf
        cmd &= " 		END " & vbCrLf
        cmd &= " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'NRO_VENDA_FINAL' AND  " & vbCrLf
        cmd &= " 								OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ECF')) " & vbCrLf
        cmd &= " 		BEGIN " & vbCrLf
        cmd &= " 			ALTER TABLE TB_ECF " & vbCrLf
        cmd &= " 				ADD NRO_VENDA_FINAL VARCHAR(7) " & vbCrLf
        cmd &= " 		END " & vbCrLf
        cmd &= " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'NRO_GTINICIAL' AND  " & vbCrLf
        cmd &= " 								OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ECF')) " & vbCrLf
        cmd &= " 		BEGIN " & vbCrLf
        cmd &= " 			ALTER TABLE TB_ECF " & vbCrLf
        cmd &= " 				ADD NRO_GTINICIAL DECIMAL(16,2) " & vbCrLf
        cmd &= " 		END " & vbCrLf
        cmd &= " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'NRO_GTFINAL' AND  " & vbCrLf
        cmd &= " 								OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ECF')) " & vbCrLf
        cmd &= " 		BEGIN " & vbCrLf
        cmd &= " 			ALTER TABLE TB_ECF " & vbCrLf
        cmd &= " 				ADD NRO_GTFINAL DECIMAL(16,2) " & vbCrLf
        cmd &= " 		END " & vbCrLf
        cmd &= " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'VLR_BRUTO' AND  " & vbCrLf
        cmd &= " 								OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ECF')) " & vbCrLf
        cmd &= " 		BEGIN " & vbCrLf
        cmd &= " 			ALTER TABLE TB_ECF " & vbCrLf
        cmd &= " 				ADD VLR_BRUTO DECIMAL(16,2) " & vbCrLf
        cmd &= " 		END " & vbCrLf
        cmd &= " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'VLR_NAO_FISCAL' AND  " & vbCrLf
        cmd &= " 								OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ECF')) " & vbCrLf
        cmd &= " 		BEGIN " & vbCrLf
        cmd &= " 			ALTER TABLE TB_ECF " & vbCrLf
        cmd &= " 				ADD VLR_NAO_FISCAL DECIMAL(16,2) " & vbCrLf
        cmd &= " 		END " & vbCrLf
        cmd &= " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'QTD_CANCELADO' AND  " & vbCrLf
        cmd &= " 								OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ECF')) " & vbCrLf
        cmd &= " 		BEGIN " & vbCrLf
        cmd &= " 			ALTER TABLE TB_ECF " & vbCrLf
        cmd &= " 				ADD QTD_CANCELADO INT " & vbCrLf
        cmd &= " 		END " & vbCrLf
        cmd &= " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'VLR_ACRESCIMO' AND  " & vbCrLf
        cmd &= " 								OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ECF')) " & vbCrLf
        cmd &= " 		BEGIN " & vbCrLf
        cmd &= " 			ALTER TABLE TB_ECF " & vbCrLf
        cmd &= " 				ADD VLR_ACRESCIMO DECIMAL(16,2) " & vbCrLf
        cmd &= " 		END " & vbCrLf
        cmd &= " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'VLR_CANCELAMENTO' AND  " & vbCrLf
        cmd &= " 								OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ECF')) " & vbCrLf
        cmd &= " 		BEGIN " & vbCrLf
        cmd &= " 			ALTER TABLE TB_ECF " & vbCrLf
        cmd &= " 				ADD VLR_CANCELAMENTO DECIMAL(16,2) " & vbCrLf
        cmd &= " 		END " & vbCrLf
        cmd &= " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'VLR_DESCONTO' AND  " & vbCrLf
        cmd &= " 								OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ECF')) " & vbCrLf
        cmd &= " 		BEGIN " & vbCrLf
        cmd &= " 			ALTER TABLE TB_ECF " & vbCrLf
        cmd &= " 				ADD VLR_DESCONTO DECIMAL(16,2) " & vbCrLf
        cmd &= " 		END " & vbCrLf
        cmd &= " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'NRO_REDUCAOZ' AND  " & vbCrLf
        cmd &= " 								OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ECF')) " & vbCrLf
        cmd &= " 		BEGIN " & vbCrLf
        cmd &= " 			ALTER TABLE TB_ECF " & vbCrLf
        cmd &= " 				ADD NRO_REDUCAOZ VARCHAR(6) " & vbCrLf
        cmd &= " 		END " & vbCrLf
        cmd &= " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'NRO_FABRICACAO' AND  " & vbCrLf
        cmd &= " 								OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ECF')) " & vbCrLf
        cmd &= " 		BEGIN " & vbCrLf
        cmd &= " 			ALTER TABLE TB_ECF " & vbCrLf
        cmd &= " 				ADD NRO_FABRICACAO VARCHAR(50) " & vbCrLf
        cmd &= " 		END " & vbCrLf
        cmd &= " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'CCF_INICIAL' AND  " & vbCrLf
        cmd &= " 								OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ECF')) " & vbCrLf
        cmd &= " 		BEGIN " & vbCrLf
        cmd &= " 			ALTER TABLE TB_ECF " & vbCrLf
        cmd &= " 				ADD CCF_INICIAL VARCHAR(6) " & vbCrLf
        cmd &= " 		END " & vbCrLf
        cmd &= " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'CCF_FINAL' AND  " & vbCrLf
        cmd &= " 								OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ECF')) " & vbCrLf
        cmd &= " 		BEGIN " & vbCrLf
        cmd &= " 			ALTER TABLE TB_ECF " & vbCrLf
        cmd &= " 				ADD CCF_FINAL VARCHAR(6) " & vbCrLf
        cmd &= " 		END " & vbCrLf
        ' This closes the ELSE branch. The primary key step below runs in both cases, whether the
        ' table was just created or was upgraded.
        cmd &= " END " & vbCrLf

        ' The test looks in sys.objects by name, so any object called TB_ECF_PK, on any table,
        ' stops the constraint from being added.
        cmd &= " IF NOT EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_ECF_PK') " & vbCrLf
        cmd &= " BEGIN " & vbCrLf
        cmd &= " 	ALTER TABLE TB_ECF  " & vbCrLf
        cmd &= " 		ADD CONSTRAINT TB_ECF_PK PRIMARY KEY(DTA_ECF, NRO_TERMINAL, COD_LOJA) " & vbCrLf
        cmd &= " END " & vbCrLf

        ' Each fragment starts with a space and ends with vbCrLf, so the keywords stay separated
        ' when the pieces are joined into one string.
        Return cmd
    End Function

    ''' <summary>
    ''' Builds the script for the e-commerce order header table. It creates the table with a
    ''' six-column key, then appends a key step for cod_ecommerce that reuses the same key list and
    ''' the constraint name tb_ecomc_PK.
    ''' </summary>
    Private Shared Function Criar_ECOMC() As String
        Dim arr_CreateTableDefault As New List(Of CreateTableDefault)
        Dim arr_AlterColumnName As New List(Of AlterColumnName)
        Dim Table As String = "tb_ecomc"
        ' The same string goes to both StringCreate and the AlterColumnName entry, so the key has
        ' one definition. Every column listed here is declared not null below.
        Dim vColunas_Key As String = "cod_loja, dta_orcamento, nro_orcamento, nro_ecommerce, cod_ecommerce, sts_ecommerce"

        Dim cmd As String = ""

        ' cod_loja is varchar(04) here but VARCHAR(10) in TB_ECOMMERCE_CONFIG. A five-character
        ' store code fits the configuration table but not this one.
        arr_CreateTableDefault.Add(New CreateTableDefault("cod_loja", "varchar(04) not null"))
        arr_CreateTableDefault.Add(New CreateTableDefault("dta_orcamento", "datetime not null"))
        arr_CreateTableDefault.Add(New CreateTableDefault("nro_orcamento", "varchar(07) not null"))
        arr_CreateTableDefault.Add(New CreateTableDefault("nro_ecommerce", "varchar(70) not null"))
        ' The empty-string default lets inserts that omit cod_ecommerce still satisfy NOT NULL. It
        ' is the only key column with a default.
        arr_CreateTableDefault.Add(New CreateTableDefault("cod_ecommerce", "varchar(02) not null default ''"))
        arr_CreateTableDefault.Add(New CreateTableDefault("sts_ecommerce", "varchar(02) not null"))
        arr_CreateTableDefault.Add(New CreateTableDefault("dta_down", "datetime"))
        ' decimal(12,4) keeps 8 integer digits and 4 decimals, so the largest value is
        ' 99999999.9999.
        arr_CreateTableDefault.Add(New CreateTableDefault("vlr_venda", "decimal(12,4)"))
        arr_CreateTableDefault.Add(New CreateTableDefault("vlr_itens", "decimal(12,4)"))
        arr_CreateTableDefault.Add(New CreateTableDefault("vlr_descontos", "decimal(12,4)"))
        arr_CreateTableDefault.Add(New CreateTableDefault("vlr_frete", "decimal(12,4)"))
        arr_CreateTableDefault.Add(New CreateTableDefault("vlr_taxa", "decimal(12,4)"))
        arr_CreateTableDefault.Add(New CreateTableDefault("ide_pedido", "varchar(20)"))
        arr_CreateTableDefault.Add(New CreateTableDefault("ide_pedido_remessa", "varchar(40)"))
        arr_CreateTableDefault.Add(New CreateTableDefault("nro_controle", "varchar(100)"))
        arr_CreateTableDefault.Add(New CreateTableDefault("ide_recibo_pedido", "varchar(40)"))
        arr_CreateTableDefault.Add(New CreateTableDefault("ide_plp", "varchar(20)"))
        arr_CreateTableDefault.Add(New CreateTableDefault("dta_hra_fechamentoplp", "datetime"))
        arr_CreateTableDefault.Add(New CreateTableDefault("dta_agendamento", "datetime"))
        arr_CreateTableDefault.Add(New CreateTableDefault("obs_agendamento", "varchar(50)"))
        arr_CreateTableDefault.Add(New CreateTableDefault("obs_pedido", "varchar(100)"))

        ' StringCreate is called first so that the key adjustment appended after it refers to a
        ' table the script has already defined.
        cmd &= CreateTableDefault.StringCreate(Table, vColunas_Key, arr_CreateTableDefault)

        ' The entry names cod_ecommerce, the full key list and the constraint tb_ecomc_PK, with
        ' the marker "I" and two zero numeric arguments. StringSQLKey turns the list into SQL
        ' appended after the create script.
        arr_AlterColumnName.Add(New AlterColumnName("cod_ecommerce", vColunas_Key, Table & "_PK", "I", 0, 0))
        cmd &= AlterColumnName.StringSQLKey(Table, arr_AlterColumnName)

        Return cmd
    End Function
    ''' <summary>
    ''' Builds the script for the order item table. Its key repeats the six tb_ecomc key columns and
    ''' adds cod_produto and ide_produto, so each product line is identified by its order's header
    ''' key plus the product. No foreign key to tb_ecomc is declared here.
    ''' </summary>
    Private Shared Function Criar_ECOMD() As String
        Dim arr_CreateTableDefault As New List(Of CreateTableDefault)
        Dim arr_AlterColumnName As New List(Of AlterColumnName)
        Dim Table As String = "tb_ecomd"
        Dim vColunas_Key As String = "cod_loja, dta_orcamento, nro_orcamento, nro_ecommerce, cod_ecommerce, sts_ecommerce, cod_produto, ide_produto"

        Dim cmd As String = ""

        arr_CreateTableDefault.Add(New CreateTableDefault("cod_loja", "varchar(04) not null"))
        arr_CreateTableDefault.Add(New CreateTableDefault("dta_orcamento", "datetime not null"))
        arr_CreateTableDefault.Add(New CreateTableDefault("nro_orcamento", "varchar(07) not null"))
        arr_CreateTableDefault.Add(New CreateTableDefault("nro_ecommerce", "varchar(70) not null"))
        ' This has the same empty-string default as in tb_ecomc, so header and item rows written
        ' without cod_ecommerce still agree on the shared key value.
        arr_CreateTableDefault.Add(New CreateTableDefault("cod_ecommerce", "varchar(02) not null default ''"))
        arr_CreateTableDefault.Add(New CreateTableDefault("sts_ecommerce", "varchar(02) not null"))
        arr_CreateTableDefault.Add(New CreateTableDefault("cod_produto", "varchar(14) not null"))
        arr_CreateTableDefault.Add(New CreateTableDefault("ide_produto", "varchar(70) not null"))
        arr_CreateTableDefault.Add(New CreateTableDefault("qtd_produto", "decimal(12,4)"))
        arr_CreateTableDefault.Add(New CreateTableDefault("vlr_item", "decimal(12,4)"))
        arr_CreateTableDefault.Add(New CreateTableDefault("vlr_desc_2", "decimal(12,4)"))
        arr_CreateTableDefault.Add(New CreateTableDefault("vlr_desc_3", "decimal(12,4)"))
        arr_CreateTableDefault.Add(New CreateTableDefault("vlr_venda", "decimal(12,4)"))
        arr_CreateTableDefault.Add(New CreateTableDefault("vlr_frete", "decimal(12,4)"))
        arr_CreateTableDefault.Add(New CreateTableDefault("vlr_taxa", "decimal(12,4)"))
        ' decimal(9,4) leaves 5 integer digits, so the largest weight is 99999.9999.
        arr_CreateTableDefault.Add(New CreateTableDefault("qtd_peso", "decimal(9,4)"))
        arr_CreateTableDefault.Add(New CreateTableDefault("dsc_transportadora", "varchar(100)"))
        arr_CreateTableDefault.Add(New CreateTableDefault("ide_transportadora", "varchar(20)"))
        arr_CreateTableDefault.Add(New CreateTableDefault("nro_track", "varchar(30)"))
        arr_CreateTableDefault.Add(New CreateTableDefault("sts_track", "varchar(02)"))
        arr_CreateTableDefault.Add(New CreateTableDefault("ide_recibo_tracking", "varchar(40)"))

        cmd &= CreateTableDefault.StringCreate(Table, vColunas_Key, arr_CreateTableDefault)

        ' Two entries go to StringSQLKey, for cod_ecommerce and ide_produto. Both carry the same
        ' eight-column key list and the constraint name tb_ecomd_PK.
        arr_AlterColumnName.Add(New AlterColumnName("cod_ecommerce", vColunas_Key, Table & "_PK", "I", 0, 0))
        arr_AlterColumnName.Add(New AlterColumnName("ide_produto", vColunas_Key, Table & "_PK", "I", 0, 0))

        ' As in Criar_ECOMC, the key SQL is appended after the create script, and the combined
        ' string is returned.
        cmd &= AlterColumnName.StringSQLKey(Table, arr_AlterColumnName)
        Return cmd
    End Function

    ''' <summary>
    ''' Builds the script for a table of raw orders keyed by store, order id, order time and status.
    ''' Only StringCreate output is returned, with no key adjustment step afterwards.
    ''' </summary>
    Private Shared Function CRIAR_KUIPERECOMMERCE() As String
        Dim arr_CreateTableDefault As New List(Of CreateTableDefault)
        Dim arr_AlterColumnName As New List(Of AlterColumnName)
        Dim Table As String = "tb_kuiper_ecommerce"
        ' sts_pedido is part of the key. The same id_pedido and dta_hra_pedido with status "01"
        ' and then "02" therefore become two separate rows rather than one updated row.
        Dim vColunas_Key As String = "cod_loja, id_pedido, dta_hra_pedido, sts_pedido"

        Dim cmd As String = ""

        arr_CreateTableDefault.Add(New CreateTableDefault("cod_loja", "varchar(04) not null"))
        arr_CreateTableDefault.Add(New CreateTableDefault("id_pedido", "varchar(50) not null"))
        arr_CreateTableDefault.Add(New CreateTableDefault("dta_hra_pedido", "datetime not null"))
        arr_CreateTableDefault.Add(New CreateTableDefault("sts_pedido", "varchar(02) not null"))
        ' sts_pedido_controle is outside the key, so it can change on an existing row without
        ' creating a new one.
        arr_CreateTableDefault.Add(New CreateTableDefault("sts_pedido_controle", "varchar(02) not null"))
        ' The order payload is kept as a text column declared NOT NULL, so every insert must
        ' supply it, even if only as an empty string.
        arr_CreateTableDefault.Add(New CreateTableDefault("pedido_json", "text not null"))

        cmd &= CreateTableDefault.StringCreate(Table, vColunas_Key, arr_CreateTableDefault)


        Return cmd
    End Function

    ''' <summary>
    ''' Builds the script for per-store e-commerce settings, returning only the StringCreate output
    ''' for TB_ECOMMERCE_CONFIG.
    ''' </summary>
    Private Shared Function eCommerce_Config() As String
        Dim cmd As String
        Dim arr_CreateTableDefault As New List(Of CreateTableDefault)
        arr_CreateTableDefault.Add(New CreateTableDefault("COD_ECOMMERCE", "VARCHAR(2) NOT NULL"))
        arr_CreateTableDefault.Add(New CreateTableDefault("DSC_ECOMMERCE", "VARCHAR(30) NOT NULL"))
        arr_CreateTableDefault.Add(New CreateTableDefault("STATUS_ECOMMERCE", "VARCHAR(1) NOT NULL"))
        arr_CreateTableDefault.Add(New CreateTableDefault("COD_LOJA", "VARCHAR(10) NOT NULL"))
        arr_CreateTableDefault.Add(New CreateTableDefault("DTA_ULT_ALTERACAO", "DATETIME"))

        ' The key order COD_LOJA, STATUS_ECOMMERCE, COD_ECOMMERCE differs from the column order.
        ' Because status is in the key, one store can hold the same COD_ECOMMERCE twice with
        ' different STATUS_ECOMMERCE values.
        cmd = CreateTableDefault.StringCreate("TB_ECOMMERCE_CONFIG", "COD_LOJA, STATUS_ECOMMERCE, COD_ECOMMERCE", arr_CreateTableDefault)

        Return cmd
    End Function

End Class
