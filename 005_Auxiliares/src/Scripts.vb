' Builds T-SQL seed scripts as plain strings for two lookup tables. Nothing here opens a
' connection or runs SQL, so a caller must execute the returned text and, for the NFe script, bind
' a @CODLOJA parameter. The two methods share no state, so they can be called in any order. Each
' script guards its inserts with row-count or existence checks, so running it again on an already
' seeded table adds no duplicate codes. Both methods turn any exception into an empty string
' instead of raising it.
Partial Public Class Script

    Public Shared Function Alimenta_NFe_CAD() As String
        ' Only constant literals are joined inside this block. Whatever causes a failure, the
        ' Catch below reduces it to an empty return value.
        Try
            ' The COUNT(*) = 0 test covers the whole table, not each code. For example, if
            ' TB_NFE_CAD already holds one row for any store, the count is 1, the BEGIN...END
            ' block is skipped, and neither 'G' nor 'I' is inserted, even for a different
            ' @CODLOJA. On an empty table both inserts run: 'G' with status 'A' and 'I' with
            ' status 'I'. The vbNewLine breaks only keep keywords from running together; the
            ' statements sit in one batch, separated by whitespace.
            Return "IF ((SELECT COUNT(*) FROM TB_NFE_CAD) = 0) " & vbNewLine & _
                   " BEGIN  " & vbNewLine & _
                   "insert tb_nfe_cad " & vbNewLine & _
                   "(cod_nfe, dsc_nfe, status_nfe, dsc_descricao, dta_ult_alteracao, cod_loja) " & vbNewLine & _
                   "values " & vbNewLine & _
                   "('G', 'GNFe Desktop TXT', 'A', '', GETDATE(), @CODLOJA) " & vbNewLine & _
                   " " & vbNewLine & _
                   "insert tb_nfe_cad " & vbNewLine & _
                   "(cod_nfe, dsc_nfe, status_nfe, dsc_descricao, dta_ult_alteracao, cod_loja) " & vbNewLine & _
                   "values " & vbNewLine & _
                   "('I', 'Invoicy WS', 'I', '', GETDATE(), @CODLOJA) " & vbNewLine & _
                   " " & vbNewLine & _
                   " END  " & vbNewLine
        Catch ex As Exception
            ' An empty string is the only sign of failure, since nothing is logged or rethrown.
            ' Callers need to check for it before executing, because no exception reaches them.
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Returns a script that seeds TB_OCORRENCIA_ESTOQUE in two stages that run in order within one
    ''' text. The first is a bulk load applied only to an empty table. The second is a set of
    ''' per-code checks that add any of nine codes still missing. Unlike Alimenta_NFe_CAD, it uses
    ''' no SQL parameters, so the returned text can run as it is. Every row is stamped with the
    ''' server's GETDATE().
    ''' </summary>
    Public Shared Function Alimenta_Ocorrencia_Estoque() As String
        ' Both stages are assembled inside this Try. A failure while building either one discards
        ' both, and the method returns an empty string rather than half a script.
        Try
            ' script is built by two statements. The first assigns the empty-table block, and the
            ' second appends the per-code block with +=. The order of these statements fixes the
            ' order of the two stages in the final text.
            Dim script As String

            ' Stage one inserts eleven rows (ACE, CPM, DEV, ENT, FAL, QUE, SAI, VAL, SDC, FUR and
            ' APR), but only if COUNT(*) is zero when the IF runs; a single existing row makes it
            ' skip all eleven. TIP_OCORRENCIA_ESTOQUE is 'A' for ACE, 'E' for CPM, DEV and ENT,
            ' and 'S' for the rest. SDC is the only row here that lists FLAG_OPERACAO, set to 'D'.
            ' None of these rows lists FLAG_PSICO, so those columns get whatever the table
            ' supplies for omitted columns.
            script = "IF ((SELECT COUNT(*) FROM TB_OCORRENCIA_ESTOQUE) = 0 )" & vbNewLine & _
                     "BEGIN " & vbNewLine & _
                     "" & vbNewLine & _
                     "		INSERT TB_OCORRENCIA_ESTOQUE(" & vbNewLine & _
                     "		COD_OCORRENCIA_ESTOQUE,  " & vbNewLine & _
                     "		DSC_OCORRENCIA_ESTOQUE,  " & vbNewLine & _
                     "		TIP_OCORRENCIA_ESTOQUE,  " & vbNewLine & _
                     "		DTA_ULT_ALTERACAO)" & vbNewLine & _
                     "		VALUES( " & vbNewLine & _
                     "		'ACE',  " & vbNewLine & _
                     "		'Acerto-Substitui Qtd',  " & vbNewLine & _
                     "		'A',  " & vbNewLine & _
                     "		GETDATE()) " & vbNewLine & _
                     "" & vbNewLine & _
                     "		INSERT TB_OCORRENCIA_ESTOQUE( " & vbNewLine & _
                     "		COD_OCORRENCIA_ESTOQUE,  " & vbNewLine & _
                     "		DSC_OCORRENCIA_ESTOQUE,  " & vbNewLine & _
                     "		TIP_OCORRENCIA_ESTOQUE,  " & vbNewLine & _
                     "		DTA_ULT_ALTERACAO)" & vbNewLine & _
                     "		VALUES( " & vbNewLine & _
                     "		'CPM',  " & vbNewLine & _
                     "		'Compra Manual',  " & vbNewLine & _
                     "		'E',  " & vbNewLine & _
                     "		GETDATE()) " & vbNewLine & _
                     "" & vbNewLine & _
                     "		INSERT TB_OCORRENCIA_ESTOQUE( " & vbNewLine & _
                     "		COD_OCORRENCIA_ESTOQUE,  " & vbNewLine & _
                     "		DSC_OCORRENCIA_ESTOQUE,  " & vbNewLine & _
                     "		TIP_OCORRENCIA_ESTOQUE,  " & vbNewLine & _
                     "		DTA_ULT_ALTERACAO)" & vbNewLine & _
                     "		VALUES( " & vbNewLine & _
                     "		'DEV',  " & vbNewLine & _
                     "		'Devolução',  " & vbNewLine & _
                     "		'E',  " & vbNewLine & _
                     "		GETDATE()) " & vbNewLine & _
                     "" & vbNewLine & _
                     "		INSERT TB_OCORRENCIA_ESTOQUE( " & vbNewLine & _
                     "		COD_OCORRENCIA_ESTOQUE,  " & vbNewLine & _
                     "		DSC_OCORRENCIA_ESTOQUE,  " & vbNewLine & _
                     "		TIP_OCORRENCIA_ESTOQUE,  " & vbNewLine & _
                     "		DTA_ULT_ALTERACAO)" & vbNewLine & _
                     "		VALUES( " & vbNewLine & _
                     "		'ENT',  " & vbNewLine & _
                     "		'Outras Entradas',  " & vbNewLine & _
                     "		'E',  " & vbNewLine & _
                     "		GETDATE()) " & vbNewLine & _
                     "" & vbNewLine & _
                     "		INSERT TB_OCORRENCIA_ESTOQUE( " & vbNewLine & _
                     "		COD_OCORRENCIA_ESTOQUE,  " & vbNewLine & _
                     "		DSC_OCORRENCIA_ESTOQUE,  " & vbNewLine & _
                     "		TIP_OCORRENCIA_ESTOQUE,  " & vbNewLine & _
                     "		DTA_ULT_ALTERACAO)" & vbNewLine & _
                     "		VALUES( " & vbNewLine & _
                     "		'FAL',  " & vbNewLine & _
                     "		'Falta',  " & vbNewLine & _
                     "		'S',  " & vbNewLine & _
                     "		GETDATE()) " & vbNewLine & _
                     "" & vbNewLine & _
                     "		INSERT TB_OCORRENCIA_ESTOQUE( " & vbNewLine & _
                     "		COD_OCORRENCIA_ESTOQUE,  " & vbNewLine & _
                     "		DSC_OCORRENCIA_ESTOQUE,  " & vbNewLine & _
                     "		TIP_OCORRENCIA_ESTOQUE,  " & vbNewLine & _
                     "		DTA_ULT_ALTERACAO)" & vbNewLine & _
                     "		VALUES( " & vbNewLine & _
                     "		'QUE',  " & vbNewLine & _
                     "		'Quebra',  " & vbNewLine & _
                     "		'S',  " & vbNewLine & _
                     "		GETDATE()) " & vbNewLine & _
                     "" & vbNewLine & _
                     "		INSERT TB_OCORRENCIA_ESTOQUE( " & vbNewLine & _
                     "		COD_OCORRENCIA_ESTOQUE,  " & vbNewLine & _
                     "		DSC_OCORRENCIA_ESTOQUE,  " & vbNewLine & _
                     "		TIP_OCORRENCIA_ESTOQUE,  " & vbNewLine & _
                     "		DTA_ULT_ALTERACAO)" & vbNewLine & _
                     "		VALUES( " & vbNewLine & _
                     "		'SAI',  " & vbNewLine & _
                     "		'Outras Saida',  " & vbNewLine & _
                     "		'S',  " & vbNewLine & _
                     "		GETDATE()) " & vbNewLine & _
                     "" & vbNewLine & _
                     "		INSERT TB_OCORRENCIA_ESTOQUE( " & vbNewLine & _
                     "		COD_OCORRENCIA_ESTOQUE,  " & vbNewLine & _
                     "		DSC_OCORRENCIA_ESTOQUE,  " & vbNewLine & _
                     "		TIP_OCORRENCIA_ESTOQUE,  " & vbNewLine & _
                     "		DTA_ULT_ALTERACAO)" & vbNewLine & _
                     "		VALUES( " & vbNewLine & _
                     "		'VAL',  " & vbNewLine & _
                     "		'Validade Vencida    ',  " & vbNewLine & _
                     "		'S',  " & vbNewLine & _
                     "		GETDATE()) " & vbNewLine & _
                     "" & vbNewLine & _
                     "		INSERT TB_OCORRENCIA_ESTOQUE( " & vbNewLine & _
                     "		COD_OCORRENCIA_ESTOQUE,  " & vbNewLine & _
                     "		DSC_OCORRENCIA_ESTOQUE,  " & vbNewLine & _
                     "		TIP_OCORRENCIA_ESTOQUE,  " & vbNewLine & _
                     "		FLAG_OPERACAO,  " & vbNewLine & _
                     "		DTA_ULT_ALTERACAO)" & vbNewLine & _
                     "		VALUES( " & vbNewLine & _
                     "		'SDC',  " & vbNewLine & _
                     "		'Devolução/Compras',  " & vbNewLine & _
                     "		'S',  " & vbNewLine & _
                     "    'D'," & vbNewLine & _
                     "		GETDATE()) " & vbNewLine & _
                     "" & vbNewLine & _
                     "		INSERT TB_OCORRENCIA_ESTOQUE( " & vbNewLine & _
                     "		COD_OCORRENCIA_ESTOQUE,  " & vbNewLine & _
                     "		DSC_OCORRENCIA_ESTOQUE,  " & vbNewLine & _
                     "		TIP_OCORRENCIA_ESTOQUE,  " & vbNewLine & _
                     "		DTA_ULT_ALTERACAO)" & vbNewLine & _
                     "		VALUES( " & vbNewLine & _
                     "		'FUR',  " & vbNewLine & _
                     "		'Furto/Roubo',  " & vbNewLine & _
                     "		'S',  " & vbNewLine & _
                     "		GETDATE()) " & vbNewLine & _
                     "" & vbNewLine & _
                     "		INSERT TB_OCORRENCIA_ESTOQUE( " & vbNewLine & _
                     "		COD_OCORRENCIA_ESTOQUE,  " & vbNewLine & _
                     "		DSC_OCORRENCIA_ESTOQUE,  " & vbNewLine & _
                     "		TIP_OCORRENCIA_ESTOQUE,  " & vbNewLine & _
                     "		DTA_ULT_ALTERACAO)" & vbNewLine & _
                     "		VALUES( " & vbNewLine & _
                     "		'APR',  " & vbNewLine & _
                     "		'Apreensão/Recol.VISA',  " & vbNewLine & _
                     "		'S',  " & vbNewLine & _
                     "		GETDATE()) " & vbNewLine & _
                     "END " & vbNewLine
            ' Stage two checks each of nine codes separately with IF NOT EXISTS and inserts any
            ' that is absent, with FLAG_OPERACAO '' and FLAG_PSICO 'S'. Worked case for an empty
            ' table: stage one adds 11 rows, including APR, FUR and VAL. Here those three are
            ' found and skipped, and only AVA, CCQ, DDQ, PEP, PNP and RCF are added, giving 17
            ' rows. If the table held only ACE, stage one is skipped and all nine are inserted
            ' here, giving 10 rows.
            script += "	IF NOT EXISTS (SELECT COD_OCORRENCIA_ESTOQUE " & vbNewLine & _
                      "	               FROM TB_OCORRENCIA_ESTOQUE " & vbNewLine & _
                      "				   WHERE		 " & vbNewLine & _
                      "				   COD_OCORRENCIA_ESTOQUE ='APR')" & vbNewLine & _
                      "	BEGIN 					 " & vbNewLine & _
                      "	INSERT INTO TB_OCORRENCIA_ESTOQUE	" & vbNewLine & _
                      "	           (COD_OCORRENCIA_ESTOQUE	" & vbNewLine & _
                      "	           ,DSC_OCORRENCIA_ESTOQUE	" & vbNewLine & _
                      "	           ,TIP_OCORRENCIA_ESTOQUE	" & vbNewLine & _
                      "	           ,DTA_ULT_ALTERACAO			" & vbNewLine & _
                      "	           ,FLAG_OPERACAO				" & vbNewLine & _
                      "	           ,FLAG_PSICO)					" & vbNewLine & _
                      "	     VALUES(					 " & vbNewLine & _
                      "	           'APR',					 " & vbNewLine & _
                      "	           'Apreensão/Recol.VISA', " & vbNewLine & _
                      "	           'S',					 " & vbNewLine & _
                      "	           GETDATE() ,					 " & vbNewLine & _
                      "	           '',					 " & vbNewLine & _
                      "	          'S')					 " & vbNewLine & _
                      "	END					 " & vbNewLine & _
                      "						 " & vbNewLine & _
                      "	IF NOT EXISTS (SELECT COD_OCORRENCIA_ESTOQUE					 " & vbNewLine & _
                      "	               FROM TB_OCORRENCIA_ESTOQUE 					 " & vbNewLine & _
                      "				   WHERE		 " & vbNewLine & _
                      "				   COD_OCORRENCIA_ESTOQUE ='AVA')		 " & vbNewLine & _
                      "	BEGIN 					 " & vbNewLine & _
                      "	INSERT INTO TB_OCORRENCIA_ESTOQUE					 " & vbNewLine & _
                      "	           (COD_OCORRENCIA_ESTOQUE					 " & vbNewLine & _
                      "	           ,DSC_OCORRENCIA_ESTOQUE					 " & vbNewLine & _
                      "	           ,TIP_OCORRENCIA_ESTOQUE					 " & vbNewLine & _
                      "	           ,DTA_ULT_ALTERACAO					 " & vbNewLine & _
                      "	           ,FLAG_OPERACAO					 " & vbNewLine & _
                      "	           ,FLAG_PSICO)					 " & vbNewLine & _
                      "	     VALUES(					 " & vbNewLine & _
                      "	           'AVA',					 " & vbNewLine & _
                      "	           'Avaria',					 " & vbNewLine & _
                      "	           'S',					 " & vbNewLine & _
                      "	           GETDATE() ,					 " & vbNewLine & _
                      "	           '',					 " & vbNewLine & _
                      "	          'S')					 " & vbNewLine & _
                      "	END					 " & vbNewLine & _
                      "						 " & vbNewLine & _
                      "	IF NOT EXISTS (SELECT COD_OCORRENCIA_ESTOQUE		 " & vbNewLine & _
                      "	               FROM TB_OCORRENCIA_ESTOQUE 					 " & vbNewLine & _
                      "				   WHERE		 " & vbNewLine & _
                      "				   COD_OCORRENCIA_ESTOQUE ='CCQ')		 " & vbNewLine & _
                      "	BEGIN 					 " & vbNewLine & _
                      "	INSERT INTO TB_OCORRENCIA_ESTOQUE	 " & vbNewLine & _
                      "	           (COD_OCORRENCIA_ESTOQUE	 " & vbNewLine & _
                      "	           ,DSC_OCORRENCIA_ESTOQUE	 " & vbNewLine & _
                      "	           ,TIP_OCORRENCIA_ESTOQUE	" & vbNewLine & _
                      "	           ,DTA_ULT_ALTERACAO		 " & vbNewLine & _
                      "	           ,FLAG_OPERACAO					 " & vbNewLine & _
                      "	           ,FLAG_PSICO)					 " & vbNewLine & _
                      "	     VALUES(					 " & vbNewLine & _
                      "	           'CCQ',					 " & vbNewLine & _
                      "	           'Coleta Para Controle De Qualidade',					 " & vbNewLine & _
                      "	           'S',					 " & vbNewLine & _
                      "	           GETDATE() ,					 " & vbNewLine & _
                      "	           '',					 " & vbNewLine & _
                      "	          'S')					 " & vbNewLine & _
                      "	END					 " & vbNewLine & _
                      "						 " & vbNewLine & _
                      "						 " & vbNewLine & _
                      "	IF NOT EXISTS (SELECT COD_OCORRENCIA_ESTOQUE					 " & vbNewLine & _
                      "	               FROM TB_OCORRENCIA_ESTOQUE 					 " & vbNewLine & _
                      "				   WHERE		 " & vbNewLine & _
                      "				   COD_OCORRENCIA_ESTOQUE ='DDQ')		 " & vbNewLine & _
                      "	BEGIN 					 " & vbNewLine & _
                      "	INSERT INTO TB_OCORRENCIA_ESTOQUE					 " & vbNewLine & _
                      "	           (COD_OCORRENCIA_ESTOQUE					 " & vbNewLine & _
                      "	           ,DSC_OCORRENCIA_ESTOQUE					 " & vbNewLine & _
                      "	           ,TIP_OCORRENCIA_ESTOQUE					 " & vbNewLine & _
                      "	           ,DTA_ULT_ALTERACAO					 " & vbNewLine & _
                      "	           ,FLAG_OPERACAO					 " & vbNewLine & _
                      "	           ,FLAG_PSICO)					 " & vbNewLine & _
                      "	     VALUES(					 " & vbNewLine & _
                      "	           'DDQ',					 " & vbNewLine & _
                      "	           'Desvio de Qualidade',					 " & vbNewLine & _
                      "	           'S',					 " & vbNewLine & _
                      "	           GETDATE() ,					 " & vbNewLine & _
                      "	           '',					 " & vbNewLine & _
                      "	          'S')					 " & vbNewLine & _
                      "	END					 " & vbNewLine & _
                      "						 " & vbNewLine & _
                      "						 " & vbNewLine & _
                      "	IF NOT EXISTS (SELECT COD_OCORRENCIA_ESTOQUE					 " & vbNewLine & _
                      "	               FROM TB_OCORRENCIA_ESTOQUE 					 " & vbNewLine & _
                      "				   WHERE		 " & vbNewLine & _
                      "				   COD_OCORRENCIA_ESTOQUE ='FUR')		 " & vbNewLine & _
                      "	BEGIN 					 " & vbNewLine & _
                      "	INSERT INTO TB_OCORRENCIA_ESTOQUE					 " & vbNewLine & _
                      "	           (COD_OCORRENCIA_ESTOQUE					 " & vbNewLine & _
                      "	           ,DSC_OCORRENCIA_ESTOQUE					 " & vbNewLine & _
                      "	           ,TIP_OCORRENCIA_ESTOQUE					 " & vbNewLine & _
                      "	           ,DTA_ULT_ALTERACAO					 " & vbNewLine & _
                      "	           ,FLAG_OPERACAO					 " & vbNewLine & _
                      "	           ,FLAG_PSICO)					 " & vbNewLine & _
                      "	     VALUES(					 " & vbNewLine & _
                      "	           'FUR',					 " & vbNewLine & _
                      "	           'Furto/Roubo',					 " & vbNewLine & _
                      "	           'S',					 " & vbNewLine & _
                      "	           GETDATE() ,					 " & vbNewLine & _
                      "	           '',					 " & vbNewLine & _
                      "	          'S')					 " & vbNewLine & _
                      "	END					 " & vbNewLine & _
                      "						 " & vbNewLine & _
                      "						 " & vbNewLine & _
                      "	IF NOT EXISTS (SELECT COD_OCORRENCIA_ESTOQUE					 " & vbNewLine & _
                      "	               FROM TB_OCORRENCIA_ESTOQUE 					 " & vbNewLine & _
                      "				   WHERE		 " & vbNewLine & _
                      "				   COD_OCORRENCIA_ESTOQUE ='PEP')		 " & vbNewLine & _
                      "	BEGIN 					 " & vbNewLine & _
                      "	INSERT INTO TB_OCORRENCIA_ESTOQUE					 " & vbNewLine & _
                      "	           (COD_OCORRENCIA_ESTOQUE					 " & vbNewLine & _
                      "	           ,DSC_OCORRENCIA_ESTOQUE					 " & vbNewLine & _
                      "	           ,TIP_OCORRENCIA_ESTOQUE					 " & vbNewLine & _
                      "	           ,DTA_ULT_ALTERACAO					 " & vbNewLine & _
                      "	           ,FLAG_OPERACAO					 " & vbNewLine & _
                      "	           ,FLAG_PSICO)					 " & vbNewLine & _
                      "	     VALUES(					 " & vbNewLine & _
                      "	           'PEP',					 " & vbNewLine & _
                      "	           'Perda De Exclusão Da Portaria 344',					 " & vbNewLine & _
                      "	           'S',					 " & vbNewLine & _
                      "	           GETDATE() ,					 " & vbNewLine & _
                      "	           '',					 " & vbNewLine & _
                      "	          'S')					 " & vbNewLine & _
                      "	END					 " & vbNewLine & _
                      "						 " & vbNewLine & _
                      "						 " & vbNewLine & _
                      "	IF NOT EXISTS (SELECT COD_OCORRENCIA_ESTOQUE					 " & vbNewLine & _
                      "	               FROM TB_OCORRENCIA_ESTOQUE 					 " & vbNewLine & _
                      "				   WHERE		 " & vbNewLine & _
                      "				   COD_OCORRENCIA_ESTOQUE ='PNP')		 " & vbNewLine & _
                      "	BEGIN 					 " & vbNewLine & _
                      "	INSERT INTO TB_OCORRENCIA_ESTOQUE					 " & vbNewLine & _
                      "	           (COD_OCORRENCIA_ESTOQUE					 " & vbNewLine & _
                      "	           ,DSC_OCORRENCIA_ESTOQUE					 " & vbNewLine & _
                      "	           ,TIP_OCORRENCIA_ESTOQUE					 " & vbNewLine & _
                      "	           ,DTA_ULT_ALTERACAO					 " & vbNewLine & _
                      "	           ,FLAG_OPERACAO					 " & vbNewLine & _
                      "	           ,FLAG_PSICO)					 " & vbNewLine & _
                      "	     VALUES(					 " & vbNewLine & _
                      "	           'PNP',					 " & vbNewLine & _
                      "	           'Perda No Processo',					 " & vbNewLine & _
                      "	           'S',					 " & vbNewLine & _
                      "	           GETDATE() ,					 " & vbNewLine & _
                      "	           '',					 " & vbNewLine & _
                      "	          'S')					 " & vbNewLine & _
                      "	END					 " & vbNewLine & _
                      "						 " & vbNewLine & _
                      "	IF NOT EXISTS (SELECT COD_OCORRENCIA_ESTOQUE					 " & vbNewLine & _
                      "	               FROM TB_OCORRENCIA_ESTOQUE 					 " & vbNewLine & _
                      "				   WHERE		 " & vbNewLine & _
                      "				   COD_OCORRENCIA_ESTOQUE ='RCF')		 " & vbNewLine & _
                      "	BEGIN 					 " & vbNewLine & _
                      "	INSERT INTO TB_OCORRENCIA_ESTOQUE					 " & vbNewLine & _
                      "	           (COD_OCORRENCIA_ESTOQUE					 " & vbNewLine & _
                      "	           ,DSC_OCORRENCIA_ESTOQUE					 " & vbNewLine & _
                      "	           ,TIP_OCORRENCIA_ESTOQUE					 " & vbNewLine & _
                      "	           ,DTA_ULT_ALTERACAO					 " & vbNewLine & _
                      "	           ,FLAG_OPERACAO					 " & vbNewLine & _
                      "	           ,FLAG_PSICO)					 " & vbNewLine & _
                      "	     VALUES(					 " & vbNewLine & _
                      "	           'RCF',					 " & vbNewLine & _
                      "	           'Recolhimento Fabricante',					 " & vbNewLine & _
                      "	           'S',					 " & vbNewLine & _
                      "	           GETDATE() ,					 " & vbNewLine & _
                      "	           '',					 " & vbNewLine & _
                      "	          'S')					 " & vbNewLine & _
                      "	END					 " & vbNewLine & _
                      "						 " & vbNewLine & _
                      "						 " & vbNewLine & _
                      "	IF NOT EXISTS (SELECT COD_OCORRENCIA_ESTOQUE					 " & vbNewLine & _
                      "	               FROM TB_OCORRENCIA_ESTOQUE 					 " & vbNewLine & _
                      "				   WHERE		 " & vbNewLine & _
                      "				   COD_OCORRENCIA_ESTOQUE ='VAL')		 " & vbNewLine & _
                      "	BEGIN 					 " & vbNewLine & _
                      "	INSERT INTO TB_OCORRENCIA_ESTOQUE					 " & vbNewLine & _
                      "	           (COD_OCORRENCIA_ESTOQUE					 " & vbNewLine & _
                      "	           ,DSC_OCORRENCIA_ESTOQUE					 " & vbNewLine & _
                      "	           ,TIP_OCORRENCIA_ESTOQUE					 " & vbNewLine & _
                      "	           ,DTA_ULT_ALTERACAO					 " & vbNewLine & _
                      "	           ,FLAG_OPERACAO					 " & vbNewLine & _
                      "	           ,FLAG_PSICO)					 " & vbNewLine & _
                      "	     VALUES(					 " & vbNewLine & _
                      "	           'VAL',					 " & vbNewLine & _
                      "	           'Validade Vencida',					 " & vbNewLine & _
                      "	           'S',					 " & vbNewLine & _
                      "	           GETDATE() ,					 " & vbNewLine & _
                      "	           '',					 " & vbNewLine & _
                      "	          'S')					 " & vbNewLine & _
                      "	END					 " & vbNewLine
            ' The returned text has no GO separators, so it runs as one batch and stage two sees
            ' the rows stage one just inserted. That order decides the flags of APR, FUR and VAL.
            ' On an empty table they come from stage one, without FLAG_PSICO. On a populated table
            ' that lacks them, they come from stage two, with FLAG_PSICO 'S' and FLAG_OPERACAO ''.
            ' The text opens no transaction, so any grouping of these inserts into one atomic unit
            ' is up to the caller.
            Return script
        Catch ex As Exception
            ' As in Alimenta_NFe_CAD, the exception is neither logged nor rethrown. The empty
            ' string carries no detail of what went wrong, so the caller can only tell that the
            ' script was not produced.
            Return String.Empty
        End Try
    End Function

End Class
