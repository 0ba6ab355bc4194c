''' <summary>
''' Builds one T-SQL fragment per spreadsheet row. The fragment makes sure an NCM classification
''' exists, optionally adds a CEST, and then points a product at that classification. Every lookup
''' goes by description rather than code, so a fragment still works after an earlier fragment in the
''' same batch has inserted the row. Callers join fragments into one batch and pass the same bInicio
''' flag to each call, so the variable declarations appear only once per batch.
''' </summary>
Public Class ClassComando

  Public Shared Function AtualizaProd(sCodProd As String, sDscNCM As String, sDscCest As String, sCodGrupo As String, ByRef bInicio As Boolean) As String

    Dim sSql As String = String.Empty

    ' Every value below is placed between single quotes, so each embedded quote is doubled to keep
    ' an apostrophe inside its T-SQL literal.
    sCodProd = Replace(sCodProd, "'", "''")
    sDscNCM = Replace(sDscNCM, "'", "''")
    sDscCest = Replace(sDscCest, "'", "''")
    sCodGrupo = Replace(sCodGrupo, "'", "''")

    ' T-SQL rejects declaring the same variable twice in one batch. So DECLARE is emitted only
    ' while bInicio is True, and the flag is cleared through ByRef; the caller sets it back after
    ' sending a batch.
    If bInicio Then sSql = "DECLARE @AUX VARCHAR(2) , @CODAUX VARCHAR(2)" & vbNewLine : bInicio = False Else sSql = String.Empty

    ' For a new description, the loop probes TB_CLASSIFICACAO from '00' until a code is free. The
    ' second character runs 0-9 then A-Z (57+8 gives 65, 'A'), and after 'Z' the first character
    ' advances the same way: 00..09, 0A..0Z, 10..ZZ. Example: with 00 to 09 taken, 09 becomes 0A,
    ' which is free and gets inserted. After ZZ the code becomes '0', which ends the loop and
    ' skips the insert.
    sSql &= " IF NOT EXISTS(SELECT TOP 1 COD_CLASSIFICACAO FROM TB_CLASSIFICACAO WHERE DSC_CLASSIFICACAO = '" & sDscNCM & "')" & vbNewLine _
         & " BEGIN" & vbNewLine _
         & "		SELECT @CODAUX = '00', @AUX = 'X'" & vbNewLine & vbNewLine _
         & "		WHILE @AUX IS NOT NULL" & vbNewLine _
         & "		BEGIN	" & vbNewLine & vbNewLine _
         & "			SELECT @AUX = (SELECT COD_CLASSIFICACAO FROM TB_CLASSIFICACAO WHERE COD_CLASSIFICACAO = @CODAUX)" & vbNewLine _
         & "	" & vbNewLine _
         & "			IF @AUX IS NULL OR @AUX = '0'" & vbNewLine _
         & "			BEGIN" & vbNewLine _
         & "			  IF @AUX = '0' BEGIN SELECT @CODAUX = @AUX END " & vbNewLine _
         & "				BREAK" & vbNewLine _
         & "			END " & vbNewLine _
         & "			ELSE" & vbNewLine _
         & "			BEGIN" & vbNewLine _
         & "				IF (ASCII(SUBSTRING(@CODAUX,2,1))) >= 65 AND (ASCII(SUBSTRING(@CODAUX,2,1))) <= 90 " & vbNewLine _
         & "				BEGIN " & vbNewLine _
         & "					IF (ASCII(SUBSTRING(@CODAUX,2,1))) = 90 " & vbNewLine _
         & "					BEGIN " & vbNewLine _
         & "						IF (ASCII(SUBSTRING(@CODAUX,1,1))) >= 65 AND (ASCII(SUBSTRING(@CODAUX,1,1))) < 90 " & vbNewLine _
         & "						BEGIN " & vbNewLine _
         & "							SELECT @CODAUX = CHAR(ASCII(SUBSTRING(@CODAUX,1,1)) + 1) + CHAR(48)" & vbNewLine _
         & "						END " & vbNewLine _
         & "						ELSE IF (ASCII(SUBSTRING(@CODAUX,1,1))) >= 48 AND (ASCII(SUBSTRING(@CODAUX,1,1))) <= 57 " & vbNewLine _
         & "						BEGIN " & vbNewLine _
         & "							IF (ASCII(SUBSTRING(@CODAUX,1,1))) = 57 " & vbNewLine _
         & "							BEGIN " & vbNewLine _
         & "								SELECT @CODAUX = CHAR(ASCII(SUBSTRING(@CODAUX,1,1)) + 8) + CHAR(48)" & vbNewLine _
         & "							END " & vbNewLine _
         & "							ELSE " & vbNewLine _
         & "							BEGIN " & vbNewLine _
         & "								SELECT @CODAUX = CHAR(ASCII(SUBSTRING(@CODAUX,1,1)) + 1) + CHAR(48)" & vbNewLine _
         & "							END " & vbNewLine _
         & "						END " & vbNewLine _
         & "						ELSE " & vbNewLine _
         & "						BEGIN " & vbNewLine _
         & "							SELECT @CODAUX = CHAR(48) " & vbNewLine _
         & "						END " & vbNewLine _
         & "					END " & vbNewLine _
         & "					ELSE " & vbNewLine _
         & "					BEGIN " & vbNewLine _
         & "						SELECT @CODAUX = SUBSTRING(@CODAUX,1,1) + CHAR(ASCII(SUBSTRING(@CODAUX,2,1)) + 1)" & vbNewLine _
         & "					END " & vbNewLine _
         & "				END" & vbNewLine _
         & "				ELSE IF (ASCII(SUBSTRING(@CODAUX,2,1))) >= 48 AND (ASCII(SUBSTRING(@CODAUX,2,1))) <= 57 " & vbNewLine _
         & "				BEGIN" & vbNewLine _
         & "					IF (ASCII(SUBSTRING(@CODAUX,2,1))) = 57 " & vbNewLine _
         & "					BEGIN " & vbNewLine _
         & "						SELECT @CODAUX = SUBSTRING(@CODAUX,1,1) + CHAR(ASCII(SUBSTRING(@CODAUX,2,1)) + 8)" & vbNewLine _
         & "					END " & vbNewLine _
         & "					ELSE " & vbNewLine _
         & "					BEGIN " & vbNewLine _
         & "						SELECT @CODAUX = SUBSTRING(@CODAUX,1,1) + CHAR(ASCII(SUBSTRING(@CODAUX,2,1)) + 1)" & vbNewLine _
         & "					END " & vbNewLine _
         & "				END " & vbNewLine _
         & "			END" & vbNewLine _
         & "		END" & vbNewLine _
         & "		IF @CODAUX IS NOT NULL AND @CODAUX <> '0'  " & vbNewLine _
         & "		BEGIN  " & vbNewLine _
         & "			 INSERT INTO TB_CLASSIFICACAO(" & vbNewLine _
         & "						 COD_CLASSIFICACAO," & vbNewLine _
         & "						 DSC_CLASSIFICACAO," & vbNewLine _
         & "						 DTA_ULT_ALTERACAO)" & vbNewLine _
         & "						 VALUES(" & vbNewLine _
         & "						 @CODAUX," & vbNewLine _
         & "						 '" & sDscNCM & "'," & vbNewLine _
         & "						 GETDATE())" & vbNewLine _
         & "		END" & vbNewLine
    ' Closes the IF NOT EXISTS block, so the insert above runs only for a new description.
    sSql &= "END" & vbNewLine

    ' A CEST row is added only when the NCM exists and the CEST description is new. Its code is
    ' MAX(COD_CEST)+1 over rows ISNUMERIC accepts (1 when none), and it is linked to the
    ' classification found by description.
    If sDscCest <> String.Empty Then sSql &= " IF EXISTS(SELECT TOP 1 COD_CLASSIFICACAO FROM TB_CLASSIFICACAO WHERE DSC_CLASSIFICACAO = '" & sDscNCM & "') AND " & vbNewLine _
         & "    NOT EXISTS(SELECT TOP 1 COD_CEST FROM TB_CEST WHERE DSC_CEST = '" & sDscCest & "')" & vbNewLine _
         & " BEGIN" & vbNewLine _
         & " INSERT INTO TB_CEST( COD_CEST,  DSC_CEST,  COD_CLASSIFICACAO,  DTA_ULT_ALTERACAO)" & _
          " VALUES ( (SELECT ISNULL(MAX(COD_CEST),0) + 1 FROM TB_CEST WHERE ISNUMERIC(COD_CEST) = 1),'" & sDscCest & "',(SELECT TOP 1 COD_CLASSIFICACAO FROM TB_CLASSIFICACAO WHERE DSC_CLASSIFICACAO = '" & sDscNCM & "'), GETDATE())" & vbNewLine _
         & "END" & vbNewLine

    ' The product changes only when both the product code and the NCM description exist; otherwise
    ' any rows inserted above remain.
    sSql &= " IF EXISTS(SELECT COD_PRODUTO FROM TB_PRODUTO_BASICO WHERE COD_PRODUTO = '" & sCodProd & "') AND " & vbNewLine _
         & "    EXISTS(SELECT TOP 1 COD_CLASSIFICACAO FROM TB_CLASSIFICACAO WHERE DSC_CLASSIFICACAO = '" & sDscNCM & "')" & vbNewLine _
         & " BEGIN" & vbNewLine _
         & " UPDATE TB_PRODUTO_BASICO SET " & _
         " COD_CLASSIFICACAO = (SELECT TOP 1 COD_CLASSIFICACAO FROM TB_CLASSIFICACAO WHERE DSC_CLASSIFICACAO = '" & sDscNCM & "'), " & vbNewLine & _
         " DTA_ULT_ALTERACAO = GETDATE() " & vbNewLine
    ' The leading comma continues the SET list, so this clause must stay between DTA_ULT_ALTERACAO
    ' and WHERE.
    If sCodGrupo <> String.Empty Then sSql &= " ,COD_GRUPO_PRODUTO = '" & sCodGrupo & "' " & vbNewLine
    sSql &= " WHERE " & _
           " COD_PRODUTO = '" & sCodProd & "'" & vbNewLine & _
           " END " & vbNewLine

    Return sSql

  End Function

End Class
