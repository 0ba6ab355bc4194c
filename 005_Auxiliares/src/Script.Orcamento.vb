' Produces, as one string of T-SQL, a script that brings the TB_ORCAMENTOS table to a fixed
' structure on SQL Server. Orcamento assembles the text by appending literal pieces to one local
' variable in a fixed order, then returns it for the caller to run. No state is kept between
' calls. The script has two stages that must stay in sequence: first it creates the table or, when
' the table already exists, adds each column missing from it; then it adds the three-column
' primary key if no object of that name exists yet. Because every step is guarded by an existence
' test, the same script can be run repeatedly.
Partial Public Class Script

#Region "Gerador de Script de Banco"

#Region "Script Estrutura de Tabelas"



    ''' <summary>
    ''' Takes no input and returns the same text on every call. Each statement is guarded by an IF
    ''' NOT EXISTS test against the catalog views SYS.TABLES, SYS.COLUMNS or SYS.OBJECTS. As a
    ''' result, a database with no table, one with a partial table and one already up to date all
    ''' end with the same columns and key. The split of the string over several appends carries no
    ''' SQL meaning: only the order of the concatenated text matters, so pieces may be regrouped but
    ''' not reordered.
    ''' </summary>
    Private Shared Function Orcamento() As String

        ' Opens the two-way branch. If no table named TB_ORCAMENTOS is listed in SYS.TABLES, the
        ' CREATE TABLE path builds it with every column at once; otherwise the ELSE path checks
        ' the columns one by one. Each column in the CREATE list has a matching IF NOT EXISTS
        ' block with the same type, so a new column must be added in both places or existing
        ' databases never receive it. Sizes bound stored values: DECIMAL(12,4) keeps 8 digits
        ' before the point, at most 99999999.9999, and DECIMAL(5,2) for PER_DESCONTO tops out at
        ' 999.99. Every fragment ends in vbNewLine so adjacent pieces never fuse into one token.
        Dim vSql As String = "" & _
         " IF NOT EXISTS( SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_ORCAMENTOS') " & vbNewLine & _
         "  BEGIN " & vbNewLine & _
         " 		CREATE TABLE TB_ORCAMENTOS( " & vbNewLine & _
         " 					 NRO_ORCAMENTO VARCHAR(15) NOT NULL,  " & vbNewLine & _
         " 					 DTA_ORCAMENTO DATETIME NOT NULL,  " & vbNewLine & _
         " 					 COD_LOJA VARCHAR(10) NOT NULL,  " & vbNewLine & _
         " 					 STS_ORCAMENTO VARCHAR(1) NOT NULL,  " & vbNewLine & _
         " 					 COD_ATENDENTE VARCHAR(5),    " & vbNewLine & _
         " 					 VLR_ORCAMENTO DECIMAL(12,4),  " & vbNewLine & _
         " 					 VLR_TROCA DECIMAL(12,4), " & vbNewLine & _
         " 					 VLR_FRETE DECIMAL(12,4), " & vbNewLine & _
         " 					 PER_DESCONTO DECIMAL(5,2), " & vbNewLine & _
         " 					 PER_SERVICO DECIMAL(7,2),   " & vbNewLine & _
         " 					 VLR_SERVICO DECIMAL(12,2),   " & vbNewLine & _
         " 					 DTA_ULT_ALTERACAO DATETIME,  " & vbNewLine & _
         " 					 VLR_TROCO DECIMAL(18,3),  " & vbNewLine & _
         " 					 COD_ENTREGADOR VARCHAR(5),  " & vbNewLine & _
         " 					 COD_TERMINAL VARCHAR(5),  " & vbNewLine & _
         " 					 TIP_PAGAMENTO VARCHAR(5),  " & vbNewLine & _
         " 					 COD_CLIENTE VARCHAR(7),  " & vbNewLine & _
         " 					 COD_DEPENDENTE VARCHAR(15), " & vbNewLine & _
         "               DTA_DOWN DATETIME, " & vbNewLine & _
         "               COD_TIPO_DESCONTO VARCHAR(5), " & vbNewLine & _
         "               DSC_REFERENCIA VARCHAR(200), " & vbNewLine & _
         "               DSC_OBSERVACAO VARCHAR(500), " & vbNewLine & _
         "               DSC_VEICULO VARCHAR(100), " & vbNewLine & _
         "               DSC_ARQUIVO TEXT, " & vbNewLine & _
         "               NRO_PEDIDO VARCHAR(10), " & vbNewLine & _
         "               COD_PBM VARCHAR(2), " & vbNewLine & _
         "               NRO_AUTORIZACAO VARCHAR(50), " & vbNewLine & _
         "               PBM_AUX1 VARCHAR(50), " & vbNewLine & _
         "               PBM_AUX2 VARCHAR(50), " & vbNewLine & _
         "               NRO_GERADO VARCHAR(7), " & vbNewLine & _
         "               DSC_COMPROVANTE TEXT, " & vbNewLine & _
         "               DSC_MAQUINA VARCHAR(100), " & vbNewLine & _
         "               NRO_DAV VARCHAR(10),                COO INT, " & vbNewLine & _
         "               CCF INT, " & vbNewLine & _
         "               FLG_IMPRESSAO VARCHAR(1), " & vbNewLine & _
         "               NRO_CARTAO VARCHAR(30), " & vbNewLine & _
         "               FLG_EXPEDICAO VARCHAR(2), " & vbNewLine & _
         "               NRO_COMANDA VARCHAR(10), " & vbNewLine & _
         "               COD_TIPO_FRETE VARCHAR(2), " & vbNewLine & _
         "               FLG_TIPO_SERVICO VARCHAR(1), " & vbNewLine & _
         "               DSC_PRAZO TEXT, " & vbNewLine & _
         "               NRO_DIAS_PRAZO INT, " & vbNewLine & _
         "               NRO_DIAS_ENTREGA INT, " & vbNewLine & _
         "               TRA_QVOL BIGINT, " & vbNewLine & _
         "               TRA_NVOL VARCHAR(60), " & vbNewLine & _
         "               TRA_PESOL DECIMAL(15, 3), " & vbNewLine & _
         "               TRA_PESOB DECIMAL(15, 3), " & vbNewLine & _
         "               IMG_ORCAMENTO VARCHAR(MAX), " & vbNewLine & _
         "               FLG_USO VARCHAR(2), " & vbNewLine & _
         "               COD_USO VARCHAR(5) " & vbNewLine & _
         "     ) " & vbNewLine & _
         "  END " & vbNewLine & _
         "  ELSE " & vbNewLine & _
         "  BEGIN " & vbNewLine & _
         " 		IF Not EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'NRO_ORCAMENTO' AND OBJECT_ID =  " & vbNewLine & _
         " 							 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ORCAMENTOS')) " & vbNewLine & _
         " 	    BEGIN " & vbNewLine & _
         " 				ALTER TABLE TB_ORCAMENTOS " & vbNewLine & _
         " 					ADD NRO_ORCAMENTO VARCHAR(15) NOT NULL " & vbNewLine & _
         " 	    END " & vbNewLine & _
         " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DTA_ORCAMENTO' AND OBJECT_ID =  " & vbNewLine & _
         " 							 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ORCAMENTOS')) " & vbNewLine & _
         " 	    BEGIN " & vbNewLine & _
         " 				ALTER TABLE TB_ORCAMENTOS " & vbNewLine & _
         " 					ADD DTA_ORCAMENTO DATETIME NOT NULL " & vbNewLine & _
         " 	    END " & vbNewLine & _
         " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_LOJA' AND OBJECT_ID =  " & vbNewLine & _
         " 							 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ORCAMENTOS')) " & vbNewLine & _
         " 	    BEGIN " & vbNewLine & _
         " 				ALTER TABLE TB_ORCAMENTOS " & vbNewLine & _
         " 					ADD COD_LOJA VARCHAR(10) NOT NULL " & vbNewLine & _
         " 	    END " & vbNewLine & _
         " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'STS_ORCAMENTO' AND OBJECT_ID =  " & vbNewLine & _
         " 							 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ORCAMENTOS')) " & vbNewLine & _
         " 	    BEGIN " & vbNewLine & _
         " 				ALTER TABLE TB_ORCAMENTOS " & vbNewLine & _
         " 					ADD STS_ORCAMENTO VARCHAR(1) NOT NULL  " & vbNewLine & _
         " 	    END " & vbNewLine & _
         " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_ATENDENTE' AND OBJECT_ID =  " & vbNewLine & _
         " 							 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ORCAMENTOS')) " & vbNewLine & _
         " 	    BEGIN " & vbNewLine & _
         " 				ALTER TABLE TB_ORCAMENTOS " & vbNewLine & _
         " 					ADD COD_ATENDENTE VARCHAR(5)   " & vbNewLine & _
         " 	    END " & vbNewLine & _
         " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'VLR_ORCAMENTO' AND OBJECT_ID =  " & vbNewLine & _
         " 							 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ORCAMENTOS')) " & vbNewLine & _
         " 	    BEGIN " & vbNewLine & _
         " 				ALTER TABLE TB_ORCAMENTOS " & vbNewLine & _
         " 					ADD VLR_ORCAMENTO DECIMAL(12,4) " & vbNewLine & _
         " 	    END " & vbNewLine & _
         " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'VLR_TROCA' AND OBJECT_ID =  " & vbNewLine & _
         " 							 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ORCAMENTOS')) " & vbNewLine & _
         " 	    BEGIN " & vbNewLine & _
         " 				ALTER TABLE TB_ORCAMENTOS " & vbNewLine & _
         " 					ADD VLR_TROCA DECIMAL(12,4) " & vbNewLine & _
         " 	    END " & vbNewLine & _
         " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'VLR_FRETE' AND OBJECT_ID =  " & vbNewLine & _
         " 							 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ORCAMENTOS')) " & vbNewLine & _
         " 	    BEGIN " & vbNewLine & _
         " 				ALTER TABLE TB_ORCAMENTOS " & vbNewLine & _
         " 					ADD VLR_FRETE DECIMAL(12,4) " & vbNewLine & _
         " 	    END " & vbNewLine & _
         " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'PER_DESCONTO' AND OBJECT_ID =  " & vbNewLine & _
         " 							 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ORCAMENTOS')) " & vbNewLine & _
         " 	    BEGIN " & vbNewLine & _
         " 				ALTER TABLE TB_ORCAMENTOS " & vbNewLine & _
         " 					ADD PER_DESCONTO DECIMAL(5,2) " & vbNewLine & _
         " 	    END " & vbNewLine & _
         " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'PER_SERVICO' AND OBJECT_ID =  " & vbNewLine & _
         " 							 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ORCAMENTOS')) " & vbNewLine & _
         " 	    BEGIN " & vbNewLine & _
         " 				ALTER TABLE TB_ORCAMENTOS " & vbNewLine & _
         " 					ADD PER_SERVICO DECIMAL(7,2) " & vbNewLine & _
         " 	    END " & vbNewLine & _
         " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'VLR_SERVICO' AND OBJECT_ID =  " & vbNewLine & _
         " 							 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ORCAMENTOS')) " & vbNewLine & _
         " 	    BEGIN " & vbNewLine & _
         " 				ALTER TABLE TB_ORCAMENTOS " & vbNewLine & _
         " 					ADD VLR_SERVICO DECIMAL(12,2) " & vbNewLine & _
         " 	    END " & vbNewLine & _
         " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DTA_ULT_ALTERACAO' AND OBJECT_ID =  " & vbNewLine & _
         " 							 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ORCAMENTOS')) " & vbNewLine & _
         " 	    BEGIN " & vbNewLine & _
         " 				ALTER TABLE TB_ORCAMENTOS " & vbNewLine & _
         " 					ADD DTA_ULT_ALTERACAO DATETIME " & vbNewLine & _
         " 	    END " & vbNewLine & _
         " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'VLR_TROCO' AND OBJECT_ID =  " & vbNewLine & _
         " 							 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ORCAMENTOS')) " & vbNewLine & _
         " 	    BEGIN " & vbNewLine & _
         " 				ALTER TABLE TB_ORCAMENTOS " & vbNewLine & _
         " 					ADD VLR_TROCO DECIMAL(18,3) " & vbNewLine & _
         " 	    END " & vbNewLine & _
         " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_ENTREGADOR' AND OBJECT_ID =  " & vbNewLine & _
         " 							 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ORCAMENTOS')) " & vbNewLine & _
         " 	    BEGIN " & vbNewLine & _
         " 				ALTER TABLE TB_ORCAMENTOS " & vbNewLine & _
         " 					ADD COD_ENTREGADOR VARCHAR(5) " & vbNewLine & _
         " 	    END " & vbNewLine & _
         " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_TERMINAL' AND OBJECT_ID =  " & vbNewLine & _
         " 							 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ORCAMENTOS')) " & vbNewLine & _
         " 	    BEGIN " & vbNewLine & _
         " 				ALTER TABLE TB_ORCAMENTOS " & vbNewLine & _
         " 					ADD COD_TERMINAL VARCHAR(5)  " & vbNewLine & _
         " 	    END " & vbNewLine & _
         " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'TIP_PAGAMENTO' AND OBJECT_ID =  " & vbNewLine & _
         " 							 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ORCAMENTOS')) " & vbNewLine & _
         " 	    BEGIN " & vbNewLine & _
         " 				ALTER TABLE TB_ORCAMENTOS " & vbNewLine & _
         " 					ADD TIP_PAGAMENTO VARCHAR(5) " & vbNewLine & _
         " 	    END " & vbNewLine & _
         " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_CLIENTE' AND OBJECT_ID =  " & vbNewLine & _
         " 							 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ORCAMENTOS')) " & vbNewLine & _
         " 	    BEGIN " & vbNewLine & _
         " 				ALTER TABLE TB_ORCAMENTOS " & vbNewLine & _
         " 					ADD COD_CLIENTE VARCHAR(7) " & vbNewLine & _
         " 					  " & vbNewLine & _
         " 	    END " & vbNewLine & _
         " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_DEPENDENTE' AND OBJECT_ID =  " & vbNewLine & _
         " 							 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ORCAMENTOS')) " & vbNewLine & _
         " 	    BEGIN " & vbNewLine & _
         " 				ALTER TABLE TB_ORCAMENTOS " & vbNewLine & _
         " 					ADD COD_DEPENDENTE VARCHAR(15) " & vbNewLine & _
         " 	    END " & vbNewLine & _
         " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DTA_DOWN' AND OBJECT_ID =  " & vbNewLine & _
         " 							 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ORCAMENTOS')) " & vbNewLine & _
         " 	    BEGIN " & vbNewLine & _
         " 				ALTER TABLE TB_ORCAMENTOS " & vbNewLine & _
         " 					ADD DTA_DOWN DATETIME " & vbNewLine & _
         " 	    END " & vbNewLine & _
         " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_TIPO_DESCONTO' AND OBJECT_ID =  " & vbNewLine & _
         " 							 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ORCAMENTOS')) " & vbNewLine & _
         " 	    BEGIN " & vbNewLine & _
         " 				ALTER TABLE TB_ORCAMENTOS " & vbNewLine & _
         " 					ADD COD_TIPO_DESCONTO VARCHAR(5) " & vbNewLine & _
         " 	    END " & vbNewLine & _
         " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DSC_REFERENCIA' AND OBJECT_ID =  " & vbNewLine & _
         " 							 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ORCAMENTOS')) " & vbNewLine & _
         " 	    BEGIN " & vbNewLine & _
         " 				ALTER TABLE TB_ORCAMENTOS " & vbNewLine & _
         " 					ADD DSC_REFERENCIA VARCHAR(200) " & vbNewLine & _
         " 	    END " & vbNewLine & _
         " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DSC_OBSERVACAO' AND OBJECT_ID =  " & vbNewLine & _
         " 							 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ORCAMENTOS')) " & vbNewLine & _
         " 	    BEGIN " & vbNewLine & _
         " 				ALTER TABLE TB_ORCAMENTOS " & vbNewLine & _
         " 					ADD DSC_OBSERVACAO VARCHAR(500) " & vbNewLine & _
         " 	    END " & vbNewLine & _
         " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DSC_VEICULO' AND OBJECT_ID =  " & vbNewLine & _
         " 							 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ORCAMENTOS')) " & vbNewLine & _
         " 	    BEGIN " & vbNewLine & _
         " 				ALTER TABLE TB_ORCAMENTOS " & vbNewLine & _
         " 					ADD DSC_VEICULO VARCHAR(100) " & vbNewLine & _
         " 	    END " & vbNewLine & _
         " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DSC_ARQUIVO' AND OBJECT_ID =  " & vbNewLine & _
         " 							 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ORCAMENTOS')) " & vbNewLine & _
         " 	    BEGIN " & vbNewLine & _
         " 				ALTER TABLE TB_ORCAMENTOS " & vbNewLine & _
         " 					ADD DSC_ARQUIVO TEXT " & vbNewLine & _
         " 	    END " & vbNewLine & _
         " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'NRO_PEDIDO' AND OBJECT_ID =  " & vbNewLine & _
         " 							 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ORCAMENTOS')) " & vbNewLine & _
         " 	    BEGIN " & vbNewLine & _
         " 				ALTER TABLE TB_ORCAMENTOS " & vbNewLine & _
         " 					ADD NRO_PEDIDO VARCHAR(10) " & vbNewLine & _
         " 	    END " & vbNewLine & _
         "  " & vbNewLine

        ' Still inside the ELSE BEGIN opened in the first piece, which stays open until the
        ' closing text appended after the last column block. Each block resolves the table's
        ' OBJECT_ID through a subquery on SYS.TABLES and looks for the column name under that id.
        ' A column is therefore added only when that exact name is absent; a column that already
        ' exists under the name with a different type is left as it is. COO and CCF are added as
        ' INT, which holds values up to 2147483647, while NRO_GERADO accepts at most 7 characters
        ' and NRO_AUTORIZACAO at most 50.
        vSql &= " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_PBM' AND OBJECT_ID =  " & vbNewLine & _
         " 							 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ORCAMENTOS')) " & vbNewLine & _
         " 	    BEGIN " & vbNewLine & _
         " 				ALTER TABLE TB_ORCAMENTOS " & vbNewLine & _
         " 					ADD COD_PBM VARCHAR(2) " & vbNewLine & _
         " 	    END " & vbNewLine & _
         " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'NRO_AUTORIZACAO' AND OBJECT_ID =  " & vbNewLine & _
         " 							 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ORCAMENTOS')) " & vbNewLine & _
         " 	    BEGIN " & vbNewLine & _
         " 				ALTER TABLE TB_ORCAMENTOS " & vbNewLine & _
         " 					ADD NRO_AUTORIZACAO VARCHAR(50) " & vbNewLine & _
         " 	    END " & vbNewLine & _
         " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'PBM_AUX1' AND OBJECT_ID =  " & vbNewLine & _
         " 							 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ORCAMENTOS')) " & vbNewLine & _
         " 	    BEGIN " & vbNewLine & _
         " 				ALTER TABLE TB_ORCAMENTOS " & vbNewLine & _
         " 					ADD PBM_AUX1 VARCHAR(50) " & vbNewLine & _
         " 	    END " & vbNewLine & _
         " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'PBM_AUX2' AND OBJECT_ID =  " & vbNewLine & _
         " 							 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ORCAMENTOS')) " & vbNewLine & _
         " 	    BEGIN " & vbNewLine & _
         " 				ALTER TABLE TB_ORCAMENTOS " & vbNewLine & _
         " 					ADD PBM_AUX2 VARCHAR(50) " & vbNewLine & _
         " 	    END " & vbNewLine & _
         " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'NRO_GERADO' AND OBJECT_ID =  " & vbNewLine & _
         " 							 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ORCAMENTOS')) " & vbNewLine & _
         " 	    BEGIN " & vbNewLine & _
         " 				ALTER TABLE TB_ORCAMENTOS " & vbNewLine & _
         " 					ADD NRO_GERADO VARCHAR(7) " & vbNewLine & _
         " 	    END " & vbNewLine & _
         " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DSC_COMPROVANTE' AND OBJECT_ID =  " & vbNewLine & _
         " 							 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ORCAMENTOS')) " & vbNewLine & _
         " 	    BEGIN " & vbNewLine & _
         " 				ALTER TABLE TB_ORCAMENTOS " & vbNewLine & _
         " 					ADD DSC_COMPROVANTE TEXT " & vbNewLine & _
         " 	    END " & vbNewLine & _
         " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DSC_MAQUINA' AND OBJECT_ID =  " & vbNewLine & _
         " 							 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ORCAMENTOS')) " & vbNewLine & _
         " 	    BEGIN " & vbNewLine & _
         " 				ALTER TABLE TB_ORCAMENTOS " & vbNewLine & _
         " 					ADD DSC_MAQUINA VARCHAR(100) " & vbNewLine & _
         " 	    END " & vbNewLine & _
         " 		 IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'NRO_DAV' AND OBJECT_ID =  " & vbNewLine & _
         " 							 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ORCAMENTOS')) " & vbNewLine & _
         " 	    BEGIN " & vbNewLine & _
         " 				ALTER TABLE TB_ORCAMENTOS " & vbNewLine & _
         " 					ADD NRO_DAV VARCHAR(10) " & vbNewLine & _
         " 	    END " & vbNewLine & _
         " 		 IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COO' AND OBJECT_ID =  " & vbNewLine & _
         " 							 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ORCAMENTOS')) " & vbNewLine & _
         " 	    BEGIN " & vbNewLine & _
         " 				ALTER TABLE TB_ORCAMENTOS " & vbNewLine & _
         " 					ADD COO INT " & vbNewLine & _
         " 	    END " & vbNewLine & _
         " 		 IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'CCF' AND OBJECT_ID =  " & vbNewLine & _
         " 							 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ORCAMENTOS')) " & vbNewLine & _
         " 	    BEGIN " & vbNewLine & _
         " 				ALTER TABLE TB_ORCAMENTOS " & vbNewLine & _
         " 					ADD CCF INT " & vbNewLine & _
         " 	    END " & vbNewLine & _
         " 		 IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'FLG_IMPRESSAO' AND OBJECT_ID =  " & vbNewLine & _
         " 							 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ORCAMENTOS')) " & vbNewLine & _
         " 	    BEGIN " & vbNewLine & _
         " 				ALTER TABLE TB_ORCAMENTOS " & vbNewLine & _
         " 					ADD FLG_IMPRESSAO VARCHAR(1) " & vbNewLine & _
         " 	    END " & vbNewLine & _
         " 		 IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'NRO_CARTAO' AND OBJECT_ID =  " & vbNewLine & _
         " 							 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ORCAMENTOS')) " & vbNewLine & _
         " 	    BEGIN " & vbNewLine & _
         " 				ALTER TABLE TB_ORCAMENTOS " & vbNewLine & _
         " 					ADD NRO_CARTAO VARCHAR(30) " & vbNewLine & _
         " 	    END " & vbNewLine & _
         " 		 IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'FLG_EXPEDICAO' AND OBJECT_ID =  " & vbNewLine & _
         " 							 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ORCAMENTOS')) " & vbNewLine & _
         " 	    BEGIN " & vbNewLine & _
         " 				ALTER TABLE TB_ORCAMENTOS " & vbNewLine & _
         " 					ADD FLG_EXPEDICAO VARCHAR(2) " & vbNewLine & _
         " 	    END " & vbNewLine & _
         " 		 IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'NRO_COMANDA' AND OBJECT_ID =  " & vbNewLine & _
         " 							 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ORCAMENTOS')) " & vbNewLine & _
         " 	    BEGIN " & vbNewLine & _
         " 				ALTER TABLE TB_ORCAMENTOS " & vbNewLine & _
         " 					ADD NRO_COMANDA VARCHAR(10) " & vbNewLine & _
         " 	    END " & vbNewLine

        ' Continues the per-column checks for the freight, deadline and volume fields. TRA_PESOL
        ' and TRA_PESOB use DECIMAL(15,3), allowing 12 digits before the point, so the largest
        ' storable value is 999999999999.999; TRA_QVOL uses BIGINT rather than INT. DSC_PRAZO is
        ' TEXT while IMG_ORCAMENTO is VARCHAR(MAX); both hold long text, but they are distinct
        ' types. The script only ever adds columns and never issues ALTER COLUMN, so changing the
        ' type or size of a column that already exists in a database needs separate SQL; editing
        ' it here affects only newly created tables and newly added columns.
        vSql &= " 		 IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_TIPO_FRETE' AND OBJECT_ID =  " & vbNewLine & _
         " 							 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ORCAMENTOS')) " & vbNewLine & _
         " 	    BEGIN " & vbNewLine & _
         " 				ALTER TABLE TB_ORCAMENTOS " & vbNewLine & _
         " 					ADD COD_TIPO_FRETE VARCHAR(2) " & vbNewLine & _
         " 	    END " & vbNewLine & _
         " 		 IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'FLG_TIPO_SERVICO' AND OBJECT_ID =  " & vbNewLine & _
         " 							 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ORCAMENTOS')) " & vbNewLine & _
         " 	    BEGIN " & vbNewLine & _
         " 				ALTER TABLE TB_ORCAMENTOS " & vbNewLine & _
         " 					ADD FLG_TIPO_SERVICO VARCHAR(1) " & vbNewLine & _
         " 	    END " & vbNewLine & _
         " 		 IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DSC_PRAZO' AND OBJECT_ID =  " & vbNewLine & _
         " 							 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ORCAMENTOS')) " & vbNewLine & _
         " 	    BEGIN " & vbNewLine & _
         " 				ALTER TABLE TB_ORCAMENTOS " & vbNewLine & _
         " 					ADD DSC_PRAZO TEXT " & vbNewLine & _
         " 	    END " & vbNewLine & _
         " 		 IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'NRO_DIAS_PRAZO' AND OBJECT_ID =  " & vbNewLine & _
         " 							 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ORCAMENTOS')) " & vbNewLine & _
         " 	    BEGIN " & vbNewLine & _
         " 				ALTER TABLE TB_ORCAMENTOS " & vbNewLine & _
         " 					ADD NRO_DIAS_PRAZO INT " & vbNewLine & _
         " 	    END " & vbNewLine & _
         " 		 IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'NRO_DIAS_ENTREGA' AND OBJECT_ID =  " & vbNewLine & _
         " 							 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ORCAMENTOS')) " & vbNewLine & _
         " 	    BEGIN " & vbNewLine & _
         " 				ALTER TABLE TB_ORCAMENTOS " & vbNewLine & _
         " 					ADD NRO_DIAS_ENTREGA INT " & vbNewLine & _
         " 	    END " & vbNewLine & _
         " 		 IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'TRA_QVOL' AND OBJECT_ID =  " & vbNewLine & _
         " 							 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ORCAMENTOS')) " & vbNewLine & _
         " 	    BEGIN " & vbNewLine & _
         " 				ALTER TABLE TB_ORCAMENTOS " & vbNewLine & _
         " 					ADD TRA_QVOL BIGINT " & vbNewLine & _
         " 	    END " & vbNewLine & _
         " 		 IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'TRA_NVOL' AND OBJECT_ID =  " & vbNewLine & _
         " 							 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ORCAMENTOS')) " & vbNewLine & _
         " 	    BEGIN " & vbNewLine & _
         " 				ALTER TABLE TB_ORCAMENTOS " & vbNewLine & _
         " 					ADD TRA_NVOL VARCHAR(60) " & vbNewLine & _
         " 	    END " & vbNewLine & _
         " 		 IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'TRA_PESOL' AND OBJECT_ID =  " & vbNewLine & _
         " 							 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ORCAMENTOS')) " & vbNewLine & _
         " 	    BEGIN " & vbNewLine & _
         " 				ALTER TABLE TB_ORCAMENTOS " & vbNewLine & _
         " 					ADD TRA_PESOL DECIMAL(15, 3) " & vbNewLine & _
         " 	    END " & vbNewLine & _
         " 		 IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'TRA_PESOB' AND OBJECT_ID =  " & vbNewLine & _
         " 							 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ORCAMENTOS')) " & vbNewLine & _
         " 	    BEGIN " & vbNewLine & _
         " 				ALTER TABLE TB_ORCAMENTOS " & vbNewLine & _
         " 					ADD TRA_PESOB DECIMAL(15, 3) " & vbNewLine & _
         " 	    END " & vbNewLine & _
         " 		 IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'IMG_ORCAMENTO' AND OBJECT_ID =  " & vbNewLine & _
         " 							 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ORCAMENTOS')) " & vbNewLine & _
         " 	    BEGIN " & vbNewLine & _
         " 				ALTER TABLE TB_ORCAMENTOS " & vbNewLine & _
         " 					ADD IMG_ORCAMENTO VARCHAR(MAX) " & vbNewLine & _
         " 	    END " & vbNewLine

        ' Holds the last two column checks, FLG_USO VARCHAR(2) and COD_USO VARCHAR(5), matching
        ' the final two entries of the CREATE list. New columns belong after this piece and before
        ' the closing END appended next, so that they run on the ELSE path; the CREATE path must
        ' list them too. Under default SQL Server settings, a VARCHAR(2) column accepts at most
        ' two characters, and a longer value is rejected with a truncation error on insert or
        ' update.
        vSql &= " 		 IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'FLG_USO' AND OBJECT_ID =  " & vbNewLine & _
         " 							 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ORCAMENTOS')) " & vbNewLine & _
         " 	    BEGIN " & vbNewLine & _
         " 				ALTER TABLE TB_ORCAMENTOS " & vbNewLine & _
         " 					ADD FLG_USO VARCHAR(2) " & vbNewLine & _
         " 	    END " & vbNewLine & _
         " 		 IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_USO' AND OBJECT_ID =  " & vbNewLine & _
         " 							 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ORCAMENTOS')) " & vbNewLine & _
         " 	    BEGIN " & vbNewLine & _
         " 				ALTER TABLE TB_ORCAMENTOS " & vbNewLine & _
         " 					ADD COD_USO VARCHAR(5) " & vbNewLine & _
         " 	    END " & vbNewLine

        ' Closes the ELSE BEGIN opened in the first piece. Dropping or moving this END leaves the
        ' IF ... ELSE unbalanced, and the script no longer parses. Everything appended after it
        ' runs on both paths, whether the table was just created or already existed.
        vSql &= "  " & vbNewLine & _
         "  END " & vbNewLine & _
         "  " & vbNewLine

        ' Runs after the branch, whichever path was taken, and adds the composite key on COD_LOJA,
        ' NRO_ORCAMENTO and DTA_ORCAMENTO. All three are declared NOT NULL on both paths, which a
        ' primary key requires. The key makes only the combination unique: order 100 may appear
        ' for store 01 and store 02, or twice in one store with different DTA_ORCAMENTO values,
        ' but not twice with all three equal. Existing duplicate rows would make this ALTER fail.
        ' The guard searches SYS.OBJECTS, where key constraints are listed, so any object already
        ' named TB_ORCAMENTOS_PK also skips this step.
        vSql &= " IF EXISTS(SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_ORCAMENTOS') AND" & vbNewLine & _
         "   NOT EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_ORCAMENTOS_PK') " & vbNewLine & _
         "  BEGIN" & vbNewLine & _
         "        ALTER TABLE TB_ORCAMENTOS " & vbNewLine & _
         "  		   ADD CONSTRAINT TB_ORCAMENTOS_PK PRIMARY KEY (COD_LOJA,  " & vbNewLine & _
         "  												               NRO_ORCAMENTO, " & vbNewLine & _
         "  												               DTA_ORCAMENTO)  " & vbNewLine & _
         " END " & vbNewLine
        ' Returns the assembled script without executing it; running it and handling any SQL error
        ' is left to the caller. The text contains no GO separator line, so it forms a single
        ' batch if sent as it is.
        Return vSql

    End Function

#End Region

#End Region

End Class
