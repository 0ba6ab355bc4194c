' Builds SQL Server command text for inserts and insert-or-update batches, returning each
' statement as a string for the caller to run. All but one builder use named @ parameters that the
' caller must bind, and every name in the text must be bound even if the chosen IF branch never
' reads it. The fiscal-operation builders follow one sequence: settle the principal flag, look up
' the rule by its previous flag values, then insert a new rule or update the existing rule and its
' product-level row. Nothing is kept between calls; each function builds its string from scratch,
' and most return String.Empty if building fails.
Imports Conexao.Conexao

Partial Public Class StringConexao

    ''' <summary>
    ''' Returns an upsert for one product-level row keyed on classification, operation type,
    ''' operation, CGCPF flag, estado flag, store and product; when the row already exists only
    ''' PER_TRIBUTACAO, COD_TRIBUTACAO and COD_SITUACAO change, so the seven key columns are never
    ''' rewritten by this statement.
    ''' </summary>
    Public Shared Function InserirDadosOper() As String
        Dim sSql As String
        sSql = " IF NOT EXISTS(SELECT COD_PRODUTO FROM TB_DADOS_OPERACAO   
  								 WHERE   
    								 COD_CLASSIFICACAO = @CODCLASSIFICACAO AND   
    								 FLG_TIPO_OPERACAO = @FLGTIPOOPERACAO AND   
    								 FLG_OPERACAO = @FLGOPERACAO AND   
    								 FLG_CGCPF = @FLGCGCPF AND   
  								    FLG_ESTADO = @FLGESTADO AND   
    								 COD_LOJA = @CODLOJA AND   
    								 COD_PRODUTO = @CODPRODUTO)  
  BEGIN  
  		INSERT INTO TB_DADOS_OPERACAO(   
   			COD_CLASSIFICACAO,   
   			COD_TRIBUTACAO,   
   			COD_SITUACAO,   
   			FLG_TIPO_OPERACAO,   
   			FLG_OPERACAO,   
   			PER_TRIBUTACAO,   
   			FLG_CGCPF,   
  			   FLG_ESTADO,  
   			COD_LOJA,   
   			COD_PRODUTO)   
   			VALUES(   
   			@CODCLASSIFICACAO,   
   			@CODTRIBUTACAO,   
   			@CODSITUACAO,   
   			@FLGTIPOOPERACAO,   
   			@FLGOPERACAO,   
   			@PERTRIBUTACAO,   
   			@FLGCGCPF,  
  			   @FLGESTADO,   
   			@CODLOJA,   
   			@CODPRODUTO)  
  END  
  ELSE  
  BEGIN  
  		UPDATE TB_DADOS_OPERACAO SET    
    			   PER_TRIBUTACAO =  @PERTRIBUTACAO,  
  			      COD_TRIBUTACAO = @CODTRIBUTACAO,   
    			   COD_SITUACAO = @CODSITUACAO  
  			      WHERE   
    			   COD_CLASSIFICACAO = @CODCLASSIFICACAO AND   
    		 	   FLG_TIPO_OPERACAO = @FLGTIPOOPERACAO AND   
    			   FLG_OPERACAO = @FLGOPERACAO AND   
    			   FLG_CGCPF = @FLGCGCPF AND   
  			      FLG_ESTADO = @FLGESTADO AND   
    			   COD_LOJA = @CODLOJA AND   
    			   COD_PRODUTO = @CODPRODUTO 
  END 
"

        Return sSql
    End Function


    ''' <summary>
    ''' Inserts one TB_NFE row from six bound parameters; DTA_ULT_ALTERACAO is not a parameter but
    ''' comes from GETDATE(), so it follows the database server's clock rather than the client's.
    ''' </summary>
    Public Shared Function InsertNfe() As String
        Dim sSql As String
        sSql = " INSERT INTO TB_NFE( 
 NRO_NFE, 
 COD_LOJA, 
 STS_NFE, 
 NRO_SERIE, 
 NRO_MODELO, 
 COD_USUARIO_SISTEMA, 
 DTA_ULT_ALTERACAO) 
 VALUES( 
 @NRONFE, 
 @CODLOJA, 
 @STSNFE, 
 @NROSERIE, 
 @NROMODELO, 
 @CODUSUARIOSISTEMA, 
 GETDATE()) 
