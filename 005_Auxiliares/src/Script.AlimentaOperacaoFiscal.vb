' Builds, but does not run, one T-SQL batch that seeds default fiscal operations for every store
' and every product classification in use. The batch first makes sure the lookup rows it later
' references exist: situations '900' and '090', PIS and COFINS code '49' under both flags, and
' CFOPs '5929' and '6929'. It then copies stores and in-use classifications into temporary tables
' numbered 1..N. Nested WHILE loops walk every store-classification pair and insert up to four
' TB_OPERACAO_FISCAL rows per pair when an equivalent row is missing. Lookup seeding must come
' before the loops, because the loops read the CFOP identifiers and write the situation, PIS and
' COFINS codes that those earlier steps ensure.
Partial Class Script

    ''' <summary>
    ''' Returns the whole script as a single string with vbNewLine between SQL lines. The caller
    ''' must send it as one batch, because the DECLAREd variables and temporary tables are used by
    ''' every later section and the text contains no GO separator. Every insert into a permanent
    ''' table is guarded by IF NOT EXISTS, so running the returned script twice adds no duplicate
    ''' rows.
    ''' </summary>
    Public Shared Function Alimenta_Operacao_Fiscal() As String
        ' Accumulates the script; each section below appends to it, and the order of the appends
        ' is the order in which the server runs the statements.
        Dim sSQL As String

        ' Variables shared by the whole batch. @Loja and @Ncm are loop counters over the
        ' NRO_SEQFIS numbers, and @MAXLOJA and @MAXNCM are their upper bounds. @i5929 and @i6929
        ' are the CFOP identifiers written into every inserted operation, and @SITUACAO and
        ' @REGIME are recomputed for each store.
        sSQL = " DECLARE @Loja as int, " & vbNewLine &
            "		@Ncm as int, " & vbNewLine &
            "		@MAXLOJA INT, " & vbNewLine &
            "		@MAXNCM INT, " & vbNewLine &
            "		@CODLOJAOP VARCHAR(4), " & vbNewLine &
            "		@CODNCM VARCHAR(4), " & vbNewLine &
            "		@i5929 int, " & vbNewLine &
            "		@i6929 int," & vbNewLine &
            "		@SITUACAO VARCHAR(4)," & vbNewLine &
            "		@REGIME VARCHAR(2)" & vbNewLine
        ' Ensures situation '900' exists, since it is the value @SITUACAO takes for stores whose
        ' regime is '1' and the operation rows inserted later must point at an existing code. An
        ' existing '900' row is left unchanged, including its description.
        sSQL = sSQL & "IF NOT EXISTS(SELECT COD_SITUACAO FROM TB_SITUACAO WHERE COD_SITUACAO = '900') " & vbNewLine &
                      "BEGIN " & vbNewLine &
                      "		 INSERT INTO TB_SITUACAO( " & vbNewLine &
                      "                     COD_SITUACAO, " & vbNewLine &
                      "                     DSC_SITUACAO, " & vbNewLine &
                      "                     DTA_ULT_ALTERACAO )" & vbNewLine &
                      "                     VALUES( " & vbNewLine &
                      "                     '900', " & vbNewLine &
                      "                     'OUTROS', " & vbNewLine &
                      "                     GETDATE()) " & vbNewLine &
                      "END" & vbNewLine
        ' Same guard for situation '090', which is used for every store whose regime is anything
        ' other than '1', including a NULL regime.
        sSQL = sSQL & "IF NOT EXISTS(SELECT COD_SITUACAO FROM TB_SITUACAO WHERE COD_SITUACAO = '090') " & vbNewLine &
                      "BEGIN " & vbNewLine &
                      "		 INSERT INTO TB_SITUACAO( " & vbNewLine &
                      "                     COD_SITUACAO, " & vbNewLine &
                      "                     DSC_SITUACAO, " & vbNewLine &
                      "                     DTA_ULT_ALTERACAO )" & vbNewLine &
                      "                     VALUES( " & vbNewLine &
                      "                     '090', " & vbNewLine &
                      "                     'OUTROS', " & vbNewLine &
                      "                     GETDATE()) " & vbNewLine &
                      "END" & vbNewLine
        ' Ensures a PIS row with code '49', zero rate and flag 'S'. The check includes the flag,
        ' so a '49' row with another flag does not satisfy it. The inserted operations reference
        ' '49' with FLG_PIS 'S'.
        sSQL = sSQL & "IF NOT EXISTS(SELECT COD_PIS FROM TB_PIS WHERE COD_PIS = '49' AND FLAG_PIS = 'S')" & vbNewLine &
                      "BEGIN" & vbNewLine &
                      "		INSERT INTO TB_PIS(COD_PIS, PER_PIS,FLAG_PIS,DTA_ULT_ALTERACAO) VALUES (" & vbNewLine &
                      "						   '49',0,'S',GETDATE())" & vbNewLine &
                      "END	" & vbNewLine
        ' Second PIS row, with the same code '49' and flag 'E'; each flag is checked and added
        ' independently.
        sSQL = sSQL & "IF NOT EXISTS(SELECT COD_PIS FROM TB_PIS WHERE COD_PIS = '49' AND FLAG_PIS = 'E')" & vbNewLine &
                      "BEGIN" & vbNewLine &
                      "		INSERT INTO TB_PIS(COD_PIS, PER_PIS,FLAG_PIS,DTA_ULT_ALTERACAO) VALUES (" & vbNewLine &
                      "						   '49',0,'E',GETDATE())" & vbNewLine &
                      "END	" & vbNewLine
        ' COFINS counterpart of the PIS step: code '49', zero rate, flag 'S', matching the
        ' COD_COFINS and FLG_COFINS values written into every operation below.
        sSQL = sSQL & "IF NOT EXISTS(SELECT COD_COFINS FROM TB_COFINS WHERE COD_COFINS = '49' AND FLAG_COFINS = 'S')" & vbNewLine &
                      "BEGIN" & vbNewLine &
                      "		INSERT INTO TB_COFINS(COD_COFINS, PER_COFINS,FLAG_COFINS,DTA_ULT_ALTERACAO) VALUES (" & vbNewLine &
                      "						   '49',0,'S',GETDATE())" & vbNewLine &
                      "END	" & vbNewLine
        ' COFINS code '49' with flag 'E', checked separately from the 'S' row so that each row is
        ' added only when its own flag is missing.
        sSQL = sSQL & "IF NOT EXISTS(SELECT COD_COFINS FROM TB_COFINS WHERE COD_COFINS = '49' AND FLAG_COFINS = 'E')" & vbNewLine &
                      "BEGIN" & vbNewLine &
                      "		INSERT INTO TB_COFINS(COD_COFINS, PER_COFINS,FLAG_COFINS,DTA_ULT_ALTERACAO) VALUES (" & vbNewLine &
                      "						   '49',0,'E',GETDATE())" & vbNewLine &
                      "END" & vbNewLine
        ' Ensures CFOP '5929' exists with TIP_CFOP 'V' and FLAG_CFOP 'S'. When the code already
        ' exists, only rows holding the two values swapped (TIP 'S', FLAG 'V') are rewritten to
        ' 'V'/'S', and a row with any other combination is left as it is. This step must run
        ' before @i5929 is read, so that the lookup finds a row.
        sSQL = sSQL & "IF NOT EXISTS (SELECT COD_CFOP FROM TB_CFOP WHERE COD_CFOP = '5929')" & vbNewLine &
                      "BEGIN" & vbNewLine &
                      "   INSERT INTO TB_CFOP( COD_CFOP," & vbNewLine &
                      "      DSC_CFOP," & vbNewLine &
                      "      TIP_CFOP," & vbNewLine &
                      "      FLAG_CFOP," & vbNewLine &
                      "      DTA_ULT_ALTERACAO) " & vbNewLine &
                      "      VALUES(" & vbNewLine &
                      "      '5929'," & vbNewLine &
                      "      'EMISSÃO DE DOCUMENTO FISCAL'," & vbNewLine &
                      "      'V'," & vbNewLine &
                      "      'S'," & vbNewLine &
                      "      GETDATE())" & vbNewLine &
                      "END " & vbNewLine &
                      "ELSE " & vbNewLine &
                      "BEGIN " & vbNewLine &
                      "   IF EXISTS (SELECT COD_CFOP FROM TB_CFOP WHERE " & vbNewLine &
                      "         COD_CFOP = '5929' " & vbNewLine &
                      "         AND TIP_CFOP = 'S' " & vbNewLine &
                      "         AND FLAG_CFOP = 'V') " & vbNewLine &
                      "   BEGIN " & vbNewLine &
                      "      UPDATE TB_CFOP SET " & vbNewLine &
                      "            TIP_CFOP = 'V', " & vbNewLine &
                      "            FLAG_CFOP = 'S', " & vbNewLine &
                      "            DTA_ULT_ALTERACAO = GETDATE() " & vbNewLine &
                      "         WHERE " & vbNewLine &
                      "            COD_CFOP = '5929' " & vbNewLine &
                      "            AND TIP_CFOP = 'S'" & vbNewLine &
                      "            AND FLAG_CFOP = 'V' " & vbNewLine &
                      "   END " & vbNewLine &
                      "END " & vbNewLine
        ' Identical insert-or-correct step for CFOP '6929', which later feeds @i6929 and the two
        ' operations with FLG_ESTADO 'F'.
        sSQL = sSQL & "IF NOT EXISTS (SELECT COD_CFOP FROM TB_CFOP WHERE COD_CFOP = '6929')" & vbNewLine &
                      "BEGIN" & vbNewLine &
                      "   INSERT INTO TB_CFOP( COD_CFOP," & vbNewLine &
                      "      DSC_CFOP," & vbNewLine &
                      "      TIP_CFOP," & vbNewLine &
                      "      FLAG_CFOP," & vbNewLine &
                      "      DTA_ULT_ALTERACAO) " & vbNewLine &
                      "      VALUES(" & vbNewLine &
                      "      '6929'," & vbNewLine &
                      "      'EMISSÃO DE DOCUMENTO FISCAL'," & vbNewLine &
                      "      'V'," & vbNewLine &
                      "      'S'," & vbNewLine &
                      "      GETDATE())" & vbNewLine &
                      "END " & vbNewLine &
                      "ELSE " & vbNewLine &
                      "BEGIN " & vbNewLine &
                      "   IF EXISTS (SELECT COD_CFOP FROM TB_CFOP WHERE " & vbNewLine &
                      "         COD_CFOP = '6929' " & vbNewLine &
                      "         AND TIP_CFOP = 'S' " & vbNewLine &
                      "         AND FLAG_CFOP = 'V') " & vbNewLine &
                      "   BEGIN " & vbNewLine &
                      "      UPDATE TB_CFOP SET " & vbNewLine &
                      "            TIP_CFOP = 'V', " & vbNewLine &
                      "            FLAG_CFOP = 'S', " & vbNewLine &
                      "            DTA_ULT_ALTERACAO = GETDATE() " & vbNewLine &
                      "         WHERE " & vbNewLine &
                      "            COD_CFOP = '6929' " & vbNewLine &
                      "            AND TIP_CFOP = 'S'" & vbNewLine &
                      "            AND FLAG_CFOP = 'V' " & vbNewLine &
                      "   END " & vbNewLine &
                      "END" & vbNewLine
        ' Temporary store list. NRO_SEQFIS gives each store a consecutive number, so the WHILE
        ' loop can step through the stores by integer instead of using a cursor.
        sSQL = sSQL & "CREATE TABLE #LOJA(" & vbNewLine &
            "			 COD_LOJA VARCHAR(4)," & vbNewLine &
            "			 DSC_LOJA VARCHAR(100)," & vbNewLine &
            "			 COD_REGIME VARCHAR(2)," & vbNewLine &
            "			 NRO_SEQFIS INT)" & vbNewLine
        ' Temporary classification list, numbered the same way so the inner loop can step through
        ' it.
        sSQL = sSQL & "CREATE TABLE #NCM (COD_CLASSIFICACAO VARCHAR(3)," & vbNewLine &
                     "				   DSC_CLASSIFICACAO VARCHAR(50)," & vbNewLine &
                     "				   NRO_SEQFIS INT)" & vbNewLine & vbNewLine
        ' ROW_NUMBER ordered by code yields 1..N with no gaps, which the loops rely on: every
        ' value from 1 to the maximum maps to exactly one row. Only classifications referenced by
        ' at least one TB_PRODUTO_BASICO row with a non-null, non-empty code are loaded, so unused
        ' classifications get no operations. Example: stores '002' and '001' become 1 = '001' and
        ' 2 = '002'.
        sSQL = sSQL & "INSERT #LOJA (COD_LOJA, DSC_LOJA,COD_REGIME, NRO_SEQFIS)((SELECT COD_LOJA, DSC_LOJA, COD_REGIME, ROW_NUMBER() OVER (ORDER BY COD_LOJA) FROM TB_EMPRESAS))" & vbNewLine &
                     "INSERT #NCM (COD_CLASSIFICACAO,DSC_CLASSIFICACAO,NRO_SEQFIS)((SELECT COD_CLASSIFICACAO, DSC_CLASSIFICACAO, ROW_NUMBER() OVER (ORDER BY COD_CLASSIFICACAO) FROM TB_CLASSIFICACAO WHERE COD_CLASSIFICACAO IN (SELECT COD_CLASSIFICACAO FROM TB_PRODUTO_BASICO WHERE ISNULL(COD_CLASSIFICACAO,'') <> '')))" & vbNewLine
        ' Sets both counters to zero and the bounds to the highest sequence numbers. If a table is
        ' empty, MAX returns NULL, the WHILE comparison with NULL is not true, and that loop body
        ' never runs. The CFOP identifiers are read once here, after the CFOP steps above have
        ' ensured both codes exist.
        sSQL = sSQL & "SELECT @Loja = 0 , " & vbNewLine &
            "       @Ncm = 0, " & vbNewLine &
            "       @MAXLOJA = (SELECT MAX(NRO_SEQFIS) FROM #LOJA ), " & vbNewLine &
            "	      @MAXNCM = (SELECT MAX(NRO_SEQFIS) FROM #NCM)," & vbNewLine &
            "	      @i5929 = (SELECT TOP 1 IDE_CFOP FROM TB_CFOP WHERE COD_CFOP = '5929')," & vbNewLine &
            "	      @i6929 = (SELECT TOP 1 IDE_CFOP FROM TB_CFOP WHERE COD_CFOP = '6929')" & vbNewLine
        ' Outer loop over stores. The counter is incremented before the lookup, so with @MAXLOJA =
        ' 2 the loop visits sequence numbers 1 and 2 and then stops. A NULL COD_REGIME is read as
        ' '2'; regime '1' selects situation '900', and every other value, '2' included, selects
        ' '090'. PRINT only sends the store code and regime to the message output as progress.
        sSQL = sSQL & " WHILE @Loja < @MAXLOJA " & vbNewLine &
            " BEGIN" & vbNewLine &
            "		SELECT @LOJA = @LOJA + 1" & vbNewLine & vbNewLine &
            "		SELECT @CODLOJAOP = (SELECT COD_LOJA FROM #LOJA WHERE NRO_SEQFIS = @LOJA)," & vbNewLine &
            "			   @REGIME = (SELECT ISNULL(COD_REGIME,'2') FROM #LOJA WHERE NRO_SEQFIS = @LOJA)" & vbNewLine & vbNewLine &
            "		PRINT @CODLOJAOP + ' ' + @REGIME" & vbNewLine & vbNewLine &
            "		IF @REGIME <> '1' " & vbNewLine &
            "		BEGIN" & vbNewLine &
            "			SELECT @SITUACAO = '090'" & vbNewLine &
            "		END" & vbNewLine &
            "		ELSE" & vbNewLine &
            "		BEGIN" & vbNewLine &
            "		   SELECT @SITUACAO = '900'" & vbNewLine &
            "		END" & vbNewLine
        ' Inner loop over classifications for the current store. It uses the same pre-increment
        ' pattern, and @CODNCM holds the classification for the four checks below.
        sSQL = sSQL & "		WHILE @Ncm < @MAXNCM " & vbNewLine &
            "		BEGIN" & vbNewLine &
            "			SELECT @Ncm = @Ncm + 1 " & vbNewLine &
            "			SELECT @CODNCM = (SELECT COD_CLASSIFICACAO FROM #NCM WHERE NRO_SEQFIS = @NCM)" & vbNewLine
        ' First of four guarded inserts per store and classification: CFOP 5929, FLG_CGCPF 'S',
        ' FLG_ESTADO 'D'. The existence check matches classification, store, FLG_TIPO_OPERACAO
        ' 'A', FLG_OPERACAO 'S' and the two flags, but not IDE_CFOP. Any existing row for that
        ' combination therefore blocks the insert, whatever its CFOP or other values, and is never
        ' overwritten. New rows get zero rates and IPI, NULL MVA, origin '0', COD_TRIBUTACAO 'F',
        ' FLG_PRINCIPAL and FLG_DEFAULT 'N', and PIS/COFINS '49' with flag 'S'.
        sSQL = sSQL & "			--5929 CGC = S ESTADO = D" & vbNewLine &
            "			IF NOT EXISTS(SELECT COD_CLASSIFICACAO FROM TB_OPERACAO_FISCAL " & vbNewLine &
            "						  WHERE" & vbNewLine &
            "			              COD_CLASSIFICACAO = @CODNCM AND" & vbNewLine &
            "						  FLG_TIPO_OPERACAO = 'A' AND" & vbNewLine &
            "						  FLG_OPERACAO = 'S' AND" & vbNewLine &
            "						  FLG_CGCPF = 'S' AND" & vbNewLine &
            "						  FLG_ESTADO = 'D' AND" & vbNewLine &
            "						  COD_LOJA =@CODLOJAOP )" & vbNewLine &
            "			BEGIN" & vbNewLine &
            "				 INSERT INTO TB_OPERACAO_FISCAL(COD_CLASSIFICACAO," & vbNewLine &
            "												IDE_CFOP," & vbNewLine &
            "												COD_TRIBUTACAO," & vbNewLine &
            "												COD_SITUACAO," & vbNewLine &
            "												FLG_TIPO_OPERACAO," & vbNewLine &
            "												FLG_OPERACAO," & vbNewLine &
            "												COD_ORIGEM," & vbNewLine &
            "												COD_MVA," & vbNewLine &
            "												PER_TRIBUTACAO," & vbNewLine &
            "												PER_SITUACAO," & vbNewLine &
            "												FLG_CGCPF," & vbNewLine &
            "												FLG_PRINCIPAL," & vbNewLine &
            "												FLG_ESTADO," & vbNewLine &
            "												VLR_IPI," & vbNewLine &
            "												DSC_OPERACAO," & vbNewLine &
            "												FLG_DEFAULT," & vbNewLine &
            "												COD_PIS," & vbNewLine &
            "												FLG_PIS," & vbNewLine &
            "												COD_COFINS," & vbNewLine &
            "												FLG_COFINS," & vbNewLine &
            "												COD_LOJA," & vbNewLine &
            "												DTA_ULT_ALTERACAO)" & vbNewLine &
            "												values(" & vbNewLine &
            "												@CODNCM," & vbNewLine &
            "												@I5929," & vbNewLine &
            "												'F'," & vbNewLine &
            "												@SITUACAO," & vbNewLine &
            "												'A'," & vbNewLine &
            "												'S'," & vbNewLine &
            "												'0'," & vbNewLine &
            "												NULL," & vbNewLine &
            "												0," & vbNewLine &
            "												0," & vbNewLine &
            "												'S', --CGC" & vbNewLine &
            "												'N'," & vbNewLine &
            "												'D', --ESTADO" & vbNewLine &
            "												0," & vbNewLine &
            "												'CONVENIO CNPJ 5929'," & vbNewLine &
            "												'N'," & vbNewLine &
            "												'49'," & vbNewLine &
            "												'S'," & vbNewLine &
            "												'49'," & vbNewLine &
            "												'S'," & vbNewLine &
            "												@CODLOJAOP," & vbNewLine &
            "												GETDATE())" & vbNewLine &
            "			END" & vbNewLine
        ' Same as the previous block but with FLG_CGCPF 'N', which gives the CPF variant of CFOP
        ' 5929 for the same FLG_ESTADO 'D'.
        sSQL = sSQL & "			--5929 CGC = N ESTADO = D " & vbNewLine &
            "			IF NOT EXISTS(SELECT COD_CLASSIFICACAO FROM TB_OPERACAO_FISCAL " & vbNewLine &
            "						  WHERE" & vbNewLine &
            "			              COD_CLASSIFICACAO = @CODNCM AND" & vbNewLine &
            "						  FLG_TIPO_OPERACAO = 'A' AND" & vbNewLine &
            "						  FLG_OPERACAO = 'S' AND" & vbNewLine &
            "						  FLG_CGCPF = 'N' AND" & vbNewLine &
            "						  FLG_ESTADO = 'D' AND" & vbNewLine &
            "						  COD_LOJA =@CODLOJAOP )" & vbNewLine &
            "			BEGIN" & vbNewLine &
            "				 INSERT INTO TB_OPERACAO_FISCAL(COD_CLASSIFICACAO," & vbNewLine &
            "												IDE_CFOP," & vbNewLine &
            "												COD_TRIBUTACAO," & vbNewLine &
            "												COD_SITUACAO," & vbNewLine &
            "												FLG_TIPO_OPERACAO," & vbNewLine &
            "												FLG_OPERACAO," & vbNewLine &
            "												COD_ORIGEM," & vbNewLine &
            "												COD_MVA," & vbNewLine &
            "												PER_TRIBUTACAO," & vbNewLine &
            "												PER_SITUACAO," & vbNewLine &
            "												FLG_CGCPF," & vbNewLine &
            "												FLG_PRINCIPAL," & vbNewLine &
            "												FLG_ESTADO," & vbNewLine &
            "												VLR_IPI," & vbNewLine &
            "												DSC_OPERACAO," & vbNewLine &
            "												FLG_DEFAULT," & vbNewLine &
            "												COD_PIS," & vbNewLine &
            "												FLG_PIS," & vbNewLine &
            "												COD_COFINS," & vbNewLine &
            "												FLG_COFINS," & vbNewLine &
            "												COD_LOJA," & vbNewLine &
            "												DTA_ULT_ALTERACAO)" & vbNewLine &
            "												values(" & vbNewLine &
            "												@CODNCM," & vbNewLine &
            "												@I5929," & vbNewLine &
            "												'F'," & vbNewLine &
            "												@SITUACAO," & vbNewLine &
            "												'A'," & vbNewLine &
            "												'S'," & vbNewLine &
            "												'0'," & vbNewLine &
            "												NULL," & vbNewLine &
            "												0," & vbNewLine &
            "												0," & vbNewLine &
            "												'N', --CGC" & vbNewLine &
            "												'N'," & vbNewLine &
            "												'D', --ESTADO" & vbNewLine &
            "												0," & vbNewLine &
            "												'CONVENIO CPF 5929'," & vbNewLine &
            "												'N'," & vbNewLine &
            "												'49'," & vbNewLine &
            "												'S'," & vbNewLine &
            "												'49'," & vbNewLine &
            "												'S'," & vbNewLine &
            "												@CODLOJAOP," & vbNewLine &
            "												GETDATE())" & vbNewLine &
            "			END" & vbNewLine
        ' CFOP 6929 variant for FLG_ESTADO 'F' and FLG_CGCPF 'S'. Apart from the CFOP identifier,
        ' the state flag and the description, the values are the same as in the 5929 blocks.
        sSQL = sSQL & "			--6929 CGC = S ESTADO = F" & vbNewLine &
            "			IF NOT EXISTS(SELECT COD_CLASSIFICACAO FROM TB_OPERACAO_FISCAL " & vbNewLine &
            "						  WHERE" & vbNewLine &
            "			              COD_CLASSIFICACAO = @CODNCM AND" & vbNewLine &
            "						  FLG_TIPO_OPERACAO = 'A' AND" & vbNewLine &
            "						  FLG_OPERACAO = 'S' AND" & vbNewLine &
            "						  FLG_CGCPF = 'S' AND" & vbNewLine &
            "						  FLG_ESTADO = 'F' AND" & vbNewLine &
            "						  COD_LOJA =@CODLOJAOP )" & vbNewLine &
            "			BEGIN" & vbNewLine &
            "				 INSERT INTO TB_OPERACAO_FISCAL(COD_CLASSIFICACAO," & vbNewLine &
            "												IDE_CFOP," & vbNewLine &
            "												COD_TRIBUTACAO," & vbNewLine &
            "												COD_SITUACAO," & vbNewLine &
            "												FLG_TIPO_OPERACAO," & vbNewLine &
            "												FLG_OPERACAO," & vbNewLine &
            "												COD_ORIGEM," & vbNewLine &
            "												COD_MVA," & vbNewLine &
            "												PER_TRIBUTACAO," & vbNewLine &
            "												PER_SITUACAO," & vbNewLine &
            "												FLG_CGCPF," & vbNewLine &
            "												FLG_PRINCIPAL," & vbNewLine &
            "												FLG_ESTADO," & vbNewLine &
            "												VLR_IPI," & vbNewLine &
            "												DSC_OPERACAO," & vbNewLine &
            "												FLG_DEFAULT," & vbNewLine &
            "												COD_PIS," & vbNewLine &
            "												FLG_PIS," & vbNewLine &
            "												COD_COFINS," & vbNewLine &
            "												FLG_COFINS," & vbNewLine &
            "												COD_LOJA," & vbNewLine &
            "												DTA_ULT_ALTERACAO)" & vbNewLine &
            "												values(" & vbNewLine &
            "												@CODNCM," & vbNewLine &
            "												@I6929," & vbNewLine &
            "												'F'," & vbNewLine &
            "												@SITUACAO," & vbNewLine &
            "												'A'," & vbNewLine &
            "												'S'," & vbNewLine &
            "												'0'," & vbNewLine &
            "												NULL," & vbNewLine &
            "												0," & vbNewLine &
            "												0," & vbNewLine &
            "												'S', --CGC" & vbNewLine &
            "												'N'," & vbNewLine &
            "												'F', --ESTADO" & vbNewLine &
            "												0," & vbNewLine &
            "												'CONVENIO CNPJ 6929 FORA'," & vbNewLine &
            "												'N'," & vbNewLine &
            "												'49'," & vbNewLine &
            "												'S'," & vbNewLine &
            "												'49'," & vbNewLine &
            "												'S'," & vbNewLine &
            "												@CODLOJAOP," & vbNewLine &
            "												GETDATE())" & vbNewLine &
            "			END" & vbNewLine
        ' Fourth combination: FLG_CGCPF 'N' with FLG_ESTADO 'F'. With two stores, three
        ' classifications and no existing rows, the loops insert 2 × 3 × 4 = 24 operations.
        sSQL = sSQL & "			--6929 CGC = N ESTADO = 'F'" & vbNewLine &
            "			IF NOT EXISTS(SELECT COD_CLASSIFICACAO FROM TB_OPERACAO_FISCAL " & vbNewLine &
            "						  WHERE" & vbNewLine &
            "			              COD_CLASSIFICACAO = @CODNCM AND" & vbNewLine &
            "						  FLG_TIPO_OPERACAO = 'A' AND" & vbNewLine &
            "						  FLG_OPERACAO = 'S' AND" & vbNewLine &
            "						  FLG_CGCPF = 'N' AND" & vbNewLine &
            "						  FLG_ESTADO = 'F' AND" & vbNewLine &
            "						  COD_LOJA =@CODLOJAOP )" & vbNewLine &
            "			BEGIN" & vbNewLine &
            "				 INSERT INTO TB_OPERACAO_FISCAL(COD_CLASSIFICACAO," & vbNewLine &
            "												IDE_CFOP," & vbNewLine &
            "												COD_TRIBUTACAO," & vbNewLine &
            "												COD_SITUACAO," & vbNewLine &
            "												FLG_TIPO_OPERACAO," & vbNewLine &
            "												FLG_OPERACAO," & vbNewLine &
            "												COD_ORIGEM," & vbNewLine &
            "												COD_MVA," & vbNewLine &
            "												PER_TRIBUTACAO," & vbNewLine &
            "												PER_SITUACAO," & vbNewLine &
            "												FLG_CGCPF," & vbNewLine &
            "												FLG_PRINCIPAL," & vbNewLine &
            "												FLG_ESTADO," & vbNewLine &
            "												VLR_IPI," & vbNewLine &
            "												DSC_OPERACAO," & vbNewLine &
            "												FLG_DEFAULT," & vbNewLine &
            "												COD_PIS," & vbNewLine &
            "												FLG_PIS," & vbNewLine &
            "												COD_COFINS," & vbNewLine &
            "												FLG_COFINS," & vbNewLine &
            "												COD_LOJA," & vbNewLine &
            "												DTA_ULT_ALTERACAO)" & vbNewLine &
            "												values(" & vbNewLine &
            "												@CODNCM," & vbNewLine &
            "												@I6929," & vbNewLine &
            "												'F'," & vbNewLine &
            "												@SITUACAO," & vbNewLine &
            "												'A'," & vbNewLine &
            "												'S'," & vbNewLine &
            "												'0'," & vbNewLine &
            "												NULL," & vbNewLine &
            "												0," & vbNewLine &
            "												0," & vbNewLine &
            "												'N', --CGC" & vbNewLine &
            "												'N'," & vbNewLine &
            "												'F', --ESTADO" & vbNewLine &
            "												0," & vbNewLine &
            "												'CONVENIO CPF 6929 FORA'," & vbNewLine &
            "												'N'," & vbNewLine &
            "												'49'," & vbNewLine &
            "												'S'," & vbNewLine &
            "												'49'," & vbNewLine &
            "												'S'," & vbNewLine &
            "												@CODLOJAOP," & vbNewLine &
            "												GETDATE())" & vbNewLine &
            "			END" & vbNewLine
        ' Closes the inner loop, then resets @Ncm to 0 before the outer loop continues. Without
        ' the reset, @Ncm would still equal @MAXNCM, and every store after the first would get no
        ' operations.
        sSQL = sSQL & "		END" & vbNewLine &
            "		SELECT @Ncm = 0" & vbNewLine &
            " END" & vbNewLine
        ' Drops both temporary tables at the end of the batch. A later run of this script on the
        ' same connection can then create them again, since CREATE TABLE fails when the name
        ' already exists in the session.
        sSQL = sSQL & "DROP TABLE #LOJA" & vbNewLine &
            "DROP TABLE #NCM" & vbNewLine

        ' Only returns the text; nothing here opens a connection or executes the script.
        Return sSQL
    End Function

End Class
