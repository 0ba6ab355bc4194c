' Produces, as one string, a SQL Server script that brings the TB_EMPRESAS table to the expected
' layout whether or not the table already exists. When sys.tables has no row with that name, the
' script creates the whole table. Otherwise it asks sys.columns about each expected column and
' adds only the ones that are missing. In both cases it then adds the TB_EMPRESAS_PK primary key
' on COD_LOJA if no object with that name exists. Every step is guarded by an existence test, so
' running the returned script again on an up-to-date database changes nothing.
Partial Public Class Script

    ''' <summary>
    ''' Returns the complete T-SQL text, or String.Empty if building it throws. Assigning to and
    ''' appending onto the name Empresas uses Visual Basic's implicit return variable, so whatever
    ''' it holds when the Try block ends is what the caller receives. Because it is Private Shared,
    ''' it needs no instance and can only be called from code in the Script class, including that
    ''' class's other partial parts.
    ''' </summary>
    Private Shared Function Empresas() As String
        ' The Catch covers only the string building below. Nothing here opens a connection or runs
        ' SQL, so database errors appear wherever the text is executed, never inside this method.
        Try
            ' Create branch, run only when no table named TB_EMPRESAS exists. Line breaks, tabs
            ' and leading spaces in these literals are layout only, because T-SQL treats them as
            ' whitespace. That is why the few pieces joined without vbCrLf still parse: each ends
            ' with a comma and a space before the next column. COD_LOJA is the only column
            ' declared NOT NULL, which the primary key added at the end relies on. The ALTER
            ' checks further down mirror this column list, so a column added in one place needs a
            ' matching entry in the other.
            Empresas = "IF NOT EXISTS (SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_EMPRESAS') " &
                                        vbCrLf & "BEGIN" & vbCrLf & vbCrLf &
            "CREATE TABLE TB_EMPRESAS(" & vbCrLf &
            "			 COD_LOJA VARCHAR(10) NOT NULL," & vbCrLf &
            "			 DSC_LOJA VARCHAR(100) NULL," & vbCrLf &
            "			 DTA_ULT_ALTERACAO DATETIME NULL," & vbCrLf &
            "			 FLAG_EMPRESA CHAR(1) NULL," & vbCrLf &
            "			 COD_GRUPO VARCHAR(2), " & vbCrLf &
            "			 QTD_PARCELAS INT NULL, " & vbCrLf &
            "			 DSC_RAZAO_SOCIAL VARCHAR(50)," & vbCrLf &
            "			 NRO_CNPJ VARCHAR(15)," & vbCrLf &
            "			 NRO_IMOVEL VARCHAR(10)," & vbCrLf &
            " 			 DSC_BAIRRO VARCHAR(30)," & vbCrLf &
            "			 DSC_ENDERECO VARCHAR(50)," & vbCrLf &
            "			 NRO_CEP VARCHAR(8)," & vbCrLf &
            " 			 DSC_MUNICIPIO VARCHAR(30)," & vbCrLf &
            " 			 NRO_DDD VARCHAR(3)," & vbCrLf &
            " 			 NRO_TELEFONE VARCHAR(15)," & vbCrLf &
            " 			 UF VARCHAR(2)," & vbCrLf &
            " 			 DSC_INSCRICAO_ESTADUAL VARCHAR(15)," & vbCrLf &
            "			 DSC_EMAIL VARCHAR(50)," & vbCrLf &
            "			 DSC_FANTASIA VARCHAR(50)," & vbCrLf &
            "			 DSC_COMPLEMENTO VARCHAR(50), " & vbCrLf &
                          "          COD_RAMO VARCHAR(2), " & vbCrLf &
                          "          COD_VERSAO VARCHAR(10), " & vbCrLf &
                          "          COD_USUARIO VARCHAR(5), " & vbCrLf &
                          "          DTA_FATURAMENTO DATETIME, " & vbCrLf &
                          "          DTA_FATURAMENTO_ANTERIOR DATETIME, " & vbCrLf &
                          "          FLG_TROCO VARCHAR(2), " & vbCrLf &
                          "          FLG_CODIGO_CLIENTE VARCHAR(2), " & vbCrLf &
                          "          FLG_CODIGO_DEPENDENTE VARCHAR(2), " & vbCrLf &
                          "          FLG_COMPRA_CLIENTE VARCHAR(2), " & vbCrLf &
                          "          FLG_SOMA_QUANTIDADE VARCHAR(2), " & vbCrLf &
                          "          COD_DESCONTO_VENDEDOR DECIMAL(3,0), " & vbCrLf &
                          "          FLG_CONFIRMA_ORCAMENTO VARCHAR(2), " & vbCrLf &
                          "          FLG_SOBRE_DESCONTO VARCHAR(2), " & vbCrLf &
                          "          FLG_CODIGO_PRODUTO VARCHAR(2), " & vbCrLf &
                          "          FLG_CODIGO_FORNECEDOR VARCHAR(2), " & vbCrLf &
                          "          FLG_CODIGO_ORCAMENTO VARCHAR(2), " & vbCrLf &
                          "          FLG_CADASTRO_PRODUTO VARCHAR(2), " & vbCrLf &
                          "          IDE_CASAS_QUANTIDADE  INT, " & vbCrLf &
                          "          IDE_CASAS_VALOR	INT, " & vbCrLf &
                          "          FLG_MARGEM_FIXO	VARCHAR(2),	 " & vbCrLf &
                          "          FLG_SEM_ESTOQUE	VARCHAR(2), " & vbCrLf &
                          "          FLG_ARREDONDAMENTO VARCHAR(2), " & vbCrLf &
                          "          FLG_ACRESCIMO VARCHAR(2), " & vbCrLf &
                          "          FLG_TIPO_ACRESCIMO VARCHAR(2), " & vbCrLf &
                          "          PER_ACRESCIMO DECIMAL(8,4), " & vbCrLf &
                          "          NRO_DIAS_BACKUP	INT, " & vbCrLf &
                          "          NRO_DIAS_ORCAMENTO INT, " & vbCrLf &
                          "          PER_MAXIMO_PRECO DECIMAL(8,4), " & vbCrLf &
                          "          COD_TABELA_PADRAO VARCHAR(7), " &
                          "          FLG_COMISSAO VARCHAR(2), " & vbCrLf &
                    "		    SMTP_EMAIL VARCHAR(100), " & vbCrLf &
                    "		    PWD_EMAIL VARBINARY(50), " & vbCrLf &
                          "          NRO_PORTA INT, " & vbCrLf &
                          "          DSC_PRAZO TEXT, " & vbCrLf &
                          "          DSC_AVISTA TEXT, " & vbCrLf &
                          "          FLG_QUANTIDADE VARCHAR(2), " & vbCrLf &
                          "          FLG_ESTOQUE VARCHAR(2), " &
                   "          FLG_RECEPCAO VARCHAR(2) DEFAULT('N'), " &
                         "          NRO_INICIAL BIGINT DEFAULT(1), " &
                     "          MTS_LOJA DECIMAL(10,3), " & vbCrLf &
                          "          QTD_FUNCIONARIOS INT, " & vbCrLf &
                          "          FLG_ATUALIZA_LOJAS VARCHAR(2), " & vbCrLf &
                          "          FLG_PRECO VARCHAR(2), " & vbCrLf &
                          "          NRO_IP VARCHAR(50), " & vbCrLf &
                          "          DSC_BANCO VARCHAR(50), " & vbCrLf &
                          "          DSC_USUARIO VARCHAR(50), " & vbCrLf &
                          "          PWD_BANCO VARCHAR(50), " & vbCrLf &
                          "          COD_REGIME VARCHAR(2), " & vbCrLf &
                          "          NRO_LICENCA VARCHAR(50), " & vbCrLf &
                          "          DDD_FAX VARCHAR(3), " & vbCrLf &
                          "          NRO_FAX VARCHAR(9)," & vbCrLf &
            "          COD_SUFRAMA VARCHAR(9), " & vbCrLf &
                          "          COD_PERFIL VARCHAR(2), " & vbCrLf &
                          "          COD_ATIVIDADE VARCHAR(2), " & vbCrLf &
                          "          FLG_FISCAL VARCHAR(2), " & vbCrLf &
                         "          DTA_SENHA DATETIME, " & vbCrLf &
                         "          QTD_USUARIOS INT, " & vbCrLf &
                         "          QTD_DIAS INT," & vbCrLf &
            "          FLG_KIT VARCHAR(2) DEFAULT('S'), " & vbCrLf &
                         "          FLG_ORCAMENTO VARCHAR(2) DEFAULT('S'), " & vbCrLf &
                         "          DSC_MAQUINA VARCHAR(100), " & vbCrLf &
                         "          DSC_CONTATO VARCHAR(100), " & vbCrLf &
                               "          COD_VERSAO_COFINS VARCHAR(10), " & vbCrLf &
                                "          FLG_FECHAMENTO VARCHAR(100), " & vbCrLf &
                               "          FLG_PEDIDO_ONLINE VARCHAR(1)) " & vbCrLf &
            "END" & vbCrLf


            ' The ELSE pairs with the table-existence test above, so every column check inside
            ' this BEGIN block runs only against a table that already exists. Each check finds the
            ' table's object id by name in sys.tables and asks sys.columns whether that column
            ' name is present; only when it is absent does ALTER TABLE ADD run. A column that
            ' exists with another type or length is left unchanged. SQL Server accepts the NOT
            ' NULL COD_LOJA without a default only while the table has no rows.
            Empresas += " ELSE" & vbCrLf &
                     " BEGIN" & vbCrLf &
                             " " & vbCrLf &
                   "	IF Not EXISTS (SELECT * FROM SYS.COLUMNS" & vbCrLf &
                   "					WHERE OBJECT_ID = " & vbCrLf &
                   "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_EMPRESAS') AND" & vbCrLf &
                   "						  NAME = 'COD_LOJA')" & vbCrLf &
                   "        BEGIN" & vbCrLf &
                   "			ALTER TABLE TB_EMPRESAS" & vbCrLf &
                   "				ADD  COD_LOJA VARCHAR(10) NOT NULL" & vbCrLf &
                   "" & vbCrLf &
                   "        End" & vbCrLf &
                   "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                   "					WHERE OBJECT_ID = " & vbCrLf &
                   "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_EMPRESAS') AND " & vbCrLf &
                   "						  NAME = 'DSC_LOJA')" & vbCrLf &
                   "        BEGIN" & vbCrLf &
                   "			ALTER TABLE TB_EMPRESAS" & vbCrLf &
                   "				ADD  DSC_LOJA VARCHAR(100) NULL" & vbCrLf &
                   "" & vbCrLf &
                   "        End" & vbCrLf &
                   "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS" & vbCrLf &
                   "					WHERE OBJECT_ID = " & vbCrLf &
                   "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_EMPRESAS') AND" & vbCrLf &
                   "						  NAME = 'DTA_ULT_ALTERACAO')" & vbCrLf &
                   "        BEGIN" & vbCrLf &
                   "			ALTER TABLE TB_EMPRESAS" & vbCrLf &
                   "				ADD  DTA_ULT_ALTERACAO DATETIME NULL" & vbCrLf &
                   "" & vbCrLf &
                   "        End" & vbCrLf &
                   "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS" & vbCrLf &
                   "					WHERE OBJECT_ID = " & vbCrLf &
                   "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_EMPRESAS') AND" & vbCrLf &
                   "						  NAME = 'FLAG_EMPRESA')" & vbCrLf &
                   "        BEGIN" & vbCrLf &
                   "			ALTER TABLE TB_EMPRESAS" & vbCrLf &
                   "				ADD  FLAG_EMPRESA CHAR(1) NULL" & vbCrLf &
                   "" & vbCrLf &
                   "        End" & vbCrLf &
                   "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                   "					WHERE OBJECT_ID = " & vbCrLf &
                   "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_EMPRESAS') AND " & vbCrLf &
                   "						  NAME = 'COD_GRUPO')" & vbCrLf &
                   "        BEGIN" & vbCrLf &
                   "			ALTER TABLE TB_EMPRESAS" & vbCrLf &
                   "				ADD  COD_GRUPO VARCHAR(2)" & vbCrLf &
                   "" & vbCrLf &
                   "        End" & vbCrLf &
                   "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                   "					WHERE OBJECT_ID = " & vbCrLf &
                   "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_EMPRESAS') AND " & vbCrLf &
                   "						  NAME = 'QTD_PARCELAS')" & vbCrLf &
                   "        BEGIN" & vbCrLf &
                   "			ALTER TABLE TB_EMPRESAS" & vbCrLf &
                   "				ADD  QTD_PARCELAS INT NULL" & vbCrLf &
                   "" & vbCrLf &
                   "        End" & vbCrLf &
                   "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS" & vbCrLf &
                   "					WHERE OBJECT_ID = " & vbCrLf &
                   "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_EMPRESAS') AND" & vbCrLf &
                   "						  NAME = 'DSC_RAZAO_SOCIAL')" & vbCrLf &
                   "        BEGIN" & vbCrLf &
                   "			ALTER TABLE TB_EMPRESAS" & vbCrLf &
                   "				ADD  DSC_RAZAO_SOCIAL VARCHAR(50)" & vbCrLf &
                   "" & vbCrLf &
                   "        End" & vbCrLf &
                   "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                   "					WHERE OBJECT_ID = " & vbCrLf &
                   "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_EMPRESAS') AND " & vbCrLf &
                   "						  NAME = 'NRO_CNPJ')" & vbCrLf &
                   "        BEGIN" & vbCrLf &
                   "			ALTER TABLE TB_EMPRESAS" & vbCrLf &
                   "				ADD  NRO_CNPJ VARCHAR(15)" & vbCrLf &
                   "" & vbCrLf &
                   "        End" & vbCrLf &
                   "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS" & vbCrLf &
                   "					WHERE OBJECT_ID = " & vbCrLf &
                   "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_EMPRESAS') AND" & vbCrLf &
                   "						  NAME = 'NRO_IMOVEL')" & vbCrLf &
                   "        BEGIN" & vbCrLf &
                   "" & vbCrLf &
                   "			ALTER TABLE TB_EMPRESAS" & vbCrLf &
                   "				ADD  NRO_IMOVEL VARCHAR(10)" & vbCrLf &
                   "" & vbCrLf &
                   "        End" & vbCrLf &
                   "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS" & vbCrLf &
                   "					WHERE OBJECT_ID = " & vbCrLf &
                   "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_EMPRESAS') AND" & vbCrLf &
                   "						  NAME = 'DSC_BAIRRO')" & vbCrLf &
                   "        BEGIN" & vbCrLf &
                   "			ALTER TABLE TB_EMPRESAS" & vbCrLf &
                   "				ADD DSC_BAIRRO VARCHAR(30) " & vbCrLf &
                   "" & vbCrLf &
                   "        End" & vbCrLf &
                   "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                   "					WHERE OBJECT_ID = " & vbCrLf &
                   "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_EMPRESAS') AND " & vbCrLf &
                   "						  NAME = 'DSC_ENDERECO')" & vbCrLf &
                   "        BEGIN" & vbCrLf &
                   "			ALTER TABLE TB_EMPRESAS" & vbCrLf &
                   "				ADD  DSC_ENDERECO VARCHAR(50)" & vbCrLf &
                   "" & vbCrLf &
                   "        End" & vbCrLf &
                   "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                   "					WHERE OBJECT_ID = " & vbCrLf &
                   "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_EMPRESAS') AND " & vbCrLf &
                   "						  NAME = 'NRO_CEP')" & vbCrLf &
                   "        BEGIN" & vbCrLf &
                   "			ALTER TABLE TB_EMPRESAS" & vbCrLf &
                   "				ADD  NRO_CEP VARCHAR(8)" & vbCrLf &
                   "" & vbCrLf &
                   "        End" & vbCrLf &
                   "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS" & vbCrLf &
                   "					WHERE OBJECT_ID = " & vbCrLf &
                   "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_EMPRESAS') AND" & vbCrLf &
                   "						  NAME = 'DSC_MUNICIPIO')" & vbCrLf &
                   "        BEGIN" & vbCrLf &
                   "			ALTER TABLE TB_EMPRESAS" & vbCrLf &
                   "				ADD  DSC_MUNICIPIO VARCHAR(30)" & vbCrLf &
                   "" & vbCrLf &
                   "        End" & vbCrLf &
                   "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                   "					WHERE OBJECT_ID = " & vbCrLf &
                   "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_EMPRESAS') AND " & vbCrLf &
                   "						  NAME = 'NRO_DDD')" & vbCrLf &
                   "        BEGIN" & vbCrLf &
                   "			ALTER TABLE TB_EMPRESAS" & vbCrLf &
                   "				ADD  NRO_DDD VARCHAR(3)" & vbCrLf &
                   "" & vbCrLf &
                   "        End" & vbCrLf &
                   "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                   "					WHERE OBJECT_ID = " & vbCrLf &
                   "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_EMPRESAS') AND " & vbCrLf &
                   "						  NAME = 'NRO_TELEFONE')" & vbCrLf &
                   "        BEGIN" & vbCrLf &
                   "			ALTER TABLE TB_EMPRESAS" & vbCrLf &
                   "				ADD  NRO_TELEFONE VARCHAR(15)" & vbCrLf &
                   "" & vbCrLf &
                   "         End" & vbCrLf &
                   "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                   "					WHERE OBJECT_ID = " & vbCrLf &
                   "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_EMPRESAS') AND " & vbCrLf &
                   "						  NAME = 'UF')" & vbCrLf &
                   "        BEGIN" & vbCrLf &
                   "			ALTER TABLE TB_EMPRESAS" & vbCrLf &
                   "				ADD  UF VARCHAR(2)" & vbCrLf &
                   "" & vbCrLf &
                   "        End" & vbCrLf &
                   "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS" & vbCrLf &
                   "					WHERE OBJECT_ID = " & vbCrLf &
                   "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_EMPRESAS') AND" & vbCrLf &
                   "						  NAME = 'DSC_INSCRICAO_ESTADUAL')" & vbCrLf &
                   "        BEGIN" & vbCrLf &
                   "			ALTER TABLE TB_EMPRESAS" & vbCrLf &
                   "				ADD  DSC_INSCRICAO_ESTADUAL VARCHAR(15)" & vbCrLf &
                   "" & vbCrLf &
                   "        End" & vbCrLf &
                   "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                   "					WHERE OBJECT_ID = " & vbCrLf &
                   "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_EMPRESAS') AND " & vbCrLf &
                   "						  NAME = 'DSC_EMAIL')" & vbCrLf &
                   "        BEGIN" & vbCrLf &
                   "			ALTER TABLE TB_EMPRESAS" & vbCrLf &
                   "				ADD  DSC_EMAIL VARCHAR(50)" & vbCrLf &
                   "" & vbCrLf &
                   "        End" & vbCrLf &
                   "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS" & vbCrLf &
                   "					WHERE OBJECT_ID = " & vbCrLf &
                   "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_EMPRESAS') AND " & vbCrLf &
                   "						  NAME = 'DSC_FANTASIA')" & vbCrLf &
                   "        BEGIN" & vbCrLf &
                   "			ALTER TABLE TB_EMPRESAS" & vbCrLf &
                   "				ADD  	DSC_FANTASIA VARCHAR(50)" & vbCrLf &
                   "" & vbCrLf &
                   "        End" & vbCrLf &
                   "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                   "					WHERE OBJECT_ID = " & vbCrLf &
                   "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_EMPRESAS') AND" & vbCrLf &
                   "						  NAME = 'DSC_COMPLEMENTO')" & vbCrLf &
                   "        BEGIN" & vbCrLf &
                   "			ALTER TABLE TB_EMPRESAS" & vbCrLf &
                   "				ADD  DSC_COMPLEMENTO VARCHAR(50)" & vbCrLf &
                   "" & vbCrLf &
                   "        End" & vbCrLf
            ' From here on, each column is appended with its own += statement instead of being
            ' part of the single expression above. Every += creates a new string holding all the
            ' text built so far. These blocks still come before the END appended after the last
            ' check, so they remain inside the ELSE.
            Empresas += " 	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                        " 					WHERE OBJECT_ID =  " & vbCrLf &
                        " 						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_EMPRESAS') AND " & vbCrLf &
                        " 						  NAME = 'COD_RAMO') " & vbCrLf &
                        "     BEGIN " & vbCrLf &
                        " 			ALTER TABLE TB_EMPRESAS " & vbCrLf &
                        " 				ADD  COD_RAMO VARCHAR(2) " & vbCrLf &
                        " 	   END " & vbCrLf
            ' COD_VERSAO is VARCHAR(10) here and in the create branch. Under SQL Server's default
            ' ANSI_WARNINGS setting, an insert or update with a longer value is rejected with a
            ' truncation error rather than being cut short.
            Empresas += " 	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                     " 					WHERE OBJECT_ID =  " & vbCrLf &
                     " 						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_EMPRESAS') AND " & vbCrLf &
                     " 						  NAME = 'COD_VERSAO') " & vbCrLf &
                     "     BEGIN " & vbCrLf &
                     " 			ALTER TABLE TB_EMPRESAS " & vbCrLf &
                     " 				ADD  COD_VERSAO VARCHAR(10) " & vbCrLf &
                     "     END " & vbCrLf

            ' Holds at most five characters: '12345' fits and '123456' is rejected.
            Empresas += " 	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                " 					WHERE OBJECT_ID =  " & vbCrLf &
                " 						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_EMPRESAS') AND " & vbCrLf &
                " 						  NAME = 'COD_USUARIO') " & vbCrLf &
                "     BEGIN " & vbCrLf &
                " 			ALTER TABLE TB_EMPRESAS " & vbCrLf &
                " 				ADD  COD_USUARIO VARCHAR(5) " & vbCrLf &
                " 	   END " & vbCrLf

            ' DATETIME keeps both date and time but rounds the time to increments of .000, .003 or
            ' .007 seconds, so two values a millisecond apart can be stored as equal.
            Empresas += " 	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                       " 					WHERE OBJECT_ID =  " & vbCrLf &
                       " 						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_EMPRESAS') AND " & vbCrLf &
                       " 						  NAME = 'DTA_FATURAMENTO') " & vbCrLf &
                       "     BEGIN " & vbCrLf &
                       " 			ALTER TABLE TB_EMPRESAS " & vbCrLf &
                       " 				ADD  DTA_FATURAMENTO DATETIME " & vbCrLf &
                       " 	   END " & vbCrLf

            ' On an existing table, each column added by these checks goes after the columns
            ' already there, in the order the checks run. The physical column order of an upgraded
            ' table can therefore differ from that of a freshly created one.
            Empresas += " 	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                       " 					WHERE OBJECT_ID =  " & vbCrLf &
                       " 						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_EMPRESAS') AND " & vbCrLf &
                       " 						  NAME = 'DTA_FATURAMENTO_ANTERIOR') " & vbCrLf &
                       "     BEGIN " & vbCrLf &
                       " 			ALTER TABLE TB_EMPRESAS " & vbCrLf &
                       " 				ADD  DTA_FATURAMENTO_ANTERIOR DATETIME " & vbCrLf &
                       " 	   END " & vbCrLf

            ' The two-character flag columns hold values such as the 'S' and 'N' used as defaults
            ' further down. VARCHAR(2) accepts one or two characters and stores no padding, unlike
            ' the CHAR(1) FLAG_EMPRESA.
            Empresas += " 	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                     " 					WHERE OBJECT_ID =  " & vbCrLf &
                     " 						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_EMPRESAS') AND " & vbCrLf &
                     " 						  NAME = 'FLG_TROCO') " & vbCrLf &
                     "     BEGIN " & vbCrLf &
                     " 			ALTER TABLE TB_EMPRESAS " & vbCrLf &
                     " 				ADD  FLG_TROCO VARCHAR(2) " & vbCrLf &
                     " 	   END " & vbCrLf

            ' The subquery that finds the table's object id matches on the table name alone, with
            ' no schema. It is repeated in every check, and no variable is shared between blocks,
            ' so any block can be moved or removed without touching the others.
            Empresas += " 	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                     " 					WHERE OBJECT_ID =  " & vbCrLf &
                     " 						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_EMPRESAS') AND " & vbCrLf &
                     " 						  NAME = 'FLG_CODIGO_CLIENTE') " & vbCrLf &
                     "     BEGIN " & vbCrLf &
                     " 			ALTER TABLE TB_EMPRESAS " & vbCrLf &
                     " 				ADD  FLG_CODIGO_CLIENTE VARCHAR(2) " & vbCrLf &
                     " 	   END " & vbCrLf

            ' EXISTS stops at the first matching row of sys.columns and ignores the select list,
            ' so SELECT * here costs no more than selecting a single column.
            Empresas += " 	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                     " 					WHERE OBJECT_ID =  " & vbCrLf &
                     " 						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_EMPRESAS') AND " & vbCrLf &
                     " 						  NAME = 'FLG_CODIGO_DEPENDENTE') " & vbCrLf &
                     "     BEGIN " & vbCrLf &
                     " 			ALTER TABLE TB_EMPRESAS " & vbCrLf &
                     " 				ADD  FLG_CODIGO_DEPENDENTE VARCHAR(2) " & vbCrLf &
                     " 	   END " & vbCrLf

            ' T-SQL does not require BEGIN and END around a single ALTER. With them, each guarded
            ' statement is a block, so another statement for the same column could go inside
            ' without changing the IF.
            Empresas += " 	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                     " 					WHERE OBJECT_ID =  " & vbCrLf &
                     " 						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_EMPRESAS') AND " & vbCrLf &
                     " 						  NAME = 'FLG_COMPRA_CLIENTE') " & vbCrLf &
                     "     BEGIN " & vbCrLf &
                     " 			ALTER TABLE TB_EMPRESAS " & vbCrLf &
                     " 				ADD  FLG_COMPRA_CLIENTE VARCHAR(2) " & vbCrLf &
                     " 	   END " & vbCrLf

            ' None of these checks writes data. A newly added column without a DEFAULT is NULL in
            ' every existing row, so code reading these flags from an upgraded table must handle
            ' NULL as well as the values it writes itself.
            Empresas += " 	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                     " 					WHERE OBJECT_ID =  " & vbCrLf &
                     " 						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_EMPRESAS') AND " & vbCrLf &
                     " 						  NAME = 'FLG_SOMA_QUANTIDADE') " & vbCrLf &
                     "     BEGIN " & vbCrLf &
                     " 			ALTER TABLE TB_EMPRESAS " & vbCrLf &
                     " 				ADD  FLG_SOMA_QUANTIDADE VARCHAR(2) " & vbCrLf &
                     " 	   END " & vbCrLf

            ' DECIMAL(3,0) holds whole numbers of up to three digits, from -999 to 999. A value
            ' such as 12.6 is rounded to 13 when stored, and 1000 fails with an arithmetic
            ' overflow error. The two leading tabs on this line are layout only.
            Empresas += " 		IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                     " 					WHERE OBJECT_ID =  " & vbCrLf &
                     " 						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_EMPRESAS') AND " & vbCrLf &
                     " 						  NAME = 'COD_DESCONTO_VENDEDOR') " & vbCrLf &
                     "     BEGIN " & vbCrLf &
                     " 			ALTER TABLE TB_EMPRESAS " & vbCrLf &
                     " 				ADD  COD_DESCONTO_VENDEDOR DECIMAL(3,0) " & vbCrLf &
                     " 	   END " & vbCrLf

            ' Keywords appear in mixed case across these literals (End, END, Not, NOT). T-SQL
            ' keywords are case-insensitive, so this has no effect on the script.
            Empresas += " 	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                     " 					WHERE OBJECT_ID =  " & vbCrLf &
                     " 						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_EMPRESAS') AND " & vbCrLf &
                     " 						  NAME = 'FLG_CONFIRMA_ORCAMENTO') " & vbCrLf &
                     "     BEGIN " & vbCrLf &
                     " 			ALTER TABLE TB_EMPRESAS " & vbCrLf &
                     " 				ADD  FLG_CONFIRMA_ORCAMENTO VARCHAR(2) " & vbCrLf &
                     " 	   END " & vbCrLf

            ' The catalog lookups read sys.tables and sys.columns of the current database, so the
            ' script changes whichever database the executing connection has selected.
            Empresas += " 	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                     " 					WHERE OBJECT_ID =  " & vbCrLf &
                     " 						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_EMPRESAS') AND " & vbCrLf &
                     " 						  NAME = 'FLG_SOBRE_DESCONTO') " & vbCrLf &
                     "     BEGIN " & vbCrLf &
                     " 			ALTER TABLE TB_EMPRESAS " & vbCrLf &
                     " 				ADD  FLG_SOBRE_DESCONTO VARCHAR(2) " & vbCrLf &
                     " 	   END " & vbCrLf

            ' The text is built entirely from constants, so every call returns the same script.
            ' Nothing about the target database is known until that script runs.
            Empresas += " 	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                     " 					WHERE OBJECT_ID =  " & vbCrLf &
                     " 						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_EMPRESAS') AND " & vbCrLf &
                     " 						  NAME = 'FLG_CODIGO_PRODUTO') " & vbCrLf &
                     "     BEGIN " & vbCrLf &
                     " 			ALTER TABLE TB_EMPRESAS " & vbCrLf &
                     " 				ADD  FLG_CODIGO_PRODUTO VARCHAR(2) " & vbCrLf &
                     " 	   END " & vbCrLf

            ' Column names in these literals must match those in the create branch exactly,
            ' because the EXISTS test compares names. A misspelt name here would add a second,
            ' differently named column to existing tables instead of finding the first.
            Empresas += " 	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                     " 					WHERE OBJECT_ID =  " & vbCrLf &
                     " 						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_EMPRESAS') AND " & vbCrLf &
                     " 						  NAME = 'FLG_CODIGO_FORNECEDOR') " & vbCrLf &
                     "     BEGIN " & vbCrLf &
                     " 			ALTER TABLE TB_EMPRESAS " & vbCrLf &
                     " 				ADD  FLG_CODIGO_FORNECEDOR VARCHAR(2) " & vbCrLf &
                     " 	   END " & vbCrLf

            ' The name inside NAME = '...' and the name after ADD must be identical. If they
            ' differ, the check never finds the added column, and the next run attempts the ADD
            ' again and fails because the column already exists.
            Empresas += " 	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                     " 					WHERE OBJECT_ID =  " & vbCrLf &
                     " 						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_EMPRESAS') AND " & vbCrLf &
                     " 						  NAME = 'FLG_CODIGO_ORCAMENTO') " & vbCrLf &
                     "     BEGIN " & vbCrLf &
                     " 			ALTER TABLE TB_EMPRESAS " & vbCrLf &
                     " 				ADD  FLG_CODIGO_ORCAMENTO VARCHAR(2) " & vbCrLf &
                     " 	   END " & vbCrLf

            ' Each block has the same shape, and only the column name and the type after ADD
            ' change. Copying a block and editing those two places adds another column to the
            ' upgrade path; the create branch needs the same column too.
            Empresas += " 	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                     " 					WHERE OBJECT_ID =  " & vbCrLf &
                     " 						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_EMPRESAS') AND " & vbCrLf &
                     " 						  NAME = 'FLG_CADASTRO_PRODUTO') " & vbCrLf &
                     "     BEGIN " & vbCrLf &
                     " 			ALTER TABLE TB_EMPRESAS " & vbCrLf &
                     " 				ADD  FLG_CADASTRO_PRODUTO VARCHAR(2) " & vbCrLf &
                     " 	   END " & vbCrLf

            ' INT holds whole numbers from -2,147,483,648 to 2,147,483,647. The doubled space
            ' after the column name, here and in the create branch, is ignored by T-SQL.
            Empresas += " 	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                     " 					WHERE OBJECT_ID =  " & vbCrLf &
                     " 						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_EMPRESAS') AND " & vbCrLf &
                     " 						  NAME = 'IDE_CASAS_QUANTIDADE') " & vbCrLf &
                     "     BEGIN " & vbCrLf &
                     " 			ALTER TABLE TB_EMPRESAS " & vbCrLf &
                     " 				ADD  IDE_CASAS_QUANTIDADE  INT " & vbCrLf &
                     " 	   END " & vbCrLf

            ' The tab between the column name and INT counts as whitespace in T-SQL and parses the
            ' same as a space.
            Empresas += " 	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                     " 					WHERE OBJECT_ID =  " & vbCrLf &
                     " 						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_EMPRESAS') AND " & vbCrLf &
                     " 						  NAME = 'IDE_CASAS_VALOR') " & vbCrLf &
                     "     BEGIN " & vbCrLf &
                     " 			ALTER TABLE TB_EMPRESAS " & vbCrLf &
                     " 				ADD  IDE_CASAS_VALOR	INT " & vbCrLf &
                     " 	   END " & vbCrLf

            ' Here a single space comes before the type, while the create branch uses a tab and
            ' adds a trailing tab after the comma. Both forms produce the same column definition.
            Empresas += " 	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                     " 					WHERE OBJECT_ID =  " & vbCrLf &
                     " 						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_EMPRESAS') AND " & vbCrLf &
                     " 						  NAME = 'FLG_MARGEM_FIXO') " & vbCrLf &
                     "     BEGIN " & vbCrLf &
                     " 			ALTER TABLE TB_EMPRESAS " & vbCrLf &
                     " 				ADD  FLG_MARGEM_FIXO VARCHAR(2) " & vbCrLf &
                     " 	   END " & vbCrLf

            ' No check depends on another. Every block is evaluated whether or not earlier blocks
            ' added anything, so one column that is already present does not stop the others from
            ' being added.
            Empresas += " 	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                     " 					WHERE OBJECT_ID =  " & vbCrLf &
                     " 						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_EMPRESAS') AND " & vbCrLf &
                     " 						  NAME = 'FLG_SEM_ESTOQUE') " & vbCrLf &
                     "     BEGIN " & vbCrLf &
                     " 			ALTER TABLE TB_EMPRESAS " & vbCrLf &
                     " 				ADD  FLG_SEM_ESTOQUE VARCHAR(2) " & vbCrLf &
                     " 	   END " & vbCrLf

            ' On a table that already has every column, each IF evaluates to false and the branch
            ' changes nothing. The only cost left is the reads of sys.tables and sys.columns.
            Empresas += " 	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                     " 					WHERE OBJECT_ID =  " & vbCrLf &
                     " 						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_EMPRESAS') AND " & vbCrLf &
                     " 						  NAME = 'FLG_ARREDONDAMENTO') " & vbCrLf &
                     "     BEGIN " & vbCrLf &
                     " 			ALTER TABLE TB_EMPRESAS " & vbCrLf &
                     " 				ADD  FLG_ARREDONDAMENTO VARCHAR(2) " & vbCrLf &
                     " 	   END " & vbCrLf

            ' This block and the next two add FLG_ACRESCIMO, FLG_TIPO_ACRESCIMO and PER_ACRESCIMO
            ' in the same relative order as the create branch.
            Empresas += " 	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                     " 					WHERE OBJECT_ID =  " & vbCrLf &
                     " 						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_EMPRESAS') AND " & vbCrLf &
                     " 						  NAME = 'FLG_ACRESCIMO') " & vbCrLf &
                     "     BEGIN " & vbCrLf &
                     " 			ALTER TABLE TB_EMPRESAS " & vbCrLf &
                     " 				ADD  FLG_ACRESCIMO VARCHAR(2) " & vbCrLf &
                     " 	   END " & vbCrLf

            ' ALTER TABLE ADD takes a schema modification lock on TB_EMPRESAS while it runs. On a
            ' busy table these statements wait until other sessions release their locks.
            Empresas += " 	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                     " 					WHERE OBJECT_ID =  " & vbCrLf &
                     " 						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_EMPRESAS') AND " & vbCrLf &
                     " 						  NAME = 'FLG_TIPO_ACRESCIMO') " & vbCrLf &
                     "     BEGIN " & vbCrLf &
                     " 			ALTER TABLE TB_EMPRESAS " & vbCrLf &
                     " 				ADD  FLG_TIPO_ACRESCIMO VARCHAR(2) " & vbCrLf &
                     " 	   END " & vbCrLf


            ' DECIMAL(8,4) allows four digits before the decimal point and four after, so the
            ' largest value is 9999.9999. For example, 12.5 is stored as 12.5000, and 0.12345
            ' rounds to 0.1235.
            Empresas += " 	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                     " 					WHERE OBJECT_ID =  " & vbCrLf &
                     " 						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_EMPRESAS') AND " & vbCrLf &
                     " 						  NAME = 'PER_ACRESCIMO') " & vbCrLf &
                     "     BEGIN " & vbCrLf &
                     " 			ALTER TABLE TB_EMPRESAS " & vbCrLf &
                     " 				ADD  PER_ACRESCIMO DECIMAL(8,4) " & vbCrLf &
                     " 	   END " & vbCrLf

            ' With no DEFAULT clause, this INT column is NULL, not 0, in existing rows and in new
            ' rows that leave it out.
            Empresas += " 	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                     " 					WHERE OBJECT_ID =  " & vbCrLf &
                     " 						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_EMPRESAS') AND " & vbCrLf &
                     " 						  NAME = 'NRO_DIAS_BACKUP') " & vbCrLf &
                     "     BEGIN " & vbCrLf &
                     " 			ALTER TABLE TB_EMPRESAS " & vbCrLf &
                     " 				ADD  NRO_DIAS_BACKUP INT " & vbCrLf &
                     " 	   END " & vbCrLf

            ' Both this block and the create branch declare a plain INT, so the schema does not
            ' limit the value to non-negative day counts. Any range rule has to be kept by the
            ' code that writes it.
            Empresas += " 	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                     " 					WHERE OBJECT_ID =  " & vbCrLf &
                     " 						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_EMPRESAS') AND " & vbCrLf &
                     " 						  NAME = 'NRO_DIAS_ORCAMENTO') " & vbCrLf &
                     "     BEGIN " & vbCrLf &
                     " 			ALTER TABLE TB_EMPRESAS " & vbCrLf &
                     " 				ADD  NRO_DIAS_ORCAMENTO INT " & vbCrLf &
                     " 	   END " & vbCrLf


            ' Uses the same DECIMAL(8,4) layout as PER_ACRESCIMO. For example, 150 fits as
            ' 150.0000, while 10000 needs five integer digits and raises an arithmetic overflow
            ' error instead of being stored.
            Empresas += " 	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                     " 					WHERE OBJECT_ID =  " & vbCrLf &
                     " 						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_EMPRESAS') AND " & vbCrLf &
                     " 						  NAME = 'PER_MAXIMO_PRECO') " & vbCrLf &
                     "     BEGIN " & vbCrLf &
                     " 			ALTER TABLE TB_EMPRESAS " & vbCrLf &
                     " 				ADD  PER_MAXIMO_PRECO DECIMAL(8,4) " & vbCrLf &
                     " 	   END " & vbCrLf


            ' In the create branch this definition shares a line with FLG_COMISSAO, with no vbCrLf
            ' between them. Here the two are separate blocks, but the result is the same
            ' VARCHAR(7) column either way.
            Empresas += " 	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                     " 					WHERE OBJECT_ID =  " & vbCrLf &
                     " 						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_EMPRESAS') AND " & vbCrLf &
                     " 						  NAME = 'COD_TABELA_PADRAO') " & vbCrLf &
                     "     BEGIN " & vbCrLf &
                     " 			ALTER TABLE TB_EMPRESAS " & vbCrLf &
                     " 				ADD  COD_TABELA_PADRAO VARCHAR(7) " & vbCrLf &
                     " 	   END " & vbCrLf

            Empresas += " 	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                     " 					WHERE OBJECT_ID =  " & vbCrLf &
                     " 						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_EMPRESAS') AND " & vbCrLf &
                     " 						  NAME = 'FLG_COMISSAO') " & vbCrLf &
                     "     BEGIN " & vbCrLf &
                     " 			ALTER TABLE TB_EMPRESAS " & vbCrLf &
                     " 				ADD  FLG_COMISSAO VARCHAR(2) " & vbCrLf &
                     " 	   END " & vbCrLf

            ' Checked here right after FLG_COMISSAO, while the create branch lists it after
            ' DSC_AVISTA. On an upgraded table lacking both groups, FLG_QUANTIDADE and FLG_ESTOQUE
            ' therefore come before SMTP_EMAIL, the reverse of a fresh table, so code must address
            ' columns by name, not position.
            Empresas += " 	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                     " 					WHERE OBJECT_ID =  " & vbCrLf &
                     " 						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_EMPRESAS') AND " & vbCrLf &
                     " 						  NAME = 'FLG_QUANTIDADE') " & vbCrLf &
                     "     BEGIN " & vbCrLf &
                     " 			ALTER TABLE TB_EMPRESAS " & vbCrLf &
                     " 				ADD  FLG_QUANTIDADE VARCHAR(2) " & vbCrLf &
                     " 	   END " & vbCrLf

            ' In the create branch, this definition, FLG_RECEPCAO and NRO_INICIAL run together on
            ' one line without vbCrLf. The commas and spaces between them keep them as separate
            ' columns.
            Empresas += " 	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                     " 					WHERE OBJECT_ID =  " & vbCrLf &
                     " 						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_EMPRESAS') AND " & vbCrLf &
                     " 						  NAME = 'FLG_ESTOQUE') " & vbCrLf &
                     "     BEGIN " & vbCrLf &
                     " 			ALTER TABLE TB_EMPRESAS " & vbCrLf &
                     " 				ADD  FLG_ESTOQUE VARCHAR(2) " & vbCrLf &
                     " 	   END " & vbCrLf


            ' Holds up to 100 characters, twice the 50 allowed for DSC_EMAIL.
            Empresas += " 	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                     " 					WHERE OBJECT_ID =  " & vbCrLf &
                     " 						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_EMPRESAS') AND " & vbCrLf &
                     " 						  NAME = 'SMTP_EMAIL') " & vbCrLf &
                     "     BEGIN " & vbCrLf &
                     " 			ALTER TABLE TB_EMPRESAS " & vbCrLf &
                     " 				ADD  SMTP_EMAIL VARCHAR(100) " & vbCrLf &
                     " 	   END " & vbCrLf

            ' Unlike the text columns around it, this column stores raw bytes, at most 50. Values
            ' must be written as binary, for example a byte array parameter, and a longer value is
            ' rejected. The different indentation before END in this block and the next few is
            ' ignored by T-SQL.
            Empresas += " 	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                     " 					WHERE OBJECT_ID =  " & vbCrLf &
                     " 						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_EMPRESAS') AND " & vbCrLf &
                     " 						  NAME = 'PWD_EMAIL') " & vbCrLf &
                     "     BEGIN " & vbCrLf &
                     " 			ALTER TABLE TB_EMPRESAS " & vbCrLf &
                     " 				ADD  PWD_EMAIL VARBINARY(50) " & vbCrLf &
                     " 	  END " & vbCrLf

            ' Stored as INT, so any whole number in INT's range is accepted. No check constraint
            ' limits it to a narrower range.
            Empresas += " 	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                     " 					WHERE OBJECT_ID =  " & vbCrLf &
                     " 						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_EMPRESAS') AND " & vbCrLf &
                     " 						  NAME = 'NRO_PORTA') " & vbCrLf &
                     "     BEGIN " & vbCrLf &
                     " 			ALTER TABLE TB_EMPRESAS " & vbCrLf &
                     " 				ADD  NRO_PORTA INT " & vbCrLf &
                     " 	  END " & vbCrLf

            ' TEXT is SQL Server's older large-text type. It cannot be compared with = or used in
            ' ORDER BY or GROUP BY, so code reading DSC_PRAZO has to treat it as a whole value or
            ' convert it first.
            Empresas += " 	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                     " 					WHERE OBJECT_ID =  " & vbCrLf &
                     " 						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_EMPRESAS') AND " & vbCrLf &
                     " 						  NAME = 'DSC_PRAZO') " & vbCrLf &
                     "     BEGIN " & vbCrLf &
                     " 			ALTER TABLE TB_EMPRESAS " & vbCrLf &
                     " 				ADD  DSC_PRAZO TEXT " & vbCrLf &
                     " 	  END " & vbCrLf

            ' Same TEXT type as DSC_PRAZO. LEN does not accept TEXT while DATALENGTH does, and
            ' most string functions need a conversion to VARCHAR(MAX) first.
            Empresas += " 	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                     " 					WHERE OBJECT_ID =  " & vbCrLf &
                     " 						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_EMPRESAS') AND " & vbCrLf &
                     " 						  NAME = 'DSC_AVISTA') " & vbCrLf &
                     "     BEGIN " & vbCrLf &
                     " 			ALTER TABLE TB_EMPRESAS " & vbCrLf &
                     " 				ADD  DSC_AVISTA TEXT " & vbCrLf &
                     " 	  END " & vbCrLf

            ' When a nullable column with a DEFAULT is added without WITH VALUES, existing rows
            ' stay NULL and 'N' applies only to later inserts that leave the column out. The
            ' DEFAULT also creates a constraint with a server-generated name, which later scripts
            ' must look up before dropping this column.
            Empresas += " 	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                      " 					WHERE OBJECT_ID =  " & vbCrLf &
                      " 						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_EMPRESAS') AND " & vbCrLf &
                      " 						  NAME = 'FLG_RECEPCAO') " & vbCrLf &
                      "     BEGIN " & vbCrLf &
                      " 			ALTER TABLE TB_EMPRESAS " & vbCrLf &
                      " 				ADD  FLG_RECEPCAO VARCHAR(2) DEFAULT('N')" & vbCrLf &
                      " 	  END " & vbCrLf

            ' BIGINT raises the upper limit to 2^63-1. As with FLG_RECEPCAO, rows that already
            ' exist stay NULL when the column is added here, and only new rows that leave it out
            ' get 1.
            Empresas += " 	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                   " 					WHERE OBJECT_ID =  " & vbCrLf &
                   " 						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_EMPRESAS') AND " & vbCrLf &
                   " 						  NAME = 'NRO_INICIAL') " & vbCrLf &
                   "     BEGIN " & vbCrLf &
                   " 			ALTER TABLE TB_EMPRESAS " & vbCrLf &
                   " 				ADD  NRO_INICIAL BIGINT DEFAULT(1)" & vbCrLf &
                   " 	   END " & vbCrLf

            ' DECIMAL(10,3) allows seven integer digits and three decimals, so the largest value
            ' is 9999999.999. For example, 250.5 is stored as 250.500, and 0.0005 rounds to 0.001.
            Empresas += " 	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                     " 					WHERE OBJECT_ID =  " & vbCrLf &
                     " 						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_EMPRESAS') AND " & vbCrLf &
                     " 						  NAME = 'MTS_LOJA') " & vbCrLf &
                     "     BEGIN " & vbCrLf &
                     " 			ALTER TABLE TB_EMPRESAS " & vbCrLf &
                     " 				ADD  MTS_LOJA DECIMAL(10,3)" & vbCrLf &
                     " 	   END " & vbCrLf

            ' Unlike most blocks, there is no space between INT and vbCrLf here. The line break
            ' from vbCrLf still separates INT from the END that follows.
            Empresas += " 	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                     " 					WHERE OBJECT_ID =  " & vbCrLf &
                     " 						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_EMPRESAS') AND " & vbCrLf &
                     " 						  NAME = 'QTD_FUNCIONARIOS') " & vbCrLf &
                     "     BEGIN " & vbCrLf &
                     " 			ALTER TABLE TB_EMPRESAS " & vbCrLf &
                     " 				ADD  QTD_FUNCIONARIOS INT" & vbCrLf &
                     " 	   END " & vbCrLf

            ' From MTS_LOJA through NRO_IP, these checks follow the create-branch order, so
            ' upgraded and fresh tables agree on the relative order of these columns.
            Empresas += " 	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                     " 					WHERE OBJECT_ID =  " & vbCrLf &
                     " 						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_EMPRESAS') AND " & vbCrLf &
                     " 						  NAME = 'FLG_ATUALIZA_LOJAS') " & vbCrLf &
                     "     BEGIN " & vbCrLf &
                     " 			ALTER TABLE TB_EMPRESAS " & vbCrLf &
                     " 				ADD  FLG_ATUALIZA_LOJAS VARCHAR(2)" & vbCrLf &
                     " 	   END " & vbCrLf


            Empresas += " 	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                     " 					WHERE OBJECT_ID =  " & vbCrLf &
                     " 						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_EMPRESAS') AND " & vbCrLf &
                     " 						  NAME = 'FLG_PRECO') " & vbCrLf &
                     "     BEGIN " & vbCrLf &
                     " 			ALTER TABLE TB_EMPRESAS " & vbCrLf &
                     " 				ADD  FLG_PRECO VARCHAR(2)" & vbCrLf &
                     " 	   END " & vbCrLf

            ' Kept as text of up to 50 characters. Nothing in the schema checks its format.
            Empresas += " 	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                     " 					WHERE OBJECT_ID =  " & vbCrLf &
                     " 						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_EMPRESAS') AND " & vbCrLf &
                     " 						  NAME = 'NRO_IP') " & vbCrLf &
                     "     BEGIN " & vbCrLf &
                     " 			ALTER TABLE TB_EMPRESAS " & vbCrLf &
                     " 				ADD NRO_IP VARCHAR(50) " & vbCrLf &
                     " 	   END " & vbCrLf

            ' This block and the three after it add DSC_BANCO, DSC_USUARIO, PWD_BANCO and
            ' COD_REGIME as independent checks. A table that already has some of them receives
            ' only the ones it lacks.
            Empresas += " 	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                     " 					WHERE OBJECT_ID =  " & vbCrLf &
                     " 						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_EMPRESAS') AND " & vbCrLf &
                     " 						  NAME = 'DSC_BANCO') " & vbCrLf &
                     "     BEGIN " & vbCrLf &
                     " 			ALTER TABLE TB_EMPRESAS " & vbCrLf &
                     " 				ADD  DSC_BANCO VARCHAR(50) " & vbCrLf &
                     " 	   END " & vbCrLf

            Empresas += " 	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                     " 					WHERE OBJECT_ID =  " & vbCrLf &
                     " 						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_EMPRESAS') AND " & vbCrLf &
                     " 						  NAME = 'DSC_USUARIO') " & vbCrLf &
                     "     BEGIN " & vbCrLf &
                     " 			ALTER TABLE TB_EMPRESAS " & vbCrLf &
                     " 				ADD DSC_USUARIO VARCHAR(50) " & vbCrLf &
                     " 	   END " & vbCrLf

            ' Declared VARCHAR(50), so it holds character data, unlike the VARBINARY PWD_EMAIL.
            ' Code writing the two columns has to pass a string here and bytes there.
            Empresas += " 	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                     " 					WHERE OBJECT_ID =  " & vbCrLf &
                     " 						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_EMPRESAS') AND " & vbCrLf &
                     " 						  NAME = 'PWD_BANCO') " & vbCrLf &
                     "     BEGIN " & vbCrLf &
                     " 			ALTER TABLE TB_EMPRESAS " & vbCrLf &
                     " 				ADD PWD_BANCO VARCHAR(50) " & vbCrLf &
                     " 	   END " & vbCrLf

            ' A two-character code, the same width as the flag columns: '10' fits and '100' is
            ' rejected.
            Empresas += " 	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                     " 					WHERE OBJECT_ID =  " & vbCrLf &
                     " 						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_EMPRESAS') AND " & vbCrLf &
                     " 						  NAME = 'COD_REGIME') " & vbCrLf &
                     "     BEGIN " & vbCrLf &
                     " 			ALTER TABLE TB_EMPRESAS " & vbCrLf &
                     " 				ADD COD_REGIME VARCHAR(2) " & vbCrLf &
                     " 	   END " & vbCrLf

            ' Stored as VARCHAR text rather than a number, so any leading zeros in a value are
            ' kept.
            Empresas += " 	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                     " 					WHERE OBJECT_ID =  " & vbCrLf &
                     " 						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_EMPRESAS') AND " & vbCrLf &
                     " 						  NAME = 'NRO_LICENCA') " & vbCrLf &
                     "     BEGIN " & vbCrLf &
                     " 			ALTER TABLE TB_EMPRESAS " & vbCrLf &
                     " 				ADD NRO_LICENCA VARCHAR(50) " & vbCrLf &
                     " 	   END " & vbCrLf

            ' Three characters wide, the same as NRO_DDD, so '011' fits and '0011' is rejected.
            Empresas += " 	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                     " 					WHERE OBJECT_ID =  " & vbCrLf &
                     " 						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_EMPRESAS') AND " & vbCrLf &
                     " 						  NAME = 'DDD_FAX') " & vbCrLf &
                     "     BEGIN " & vbCrLf &
                     " 			ALTER TABLE TB_EMPRESAS " & vbCrLf &
                     " 				ADD DDD_FAX VARCHAR(3) " & vbCrLf &
                     " 	   END " & vbCrLf

            ' Nine characters, shorter than the 15 allowed for NRO_TELEFONE. A nine-digit value
            ' such as '123456789' fits exactly.
            Empresas += " 	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                     " 					WHERE OBJECT_ID =  " & vbCrLf &
                     " 						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_EMPRESAS') AND " & vbCrLf &
                     " 						  NAME = 'NRO_FAX') " & vbCrLf &
                     "     BEGIN " & vbCrLf &
                     " 			ALTER TABLE TB_EMPRESAS " & vbCrLf &
                     " 				ADD NRO_FAX VARCHAR(9) " & vbCrLf &
                     " 	   END " & vbCrLf

            ' Also VARCHAR rather than numeric, so a value keeps any leading zeros. Nine
            ' characters is the upper limit.
            Empresas += " 	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                      " 					WHERE OBJECT_ID =  " & vbCrLf &
                      " 						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_EMPRESAS') AND " & vbCrLf &
                      " 						  NAME = 'COD_SUFRAMA') " & vbCrLf &
                      "     BEGIN " & vbCrLf &
                      " 			ALTER TABLE TB_EMPRESAS " & vbCrLf &
                      " 				ADD COD_SUFRAMA VARCHAR(9) " & vbCrLf &
                      " 	   END " & vbCrLf

            ' Checked before COD_PERFIL, while the create branch declares COD_PERFIL first. On a
            ' table lacking both, the two columns are appended here in the reverse of their
            ' create-branch order.
            Empresas += " 	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                     " 					WHERE OBJECT_ID =  " & vbCrLf &
                     " 						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_EMPRESAS') AND " & vbCrLf &
                     " 						  NAME = 'COD_ATIVIDADE') " & vbCrLf &
                     "     BEGIN " & vbCrLf &
                     " 			ALTER TABLE TB_EMPRESAS " & vbCrLf &
                     " 				ADD COD_ATIVIDADE VARCHAR(2) " & vbCrLf &
                     " 	   END " & vbCrLf

            Empresas += " 	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                     " 					WHERE OBJECT_ID =  " & vbCrLf &
                     " 						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_EMPRESAS') AND " & vbCrLf &
                     " 						  NAME = 'COD_PERFIL') " & vbCrLf &
                     "     BEGIN " & vbCrLf &
                     " 			ALTER TABLE TB_EMPRESAS " & vbCrLf &
                     " 				ADD COD_PERFIL VARCHAR(2) " & vbCrLf &
                     " 	   END " & vbCrLf

            Empresas += " 	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                     " 					WHERE OBJECT_ID =  " & vbCrLf &
                     " 						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_EMPRESAS') AND " & vbCrLf &
                     " 						  NAME = 'FLG_FISCAL') " & vbCrLf &
                     "     BEGIN " & vbCrLf &
                     " 			ALTER TABLE TB_EMPRESAS " & vbCrLf &
                     " 				ADD FLG_FISCAL VARCHAR(2) " & vbCrLf &
                     " 	   END " & vbCrLf

            ' No default, so existing rows get NULL when this is added. Code comparing it with the
            ' current date must handle NULL, because a comparison with NULL is never true.
            Empresas += " 	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                     " 					WHERE OBJECT_ID =  " & vbCrLf &
                     " 						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_EMPRESAS') AND " & vbCrLf &
                     " 						  NAME = 'DTA_SENHA') " & vbCrLf &
                     "     BEGIN " & vbCrLf &
                     " 			ALTER TABLE TB_EMPRESAS " & vbCrLf &
                     " 				ADD DTA_SENHA DATETIME " & vbCrLf &
                     " 	   END " & vbCrLf

            Empresas += " 	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                     " 					WHERE OBJECT_ID =  " & vbCrLf &
                     " 						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_EMPRESAS') AND " & vbCrLf &
                     " 						  NAME = 'QTD_USUARIOS') " & vbCrLf &
                     "     BEGIN " & vbCrLf &
                     " 			ALTER TABLE TB_EMPRESAS " & vbCrLf &
                     " 				ADD QTD_USUARIOS INT " & vbCrLf &
                     " 	   END " & vbCrLf

            Empresas += " 	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                     " 					WHERE OBJECT_ID =  " & vbCrLf &
                     " 						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_EMPRESAS') AND " & vbCrLf &
                     " 						  NAME = 'QTD_DIAS') " & vbCrLf &
                     "     BEGIN " & vbCrLf &
                     " 			ALTER TABLE TB_EMPRESAS " & vbCrLf &
                     " 				ADD QTD_DIAS INT " & vbCrLf &
                     " 	   END " & vbCrLf

            ' As with FLG_RECEPCAO, 'S' applies only to rows inserted later without a value. Rows
            ' already in the table when the column is added stay NULL, while a freshly created
            ' table has no such rows.
            Empresas += " 	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                     " 					WHERE OBJECT_ID =  " & vbCrLf &
                     " 						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_EMPRESAS') AND " & vbCrLf &
                     " 						  NAME = 'FLG_KIT') " & vbCrLf &
                     "     BEGIN " & vbCrLf &
                     " 			ALTER TABLE TB_EMPRESAS " & vbCrLf &
                     " 				ADD FLG_KIT VARCHAR(2) DEFAULT('S') " & vbCrLf &
                     " 	   END " & vbCrLf

            ' Each DEFAULT clause gets its own constraint with a server-generated name. Dropping
            ' FLG_ORCAMENTO later requires first dropping that constraint, which can be found
            ' through sys.default_constraints.
            Empresas += " 	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                     " 					WHERE OBJECT_ID =  " & vbCrLf &
                     " 						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_EMPRESAS') AND " & vbCrLf &
                     " 						  NAME = 'FLG_ORCAMENTO') " & vbCrLf &
                     "     BEGIN " & vbCrLf &
                     " 			ALTER TABLE TB_EMPRESAS " & vbCrLf &
                     " 				ADD FLG_ORCAMENTO VARCHAR(2) DEFAULT('S') " & vbCrLf &
                     " 	   END " & vbCrLf

            ' Up to 100 characters. The other DSC_ text columns range from 30 characters
            ' (DSC_BAIRRO, DSC_MUNICIPIO) to 100 (DSC_LOJA, DSC_CONTATO).
            Empresas += " 	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                     " 					WHERE OBJECT_ID =  " & vbCrLf &
                     " 						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_EMPRESAS') AND " & vbCrLf &
                     " 						  NAME = 'DSC_MAQUINA') " & vbCrLf &
                     "     BEGIN " & vbCrLf &
                     " 			ALTER TABLE TB_EMPRESAS " & vbCrLf &
                     " 				ADD DSC_MAQUINA VARCHAR(100)" & vbCrLf &
                     " 	   END " & vbCrLf

            Empresas += " 	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                     " 					WHERE OBJECT_ID =  " & vbCrLf &
                     " 						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_EMPRESAS') AND " & vbCrLf &
                     " 						  NAME = 'DSC_CONTATO') " & vbCrLf &
                     "     BEGIN " & vbCrLf &
                     " 			ALTER TABLE TB_EMPRESAS " & vbCrLf &
                     " 				ADD DSC_CONTATO VARCHAR(100)" & vbCrLf &
                     " 	   END " & vbCrLf


            ' Same VARCHAR(10) size as COD_VERSAO.
            Empresas += " 	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                     " 					WHERE OBJECT_ID =  " & vbCrLf &
                     " 						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_EMPRESAS') AND " & vbCrLf &
                     " 						  NAME = 'COD_VERSAO_COFINS') " & vbCrLf &
                     "     BEGIN " & vbCrLf &
                     " 			ALTER TABLE TB_EMPRESAS " & vbCrLf &
                     " 				ADD COD_VERSAO_COFINS VARCHAR(10)" & vbCrLf &
                     " 	   END " & vbCrLf

            ' Despite sharing the FLG prefix with the two-character flags, this column is
            ' VARCHAR(100) in both branches, so it can hold up to 100 characters.
            Empresas += " 	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                     " 					WHERE OBJECT_ID =  " & vbCrLf &
                     " 						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_EMPRESAS') AND " & vbCrLf &
                     " 						  NAME = 'FLG_FECHAMENTO') " & vbCrLf &
                     "     BEGIN " & vbCrLf &
                     " 			ALTER TABLE TB_EMPRESAS " & vbCrLf &
                     " 				ADD FLG_FECHAMENTO VARCHAR(100)" & vbCrLf &
                     " 	   END " & vbCrLf


            ' One character only, narrower than the VARCHAR(2) flags: 'S' fits and 'SS' is
            ' rejected.
            Empresas += " 	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS " & vbCrLf &
                     " 					WHERE OBJECT_ID =  " & vbCrLf &
                     " 						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_EMPRESAS') AND " & vbCrLf &
                     " 						  NAME = 'FLG_PEDIDO_ONLINE') " & vbCrLf &
                     "     BEGIN " & vbCrLf &
                     " 			ALTER TABLE TB_EMPRESAS " & vbCrLf &
                     " 				ADD FLG_PEDIDO_ONLINE VARCHAR(1)" & vbCrLf &
                     " 	   END " & vbCrLf


            ' Closes the BEGIN opened after ELSE. Without this END the IF/ELSE would not parse,
            ' and SQL Server would reject the whole batch.
            Empresas += " " & vbCrLf &
                     " END" & vbCrLf
            ' Runs after the IF/ELSE either way, so both a newly created table and an existing one
            ' without the key receive it. Adding the key needs COD_LOJA to be non-null and unique,
            ' so duplicate codes in an existing table make this ALTER fail. The name is checked
            ' database-wide, so a constraint with the same name anywhere skips this step.
            Empresas += " IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_EMPRESAS_PK') " & vbCrLf &
                        " BEGIN " & vbCrLf &
                     "     ALTER TABLE TB_EMPRESAS " & vbCrLf &
                     "	      ADD CONSTRAINT TB_EMPRESAS_PK PRIMARY KEY (COD_LOJA)" & vbCrLf & " END " & vbCrLf

        Catch ex As Exception
            ' Any exception while building the text discards the partial script and returns
            ' String.Empty, so the caller never receives half a batch. The exception is neither
            ' rethrown nor logged here, so an empty result is the only sign of failure.
            Empresas = String.Empty
        End Try
    End Function


End Class