"

        Return sSql
    End Function

    Public Shared Function InserirOperacaoFisca(ByVal bProd As Boolean) As String
        Try
            Dim sSql As String
            ' The local @FLGPRINC is decided once at the top and is then used by the insert and by
            ' the later updates, so both branches write the same principal value.
            sSql = "DECLARE @FLGPRINC VARCHAR(1) " & vbCrLf
            ' When the rule is saved as principal, every rule of the same store and classification
            ' is first set to 'N', including the row being edited, so that afterwards only the row
            ' written by this batch holds 'S' among them; otherwise the local is just set to 'N'
            ' and other rows are left untouched.
            sSql = sSql & " IF (@FLAGPRINCIPAL = 'S') " & vbCrLf & " BEGIN " & vbCrLf & "		SELECT @FLGPRINC = 'S'  " & vbCrLf
            sSql = sSql & "    UPDATE TB_OPERACAO_FISCAL SET " & vbCrLf
            sSql = sSql & "           FLG_PRINCIPAL = 'N', " & vbCrLf
            sSql = sSql & "           DTA_ULT_ALTERACAO = GETDATE() " & vbCrLf
            sSql = sSql & "           WHERE " & vbCrLf
            sSql = sSql & "           COD_LOJA = @CODLOJA AND " & vbCrLf
            sSql = sSql & "           COD_CLASSIFICACAO = @CODCLASSIFICACAO " & vbCrLf
            sSql = sSql & " END " & vbCrLf
            sSql = sSql & " ELSE " & vbCrLf
            sSql = sSql & " BEGIN	 " & vbCrLf
            sSql = sSql & "	 SELECT @FLGPRINC = 'N' " & vbCrLf
            sSql = sSql & " END " & vbCrLf
            ' The existence check is keyed on classification, the four previous flag values and
            ' store only; COD_PRODUTO plays no part, so a rule is shared by all products of that
            ' classification.
            sSql = sSql & " IF NOT EXISTS (SELECT COD_CLASSIFICACAO FROM TB_OPERACAO_FISCAL WHERE " & vbCrLf
            sSql = sSql & " COD_CLASSIFICACAO = @CODCLASSIFICACAO AND " & vbCrLf
            sSql = sSql & " FLG_TIPO_OPERACAO = @FLAGTIPOOPERACAOANT AND " & vbCrLf
            sSql = sSql & " FLG_OPERACAO = @FLAGOPERACAOANT AND " & vbCrLf
            sSql = sSql & " FLG_ESTADO = @FLAGESTADOANT AND " & vbCrLf
            sSql = sSql & " FLG_CGCPF = @FLAGCGCPFANT AND " & vbCrLf
            sSql = sSql & " COD_LOJA = @CODLOJA ) " & vbCrLf
            sSql = sSql & " BEGIN " & vbCrLf
            ' Column list and VALUES list are matched by position, so a column added or moved here
            ' must be added or moved at the same place in the VALUES list below.
            sSql = sSql & " INSERT INTO TB_OPERACAO_FISCAL( " & vbCrLf
            sSql = sSql & " COD_CLASSIFICACAO," & vbCrLf
            sSql = sSql & " COD_TRIBUTACAO," & vbCrLf
            sSql = sSql & " PER_TRIBUTACAO," & vbCrLf
            sSql = sSql & " COD_SITUACAO," & vbCrLf
            sSql = sSql & " PER_SITUACAO," & vbCrLf
            sSql = sSql & " PER_REDUCAO," & vbCrLf
            sSql = sSql & " PER_REDUCAOST," & vbCrLf
            sSql = sSql & " FLG_TIPO_OPERACAO," & vbCrLf
            sSql = sSql & " FLG_OPERACAO," & vbCrLf
            sSql = sSql & " COD_ORIGEM," & vbCrLf
            sSql = sSql & " COD_MVA," & vbCrLf
            sSql = sSql & " FLG_CGCPF," & vbCrLf
            sSql = sSql & " VLR_IPI," & vbCrLf
            sSql = sSql & " DSC_OPERACAO," & vbCrLf
            sSql = sSql & " FLG_DEFAULT," & vbCrLf
            sSql = sSql & " FLG_PRINCIPAL," & vbCrLf
            sSql = sSql & " FLG_ESTADO," & vbCrLf
            sSql = sSql & " COD_PIS," & vbCrLf
            sSql = sSql & " COD_COFINS," & vbCrLf
            sSql = sSql & " FLG_PIS," & vbCrLf
            sSql = sSql & " FLG_COFINS," & vbCrLf
            sSql = sSql & " COD_LOJA," & vbCrLf
            sSql = sSql & " IDE_CFOP," & vbCrLf
            sSql = sSql & " DTA_ULT_ALTERACAO, " & vbCrLf
            sSql = sSql & " PER_DESONERADO, " & vbCrLf
            sSql = sSql & " FLG_DESONERADO " & vbCrLf
            sSql = sSql & ")" & vbCrLf
            sSql = sSql & " VALUES( " & vbCrLf
            sSql = sSql & " @CODCLASSIFICACAO," & vbCrLf
            sSql = sSql & " @CODTRIBUTACAO," & vbCrLf
            sSql = sSql & " @PERTRIBUTACAO," & vbCrLf
            sSql = sSql & " @CODSITUACAO," & vbCrLf
            sSql = sSql & " @PERSITUACAO," & vbCrLf
            sSql = sSql & " @PERREDUCAO," & vbCrLf
            sSql = sSql & " @PERREDUCAOST," & vbCrLf
            sSql = sSql & " @FLAGTIPOOPERACAO," & vbCrLf
            sSql = sSql & " @FLAGOPERACAO," & vbCrLf
            sSql = sSql & " @CODORIGEM," & vbCrLf
            ' Parameter names do not always match the columns: COD_MVA is filled from @IDEMVA, and
            ' the VALUES list is the place to check which parameter feeds which column.
            sSql = sSql & " @IDEMVA," & vbCrLf
            sSql = sSql & " @FLAGCGCPF," & vbCrLf
            sSql = sSql & " @VLRIPI," & vbCrLf
            sSql = sSql & " @DSCOPERACAO," & vbCrLf
            sSql = sSql & " @FLAGDEFAULT," & vbCrLf
            ' FLG_PRINCIPAL takes the local @FLGPRINC chosen at the top, not the raw
            ' @FLAGPRINCIPAL parameter, so any value other than 'S' is stored as 'N'.
            sSql = sSql & " @FLGPRINC," & vbCrLf
            sSql = sSql & " @FLAGESTADO," & vbCrLf
            sSql = sSql & " @CODPIS," & vbCrLf
            sSql = sSql & " @CODCOFINS," & vbCrLf
            sSql = sSql & " @FLGPIS," & vbCrLf
            sSql = sSql & " @FLGCOFINS," & vbCrLf
            sSql = sSql & " @CODLOJA," & vbCrLf
            sSql = sSql & " @IDECFOP," & vbCrLf
            sSql = sSql & " GETDATE(), " & vbCrLf
            sSql = sSql & " @PERDESONERADO, " & vbCrLf
            sSql = sSql & " @FLGDESONERADO " & vbCrLf
            sSql = sSql & " )" & vbCrLf
            sSql = sSql & " END " & vbCrLf
            sSql = sSql & " ELSE " & vbCrLf
            sSql = sSql & " BEGIN " & vbCrLf
            ' For an existing rule, every TB_DADOS_OPERACAO row still holding the old flag values
            ' is moved to the new ones, for all products at once. This must run before the
            ' product-level check in the bProd branch, which looks for the row under the new
            ' values; without it that check would miss the renamed row and insert a second one.
            sSql = sSql & " UPDATE TB_DADOS_OPERACAO SET " & vbCrLf
            sSql = sSql & " FLG_TIPO_OPERACAO = @FLAGTIPOOPERACAO, " & vbCrLf
            sSql = sSql & " FLG_OPERACAO = @FLAGOPERACAO, " & vbCrLf
            sSql = sSql & " FLG_CGCPF = @FLAGCGCPF, " & vbCrLf
            sSql = sSql & " FLG_ESTADO = @FLAGESTADO " & vbCrLf
            sSql = sSql & " WHERE " & vbCrLf
            sSql = sSql & " COD_CLASSIFICACAO = @CODCLASSIFICACAO AND " & vbCrLf
            sSql = sSql & " FLG_TIPO_OPERACAO = @FLAGTIPOOPERACAOANT AND " & vbCrLf
            sSql = sSql & " FLG_OPERACAO = @FLAGOPERACAOANT AND " & vbCrLf
            sSql = sSql & " FLG_ESTADO = @FLAGESTADOANT AND " & vbCrLf
            sSql = sSql & " FLG_CGCPF = @FLAGCGCPFANT AND " & vbCrLf
            sSql = sSql & " COD_LOJA = @CODLOJA " & vbCrLf
            ' Adds only a blank line between statements; the ELSE BEGIN opened above stays open
            ' until the final END appended after the branch.
            sSql = sSql & " " & vbCrLf
            ' With bProd false the rule row in TB_OPERACAO_FISCAL gets every column rewritten;
            ' with bProd true its tax columns are left as they were, and the tax values go to the
            ' product's TB_DADOS_OPERACAO row instead.
            If Not bProd Then
                ' Matches the rule on its previous flag values and writes all new values in one
                ' statement, including FLG_PRINCIPAL from @FLGPRINC, which gives back the 'S' that
                ' the opening block cleared on this same row.
                sSql = sSql & " UPDATE TB_OPERACAO_FISCAL SET " & vbCrLf
                sSql = sSql & " COD_TRIBUTACAO =  @CODTRIBUTACAO," & vbCrLf
                sSql = sSql & " PER_TRIBUTACAO =  @PERTRIBUTACAO," & vbCrLf
                sSql = sSql & " COD_SITUACAO = @CODSITUACAO," & vbCrLf
                sSql = sSql & " PER_SITUACAO =  @PERSITUACAO," & vbCrLf
                sSql = sSql & " PER_REDUCAO =  @PERREDUCAO," & vbCrLf
                sSql = sSql & " PER_REDUCAOST =  @PERREDUCAOST," & vbCrLf
                sSql = sSql & " FLG_OPERACAO = @FLAGOPERACAO," & vbCrLf
                sSql = sSql & " COD_ORIGEM = @CODORIGEM," & vbCrLf
                sSql = sSql & " COD_MVA = @IDEMVA," & vbCrLf
                sSql = sSql & " FLG_CGCPF = @FLAGCGCPF," & vbCrLf
                sSql = sSql & " VLR_IPI = @VLRIPI," & vbCrLf
                sSql = sSql & " DSC_OPERACAO = @DSCOPERACAO," & vbCrLf
                sSql = sSql & " FLG_DEFAULT = @FLAGDEFAULT," & vbCrLf
                sSql = sSql & " FLG_PRINCIPAL = @FLGPRINC," & vbCrLf
                sSql = sSql & " FLG_ESTADO = @FLAGESTADO," & vbCrLf
                sSql = sSql & " COD_PIS = @CODPIS," & vbCrLf
                sSql = sSql & " COD_COFINS = @CODCOFINS," & vbCrLf
                sSql = sSql & " FLG_PIS = @FLGPIS," & vbCrLf
                sSql = sSql & " FLG_COFINS = @FLGCOFINS," & vbCrLf
                sSql = sSql & " IDE_CFOP = @IDECFOP," & vbCrLf
                sSql = sSql & " FLG_TIPO_OPERACAO = @FLAGTIPOOPERACAO, " & vbCrLf
                sSql = sSql & " DTA_ULT_ALTERACAO = GETDATE()," & vbCrLf
                sSql = sSql & " PER_DESONERADO = @PERDESONERADO, " & vbCrLf
                sSql = sSql & " FLG_DESONERADO = @FLGDESONERADO " & vbCrLf
                sSql = sSql & " WHERE " & vbCrLf
                sSql = sSql & " COD_CLASSIFICACAO = @CODCLASSIFICACAO AND " & vbCrLf
                sSql = sSql & " FLG_TIPO_OPERACAO = @FLAGTIPOOPERACAOANT AND " & vbCrLf
                sSql = sSql & " FLG_OPERACAO = @FLAGOPERACAOANT AND " & vbCrLf
                sSql = sSql & " FLG_CGCPF = @FLAGCGCPFANT AND " & vbCrLf
                sSql = sSql & " FLG_ESTADO = @FLAGESTADOANT AND " & vbCrLf
                sSql = sSql & " COD_LOJA = @CODLOJA " & vbCrLf
            Else
                ' A rule saved as principal gets its own flag back after the clear above. The rule
                ' row keeps its previous flag values here, so it is matched on the ANT parameters.
                sSql = sSql & " IF (@FLGPRINC = 'S') " & vbCrLf
                ' The IF above has no BEGIN/END, so it governs only this UPDATE; the IF NOT EXISTS
                ' appended next runs whether or not the rule is principal.
                sSql = sSql & " UPDATE TB_OPERACAO_FISCAL SET " & vbCrLf
                sSql = sSql & " FLG_PRINCIPAL = @FLGPRINC, " & vbCrLf
                sSql = sSql & " DTA_ULT_ALTERACAO = GETDATE() " & vbCrLf
                sSql = sSql & " WHERE " & vbCrLf
                sSql = sSql & " COD_CLASSIFICACAO = @CODCLASSIFICACAO AND " & vbCrLf
                sSql = sSql & " FLG_TIPO_OPERACAO = @FLAGTIPOOPERACAOANT AND " & vbCrLf
                sSql = sSql & " FLG_OPERACAO = @FLAGOPERACAOANT AND " & vbCrLf
                sSql = sSql & " FLG_CGCPF = @FLAGCGCPFANT AND " & vbCrLf
                sSql = sSql & " FLG_ESTADO = @FLAGESTADOANT AND " & vbCrLf
                sSql = sSql & " COD_LOJA = @CODLOJA " & vbCrLf
                ' The product-level upsert is keyed by the new flag values plus COD_PRODUTO. A new
                ' row also receives IDE_CFOP, PER_DESONERADO and FLG_DESONERADO, but an existing
                ' row only has its tributação percentage, tributação code and situação code
                ' rewritten.
                sSql = sSql & " IF NOT EXISTS(SELECT COD_PRODUTO FROM TB_DADOS_OPERACAO   
  							WHERE   
    						COD_CLASSIFICACAO = @CODCLASSIFICACAO AND   
    						FLG_TIPO_OPERACAO = @FLAGTIPOOPERACAO AND   
    						FLG_OPERACAO = @FLAGOPERACAO AND   
    						FLG_CGCPF = @FLAGCGCPF AND   
  							FLG_ESTADO = @FLAGESTADO AND   
    						COD_LOJA = @CODLOJA AND   
    						COD_PRODUTO = @CODPRODUTO)  
  BEGIN  
  		INSERT INTO TB_DADOS_OPERACAO(   
   			COD_CLASSIFICACAO,   
   			COD_TRIBUTACAO,   
   			COD_SITUACAO,   
   			FLG_TIPO_OPERACAO,   
   			FLG_OPERACAO,   
   			PER_TRIBUTACAO,   
   			FLG_CGCPF,   
  			FLG_ESTADO,  
   			COD_LOJA,   
   			COD_PRODUTO, 
          IDE_CFOP, 
          PER_DESONERADO, 
          FLG_DESONERADO)   
   			VALUES(   
   			@CODCLASSIFICACAO,   
   			@CODTRIBUTACAO,   
   			@CODSITUACAO,   
   			@FLAGTIPOOPERACAO,   
   			@FLAGOPERACAO,   
   			@PERTRIBUTACAO,   
   			@FLAGCGCPF,  
  			@FLAGESTADO,   
   			@CODLOJA,   
   			@CODPRODUTO, 
          @IDECFOP, 
          @PERDESONERADO, 
          @FLGDESONERADO)  
  END  
  ELSE  
  BEGIN  
  		UPDATE TB_DADOS_OPERACAO SET    
    			 PER_TRIBUTACAO =  @PERTRIBUTACAO,  
  			    COD_TRIBUTACAO = @CODTRIBUTACAO,   
    			 COD_SITUACAO = @CODSITUACAO  
  			    WHERE   
    			 COD_CLASSIFICACAO = @CODCLASSIFICACAO And   
    		 	 FLG_TIPO_OPERACAO = @FLAGTIPOOPERACAO And   
    			 FLG_OPERACAO = @FLAGOPERACAO And   
    			 FLG_CGCPF = @FLAGCGCPF And   
  			    FLG_ESTADO = @FLAGESTADO And   
    			 COD_LOJA = @CODLOJA And   
    			 COD_PRODUTO = @CODPRODUTO 
  END " & vbCrLf
            End If
            ' Closes the ELSE BEGIN of the existing-rule branch; both bProd paths append their
            ' statements inside it, so this END has to follow whichever path was taken.
            sSql = sSql & " END " & vbCrLf
            Return sSql
        Catch ex As Exception
            ' Any exception while building the text yields an empty string instead of propagating,
            ' so callers see failure only as an empty result.
            Return String.Empty
        End Try
    End Function

    Public Shared Function InserirOperacaoFisca(sVal As String) As String
        Try
            Dim sSql As String
            ' T-SQL rejects declaring the same variable twice in one batch, so the suffix is what
            ' lets several of these blocks be concatenated into one batch.
            sSql = "DECLARE @FLGPRINC" & sVal & " VARCHAR(1) " & vbCrLf
            sSql = sSql & " IF (@FLAGPRINCIPAL" & sVal & " = 'S') " & vbCrLf & " BEGIN " & vbCrLf & "		SELECT @FLGPRINC" & sVal & " = 'S'  " & vbCrLf
            sSql = sSql & "    UPDATE TB_OPERACAO_FISCAL SET " & vbCrLf
            sSql = sSql & "           FLG_PRINCIPAL = 'N', " & vbCrLf
            sSql = sSql & "           DTA_ULT_ALTERACAO = GETDATE() " & vbCrLf
            sSql = sSql & "           WHERE " & vbCrLf
            sSql = sSql & "           COD_LOJA = @CODLOJA AND " & vbCrLf
            sSql = sSql & "           COD_CLASSIFICACAO = @CODCLASSIFICACAO" & sVal & " " & vbCrLf
            sSql = sSql & " END " & vbCrLf
            sSql = sSql & " ELSE " & vbCrLf
            sSql = sSql & " BEGIN	 " & vbCrLf
            sSql = sSql & "	 SELECT @FLGPRINC" & sVal & " = 'N' " & vbCrLf
            sSql = sSql & " END " & vbCrLf
            ' The lookup compares classification, the previous operation-type, operation and CGCPF
            ' values, the FLG_ESTADO value from @FLAGESTADO with the suffix, and the store.
            sSql = sSql & " IF NOT EXISTS (SELECT COD_CLASSIFICACAO " & vbCrLf
            sSql = sSql & " FROM TB_OPERACAO_FISCAL " & vbCrLf
            sSql = sSql & " WHERE " & vbCrLf
            sSql = sSql & " COD_CLASSIFICACAO = @CODCLASSIFICACAO" & sVal & " AND " & vbCrLf
            sSql = sSql & " FLG_TIPO_OPERACAO = @FLAGTIPOOPERACAOANT" & sVal & " AND " & vbCrLf
            sSql = sSql & " FLG_OPERACAO = @FLAGOPERACAOANT" & sVal & " AND " & vbCrLf
            sSql = sSql & " FLG_CGCPF = @FLAGCGCPFANT" & sVal & " AND " & vbCrLf
            sSql = sSql & " FLG_ESTADO = @FLAGESTADO" & sVal & " AND " & vbCrLf
            sSql = sSql & " COD_LOJA = @CODLOJA ) " & vbCrLf
            sSql = sSql & " BEGIN " & vbCrLf
            sSql = sSql & " INSERT INTO TB_OPERACAO_FISCAL( " & vbCrLf
            sSql = sSql & " COD_CLASSIFICACAO," & vbCrLf
            sSql = sSql & " COD_TRIBUTACAO," & vbCrLf
            sSql = sSql & " PER_TRIBUTACAO," & vbCrLf
            sSql = sSql & " COD_SITUACAO," & vbCrLf
            sSql = sSql & " PER_SITUACAO," & vbCrLf
            sSql = sSql & " PER_REDUCAO," & vbCrLf
            sSql = sSql & " PER_REDUCAOST," & vbCrLf
            sSql = sSql & " FLG_TIPO_OPERACAO," & vbCrLf
            sSql = sSql & " FLG_OPERACAO," & vbCrLf
            sSql = sSql & " COD_ORIGEM," & vbCrLf
            sSql = sSql & " COD_MVA," & vbCrLf
            sSql = sSql & " FLG_CGCPF," & vbCrLf
            sSql = sSql & " VLR_IPI," & vbCrLf
            sSql = sSql & " DSC_OPERACAO," & vbCrLf
            sSql = sSql & " FLG_DEFAULT," & vbCrLf
            sSql = sSql & " FLG_PRINCIPAL," & vbCrLf
            sSql = sSql & " FLG_ESTADO," & vbCrLf
            sSql = sSql & " COD_PIS," & vbCrLf
            sSql = sSql & " COD_COFINS," & vbCrLf
            sSql = sSql & " FLG_PIS," & vbCrLf
            sSql = sSql & " FLG_COFINS," & vbCrLf
            sSql = sSql & " COD_LOJA," & vbCrLf
            sSql = sSql & " IDE_CFOP," & vbCrLf
            sSql = sSql & " DTA_ULT_ALTERACAO, " & vbCrLf
            ' The insert here ends at PER_DESONERADO; FLG_DESONERADO is not among its columns.
            sSql = sSql & " PER_DESONERADO " & vbCrLf
            sSql = sSql & ")" & vbCrLf
            sSql = sSql & " VALUES( " & vbCrLf
            sSql = sSql & " @CODCLASSIFICACAO" & sVal & "," & vbCrLf
            sSql = sSql & " @CODTRIBUTACAO" & sVal & "," & vbCrLf
            sSql = sSql & " @PERTRIBUTACAO" & sVal & "," & vbCrLf
            sSql = sSql & " @CODSITUACAO" & sVal & "," & vbCrLf
            sSql = sSql & " @PERSITUACAO" & sVal & "," & vbCrLf
            sSql = sSql & " @PERREDUCAO" & sVal & "," & vbCrLf
            sSql = sSql & " @PERREDUCAOST" & sVal & "," & vbCrLf
            sSql = sSql & " @FLAGTIPOOPERACAO" & sVal & "," & vbCrLf
            sSql = sSql & " @FLAGOPERACAO" & sVal & "," & vbCrLf
            sSql = sSql & " @CODORIGEM" & sVal & "," & vbCrLf
            sSql = sSql & " @IDEMVA" & sVal & "," & vbCrLf
            sSql = sSql & " @FLAGCGCPF" & sVal & "," & vbCrLf
            sSql = sSql & " @VLRIPI" & sVal & "," & vbCrLf
            sSql = sSql & " @DSCOPERACAO" & sVal & "," & vbCrLf
            sSql = sSql & " @FLAGDEFAULT" & sVal & "," & vbCrLf
            sSql = sSql & " @FLGPRINC" & sVal & "," & vbCrLf
            sSql = sSql & " @FLAGESTADO" & sVal & "," & vbCrLf
            sSql = sSql & " @CODPIS" & sVal & "," & vbCrLf
            sSql = sSql & " @CODCOFINS" & sVal & "," & vbCrLf
            sSql = sSql & " @FLGPIS" & sVal & "," & vbCrLf
            sSql = sSql & " @FLGCOFINS" & sVal & "," & vbCrLf
            ' The store parameter carries no suffix, so every block joined into one batch writes
            ' to the same store.
            sSql = sSql & " @CODLOJA," & vbCrLf
            sSql = sSql & " @IDECFOP" & sVal & "," & vbCrLf
            sSql = sSql & " GETDATE(), " & vbCrLf
            sSql = sSql & " @PERDESONERADO" & sVal & vbCrLf
            sSql = sSql & " )" & vbCrLf
            sSql = sSql & " END " & vbCrLf
            sSql = sSql & " ELSE " & vbCrLf
            sSql = sSql & " BEGIN " & vbCrLf
            ' For an existing rule, the product row is upserted first, keyed by the new flag
            ' values and the suffixed product code; when it already exists only the three tax
            ' columns change, and IDE_CFOP is written only when the row is created.
            sSql = sSql & " IF NOT EXISTS(SELECT COD_PRODUTO FROM TB_DADOS_OPERACAO   
  							WHERE   
    						COD_CLASSIFICACAO = @CODCLASSIFICACAO" & sVal & " AND   
    						FLG_TIPO_OPERACAO = @FLAGTIPOOPERACAO" & sVal & " AND   
    						FLG_OPERACAO = @FLAGOPERACAO" & sVal & " AND   
    						FLG_CGCPF = @FLAGCGCPF" & sVal & " AND   
  							FLG_ESTADO = @FLAGESTADO" & sVal & " AND   
    						COD_LOJA = @CODLOJA AND   
    						COD_PRODUTO = @CODPRODUTO" & sVal & ")  
  BEGIN  
  		INSERT INTO TB_DADOS_OPERACAO(   
   			COD_CLASSIFICACAO,   
   			COD_TRIBUTACAO,   
   			COD_SITUACAO,   
   			FLG_TIPO_OPERACAO,   
   			FLG_OPERACAO,   
   			PER_TRIBUTACAO,   
   			FLG_CGCPF,   
  			FLG_ESTADO,  
   			COD_LOJA,   
   			COD_PRODUTO, 
          IDE_CFOP)   
   			VALUES(   
   			@CODCLASSIFICACAO" & sVal & ",   
   			@CODTRIBUTACAO" & sVal & ",   
   			@CODSITUACAO" & sVal & ",   
   			@FLAGTIPOOPERACAO" & sVal & ",   
   			@FLAGOPERACAO" & sVal & ",   
   			@PERTRIBUTACAO" & sVal & ",   
   			@FLAGCGCPF" & sVal & ",  
  			@FLAGESTADO" & sVal & ",   
   			@CODLOJA,   
   			@CODPRODUTO" & sVal & ", 
          @IDECFOP" & sVal & ")  
  END  
  ELSE  
  BEGIN  
  		UPDATE TB_DADOS_OPERACAO SET    
    			 PER_TRIBUTACAO =  @PERTRIBUTACAO" & sVal & ",  
  			    COD_TRIBUTACAO = @CODTRIBUTACAO" & sVal & ",   
    			 COD_SITUACAO = @CODSITUACAO" & sVal & "  
  			    WHERE   
    			 COD_CLASSIFICACAO = @CODCLASSIFICACAO" & sVal & " AND   
    		 	 FLG_TIPO_OPERACAO = @FLAGTIPOOPERACAO" & sVal & " AND   
    			 FLG_OPERACAO = @FLAGOPERACAO" & sVal & " AND   
    			 FLG_CGCPF = @FLAGCGCPF" & sVal & " AND   
  			    FLG_ESTADO = @FLAGESTADO" & sVal & " AND   
    			 COD_LOJA = @CODLOJA AND   
    			 COD_PRODUTO = @CODPRODUTO" & sVal & " 
  END " & vbCrLf
            ' Rewrites the rule matched by its previous values; FLG_PRINCIPAL here takes the
            ' caller's @FLAGPRINCIPAL parameter with the suffix as-is, not the local variable, so
            ' 'S' restores the flag cleared at the top and any other value is stored unchanged.
            sSql = sSql & " UPDATE TB_OPERACAO_FISCAL SET " & vbCrLf
            sSql = sSql & " COD_TRIBUTACAO =  @CODTRIBUTACAO" & sVal & "," & vbCrLf
            sSql = sSql & " PER_TRIBUTACAO =  @PERTRIBUTACAO" & sVal & "," & vbCrLf
            sSql = sSql & " PER_REDUCAO =  @PERREDUCAO" & sVal & "," & vbCrLf
            sSql = sSql & " PER_REDUCAOST =  @PERREDUCAOST" & sVal & "," & vbCrLf
            sSql = sSql & " COD_SITUACAO = @CODSITUACAO" & sVal & "," & vbCrLf
            sSql = sSql & " PER_SITUACAO = @PERSITUACAO" & sVal & "," & vbCrLf
            sSql = sSql & " FLG_OPERACAO = @FLAGOPERACAO" & sVal & "," & vbCrLf
            sSql = sSql & " COD_ORIGEM = @CODORIGEM" & sVal & "," & vbCrLf
            sSql = sSql & " COD_MVA = @IDEMVA" & sVal & "," & vbCrLf
            sSql = sSql & " FLG_CGCPF = @FLAGCGCPF" & sVal & "," & vbCrLf
            sSql = sSql & " VLR_IPI = @VLRIPI" & sVal & "," & vbCrLf
            sSql = sSql & " DSC_OPERACAO = @DSCOPERACAO" & sVal & "," & vbCrLf
            sSql = sSql & " FLG_DEFAULT = @FLAGDEFAULT" & sVal & "," & vbCrLf
            sSql = sSql & " FLG_PRINCIPAL = @FLAGPRINCIPAL" & sVal & "," & vbCrLf
            sSql = sSql & " FLG_ESTADO = @FLAGESTADO" & sVal & "," & vbCrLf
            sSql = sSql & " COD_PIS = @CODPIS" & sVal & "," & vbCrLf
            sSql = sSql & " COD_COFINS = @CODCOFINS" & sVal & "," & vbCrLf
            sSql = sSql & " FLG_PIS = @FLGPIS" & sVal & "," & vbCrLf
            sSql = sSql & " FLG_COFINS = @FLGCOFINS" & sVal & "," & vbCrLf
            sSql = sSql & " IDE_CFOP = @IDECFOP" & sVal & "," & vbCrLf
            sSql = sSql & " FLG_TIPO_OPERACAO = @FLAGTIPOOPERACAO" & sVal & ", " & vbCrLf
            sSql = sSql & " DTA_ULT_ALTERACAO = GETDATE()," & vbCrLf
            sSql = sSql & " PER_DESONERADO = @PERDESONERADO" & sVal & vbCrLf
            sSql = sSql & " WHERE " & vbCrLf
            sSql = sSql & " COD_CLASSIFICACAO = @CODCLASSIFICACAO" & sVal & " AND " & vbCrLf
            sSql = sSql & " FLG_TIPO_OPERACAO = @FLAGTIPOOPERACAOANT" & sVal & " AND " & vbCrLf
            sSql = sSql & " FLG_OPERACAO = @FLAGOPERACAOANT" & sVal & " AND " & vbCrLf
            sSql = sSql & " FLG_CGCPF = @FLAGCGCPFANT" & sVal & " AND " & vbCrLf
            sSql = sSql & " FLG_ESTADO = @FLAGESTADO" & sVal & " AND " & vbCrLf
            sSql = sSql & " COD_LOJA = @CODLOJA " & vbCrLf
            sSql = sSql & " END " & vbCrLf
            Return sSql
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Inserts one configuration entry per store, section, key and terminal, with the value and the
    ''' flag type as bound parameters; DTA_ULT_ALTERACAO is stamped by GETDATE() on the server.
    ''' </summary>
    Public Shared Function InsertConfiguracao() As String
        Try
            Dim sSql As String
            sSql = "INSERT INTO TB_CONFIGURACAO( " & vbCrLf
            sSql = sSql & " COD_LOJA, " & vbCrLf
            sSql = sSql & " DSC_SECAO, " & vbCrLf
            sSql = sSql & " DSC_CHAVE, " & vbCrLf
            sSql = sSql & " FLG_TIPO, " & vbCrLf
            sSql = sSql & " COD_USUARIO_SISTEMA, " & vbCrLf
            sSql = sSql & " DSC_VALOR, " & vbCrLf
            sSql = sSql & " COD_TERMINAL, " & vbCrLf
            sSql = sSql & " DTA_ULT_ALTERACAO)" & vbCrLf
            sSql = sSql & " VALUES( " & vbCrLf
            sSql = sSql & " @CODLOJA, " & vbCrLf
            sSql = sSql & " @DSCSECAO, " & vbCrLf
            sSql = sSql & " @DSCCHAVE, " & vbCrLf
            sSql = sSql & " @FLGTIPO, " & vbCrLf
            sSql = sSql & " @CODUSUARIOSISTEMA, " & vbCrLf
            sSql = sSql & " @DSCVALOR, " & vbCrLf
            sSql = sSql & " @CODTERMINAL, " & vbCrLf
            sSql = sSql & " GETDATE()) " & vbCrLf
            Return sSql
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function


    ''' <summary>
    ''' Inserts one cheque-consultation setting for a store from four bound parameters, with the
    ''' change date stamped on the server.
    ''' </summary>
    Public Shared Function InsertConsultaCheque() As String
        Try
            Dim sSql As String
            sSql = "INSERT INTO TB_CONSULTA_CHEQUE " & vbCrLf
            sSql = sSql & "(COD_CONSULTA_CHEQUE, " & vbCrLf
            sSql = sSql & " DSC_CONSULTA_CHEQUE, " & vbCrLf
            sSql = sSql & " STATUS_CONSULTA_CHEQUE, " & vbCrLf
            sSql = sSql & " COD_LOJA, " & vbCrLf
            sSql = sSql & " DTA_ULT_ALTERACAO) " & vbCrLf
            sSql = sSql & "VALUES " & vbCrLf
            sSql = sSql & "(@CODCONSULTACHEQUE, " & vbCrLf
            sSql = sSql & " @DSCCONSULTACHEQUE, " & vbCrLf
            ' The trailing underscore continues the statement onto the next line, so the status
            ' and store placeholders are joined without a line break; the comma and spaces still
            ' keep the SQL valid.
            sSql = sSql & " @STATUSCONSULTACHEQUE, " & _
                " @CODLOJA, " & vbCrLf
            sSql = sSql & " GETDATE()) "
            Return sSql
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Has no As clause, so its declared return type is Object, though the value returned is the
    ''' parameterized INSERT string; DTA_INFO_ESTOQUE is taken from GETDATE() rather than bound.
    ''' </summary>
    Public Shared Function Inserir_Info_Estoque()
        Try
            Dim sSql As String
            sSql = " INSERT INTO TB_INFO_ESTOQUE ( " & vbCrLf
            sSql = sSql & " COD_PRODUTO," & vbCrLf
            sSql = sSql & " FLG_MOVIMENTACAO," & vbCrLf
            sSql = sSql & " QTA_INFO_ESTOQUE," & vbCrLf
            sSql = sSql & " FLG_INFO_ESTOQUE," & vbCrLf
            sSql = sSql & " FLG_STATUS," & vbCrLf
            sSql = sSql & " COD_LOJA," & vbCrLf
            sSql = sSql & " DTA_INFO_ESTOQUE," & vbCrLf
            sSql = sSql & " COD_USUARIO)" & vbCrLf
            sSql = sSql & " VALUES ( " & vbCrLf
            sSql = sSql & " @CODPRODUTO," & vbCrLf
            sSql = sSql & " @FLGMOVIMENTACAO," & vbCrLf
            sSql = sSql & " @QTAINFOESTOQUE," & vbCrLf
            sSql = sSql & " @FLGINFOESTOQUE," & vbCrLf
            sSql = sSql & " @FLGSTATUS," & vbCrLf
            sSql = sSql & " @CODLOJA," & vbCrLf
            sSql = sSql & " GETDATE()," & vbCrLf
            sSql = sSql & " @CODUSUARIO)" & vbCrLf
            Return sSql
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function


    ''' <summary>
    ''' Unlike the other builders, this one writes the values straight into the SQL text instead of
    ''' using parameters, so the result can run without binding anything. iCount shifts the
    ''' timestamp so that rows built in one loop get distinct, increasing times.
    ''' </summary>
    Public Shared Function Insert_Info_Estoque(ByVal sCodProd As String, sFlgInfo As String, sFlgMov As String, dQtaInfo As Decimal, ByVal sFlgStatus As String, ByVal sCodUsuario As String, ByVal sCodLoja As String, ByVal iCount As Integer) As String
        Try
            Dim sSql As String = " INSERT INTO TB_INFO_ESTOQUE( " & vbCrLf
            sSql = sSql & " COD_PRODUTO, " & vbCrLf
            sSql = sSql & " COD_LOJA, " & vbCrLf
            sSql = sSql & " FLG_INFO_ESTOQUE, " & vbCrLf
            sSql = sSql & " FLG_MOVIMENTACAO, " & vbCrLf
            sSql = sSql & " DTA_INFO_ESTOQUE, " & vbCrLf
            sSql = sSql & " QTA_INFO_ESTOQUE, " & vbCrLf
            sSql = sSql & " FLG_STATUS, " & vbCrLf
            sSql = sSql & " COD_USUARIO, " & vbCrLf
            sSql = sSql & " DTA_DOWN) " & vbCrLf
            sSql = sSql & " VALUES( " & vbCrLf
            ' Each text value is wrapped in single quotes with any inner quote doubled, so D'AGUA
            ' becomes 'D''AGUA' and the quote cannot end the literal early.
            sSql = sSql & "'" & Replace(sCodProd, "'", "''") & "', " & vbCrLf
            sSql = sSql & "'" & Replace(sCodLoja, "'", "''") & "', " & vbCrLf
            sSql = sSql & "'" & Replace(sFlgInfo, "'", "''") & "', " & vbCrLf
            sSql = sSql & "'" & Replace(sFlgMov, "'", "''") & "', " & vbCrLf
            ' The offset is added on the server: iCount 0, 1, 2 gives GETDATE(), GETDATE()+1s and
            ' GETDATE()+2s, so rows from the same batch still sort in build order.
            sSql = sSql & "DATEADD(SECOND," & iCount & ",GETDATE()), " & vbCrLf
            ' Decimal.ToString follows the current culture, which may use a comma as the decimal
            ' mark; replacing it with a dot gives SQL a numeric literal, so 1234,5 becomes 1234.5.
            ' The default format has no group separators for this replace to damage.
            sSql = sSql & "" & dQtaInfo.ToString.Replace(",", ".") & ", " & vbCrLf
            sSql = sSql & "'" & Replace(sFlgStatus, "'", "''") & "', " & vbCrLf
            sSql = sSql & "'" & Replace(sCodUsuario, "'", "''") & "', " & vbCrLf
            ' DTA_DOWN is written as NULL on every insert made by this builder.
            sSql = sSql & " NULL) "
            Return sSql
        Catch ex As Exception
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Inserts one order header in which every column, including DTA_EMISSAO and both delivery
    ''' dates, comes from a bound parameter; unlike the other builders, no date is taken from the
    ''' server clock.
    ''' </summary>
    Public Shared Function InsertPedido() As String
        Try
            Dim sSql As String
            sSql = " INSERT INTO TB_PEDIDO( " & vbCrLf
            sSql = sSql & " NRO_PEDIDO, " & vbCrLf
            sSql = sSql & " COD_RELACIONA, " & vbCrLf
            sSql = sSql & " COD_USER, " & vbCrLf
            sSql = sSql & " DTA_EMISSAO, " & vbCrLf
            sSql = sSql & " DSC_CABECARIO, " & vbCrLf
            sSql = sSql & " DTA_ENTREGA, " & vbCrLf
            sSql = sSql & " FLAG_TAB, " & vbCrLf
            sSql = sSql & " STATUS_PEDIDO, " & vbCrLf
            sSql = sSql & " PER_DESF, " & vbCrLf
            sSql = sSql & " PER_DES1, " & vbCrLf
            sSql = sSql & " PER_DES2, " & vbCrLf
            sSql = sSql & " PER_DES3, " & vbCrLf
            sSql = sSql & " VLR_FRETE, " & vbCrLf
            sSql = sSql & " VLR_RETIDO, " & vbCrLf
            sSql = sSql & " VLR_OUTROS, " & vbCrLf
            sSql = sSql & " VLR_SUBSTITUICAO, " & vbCrLf
            sSql = sSql & " VLR_BRUTO, " & vbCrLf
            sSql = sSql & " VLR_LIQUIDO, " & vbCrLf
            sSql = sSql & " VLR_IPI, " & vbCrLf
            sSql = sSql & " VLR_REPASSE, " & vbCrLf
            sSql = sSql & " VLR_DESF, " & vbCrLf
            sSql = sSql & " VLR_DES1, " & vbCrLf
            sSql = sSql & " VLR_DES2, " & vbCrLf
            sSql = sSql & " VLR_DES3, " & vbCrLf
            sSql = sSql & " FLAG_PEDIDO, " & vbCrLf
            sSql = sSql & " FLAG_RELACIONA, " & vbCrLf
            sSql = sSql & " COD_LOJA, " & vbCrLf
            sSql = sSql & " DTA_PRAZO_ENTREGA) " & vbCrLf
            sSql = sSql & " VALUES ( " & vbCrLf
            sSql = sSql & " @NROPEDIDO, " & vbCrLf
            sSql = sSql & " @CODRELACIONA, " & vbCrLf
            sSql = sSql & " @CODUSER, " & vbCrLf
            sSql = sSql & " @DTAEMISSAO, " & vbCrLf
            sSql = sSql & " @DSCCABECARIO, " & vbCrLf
            sSql = sSql & " @DTAENTREGA, " & vbCrLf
            sSql = sSql & " @FLAGTAB, " & vbCrLf
            sSql = sSql & " @STATUSPEDIDO, " & vbCrLf
            sSql = sSql & " @PERDESF, " & vbCrLf
            sSql = sSql & " @PERDES1, " & vbCrLf
            sSql = sSql & " @PERDES2, " & vbCrLf
            sSql = sSql & " @PERDES3, " & vbCrLf
            sSql = sSql & " @VLRFRETE, " & vbCrLf
            sSql = sSql & " @VLRRETIDO, " & vbCrLf
            sSql = sSql & " @VLROUTROS, " & vbCrLf
            sSql = sSql & " @VLRSUBSTITUICAO, " & vbCrLf
            sSql = sSql & " @VLRBRUTO, " & vbCrLf
            sSql = sSql & " @VLRLIQUIDO, " & vbCrLf
            sSql = sSql & " @VLRIPI, " & vbCrLf
            sSql = sSql & " @VLRREPASSE, " & vbCrLf
            sSql = sSql & " @VLRDESF, " & vbCrLf
            sSql = sSql & " @VLRDES1, " & vbCrLf
            sSql = sSql & " @VLRDES2, " & vbCrLf
            sSql = sSql & " @VLRDES3, " & vbCrLf
            sSql = sSql & " @FLAGPEDIDO, " & vbCrLf
            sSql = sSql & " @FLAGRELACIONA, " & vbCrLf
            sSql = sSql & " @CODLOJA, " & vbCrLf
            sSql = sSql & " @DTAPRAZOENTREGA) " & vbCrLf
            Return sSql
        Catch ex As Exception
            ' As in the other builders, a failure while building the text is reported only as an
            ' empty string.
            Return String.Empty
        End Try
    End Function

End Class
