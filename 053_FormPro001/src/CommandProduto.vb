' Builds Transact-SQL command text for product maintenance: fiscal operations, remote fiscal data,
' deletion logs, FCP rates, lots, alternative codes, inventories, tax reductions and product code
' changes. Every method is Shared and only returns a string, so the caller executes it and binds
' the @ parameters where the text uses them; the other methods embed their arguments directly as
' quoted literals. Methods that take sVal append it to their parameter and variable names, so
' several copies can share one batch with distinct names. Selecao builds the WHERE clause that the
' Altera_ methods append to their UPDATE statements. Many methods wrap IF NOT EXISTS ... ELSE
' blocks so that one call either inserts or updates.
Imports Almevik
''' <summary>
''' Holds no fields or state, so the methods can be called in any order; any order that matters
''' comes from how the caller combines the returned statements in one batch or transaction.
''' </summary>
Public Class CommandProduto

#Region "Operação Fiscal"
    ''' <summary>
    ''' Returns a DELETE for the TB_DADOS_OPERACAO row or rows that match classification, store and
    ''' product. All three values are placed inside single quotes, so each must already be the exact
    ''' text stored in the column.
    ''' </summary>
    Public Shared Function DeletaDadosOper(sCodClasFis As String, sCodLoja As String, sCodProd As String) As String

        Dim str As String = String.Empty

        str = " DELETE TB_DADOS_OPERACAO " & vbNewLine &
            " WHERE " & vbNewLine &
            " COD_CLASSIFICACAO = '" & sCodClasFis & "' AND " & vbNewLine &
            " COD_LOJA = '" & sCodLoja & "' AND " & vbNewLine &
            " COD_PRODUTO = '" & sCodProd & "'"

        Return str

    End Function

    ''' <summary>
    ''' Returns a COUNT(*) over TB_DADOS_OPERACAO for one classification, store, product and the
    ''' four operation flags. The caller must bind all seven parameters; a count of zero means no
    ''' product-specific operation data exists for that combination.
    ''' </summary>
    Public Shared Function OperacaoFiscal() As String

        Dim str As String

        str = " SELECT COUNT(*) " & vbNewLine &
              " FROM TB_DADOS_OPERACAO " & vbNewLine &
              " WHERE " & vbNewLine &
              " COD_CLASSIFICACAO = @CODCLASSIFICACAO AND " & vbNewLine &
              " COD_LOJA = @CODLOJA AND " & vbNewLine &
              " FLG_CGCPF = @FLAGCGCPF AND " & vbNewLine &
              " FLG_ESTADO = @FLAGESTADO AND " & vbNewLine &
              " FLG_TIPO_OPERACAO = @FLAGTIPOOPERACAO AND " & vbNewLine &
              " FLG_OPERACAO = @FLAGOPERACAO AND " & vbNewLine &
              " COD_PRODUTO = @CODPRODUTO " & vbNewLine

        Return str

    End Function

    Public Shared Function UpdateProdutoBasico(sVal As String) As String

        Try

            Dim str As String = String.Empty

            str = " UPDATE TB_PRODUTO_BASICO SET " & vbNewLine &
            "    COD_CLASSIFICACAO = @CODCLASSIFICACAO" & sVal & "," & vbNewLine &
            "    DTA_ULT_ALTERACAO = GETDATE() " & vbNewLine &
            " WHERE " & vbNewLine &
            "    COD_PRODUTO = @CODPRODUTO" & sVal & " " & vbNewLine

            Return str

        Catch ex As Exception

            Return String.Empty

        End Try

    End Function

    Public Shared Function UpdateProdutoEstoque(sVal As String) As String

        Try

            Dim str As String = String.Empty

            str = " UPDATE TB_PRODUTO_ESTOQUE SET " & vbNewLine &
            " DTA_ULT_ALTERACAO = GETDATE() " & vbNewLine &
            " WHERE " & vbNewLine &
            " COD_PRODUTO = @CODPRODUTO" & sVal & " AND " & vbNewLine &
            " COD_LOJA = @CODLOJA " & vbNewLine

            Return str

        Catch ex As Exception

            Return String.Empty

        End Try

    End Function

    ''' <summary>
    ''' Returns a batch that sets FLG_PRINCIPAL on one fiscal operation and, when that operation
    ''' becomes principal, first clears the flag on every other operation of the same classification
    ''' in the store. The row is located by its previous ("ANT") type, operation and CPF/CNPJ flags,
    ''' while the state flag is matched on its current value.
    ''' </summary>
    Public Shared Function UpdateOperacaoFiscal(sVal As String) As String

        ' The local variable gets the sVal suffix as well, because declaring the same T-SQL
        ' variable twice in one batch is an error; with sVal "1" and "2" the batch declares
        ' @FLGPRINC1 and @FLGPRINC2.
        Dim str As String = "DECLARE @FLGPRINC" & sVal & " VARCHAR(1) " & vbNewLine

        ' When @FLAGPRINCIPAL is 'S' this block resets every operation of the classification in
        ' the store to 'N' before the next statement sets the target row to 'S'. If the order were
        ' reversed, the reset would also clear the row just marked, and no row would stay
        ' principal.
        str += " IF (@FLAGPRINCIPAL" & sVal & " = 'S') " & vbNewLine &
        " BEGIN " & vbNewLine &
        "		SELECT @FLGPRINC" & sVal & " = 'S'  " & vbNewLine &
        "    UPDATE TB_OPERACAO_FISCAL SET " & vbNewLine &
        "           FLG_PRINCIPAL = 'N', " & vbNewLine &
        "           DTA_ULT_ALTERACAO = GETDATE() " & vbNewLine &
        "           WHERE " & vbNewLine &
        "           COD_LOJA = @CODLOJA AND " & vbNewLine &
        "           COD_CLASSIFICACAO = @CODCLASSIFICACAO" & sVal & " " & vbNewLine &
        " END " & vbNewLine &
        " ELSE " & vbNewLine &
        " BEGIN	 " & vbNewLine &
        "	 SELECT @FLGPRINC" & sVal & " = 'N' " & vbNewLine &
        " END " & vbNewLine

        ' Writes the flag chosen above into the one operation identified by its old type,
        ' operation and CPF/CNPJ values. With @FLAGPRINCIPAL = 'N' nothing else is touched and
        ' only this row is set to 'N'.
        str += " UPDATE TB_OPERACAO_FISCAL SET " & vbNewLine &
        " FLG_PRINCIPAL = @FLGPRINC" & sVal & vbNewLine &
        " WHERE " &
        " COD_CLASSIFICACAO = @CODCLASSIFICACAO" & sVal & " AND " &
        " FLG_TIPO_OPERACAO = @FLAGTIPOOPERACAOANT" & sVal & " AND " &
        " FLG_OPERACAO = @FLAGOPERACAOANT" & sVal & " AND " &
        " FLG_CGCPF = @FLAGCGCPFANT" & sVal & " AND " &
        " FLG_ESTADO = @FLAGESTADO" & sVal & " AND " &
        " COD_LOJA = @CODLOJA " & vbNewLine

        Return str

    End Function

    ''' <summary>
    ''' Returns a batch that copies a fiscal operation into TB_OPERACAO_FISCAL for the bound store.
    ''' It applies the same principal-flag rule as UpdateOperacaoFiscal and then inserts the row
    ''' only when no operation matches the old flags. None of the names take a suffix, so only one
    ''' copy of this text can go in a batch.
    ''' </summary>
    Public Shared Function ReplicaOper() As String

        Dim str As String = "DECLARE @FLGPRINC VARCHAR(1) " & vbNewLine

        str += " IF (@FLAGPRINCIPAL = 'S') " & vbNewLine &
        " BEGIN " & vbNewLine &
        "		SELECT @FLGPRINC = 'S'  " & vbNewLine &
        "    UPDATE TB_OPERACAO_FISCAL SET " & vbNewLine &
        "           FLG_PRINCIPAL = 'N', " & vbNewLine &
        "           DTA_ULT_ALTERACAO = GETDATE() " & vbNewLine &
        "           WHERE " & vbNewLine &
        "           COD_LOJA = @CODLOJA AND " & vbNewLine &
        "           COD_CLASSIFICACAO = @CODCLASSIFICACAO " & vbNewLine &
        " END " & vbNewLine &
        " ELSE " & vbNewLine &
        " BEGIN	 " & vbNewLine &
        "	 SELECT @FLGPRINC = 'N' " & vbNewLine &
        " END " & vbNewLine

        ' The existence test uses the "ANT" values of type, operation, state and CPF/CNPJ, but the
        ' INSERT below writes the current values. If a row with the old combination already
        ' exists, nothing is inserted, even when the new values differ.
        str += " IF NOT EXISTS (SELECT COD_CLASSIFICACAO FROM TB_OPERACAO_FISCAL WHERE " & vbNewLine &
               " COD_CLASSIFICACAO = @CODCLASSIFICACAO AND " & vbNewLine &
               " FLG_TIPO_OPERACAO = @FLAGTIPOOPERACAOANT AND " & vbNewLine &
               " FLG_OPERACAO = @FLAGOPERACAOANT AND " & vbNewLine &
               " FLG_ESTADO = @FLAGESTADOANT AND " & vbNewLine &
               " FLG_CGCPF = @FLAGCGCPFANT AND " & vbNewLine &
               " COD_LOJA = @CODLOJA ) " & vbNewLine &
               " BEGIN " & vbNewLine

        ' The column list and the VALUES list are matched by position. COD_MVA receives @IDEMVA
        ' and FLG_PRINCIPAL receives the local @FLGPRINC rather than a bound parameter, so the
        ' principal flag always follows the decision made at the top of the batch.
        str += " INSERT INTO TB_OPERACAO_FISCAL( " & vbNewLine &
               " COD_CLASSIFICACAO," & vbNewLine &
               " COD_TRIBUTACAO," & vbNewLine &
               " PER_TRIBUTACAO," & vbNewLine &
               " COD_SITUACAO," & vbNewLine &
               " PER_SITUACAO," & vbNewLine &
               " FLG_TIPO_OPERACAO," & vbNewLine &
               " FLG_OPERACAO," & vbNewLine &
               " COD_ORIGEM," & vbNewLine &
               " COD_MVA," & vbNewLine &
               " FLG_CGCPF," & vbNewLine &
               " VLR_IPI," & vbNewLine &
               " DSC_OPERACAO," & vbNewLine &
               " FLG_DEFAULT," & vbNewLine &
               " FLG_PRINCIPAL," & vbNewLine &
               " FLG_ESTADO," & vbNewLine &
               " COD_PIS," & vbNewLine &
               " COD_COFINS," & vbNewLine &
               " FLG_PIS," & vbNewLine &
               " FLG_COFINS," & vbNewLine &
               " COD_LOJA," & vbNewLine &
               " IDE_CFOP," & vbNewLine &
               " DTA_ULT_ALTERACAO"

        str += ")" & vbNewLine &
               " VALUES( " & vbNewLine &
               " @CODCLASSIFICACAO," & vbNewLine &
               " @CODTRIBUTACAO," & vbNewLine &
               " @PERTRIBUTACAO," & vbNewLine &
               " @CODSITUACAO," & vbNewLine &
               " @PERSITUACAO," & vbNewLine &
               " @FLAGTIPOOPERACAO," & vbNewLine &
               " @FLAGOPERACAO," & vbNewLine &
               " @CODORIGEM," & vbNewLine &
               " @IDEMVA," & vbNewLine &
               " @FLAGCGCPF," & vbNewLine &
               " @VLRIPI," & vbNewLine &
               " @DSCOPERACAO," & vbNewLine &
               " @FLAGDEFAULT," & vbNewLine &
               " @FLGPRINC," & vbNewLine &
               " @FLAGESTADO," & vbNewLine &
               " @CODPIS," & vbNewLine &
               " @CODCOFINS," & vbNewLine &
               " @FLGPIS," & vbNewLine &
               " @FLGCOFINS," & vbNewLine &
               " @CODLOJA," & vbNewLine &
               " @IDECFOP," & vbNewLine &
               " GETDATE()"

        str += " )" & vbNewLine

        str += " END " & vbNewLine

        Return str

    End Function

    ''' <summary>
    ''' Returns an UPDATE of the remote fiscal record for a product, keyed by store, product,
    ''' FLG_FISCAL and FLG_OPERACAO. It writes the classification description, CFOP, tax codes and
    ''' percentages, IPI, PIS, COFINS and the exempted percentage, and stamps the change date. An
    ''' exception yields an empty string.
    ''' </summary>
    Public Shared Function UpdateProdutoRemoto(sVal As String) As String

        Try

            Dim str As String

            ' Every parameter carries the sVal suffix except @CODLOJA. For sVal "3" the caller
            ' binds @FLGSTATUSREMOTO3, @CODPRODUTO3 and so on, plus a single @CODLOJA that all
            ' copies in the batch share.
            str = "  UPDATE TB_PRODUTO_FISCAL_REMOTO SET " & vbNewLine &
                  "     FLG_STATUS_REMOTO=@FLGSTATUSREMOTO" & sVal & " ," & vbNewLine &
                  "     DSC_CLASSIFICACAO=@DSCCLASSIFICACAO" & sVal & " ," & vbNewLine &
                  "     COD_CFOP=@CODCFOP" & sVal & " ," & vbNewLine &
                  "     COD_TRIBUTACAO=@CODTRIBUTACAO" & sVal & " ," & vbNewLine &
                  "     COD_SITUACAO=@CODSITUACAO" & sVal & " ," & vbNewLine &
                  "     COD_ORIGEM=@CODORIGEM" & sVal & " ," & vbNewLine &
                  "     PER_TRIBUTACAO=@PERTRIBUTACAO" & sVal & " ," & vbNewLine &
                  "     PER_SITUACAO=@PERSITUACAO" & sVal & " ," & vbNewLine &
                  "     PER_REDUCAO=@PERREDUCAO" & sVal & " ," & vbNewLine &
                  "     PER_REDUCAOST=@PERREDUCAOST" & sVal & " ," & vbNewLine &
                  "     PER_MVA=@PERMVA" & sVal & " ," & vbNewLine &
                  "     VLR_PER_IPI=@VLRIPI" & sVal & " ," & vbNewLine &
                  "     COD_PIS=@CODPIS" & sVal & " ," & vbNewLine &
                  "     PER_PIS=@PERPIS" & sVal & " ," & vbNewLine &
                  "     COD_COFINS=@CODCOFINS" & sVal & " ," & vbNewLine &
                  "     PER_COFINS=@PERCOFINS" & sVal & " ," & vbNewLine &
                  "     DTA_ULT_ALTERACAO = GETDATE()," & vbNewLine &
                  "     PER_DESONERADO = @PERDESONERADO" & sVal & vbNewLine &
                  "  WHERE " & vbNewLine &
                  "     COD_LOJA=@CODLOJA AND " & vbNewLine &
                  "     COD_PRODUTO=@CODPRODUTO" & sVal & "  AND" & vbNewLine &
                  "     FLG_FISCAL=@FLGFISCAL" & sVal & "  AND " & vbNewLine &
                  "     FLG_OPERACAO=@FLGOPERACAO" & sVal & " " & vbNewLine

            Return str

        Catch ex As Exception

            Return String.Empty

        End Try

    End Function

    ''' <summary>
    ''' Returns a SELECT of the remote fiscal rows whose FLG_STATUS_REMOTO is 'S' for one store and
    ''' product. The classification code is found by matching descriptions and the CFOP identifier
    ''' by matching CFOP codes. Both joins are LEFT OUTER, so a description or CFOP with no match
    ''' still returns the row, with COD_CLASSIFICACAO or IDE_CFOP as NULL.
    ''' </summary>
    Public Shared Function BaseFiscal(sCodLoja As String, sCodProd As String) As String

        Dim str As String = " SELECT " & vbNewLine &
        " PFR.COD_PRODUTO, " & vbNewLine &
        " PFR.COD_TRIBUTACAO, " & vbNewLine &
        " PFR.COD_SITUACAO, " & vbNewLine &
        " PFR.PER_TRIBUTACAO, " & vbNewLine &
        " PFR.FLG_OPERACAO, " & vbNewLine &
        " PFR.DSC_CLASSIFICACAO, " & vbNewLine &
        " PFR.COD_CFOP, " & vbNewLine &
        " PFR.COD_ORIGEM, " & vbNewLine &
        " PFR.COD_PIS, " & vbNewLine &
        " PFR.PER_PIS, " & vbNewLine &
        " PFR.COD_COFINS, " & vbNewLine &
        " PFR.PER_COFINS, " & vbNewLine &
        " PFR.DTA_ULT_ALTERACAO, " & vbNewLine &
        " C.COD_CLASSIFICACAO, " & vbNewLine &
        " CF.IDE_CFOP " & vbNewLine &
        " FROM TB_PRODUTO_FISCAL_REMOTO PFR " & vbNewLine &
        " LEFT OUTER JOIN TB_CLASSIFICACAO C ON " & vbNewLine &
        " C.DSC_CLASSIFICACAO = PFR.DSC_CLASSIFICACAO " & vbNewLine &
        " LEFT OUTER JOIN TB_CFOP CF ON " & vbNewLine &
        " CF.COD_CFOP = PFR.COD_CFOP " & vbNewLine &
        " WHERE " & vbNewLine &
        " PFR.COD_LOJA = '" & sCodLoja & "' AND " & vbNewLine &
        " PFR.COD_PRODUTO = '" & sCodProd & "' AND " & vbNewLine &
        " PFR.FLG_STATUS_REMOTO = 'S' " & vbNewLine

        Return str

    End Function
#End Region

#Region "Inserts"
    ''' <summary>
    ''' Returns an INSERT into TB_DELETADO that records the removal of an alternative code. It uses
    ''' flag 'E' and the fixed description 'CODIGO ALTERNATIVO', with the product code as
    ''' COD_DELETADO, the alternative code as COD_AUXILIAR and the manufacturer as COD_AUXILIAR_1.
    ''' It inserts unconditionally, so calling it twice stores two rows.
    ''' </summary>
    Public Shared Function Insert_Deletado(sCodLoja As String, sCodProd As String, sCodAlt As String, sCodFab As String,
                                           iSeqFis As Integer) As String

        ' iSeqFis is concatenated without quotes as a numeric literal. DTA_DELETADO is written as
        ' text built from CONVERT styles 112 and 108: an eight-digit year-month-day, a space, then
        ' hh:mi:ss.
        Dim str As String = " INSERT INTO TB_DELETADO(" & vbNewLine &
        " COD_DELETADO," & vbNewLine &
        " FLG_DELETADO," & vbNewLine &
        " IDE_SEQFIS," & vbNewLine &
        " COD_LOJA," & vbNewLine &
        " DSC_DELETADO," & vbNewLine &
        " COD_AUXILIAR," & vbNewLine &
        " COD_AUXILIAR_1," & vbNewLine &
        " DTA_DELETADO)" & vbNewLine &
        " VALUES(" & vbNewLine &
        " '" & sCodProd & "'," & vbNewLine &
        " 'E'," & vbNewLine &
        iSeqFis & " ," & vbNewLine &
        " '" & sCodLoja & "'," & vbNewLine &
        " 'CODIGO ALTERNATIVO'," & vbNewLine &
        " '" & sCodAlt & "'," & vbNewLine &
        " '" & sCodFab & "'," & vbNewLine &
        " CONVERT(VARCHAR,GETDATE(),112) + ' ' + CONVERT(VARCHAR,GETDATE(),108))" & vbNewLine

        Return str

    End Function

    ''' <summary>
    ''' Returns a batch that inserts a TB_DELETADO record unless one with the same flag, deleted
    ''' code, auxiliary code and store already exists with DTA_DOWN still NULL. Once such a record
    ''' has a DTA_DOWN value, a new call inserts a fresh record.
    ''' </summary>
    Public Shared Function Deletado(sCodDeletado As String, sFlgDeletado As String, sCodAuxiliar As String, sCodLoja As String,
                                    iIdeSeqfis As Integer, sDscDeletado As String) As String

        Dim str As String = " IF NOT EXISTS ( SELECT COD_DELETADO FROM TB_DELETADO " &
        " WHERE " &
        " FLG_DELETADO = '" & sFlgDeletado & "' AND "

        ' An empty auxiliary code is matched with IS NULL and stored as NULL, because "= ''" would
        ' never match a NULL column. For example, "" produces "COD_AUXILIAR IS NULL" and a NULL
        ' insert, while "X1" produces "= 'X1'" and the literal 'X1'. The parameter is reused to
        ' hold the ready-made SQL fragment for the VALUES list.
        If sCodAuxiliar = String.Empty Then

            str &= " COD_AUXILIAR IS NULL AND "
            sCodAuxiliar = " NULL "

        Else

            str &= " COD_AUXILIAR = '" & sCodAuxiliar & "' AND "
            sCodAuxiliar = "'" & sCodAuxiliar & "'"

        End If

        ' The DTA_DOWN IS NULL condition limits the duplicate check to records still pending, so a
        ' code deleted again after an earlier record was processed is logged again.
        str &= " DTA_DOWN IS NULL AND " &
        " COD_DELETADO = '" & sCodDeletado & "' AND " &
        " COD_LOJA = '" & sCodLoja & "' ) " & vbNewLine &
        " BEGIN " & vbNewLine

        str &= "          INSERT INTO TB_DELETADO( " & vbNewLine &
        "                      COD_DELETADO, " & vbNewLine &
        "                      FLG_DELETADO, " & vbNewLine &
        "                      IDE_SEQFIS, " & vbNewLine &
        "                      COD_LOJA, " & vbNewLine &
        "                      COD_AUXILIAR, " & vbNewLine &
        "                      DSC_DELETADO, " & vbNewLine &
        "                      DTA_DELETADO) " & vbNewLine &
        "                         VALUES( " & vbNewLine &
        "                      '" & sCodDeletado & "', " & vbNewLine &
        "                      '" & sFlgDeletado & "', " & vbNewLine &
        "                      " & iIdeSeqfis & ", " & vbNewLine &
        "                      '" & sCodLoja & "', " & vbNewLine &
        "                      " & sCodAuxiliar & " , " & vbNewLine &
        "                      '" & sDscDeletado & "', " & vbNewLine &
        "                      GETDATE()) " & vbNewLine

        str &= " END " & vbNewLine

        Return str

    End Function

    ''' <summary>
    ''' Returns a batch that sets the FCP percentage for one product and UF: it inserts when the
    ''' pair is absent and otherwise updates PER_FCP and the change date. The function declares no
    ''' return type and builds the text in an Object variable, so the caller receives the string as
    ''' Object.
    ''' </summary>
    Public Shared Function Insert_FDP(sCodProd As String, sUF As String, dPerFcp As Decimal)

        Dim str As Object = " IF NOT EXISTS(SELECT UF FROM TB_FCP_UF WHERE COD_PRODUTO = '" & sCodProd & "' AND UF = '" & sUF & "')" & vbNewLine &
        " BEGIN " & vbNewLine

        ' The decimal is turned into a SQL numeric literal by replacing the culture's comma with a
        ' dot. Under a comma-decimal culture 18,5 becomes "18,5" and then 18.5; under a dot
        ' culture the Replace changes nothing. Decimal.ToString adds no thousands separators, so
        ' only the decimal mark needs changing.
        str &= " INSERT INTO TB_FCP_UF(" & vbNewLine &
        " COD_PRODUTO," & vbNewLine &
        " UF, " & vbNewLine &
        " PER_FCP, " & vbNewLine &
        " DTA_ULT_ALTERACAO) " & vbNewLine &
        " VALUES (" & vbNewLine &
        "'" & sCodProd & "', " & vbNewLine &
        "'" & sUF & "', " & vbNewLine &
        "" & dPerFcp.ToString.Replace(",", ".") & ", " & vbNewLine &
        " GETDATE())" & vbNewLine

        str &= " END " & vbNewLine &
        " ELSE " & vbNewLine &
        " BEGIN " & vbNewLine

        ' The ELSE branch updates only the percentage and the timestamp of the existing pair,
        ' leaving the product code and UF untouched.
        str &= " UPDATE TB_FCP_UF SET " & vbNewLine &
        " DTA_ULT_ALTERACAO = GETDATE(), " & vbNewLine &
         " PER_FCP = " & dPerFcp.ToString.Replace(",", ".") & "" & vbNewLine &
        " WHERE " & vbNewLine &
        " COD_PRODUTO = '" & sCodProd & "' AND " & vbNewLine &
        " UF = '" & sUF & "' " & vbNewLine

        str &= " END " & vbNewLine

        Return str

    End Function

    ''' <summary>
    ''' Returns a batch that creates a product coming from a remote source together with the lookup
    ''' rows it refers to: attribute 1, attribute 2, product line, unit and manufacturer. Each
    ''' lookup is inserted only when its code is missing, and existing descriptions are never
    ''' overwritten.
    ''' </summary>
    Public Shared Function Insert_Remoto(sCodAtr1 As String, sDscAtr1 As String, sCodAtr2 As String, sDscAtr2 As String,
                             sCodLin As String, sDscLin As String, sCodFab As String, sDscFab As String,
                             sCodUn As String, sDscUn As String, sCodProd As String, sDscProd As String) As String

        ' The lookup blocks come before the product insert so that the codes written into
        ' TB_PRODUTO_BASICO already exist in their tables when that insert runs.
        Dim str As String = " IF NOT EXISTS (SELECT COD_ATRIBUTO_1 FROM TB_ATRIBUTO_1 WHERE COD_ATRIBUTO_1 = '" & sCodAtr1 & "') " & vbNewLine &
        " BEGIN " & vbNewLine &
        " 		INSERT INTO TB_ATRIBUTO_1( " & vbNewLine &
        " 					COD_ATRIBUTO_1, " & vbNewLine &
        " 					DSC_ATRIBUTO_1, " & vbNewLine &
        " 					DTA_ULT_ALTERACAO) " & vbNewLine &
        " 					VALUES( " & vbNewLine &
        " 					'" & sCodAtr1 & "', " & vbNewLine &
        " 					'" & sDscAtr1 & "', " & vbNewLine &
        " 					GETDATE()) " & vbNewLine &
        " END " & vbNewLine

        str &= " IF NOT EXISTS (SELECT COD_ATRIBUTO_2 FROM TB_ATRIBUTO_2 WHERE COD_ATRIBUTO_2 = '" & sCodAtr2 & "') " & vbNewLine &
        " BEGIN " & vbNewLine &
        " 		INSERT INTO TB_ATRIBUTO_2( " & vbNewLine &
        " 					COD_ATRIBUTO_2, " & vbNewLine &
        " 					DSC_ATRIBUTO_2, " & vbNewLine &
        " 					DTA_ULT_ALTERACAO) " & vbNewLine &
        " 					VALUES( " & vbNewLine &
        " 					'" & sCodAtr2 & "', " & vbNewLine &
        " 					'" & sDscAtr2 & "', " & vbNewLine &
        " 					GETDATE()) " & vbNewLine &
        " END " & vbNewLine

        str &= " IF NOT EXISTS (SELECT COD_LINHA_PRODUTO FROM TB_LINHA_PRODUTO WHERE COD_LINHA_PRODUTO = '" & sCodLin & "') " & vbNewLine &
        " BEGIN " & vbNewLine &
        " 		INSERT INTO TB_LINHA_PRODUTO( " & vbNewLine &
        " 					COD_LINHA_PRODUTO, " & vbNewLine &
        " 					DSC_LINHA_PRODUTO, " & vbNewLine &
        " 					DTA_ULT_ALTERACAO) " & vbNewLine &
        " 					VALUES( " & vbNewLine &
        " 					'" & sCodLin & "', " & vbNewLine &
        " 					'" & sDscLin & "', " & vbNewLine &
        " 					GETDATE()) " & vbNewLine &
        " END " & vbNewLine

        str &= " IF NOT EXISTS (SELECT COD_UNIDADE FROM TB_UNIDADE WHERE COD_UNIDADE = '" & sCodUn & "') " & vbNewLine &
        " BEGIN " & vbNewLine &
        " 		INSERT INTO TB_UNIDADE( " & vbNewLine &
        " 					COD_UNIDADE, " & vbNewLine &
        " 					DSC_UNIDADE, " & vbNewLine &
        " 					DTA_ULT_ALTERACAO) " & vbNewLine &
        " 					VALUES( " & vbNewLine &
        " 					'" & sCodUn & "', " & vbNewLine &
        " 					'" & sDscUn & "', " & vbNewLine &
        " 					GETDATE()) " & vbNewLine &
        " END " & vbNewLine

        ' The manufacturer check selects DSC_FANTASIA but filters by COD_FABRICANTE, so only the
        ' code decides whether the insert is skipped.
        str &= " IF NOT EXISTS(SELECT DSC_FANTASIA FROM TB_FABRICANTE WHERE COD_FABRICANTE = '" & sCodFab & "') " & vbNewLine &
        " BEGIN " & vbNewLine &
        " 		INSERT INTO TB_FABRICANTE( " & vbNewLine &
        " 					COD_FABRICANTE, " & vbNewLine &
        " 					DSC_FANTASIA, " & vbNewLine &
        " 					DTA_ULT_ALTERACAO) " & vbNewLine &
        " 					VALUES( " & vbNewLine &
        " 					'" & sCodFab & "', " & vbNewLine &
        " 					'" & sDscFab & "', " & vbNewLine &
        " 					GETDATE()) " & vbNewLine &
        " END " & vbNewLine

        ' The product and its stock rows are created only when the product code is new. The INSERT
        ' ... SELECT FROM TB_EMPRESAS adds one TB_PRODUTO_ESTOQUE row per store, with sale value
        ' 1.01, purchase value, margin and converter 1, and stock 0. An existing product gets no
        ' new stock rows, even for stores added later.
        str &= " IF NOT EXISTS(SELECT COD_PRODUTO FROM TB_PRODUTO_BASICO WHERE COD_PRODUTO = '" & sCodProd & "') " & vbNewLine &
        " BEGIN " & vbNewLine &
        " 		INSERT INTO TB_PRODUTO_BASICO( " & vbNewLine &
        " 					COD_PRODUTO, " & vbNewLine &
        " 					DSC_PRODUTO, " & vbNewLine &
        " 					COD_ATRIBUTO_1, " & vbNewLine &
        " 					COD_ATRIBUTO_2, " & vbNewLine &
        " 					COD_LINHA_PRODUTO, " & vbNewLine &
        " 					COD_FABRICANTE, " & vbNewLine &
        " 					COD_UNIDADE, " & vbNewLine &
        " 					DTA_ULT_ALTERACAO) " & vbNewLine &
        " 					VALUES( " & vbNewLine &
        " 					'" & sCodProd & "', " & vbNewLine &
        " 					'" & sDscProd & "', " & vbNewLine &
        " 					'" & sCodAtr1 & "', " & vbNewLine &
        " 					'" & sCodAtr2 & "', " & vbNewLine &
        " 					'" & sCodLin & "', " & vbNewLine &
        " 					'" & sCodFab & "', " & vbNewLine &
        " 					'" & sCodUn & "', " & vbNewLine &
        " 					GETDATE()) " & vbNewLine &
        "  " & vbNewLine &
        " 		INSERT INTO TB_PRODUTO_ESTOQUE( " & vbNewLine &
        " 					COD_PRODUTO, " & vbNewLine &
        " 					COD_LOJA, " & vbNewLine &
        " 					VALOR_VENDA, " & vbNewLine &
        " 					VALOR_COMPRA, " & vbNewLine &
        " 					PER_MARGEM, " & vbNewLine &
        " 					PER_CONVERSOR, " & vbNewLine &
        " 					QTA_ESTOQUE, " & vbNewLine &
        " 					DTA_ULT_ALTERACAO) " & vbNewLine &
        " 					((SELECT " & vbNewLine &
        " 					  '" & sCodProd & "', " & vbNewLine &
        " 					  COD_LOJA, " & vbNewLine &
        " 					  1.01, " & vbNewLine &
        " 					  1, " & vbNewLine &
        " 					  1, " & vbNewLine &
        " 					  1, " & vbNewLine &
        " 					  0, " & vbNewLine &
        " 					  GETDATE() " & vbNewLine &
        " 					  FROM TB_EMPRESAS)) " & vbNewLine &
        " END " & vbNewLine


        Return str

    End Function

    ''' <summary>
    ''' Returns a batch that inserts or updates a lot. The key is lot number, product, store,
    ''' movement number and movement date. Dates are passed as strings and embedded inside quotes,
    ''' so they must already be in a format the server converts.
    ''' </summary>
    Public Shared Function InserirLote(sNroLote As String, sCodProd As String, sCodLoja As String, sNroMov As String, sDtaMov As String, sStatus As String, dQtaLote As Decimal, sDtVenc As String, sDtFab As String, dQtaEnt As Decimal) As String

        ' The quantity is written inside quotes, for example '12.5', and the server converts it to
        ' the column type. QTA_ENTRADA is unquoted in the INSERT but quoted in the UPDATE; both
        ' hold the same dot-decimal text.
        Dim str As String = "  IF NOT EXISTS (SELECT NRO_LOTE FROM TB_LOTE  " & vbNewLine &
        " 					  WHERE  " & vbNewLine &
        " 					  NRO_LOTE = '" & sNroLote & "' AND  " & vbNewLine &
        " 					  COD_PRODUTO = '" & sCodProd & "' AND  " & vbNewLine &
        " 					  COD_LOJA = '" & sCodLoja & "' AND  " & vbNewLine &
        " 					  NRO_MOVIMENTACAO = '" & sNroMov & "' AND  " & vbNewLine &
        " 					  DTA_MOVIMENTACAO = '" & sDtaMov & "') " & vbNewLine &
        "  BEGIN " & vbNewLine &
        "         INSERT INTO TB_LOTE( " & vbNewLine &
        " 			NRO_LOTE, " & vbNewLine &
        " 			COD_PRODUTO, " & vbNewLine &
        " 			COD_LOJA, " & vbNewLine &
        " 			NRO_MOVIMENTACAO, " & vbNewLine &
        " 			DTA_MOVIMENTACAO, " & vbNewLine &
        " 			STATUS_LOTE, " & vbNewLine &
        " 			QTA_LOTE,  " & vbNewLine &
        " 			DTA_VENCIMENTO, " & vbNewLine &
        " 			DTA_FABRICACAO, " & vbNewLine &
        " 			DTA_ULT_ALTERACAO, " & vbNewLine &
        " 			QTA_ENTRADA) " & vbNewLine &
        " 			VALUES( " & vbNewLine &
        " 			'" & sNroLote & "', " & vbNewLine &
        " 			'" & sCodProd & "', " & vbNewLine &
        " 			'" & sCodLoja & "', " & vbNewLine &
        " 			'" & sNroMov & "', " & vbNewLine &
        " 			'" & sDtaMov & "', " & vbNewLine &
        " 			'" & sStatus & "', " & vbNewLine &
        " 			'" & dQtaLote.ToString.Replace(",", ".") & "',  " & vbNewLine &
        " 			'" & sDtVenc & "', " & vbNewLine &
        " 			'" & sDtFab & "', " & vbNewLine &
        " 			GETDATE(), " & vbNewLine &
        " 			" & dQtaEnt.ToString.Replace(",", ".") & ") " & vbNewLine &
        "  END " & vbNewLine &
        "  ELSE " & vbNewLine &
        "  BEGIN " & vbNewLine &
        " 		UPDATE TB_LOTE SET  " & vbNewLine &
        " 		STATUS_LOTE= '" & sStatus & "', " & vbNewLine &
        " 		QTA_LOTE = '" & dQtaLote.ToString.Replace(",", ".") & "', " & vbNewLine &
        " 		DTA_VENCIMENTO = '" & sDtVenc & "', " & vbNewLine &
        " 		DTA_FABRICACAO = '" & sDtFab & "', " & vbNewLine &
        " 		DTA_ULT_ALTERACAO = GETDATE(), " & vbNewLine &
        " 		QTA_ENTRADA = '" & dQtaEnt.ToString.Replace(",", ".") & "' " & vbNewLine &
        " 		WHERE  " & vbNewLine &
        " 		NRO_LOTE = '" & sNroLote & "' AND  " & vbNewLine &
        " 		COD_PRODUTO = '" & sCodProd & "' AND  " & vbNewLine &
        " 		COD_LOJA = '" & sCodLoja & "' AND  " & vbNewLine &
        " 		NRO_MOVIMENTACAO = '" & sNroMov & "' AND  " & vbNewLine &
        " 		DTA_MOVIMENTACAO = '" & sDtaMov & "' " & vbNewLine &
        "  END " & vbNewLine

        Return str

    End Function

    ''' <summary>
    ''' Returns a batch that saves an alternative code. The row is found by its previous code and
    ''' manufacturer (sCodAltAnt, sCodFabAnt). When no row matches, a new row is inserted with the
    ''' new values; otherwise the matched row is rewritten with them. An exception yields an empty
    ''' string.
    ''' </summary>
    Public Shared Function Codigo_Alternativo(sCodProd As String, sCodAlt As String, sDscAlt As String,
                                              sCodFab As String, sCodAltAnt As String, sCodFabAnt As String,
                                              sCodLoja As String) As String

        Try

            ' Passing the old code and manufacturer equal to the new ones turns the call into an
            ' insert-if-absent or a plain description update. Passing different ones renames the
            ' matched row in place.
            Dim str As String = " IF NOT EXISTS(SELECT COD_ALTERNATIVO FROM TB_CODIGO_ALTERNATIVO " &
            " WHERE " &
            " COD_PRODUTO = '" & sCodProd & "' AND " &
            " COD_ALTERNATIVO = '" & sCodAltAnt & "' AND " &
            " COD_FABRICANTE = '" & sCodFabAnt & "' AND " &
            " COD_LOJA = '" & sCodLoja & "' ) " & vbNewLine &
            " BEGIN " & vbNewLine

            str &= " INSERT INTO TB_CODIGO_ALTERNATIVO( " &
            " COD_PRODUTO, " &
            " COD_ALTERNATIVO, " &
            " DSC_ALTERNATIVO, " &
            " COD_FABRICANTE, " &
            " COD_LOJA, " &
            " DTA_ULT_ALTERACAO) " &
            " VALUES ( '" & sCodProd & " ', '" &
            sCodAlt & "', '" &
            sDscAlt & "', '" &
            sCodFab & "', '" &
            sCodLoja & "', " & "GETDATE())" & vbNewLine

            str &= " END " & vbNewLine

            str &= " ELSE " & vbNewLine

            str &= " BEGIN " & vbNewLine

            ' The UPDATE also sets COD_PRODUTO to the value it filters on, so the product never
            ' changes here; only the alternative code, description and manufacturer move to the
            ' new values.
            str &= " UPDATE TB_CODIGO_ALTERNATIVO SET " &
            " COD_PRODUTO = '" & sCodProd & "', " &
            " COD_ALTERNATIVO = '" & sCodAlt & "', " &
            " DSC_ALTERNATIVO = '" & sDscAlt & "', " &
            " COD_FABRICANTE = '" & sCodFab & "', " &
            " DTA_ULT_ALTERACAO = getdate() " &
            " WHERE " &
            " COD_PRODUTO = '" & sCodProd & "' AND " &
            " COD_ALTERNATIVO = '" & sCodAltAnt & "' AND " &
            " COD_FABRICANTE = '" & sCodFabAnt & "' AND " &
            " COD_LOJA = '" & sCodLoja & "' " & vbNewLine

            str &= " END " & vbNewLine

            Return str

        Catch ex As Exception

            Return String.Empty

        End Try

    End Function

    ''' <summary>
    ''' Returns three INSERTs that record a forced inventory for one product in one store: an
    ''' inventory header, an inventory line and a movement item with flag 'I'. The inventory number
    ''' normally comes from NroInventario. An exception yields an empty string.
    ''' </summary>
    Public Shared Function InvForcado(sUsuario As String, sNroInv As String, sDtaInv As String, sCodLoja As String, sCodProd As String) As String

        Dim str As String

        Try

            ' The header stores status 'F', type 'F', zero stock and informed values, the caller's
            ' user code and the inventory date string.
            str = " INSERT INTO TB_INVENTARIO( " & vbNewLine &
            "  NRO_INVENTARIO, " & vbNewLine &
            "  STATUS_INVENTARIO, " & vbNewLine &
            "  TIP_INVENTARIO, " & vbNewLine &
            "  DTA_MOVIMENTACAO, " & vbNewLine &
            "  COD_USUARIO, " & vbNewLine &
            "  VLR_ESTOQUE, " & vbNewLine &
            "  VLR_INFORMADO, " & vbNewLine &
            "  COD_LOJA, " & vbNewLine &
            "  DTA_ULT_ALTERACAO) " & vbNewLine &
            "  VALUES ( " & vbNewLine &
            "  '" & sNroInv & "' , " & vbNewLine &
            "  'F', " & vbNewLine &
            "  'F', " & vbNewLine &
            "  '" & sDtaInv & "', " & vbNewLine &
            "  '" & sUsuario & "', " & vbNewLine &
            "  0, " & vbNewLine &
            "  0, " & vbNewLine &
            "  '" & sCodLoja & "', " & vbNewLine &
            "  GETDATE()) " & vbNewLine

            ' The line copies current and minimum stock from TB_PRODUTO_ESTOQUE, with informed
            ' quantity and sequence 0, status 'A' and page 1. The WHERE on E.COD_LOJA discards the
            ' rows the LEFT JOIN would add without stock, so a product with no stock row in that
            ' store produces no line.
            str &= " INSERT INTO TB_INVENTARIO_PRODUTO( " & vbNewLine &
            "  NRO_INVENTARIO, " & vbNewLine &
            "  COD_LOJA, " & vbNewLine &
            "  COD_PRODUTO, " & vbNewLine &
            "  DSC_PRODUTO, " & vbNewLine &
            "  QTD_ESTOQUE, " & vbNewLine &
            "  QTD_INFORMADO, " & vbNewLine &
            "  NRO_SEQ, " & vbNewLine &
            "  STATUS_INVENTARIO_PRODUTO, " & vbNewLine &
            "  QTA_ESTOQUE_MINIMO, " & vbNewLine &
            "  NRO_PAGINA, " & vbNewLine &
            "  DTA_ULT_ALTERACAO) " & vbNewLine &
            "  ((SELECT  " & vbNewLine &
            "  '" & sNroInv & "', " & vbNewLine &
            "  E.COD_LOJA, " & vbNewLine &
            "  B.COD_PRODUTO, " & vbNewLine &
            "  B.DSC_PRODUTO, " & vbNewLine &
            "  E.QTA_ESTOQUE, " & vbNewLine &
            "  0, " & vbNewLine &
            "  0, " & vbNewLine &
            "  'A', " & vbNewLine &
            "  E.QTA_ESTOQUE_MINIMO, " & vbNewLine &
            "  1, " & vbNewLine &
            "  GETDATE() " & vbNewLine &
            "  FROM TB_PRODUTO_BASICO B (NOLOCK) " & vbNewLine &
            "  LEFT OUTER JOIN TB_PRODUTO_ESTOQUE E ON " & vbNewLine &
            "  E.COD_PRODUTO = B.COD_PRODUTO " & vbNewLine &
            "  WHERE  " & vbNewLine &
            "  E.COD_LOJA = '" & sCodLoja & "' AND " & vbNewLine &
            "  E.COD_PRODUTO = '" & sCodProd & "')) " & vbNewLine

            ' The movement item takes purchase value, package, stock and PMU from the stock row
            ' through ISNULL(...,0), and stores the same quantity as current and previous stock.
            ' FLG_PRIMEIRO is 'S' only when the store has no TB_ITENS_MOVIMENTACAO row between
            ' 00:00:00 and 23:59:59 of the inventory date at the time the statement runs. The
            ' curve columns come from the stock row.
            str &= " INSERT INTO TB_ITENS_MOVIMENTACAO (  " & vbNewLine &
            "  NRO_MOVIMENTACAO,  " & vbNewLine &
            "  COD_LOJA, " & vbNewLine &
            "  COD_PRODUTO, " & vbNewLine &
            "  FLG_MOVIMENTACAO, " & vbNewLine &
            "  DTA_MOVIMENTACAO, " & vbNewLine &
            "  IDE_SEQFIS, " & vbNewLine &
            "  DSC_PRODUTO, " & vbNewLine &
            "  PER_DESC_1, " & vbNewLine &
            "  PER_DESC_2, " & vbNewLine &
            "  PER_DESC_3, " & vbNewLine &
            "  VLR_DESC_1, " & vbNewLine &
            "  VLR_DESC_2, " & vbNewLine &
            "  VLR_DESC_3, " & vbNewLine &
            "  VLR_DESC_CAIXA, " & vbNewLine &
            "  VLR_DESC_TOTAL, " & vbNewLine &
            "  COD_VENDEDOR, " & vbNewLine &
            "  VLR_ITEM, " & vbNewLine &
            "  VLR_LIQUIDO, " & vbNewLine &
            "  QTD_ESTOQUE, " & vbNewLine &
            "  QTD_ESTOQUE_ANTERIOR, " & vbNewLine &
            "  STS_ITEM_MOVIMENTACAO, " & vbNewLine &
            "  DIA_DURACAO, " & vbNewLine &
            "  VLR_PMU, " & vbNewLine &
            "  VLR_COMPRA,  " & vbNewLine &
            "  QTD_EMBALAGEM,  " & vbNewLine &
            "  DSC_CLASSIFICACAO,  " & vbNewLine &
            "  NRO_CFOP,  " & vbNewLine &
            "  VLR_IPI,  " & vbNewLine &
            "  COD_TRIBUTACAO, " & vbNewLine &
            "  COD_UNIDADE, " & vbNewLine &
            "  COD_SITUACAO, " & vbNewLine &
            "  PER_TRIBUTACAO, " & vbNewLine &
            "  PER_SITUACAO, " & vbNewLine &
            "  COD_MVA, " & vbNewLine &
            "  QTD_PEDIDO, " & vbNewLine &
            "  COD_ORIGEM, " & vbNewLine &
            "  DSC_OPERACAO, " & vbNewLine &
            "  COD_PIS, " & vbNewLine &
            "  COD_COFINS, " & vbNewLine &
            "  FLG_PIS, " & vbNewLine &
            "  FLG_COFINS, " & vbNewLine &
            "  FLG_OPERACAO, " & vbNewLine &
            "  VLR_BASE,  " & vbNewLine &
            "  FLG_CONTROLE,  " & vbNewLine &
            "  FLG_PRIMEIRO,  " & vbNewLine &
            "  DTA_ULT_ALTERACAO, " & vbNewLine &
            "  CURVA_ABCQ, " & vbNewLine &
            "  CURVA_ABCV, " & vbNewLine &
            "  CURVA_RANKQ, " & vbNewLine &
            "  CURVA_RANKV) " & vbNewLine &
            "  (( SELECT " & vbNewLine &
            "  '" & sNroInv & "',  " & vbNewLine &
            "  E.COD_LOJA, " & vbNewLine &
            "  B.COD_PRODUTO, " & vbNewLine &
            "  'I', " & vbNewLine &
            "  '" & sDtaInv & "', " & vbNewLine &
            "  0, " & vbNewLine &
            "  B.DSC_PRODUTO, " & vbNewLine &
            "  0, " & vbNewLine &
            "  0, " & vbNewLine &
            "  0, " & vbNewLine &
            "  0, " & vbNewLine &
            "  0, " & vbNewLine &
            "  0, " & vbNewLine &
            "  0, " & vbNewLine &
            "  0, " & vbNewLine &
            "  'XXXX', " & vbNewLine &
            "  ISNULL(E.VALOR_COMPRA,0), " & vbNewLine &
            "  ISNULL(E.QTA_EMBALAGEM,0), " & vbNewLine &
            "  ISNULL(E.QTA_ESTOQUE,0), " & vbNewLine &
            "  ISNULL(E.QTA_ESTOQUE,0), " & vbNewLine &
            "  'Q', " & vbNewLine &
            "  0, " & vbNewLine &
            "  ISNULL(E.VALOR_PMU,0), " & vbNewLine &
            "  ISNULL(E.VALOR_COMPRA,0), " & vbNewLine &
            "  NULL, " & vbNewLine &
            "  NULL, " & vbNewLine &
            "  NULL, " & vbNewLine &
            "  NULL, " & vbNewLine &
            "  NULL, " & vbNewLine &
            "  NULL, " & vbNewLine &
            "  NULL, " & vbNewLine &
            "  NULL, " & vbNewLine &
            "  NULL, " & vbNewLine &
            "  NULL, " & vbNewLine &
            "  0, " & vbNewLine &
            "  NULL, " & vbNewLine &
            "  'CADASTRO COM ESTOQUE', " & vbNewLine &
            "  NULL, " & vbNewLine &
            "  NULL, " & vbNewLine &
            "  NULL, " & vbNewLine &
            "  NULL, " & vbNewLine &
            "  'E', " & vbNewLine &
            "  0, " & vbNewLine &
            "  NULL, " & vbNewLine &
            "  (CASE WHEN (SELECT COUNT(*) FROM TB_ITENS_MOVIMENTACAO (NOLOCK) " &
            " WHERE " &
            " COD_LOJA = '" & sCodLoja & "' AND " &
            " DTA_MOVIMENTACAO >= '" & sDtaInv & " 00:00:00' AND " &
            " DTA_MOVIMENTACAO <= '" & sDtaInv & " 23:59:59') = 0 THEN 'S' ELSE 'N' END), " & vbNewLine &
            "  GETDATE(), " & vbNewLine &
            "  E.CURVA_ABCQ, " & vbNewLine &
            "  E.CURVA_ABCV, " & vbNewLine &
            "  E.CURVA_RANKQ, " & vbNewLine &
            "  E.CURVA_RANKV " & vbNewLine &
            "  FROM TB_PRODUTO_BASICO B (NOLOCK) " & vbNewLine &
            "  LEFT OUTER JOIN TB_PRODUTO_ESTOQUE E ON " & vbNewLine &
            "  E.COD_PRODUTO = B.COD_PRODUTO " & vbNewLine &
            "  WHERE  " & vbNewLine &
            "  E.COD_LOJA = '" & sCodLoja & "' AND " & vbNewLine &
            "  E.COD_PRODUTO = '" & sCodProd & "')) " & vbNewLine

            Return str

        Catch ex As Exception

            Return String.Empty

        End Try

    End Function
#End Region

#Region "Updates"

    ''' <summary>
    ''' Returns a lookup of attribute 1 by code. An empty result tells the caller the code does not
    ''' exist.
    ''' </summary>
    Public Shared Function VerificaAtributo1(sCodAtributo As String) As String

        Dim str As String = " SELECT " &
        " COD_ATRIBUTO_1, " &
        " DSC_ATRIBUTO_1 " &
        " FROM TB_ATRIBUTO_1 " &
        " WHERE " &
        " COD_ATRIBUTO_1 = '" & sCodAtributo & "' " & vbNewLine


        Return str

    End Function

    ''' <summary>
    ''' Returns a lookup of attribute 2 by code, with the same shape as VerificaAtributo1.
    ''' </summary>
    Public Shared Function VerificaAtributo2(sCodAtributo As String) As String

        Dim str As String = " SELECT " &
        " COD_ATRIBUTO_2, " &
        " DSC_ATRIBUTO_2 " &
        " FROM TB_ATRIBUTO_2 " &
        " WHERE " &
        " COD_ATRIBUTO_2 = '" & sCodAtributo & "' " & vbNewLine

        Return str

    End Function

    ''' <summary>
    ''' Returns a lookup of a product line by code, giving the code and its description.
    ''' </summary>
    Public Shared Function VerificaLinha(sCodLinha As String) As String

        Dim str As String = " SELECT " &
        " COD_LINHA_PRODUTO, " &
        " DSC_LINHA_PRODUTO " &
        " FROM TB_LINHA_PRODUTO " &
        " WHERE " &
        " COD_LINHA_PRODUTO = '" & sCodLinha & "' " & vbNewLine

        Return str

    End Function

    ''' <summary>
    ''' Returns a manufacturer by code, but only when COD_TIPO_FABRICANTE is 'A' or 'F'; a code of
    ''' another type gives an empty result, just like an unknown code.
    ''' </summary>
    Public Shared Function VerificaFabricante(sCodFabricante As String) As String

        Dim str As String = " SELECT " &
        " COD_FABRICANTE, " &
        " DSC_FANTASIA " &
        " FROM TB_FABRICANTE " &
        " WHERE " &
        " COD_FABRICANTE = '" & sCodFabricante & "' AND " &
        " COD_TIPO_FABRICANTE IN ('A','F')" & vbNewLine

        Return str

    End Function


    Public Shared Function Verifica_Lote() As String

        Try

            Dim str As String = " SELECT " &
            " ISNULL(COUNT(*),0) AS LOTE " &
            " FROM TB_LOTE " &
            " WHERE " &
            " COD_PRODUTO = @CODPRODUTO AND " &
            " STATUS_LOTE = 'A' AND " &
            " COD_LOJA = @CODLOJA "

            Return str

        Catch ex As Exception

            Return String.Empty

        End Try

    End Function

    ''' <summary>
    ''' Returns the active lots of the bound product and store. It aliases NRO_LOTE as LOTE,
    ''' quantity as QTD (NULL becomes 0) and the dates as VENCIMENTO and FABRICACAO, so callers read
    ''' those names.
    ''' </summary>
    Public Shared Function Lote() As String

        Try

            Dim str As String = " SELECT " &
           " NRO_LOTE AS LOTE, " &
           " COD_PRODUTO, " &
           " STATUS_LOTE, " &
           " ISNULL(QTA_LOTE,0) AS QTD, " &
           " COD_LOJA, " &
           " DTA_VENCIMENTO AS VENCIMENTO, " &
           " DTA_FABRICACAO AS FABRICACAO, " &
           " DTA_ULT_ALTERACAO, " &
           " NRO_MOVIMENTACAO, " &
           " DTA_MOVIMENTACAO " &
           " FROM TB_LOTE " &
           " WHERE " &
           " COD_PRODUTO = @CODPRODUTO AND " &
           " COD_LOJA = @CODLOJA AND " &
           " STATUS_LOTE = 'A' "

            Return str

        Catch ex As Exception

            Return String.Empty

        End Try

    End Function

    ''' <summary>
    ''' Returns an UPDATE that renames an active lot of a product in a store from sNroLote to
    ''' sNewLote. Lots with any other status are not touched.
    ''' </summary>
    Public Shared Function Update_Lote(sNewLote As String, sCodProduto As String, sCodLoja As String, sNroLote As String) As String

        Try

            Dim str As String = " UPDATE TB_LOTE SET " &
        " NRO_LOTE = '" & sNewLote & "', " &
        " DTA_ULT_ALTERACAO = GETDATE() " &
        " WHERE " &
        " COD_PRODUTO = '" & sCodProduto & "' AND " &
        " COD_LOJA = '" & sCodLoja & "' AND " &
        " STATUS_LOTE = 'A' AND " &
        " NRO_LOTE = '" & sNroLote & "' "


            Return str

        Catch ex As Exception

            Return String.Empty

        End Try
    End Function

    ''' <summary>
    ''' Returns an UPDATE that zeroes every active lot of the product in the store and marks it 'E'.
    ''' After it runs, Lote and Verifica_Lote no longer see those lots, because both filter on
    ''' STATUS_LOTE = 'A'.
    ''' </summary>
    Public Shared Function ZeraLote(sCodProd As String, sCodloja As String) As String

        Dim str As String = " UPDATE TB_LOTE SET " & vbNewLine &
        " QTA_LOTE = 0, " & vbNewLine &
        " STATUS_LOTE = 'E', " & vbNewLine &
        " DTA_ULT_ALTERACAO = GETDATE() " & vbNewLine &
        " WHERE " & vbNewLine &
        " COD_PRODUTO = '" & sCodProd & "' AND " & vbNewLine &
        " COD_LOJA = '" & sCodloja & "' AND " & vbNewLine &
        " STATUS_LOTE = 'A' " & vbNewLine

        Return str

    End Function

    ''' <summary>
    ''' Returns the fiscal operation of a store that matches the classification description and the
    ''' CPF/CNPJ, state, operation and operation-type flags, together with any product-specific
    ''' override from TB_DADOS_OPERACAO.
    ''' </summary>
    Public Shared Function Operacao_Especial(sCodLoja As String, sCodProd As String, sCpf As String, sEstado As String, sDscClas As String, sOperacao As String, sTipoOperacao As String) As String

        ' The classification code comes from a TOP 1 subquery on the description; if no
        ' classification has that description the subquery is NULL and no row matches. The LEFT
        ' JOIN on all six keys plus the product leaves PER_TRIB, COD_TRIB and COD_SIT NULL when
        ' the product has no override, and the main percentages default to 0 through ISNULL.
        Dim str As String = "  SELECT  " & vbNewLine &
        "  OP.COD_CLASSIFICACAO,  " & vbNewLine &
        "  OP.IDE_CFOP,  " & vbNewLine &
        "  OP.COD_TRIBUTACAO,  " & vbNewLine &
        "  OP.COD_SITUACAO,  " & vbNewLine &
        "  OP.FLG_TIPO_OPERACAO,  " & vbNewLine &
        "  OP.FLG_OPERACAO,  " & vbNewLine &
        "  OP.COD_ORIGEM,  " & vbNewLine &
        "  OP.COD_MVA,  " & vbNewLine &
        "  ISNULL(OP.PER_TRIBUTACAO,0) AS PER_TRIBUTACAO,  " & vbNewLine &
        "  ISNULL(OP.PER_SITUACAO,0) AS PER_SITUACAO,  " & vbNewLine &
        "  ISNULL(OP.PER_REDUCAO,0) AS PER_REDUCAO,  " & vbNewLine &
        "  ISNULL(OP.PER_REDUCAOST,0) AS PER_REDUCAOST,  " & vbNewLine &
        "  OP.FLG_CGCPF,  " & vbNewLine &
        "  OP.FLG_ESTADO,  " & vbNewLine &
        "  OP.FLG_PRINCIPAL,  " & vbNewLine &
        "  OP.FLG_ESTADO,  " & vbNewLine &
        "  OP.VLR_IPI,  " & vbNewLine &
        "  OP.DSC_OPERACAO,  " & vbNewLine &
        "  OP.FLG_DEFAULT,  " & vbNewLine &
        "  OP.COD_PIS,  " & vbNewLine &
        "  OP.FLG_PIS,  " & vbNewLine &
        "  OP.COD_COFINS,  " & vbNewLine &
        "  OP.FLG_COFINS,  " & vbNewLine &
        "  OP.COD_LOJA,  " & vbNewLine &
        "  OP.DTA_ULT_ALTERACAO, " & vbNewLine &
        "  DO.PER_TRIBUTACAO AS PER_TRIB, " & vbNewLine &
        "  DO.COD_TRIBUTACAO AS COD_TRIB, " & vbNewLine &
        "  DO.COD_SITUACAO AS COD_SIT " & vbNewLine &
        "  FROM TB_OPERACAO_FISCAL OP  " & vbNewLine &
        "  LEFT OUTER JOIN TB_DADOS_OPERACAO DO ON " & vbNewLine &
        "  DO.COD_CLASSIFICACAO = OP.COD_CLASSIFICACAO AND  " & vbNewLine &
        "  DO.COD_LOJA = OP.COD_LOJA AND  " & vbNewLine &
        "  DO.FLG_CGCPF = OP.FLG_CGCPF AND  " & vbNewLine &
        "  DO.FLG_OPERACAO = OP.FLG_OPERACAO AND  " & vbNewLine &
        "  DO.FLG_TIPO_OPERACAO = OP.FLG_TIPO_OPERACAO AND  " & vbNewLine &
        "  DO.FLG_ESTADO = OP.FLG_ESTADO AND  " & vbNewLine &
        "  DO.COD_PRODUTO = '" & sCodProd & "'  " & vbNewLine &
        "  WHERE  " & vbNewLine &
        "  OP.COD_LOJA = '" & sCodLoja & "' AND  " & vbNewLine &
        "  OP.COD_CLASSIFICACAO = (SELECT TOP 1 COD_CLASSIFICACAO FROM TB_CLASSIFICACAO WHERE DSC_CLASSIFICACAO = '" & sDscClas & "') AND  " & vbNewLine &
        "  OP.FLG_CGCPF = '" & sCpf & "' AND  " & vbNewLine &
        "  OP.FLG_ESTADO = '" & sEstado & "' AND  " & vbNewLine &
        "  OP.FLG_OPERACAO = '" & sOperacao & "' AND  " & vbNewLine &
        "  OP.FLG_TIPO_OPERACAO = '" & sTipoOperacao & "'  " & vbNewLine
        Return str


    End Function

    Public Shared Function AtuClasFis() As String

        Dim str As String = " UPDATE TB_CLASSIFICACAO SET " & vbNewLine &
         " DTA_ULT_ALTERACAO = GETDATE() " & vbNewLine &
         " WHERE " & vbNewLine &
         " COD_CLASSIFICACAO = @CODCLASSIFICACAO " & vbNewLine

        Return str

    End Function

    ''' <summary>
    ''' Overload that embeds the classification code as a quoted literal instead of expecting a
    ''' bound parameter.
    ''' </summary>
    Public Shared Function AtuClasFis(sCodClasFis As String) As String

        Dim str As String = " UPDATE TB_CLASSIFICACAO SET " & vbNewLine &
        " DTA_ULT_ALTERACAO = GETDATE() " & vbNewLine &
        " WHERE " & vbNewLine &
         " COD_CLASSIFICACAO = '" & sCodClasFis & "'"


        Return str

    End Function

    ''' <summary>
    ''' Returns an UPDATE that sets a new manufacturer on every product selected by the filter
    ''' structure. The new code is quoted as text. When every filter is empty, Selecao returns an
    ''' empty string and the update applies to all rows of TB_PRODUTO_BASICO.
    ''' </summary>
    Public Shared Function Altera_Fabricante(sCodNovo As Object, oSel As ProPublicas.PadraoSelecao) As String

        Dim str As String

        Try

            str = " UPDATE TB_PRODUTO_BASICO SET " & vbNewLine &
            " COD_FABRICANTE ='" & sCodNovo & "', " & vbNewLine &
            " DTA_ULT_ALTERACAO = GETDATE() "

            ' Type "A" is passed so Selecao builds its filters. Selecao emits column references
            ' such as TB_PRODUTO_BASICO.COD_FABRICANTE, which match the table being updated here.
            str &= Selecao(oSel, "A")

            Return str

        Catch ex As Exception

            Return String.Empty

        End Try

    End Function

    ''' <summary>
    ''' Same pattern as Altera_Fabricante, but it sets COD_UNIDADE.
    ''' </summary>
    Public Shared Function Altera_Unidade(sCodNovo As Object, oSel As ProPublicas.PadraoSelecao) As String

        Dim str As String

        Try

            str = " UPDATE TB_PRODUTO_BASICO SET " & vbNewLine &
            " COD_UNIDADE ='" & sCodNovo & "', " & vbNewLine &
            " DTA_ULT_ALTERACAO = GETDATE() "

            str &= Selecao(oSel, "A")

            Return str

        Catch ex As Exception

            Return String.Empty

        End Try

    End Function

    ''' <summary>
    ''' Same pattern as Altera_Fabricante, but it sets COD_ATRIBUTO_1.
    ''' </summary>
    Public Shared Function Altera_Atributo1(sCodNovo As Object, oSel As ProPublicas.PadraoSelecao) As String

        Dim str As String = String.Empty

        Try

            str = " UPDATE TB_PRODUTO_BASICO SET " & vbNewLine &
            " COD_ATRIBUTO_1 ='" & sCodNovo & "', " & vbNewLine &
            " DTA_ULT_ALTERACAO = GETDATE() "

            str &= Selecao(oSel, "A")

            Return str

        Catch ex As Exception

            Return String.Empty

        End Try

    End Function

    ''' <summary>
    ''' Same pattern as Altera_Fabricante, but it sets COD_ATRIBUTO_2.
    ''' </summary>
    Public Shared Function Altera_Atributo2(sCodNovo As Object, oSel As ProPublicas.PadraoSelecao) As String

        Try

            Dim str As String = " UPDATE TB_PRODUTO_BASICO SET " & vbNewLine &
            " COD_ATRIBUTO_2 ='" & sCodNovo & "', " & vbNewLine &
            " DTA_ULT_ALTERACAO = GETDATE() "

            str &= Selecao(oSel, "A")

            Return str

        Catch ex As Exception

            Return String.Empty

        End Try

    End Function

    ''' <summary>
    ''' Sets the classification of the selected products. Unlike the plain Altera_ methods, it can
    ''' clear the value.
    ''' </summary>
    Public Shared Function Altera_Classificacao(sCodNovo As Object, oSel As ProPublicas.PadraoSelecao) As String

        Dim str As String = String.Empty

        Dim sCodClass As String = String.Empty

        Try

            ' An empty string or DBNull becomes the bare keyword NULL, so the column is cleared;
            ' any other value is quoted. For example, "" gives "COD_CLASSIFICACAO = NULL" and
            ' "0101" gives "COD_CLASSIFICACAO = '0101'".
            If sCodNovo = String.Empty OrElse sCodNovo Is DBNull.Value Then
                sCodClass = "NULL"
            Else
                sCodClass = "'" & sCodNovo & "'"
            End If

            str = " UPDATE TB_PRODUTO_BASICO SET " & vbNewLine &
            " COD_CLASSIFICACAO = " & sCodClass & ",  " & vbNewLine &
            " DTA_ULT_ALTERACAO = GETDATE() "

            str &= Selecao(oSel, "A")

            Return str

        Catch ex As Exception

            Return String.Empty

        End Try

    End Function

    ''' <summary>
    ''' Same rule as Altera_Classificacao applied to COD_GRUPO_PRODUTO: empty or DBNull clears the
    ''' group, anything else is quoted.
    ''' </summary>
    Public Shared Function Altera_Grupo(sCodNovo As Object, oSel As ProPublicas.PadraoSelecao) As String

        Dim str As String = String.Empty

        Dim sCodGrupo As String = String.Empty

        Try

            If sCodNovo = String.Empty OrElse sCodNovo Is DBNull.Value Then
                sCodGrupo = "NULL"
            Else
                sCodGrupo = "'" & sCodNovo & "'"
            End If

            str = " UPDATE TB_PRODUTO_BASICO SET " & vbNewLine &
            " COD_GRUPO_PRODUTO = " & sCodGrupo & ",  " & vbNewLine &
            " DTA_ULT_ALTERACAO = GETDATE() "

            str &= Selecao(oSel, "A")

            Return str

        Catch ex As Exception

            Return String.Empty

        End Try

    End Function

    ''' <summary>
    ''' Same pattern as Altera_Fabricante, but it sets COD_TIPO_PRODUTO. An empty value is stored as
    ''' '' rather than NULL.
    ''' </summary>
    Public Shared Function Altera_Tipo(sCodNovo As Object, oSel As ProPublicas.PadraoSelecao) As String

        Dim str As String = String.Empty

        Try

            str = " UPDATE TB_PRODUTO_BASICO Set " & vbNewLine &
            " COD_TIPO_PRODUTO ='" & sCodNovo & "', " & vbNewLine &
            " DTA_ULT_ALTERACAO = GETDATE() "

            str &= Selecao(oSel, "A")

            Return str

        Catch ex As Exception

            Return String.Empty

        End Try

    End Function

    ''' <summary>
    ''' Same pattern as Altera_Fabricante, but it sets COD_LINHA_PRODUTO.
    ''' </summary>
    Public Shared Function Altera_Linha(sCodNovo As Object, oSel As ProPublicas.PadraoSelecao) As String

        Dim str As String = String.Empty

        Try

            str = " UPDATE TB_PRODUTO_BASICO SET " & vbNewLine &
            " COD_LINHA_PRODUTO ='" & sCodNovo & "', " & vbNewLine &
            " DTA_ULT_ALTERACAO = GETDATE() "

            str &= Selecao(oSel, "A")

            Return str

        Catch ex As Exception

            Return String.Empty

        End Try


    End Function

    ''' <summary>
    ''' Returns an UPDATE of the maximum discount and its flag on the stock rows of one store,
    ''' limited to products chosen by the selection filter. The decimal becomes a dot-decimal
    ''' literal, so 7,5 under a comma culture is written as 7.5.
    ''' </summary>
    Public Shared Function Altera_Maximo(dValor As Decimal, sCodLoja As String, sFlgMaximo As String, oSel As ProPublicas.PadraoSelecao) As String

        Dim str As String

        Try

            str = " UPDATE TB_PRODUTO_ESTOQUE SET " & vbNewLine &
            " FLAG_MAXIMO = '" & sFlgMaximo & "',  " & vbNewLine &
            " DESCONTO_MAXIMO = " & dValor.ToString.Replace(",", ".") & ", " & vbNewLine &
            " DTA_ULT_ALTERACAO = GETDATE() " & vbNewLine &
            " WHERE " & vbNewLine &
            " COD_LOJA = '" & sCodLoja & "' AND " & vbNewLine &
            " COD_PRODUTO IN (SELECT COD_PRODUTO FROM TB_PRODUTO_BASICO " & vbNewLine

            ' The filter goes inside an IN subquery over TB_PRODUTO_BASICO, and the closing
            ' parenthesis is added here. With no filters the subquery returns every product, so
            ' every stock row of the store is updated.
            str &= Selecao(oSel, "A") & ")" & vbNewLine

            Return str

        Catch ex As Exception

            Return String.Empty

        End Try

    End Function
#End Region

#Region "Selects"
    Public Shared Function Dados_operacao(sVal As String) As String

        Dim str = "DECLARE @FLGPRINCI VARCHAR(1) " & vbNewLine
        str += " IF (@FLAGPRINCIPAL" & sVal & " = 'S') " & vbNewLine &
        " BEGIN " & vbNewLine &
        "		SELECT @FLGPRINCI = 'S'  " & vbNewLine &
        "    UPDATE TB_OPERACAO_FISCAL SET " & vbNewLine &
        "           FLG_PRINCIPAL = 'N', " & vbNewLine &
        "           DTA_ULT_ALTERACAO = GETDATE() " & vbNewLine &
        "           WHERE " & vbNewLine &
        "           COD_LOJA = @CODLOJA AND " & vbNewLine &
        "           COD_CLASSIFICACAO = @CODCLASSIFICACAO" & sVal & vbNewLine &
        " END " & vbNewLine &
        " ELSE " & vbNewLine &
        " BEGIN	 " & vbNewLine &
        "	 SELECT @FLGPRINCI = 'N' " & vbNewLine &
        " END " & vbNewLine

        ' The IF EXISTS uses the same key as the UPDATE below, so a missing operation leaves the
        ' batch without error. When @FLAGPRINCIPAL is 'S', the other operations of the
        ' classification have still been reset to 'N'.
        str += " IF EXISTS (SELECT COD_CLASSIFICACAO " &
               " FROM TB_OPERACAO_FISCAL " &
               " WHERE " &
               " COD_CLASSIFICACAO = @CODCLASSIFICACAO" & sVal & " AND " &
               " FLG_TIPO_OPERACAO = @FLAGTIPOOPERACAOANT" & sVal & " AND " &
               " FLG_OPERACAO = @FLAGOPERACAOANT" & sVal & " AND " &
               " FLG_CGCPF = @FLAGCGCPFANT" & sVal & " AND " &
               " FLG_ESTADO = @FLAGESTADO" & sVal & " AND " &
               " COD_LOJA = @CODLOJA ) " & vbNewLine &
               " BEGIN " & vbNewLine

        str += " UPDATE TB_OPERACAO_FISCAL SET " & vbNewLine &
        " FLG_PRINCIPAL = @FLGPRINCI" & vbNewLine &
        " WHERE " &
        " COD_CLASSIFICACAO = @CODCLASSIFICACAO" & sVal & " AND " &
        " FLG_TIPO_OPERACAO = @FLAGTIPOOPERACAOANT" & sVal & " AND " &
        " FLG_OPERACAO = @FLAGOPERACAOANT" & sVal & " AND " &
        " FLG_CGCPF = @FLAGCGCPFANT" & sVal & " AND " &
        " FLG_ESTADO = @FLAGESTADO" & sVal & " AND " &
        " COD_LOJA = @CODLOJA " & vbNewLine

        str += " END " & vbNewLine

        Return str

    End Function

    ''' <summary>
    ''' Returns a product lookup whose shape depends on sTipo. Any value other than "A" or "B"
    ''' returns an empty string.
    ''' </summary>
    Public Shared Function PesquisaRemota(sCodProd As String, sTipo As String) As String

        Dim str As String = String.Empty

        ' "A" reads TB_PRODUTO_BASICO with the codes used by Insert_Remoto. "B" reads TB_PRODUTOS
        ' with the technical description and a classification description joined by code, which
        ' stays NULL when the code has no classification.
        Select Case sTipo

            Case "A"

                str = " SELECT " &
                    " DSC_PRODUTO, " &
                    " COD_LINHA_PRODUTO, " &
                    " COD_ATRIBUTO_1, " &
                    " COD_ATRIBUTO_2, " &
                    " COD_FABRICANTE, " &
                    " COD_UNIDADE " &
                    " FROM TB_PRODUTO_BASICO " &
                    " WHERE " &
                    " COD_PRODUTO = '" & sCodProd & "'"

            Case "B"

                str = " SELECT " &
                    " P.COD_PRODUTO, " &
                    " P.DSC_PRODUTO, " &
                    " P.DSC_TECNICO, " &
                    " P.COD_CLASSIFICACAO, " &
                    " CL.DSC_CLASSIFICACAO " &
                    " FROM TB_PRODUTOS P " &
                    " LEFT OUTER JOIN TB_CLASSIFICACAO CL ON " &
                    " CL.COD_CLASSIFICACAO = P.COD_CLASSIFICACAO " &
                    " WHERE " &
                    " P.COD_PRODUTO = '" & sCodProd & "'"

        End Select

        Return str

    End Function

    ''' <summary>
    ''' Returns a batch that removes a product and everything keyed by its code in the tables
    ''' listed.
    ''' </summary>
    Public Shared Function DeletaProduto(sCodProd As String) As String

        ' Dependent tables are emptied first, then TB_PRODUTO_ESTOQUE, and TB_PRODUTO_BASICO last.
        ' AlteraCodigo shows foreign keys from several of these tables to TB_PRODUTO_BASICO, so
        ' deleting the parent earlier would fail while child rows remain. TB_CONTROLADO is touched
        ' only if sys.tables lists it, so the batch also runs on a database without that table.
        Dim str As String = " DELETE TB_PRODUTO_FORNECEDOR WHERE COD_PRODUTO = '" & sCodProd & "' " & vbNewLine &
        " DELETE TB_PRODUTO_RELACIONA WHERE COD_PRODUTO = '" & sCodProd & "' " & vbNewLine &
        " DELETE TB_PROMO_PRODUTO WHERE COD_PRODUTO = '" & sCodProd & "' " & vbNewLine &
        " DELETE TB_REDUCAO WHERE COD_PRODUTO = '" & sCodProd & "' " & vbNewLine &
        " DELETE TB_ENCOMENDAS WHERE COD_PRODUTO = '" & sCodProd & "' " & vbNewLine &
        " DELETE TB_CODIGO_ALTERNATIVO WHERE COD_PRODUTO = '" & sCodProd & "' " & vbNewLine &
        " DELETE TB_DEV_PROD WHERE COD_PRODUTO = '" & sCodProd & "' " & vbNewLine &
        " DELETE TB_KIT WHERE COD_PRODUTO = '" & sCodProd & "' " & vbNewLine &
        " DELETE TB_LOTE WHERE COD_PRODUTO = '" & sCodProd & "' " & vbNewLine &
        " DELETE TB_INVENTARIO_PRODUTO WHERE COD_PRODUTO = '" & sCodProd & "' " & vbNewLine &
        " DELETE TB_PEDIDO_PRODUTO WHERE COD_PRODUTO = '" & sCodProd & "' " & vbNewLine &
        " DELETE TB_PRODUTO_FISCAL_REMOTO WHERE COD_PRODUTO = '" & sCodProd & "' " & vbNewLine &
        " DELETE TB_DADOS_OPERACAO WHERE COD_PRODUTO = '" & sCodProd & "' " & vbNewLine &
        " DELETE TB_INFO_ESTOQUE WHERE COD_PRODUTO = '" & sCodProd & "' " & vbNewLine &
        " IF EXISTS (SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_CONTROLADO') " & vbNewLine &
        " BEGIN " & vbNewLine &
        " 	DELETE TB_CONTROLADO WHERE COD_PRODUTO = '" & sCodProd & "' " & vbNewLine &
        " END " & vbNewLine &
        " DELETE TB_PRODUTO_ESTOQUE WHERE COD_PRODUTO = '" & sCodProd & "' " & vbNewLine &
        " DELETE TB_PRODUTO_BASICO WHERE COD_PRODUTO = '" & sCodProd & "' " & vbNewLine

        Return str

    End Function

    ''' <summary>
    ''' Returns a DELETE of one component row of a kit, identified by kit, product and store.
    ''' </summary>
    Public Shared Function DeletaProdKit(sCodKit As String, sCodProd As String, sCodLoja As String) As String

        Dim str As String = " DELETE TB_KIT " &
        " WHERE " & vbNewLine &
        " COD_KIT = '" & sCodKit & "' AND " & vbNewLine &
        " COD_PRODUTO = '" & sCodProd & "' AND " & vbNewLine &
        " COD_LOJA = '" & sCodLoja & "'"

        Return str

    End Function

    ''' <summary>
    ''' Returns a batch that changes a product code from sCodAntigo to sCodNovo in every table
    ''' listed, finishing with TB_PRODUTO_BASICO and then restoring the foreign keys. The order of
    ''' the steps matters, because children and parent cannot both hold a valid reference while the
    ''' code is changing.
    ''' </summary>
    Public Shared Function AlteraCodigo(sCodAntigo As String, sCodNovo As String) As String

        ' These tables are updated without touching any constraint; the batch relies on them
        ' having no foreign key to TB_PRODUTO_BASICO that would reject the new code before the
        ' parent row changes.
        Dim str As String = "UPDATE TB_PRODUTO_FORNECEDOR " &
                            "SET COD_PRODUTO = '" & sCodNovo & "' " &
                            "WHERE COD_PRODUTO = '" & sCodAntigo & "'" & vbNewLine &
                            "UPDATE TB_PRODUTO_RELACIONA " &
                            "SET COD_PRODUTO = '" & sCodNovo & "' " &
                            "WHERE COD_PRODUTO = '" & sCodAntigo & "'" & vbNewLine &
                            "UPDATE TB_REDUCAO " &
                            "SET COD_PRODUTO = '" & sCodNovo & "' " &
                            "WHERE COD_PRODUTO = '" & sCodAntigo & "'" & vbNewLine &
                            "UPDATE TB_ENCOMENDAS " &
                            "SET COD_PRODUTO = '" & sCodNovo & "' " &
                            "WHERE COD_PRODUTO = '" & sCodAntigo & "'" & vbNewLine &
                            "UPDATE TB_CODIGO_ALTERNATIVO " &
                            "SET COD_PRODUTO = '" & sCodNovo & "' " &
                            "WHERE COD_PRODUTO = '" & sCodAntigo & "'" & vbNewLine

        str &= "UPDATE TB_PRODUTO_AUXILIAR " &
            "SET COD_PRODUTO = '" & sCodNovo & "' " &
            "WHERE COD_PRODUTO = '" & sCodAntigo & "'" & vbNewLine &
            "UPDATE TB_PEDIDO_PRODUTO " &
            "SET COD_PRODUTO = '" & sCodNovo & "' " &
            "WHERE COD_PRODUTO = '" & sCodAntigo & "'" & vbNewLine &
            "UPDATE TB_ITENS_COMISSAO " &
            "SET COD_PRODUTO = '" & sCodNovo & "' " &
            "WHERE COD_PRODUTO = '" & sCodAntigo & "'" & vbNewLine

        ' TB_ITENS_CONTROLADO references TB_ITENS_MOVIMENTACAO through a key that includes
        ' COD_PRODUTO, so that constraint is dropped before either table changes. The item rows
        ' are updated inside the IF, so when the constraint does not exist the items keep the old
        ' code.
        str &= "--itens_controlado" & vbNewLine &
               "IF EXISTS(SELECT NAME FROM sys.objects WHERE name = 'TB_ITENS_CONTROLADO_TB_ITENS_MOVIMENTACAO_FK')" & vbNewLine &
               "BEGIN" & vbNewLine &
               "		ALTER TABLE TB_ITENS_CONTROLADO DROP CONSTRAINT TB_ITENS_CONTROLADO_TB_ITENS_MOVIMENTACAO_FK" & vbNewLine &
               "        UPDATE TB_ITENS_CONTROLADO SET COD_PRODUTO = '" & sCodNovo & "' WHERE COD_PRODUTO = '" & sCodAntigo & "'" & vbNewLine &
               "END" & vbNewLine

        ' The movement items and the remaining tables are updated after the controlled-item step,
        ' once the constraint that ties them together has been dropped.
        str &= "UPDATE TB_ITENS_MOVIMENTACAO " &
            "SET COD_PRODUTO = '" & sCodNovo & "' " &
            "WHERE COD_PRODUTO = '" & sCodAntigo & "'" & vbNewLine &
            "UPDATE TB_PRODUTO_FISCAL_REMOTO " &
            "SET COD_PRODUTO = '" & sCodNovo & "' " &
            "WHERE COD_PRODUTO = '" & sCodAntigo & "'" & vbNewLine &
            "UPDATE TB_LOTE " &
            "SET COD_PRODUTO = '" & sCodNovo & "' " &
            "WHERE COD_PRODUTO = '" & sCodAntigo & "'" & vbNewLine &
            "UPDATE TB_PRECO " &
            "SET COD_PRODUTO = '" & sCodNovo & "' " &
            "WHERE COD_PRODUTO = '" & sCodAntigo & "'" & vbNewLine &
            "UPDATE TB_DEV_PROD " &
            "SET COD_PRODUTO = '" & sCodNovo & "' " &
            "WHERE COD_PRODUTO = '" & sCodAntigo & "'" & vbNewLine &
            "UPDATE TB_ITENS_RECEITA " &
            "SET COD_PRODUTO = '" & sCodNovo & "' " &
            "WHERE COD_PRODUTO = '" & sCodAntigo & "'" & vbNewLine &
            "UPDATE TB_ITENS_ORCAMENTO " &
            "SET COD_PRODUTO = '" & sCodNovo & "' " &
            "WHERE COD_PRODUTO = '" & sCodAntigo & "'" & vbNewLine &
            "UPDATE TB_ECOMD " &
            "SET COD_PRODUTO = '" & sCodNovo & "' " &
            "WHERE COD_PRODUTO = '" & sCodAntigo & "'" & vbNewLine &
            "UPDATE TB_DADOS_OPERACAO " &
            "SET COD_PRODUTO = '" & sCodNovo & "' " &
            "WHERE COD_PRODUTO = '" & sCodAntigo & "'" & vbNewLine

        ' Each block drops the child's foreign key to TB_PRODUTO_BASICO and then moves the child
        ' rows to the new code. The child update sits inside the IF, so when the named constraint
        ' is absent those rows are not changed.
        str &= "--info_estoque" & vbNewLine &
               "IF EXISTS(SELECT NAME FROM sys.objects WHERE name = 'TB_INFO_ESTOQUE_TB_PRODUTO_BASICO_FK')" & vbNewLine &
               "BEGIN" & vbNewLine &
               "		ALTER TABLE TB_INFO_ESTOQUE DROP CONSTRAINT TB_INFO_ESTOQUE_TB_PRODUTO_BASICO_FK" & vbNewLine &
               "        UPDATE TB_INFO_ESTOQUE SET COD_PRODUTO = '" & sCodNovo & "' WHERE COD_PRODUTO = '" & sCodAntigo & "'" & vbNewLine &
               "END" & vbNewLine

        str &= "--controlado" & vbNewLine &
               "IF EXISTS(SELECT NAME FROM sys.objects WHERE name = 'TB_CONTROLADO_TB_PRODUTO_BASICO_FK')" & vbNewLine &
               "BEGIN" & vbNewLine &
               "		ALTER TABLE TB_CONTROLADO DROP CONSTRAINT TB_CONTROLADO_TB_PRODUTO_BASICO_FK" & vbNewLine &
               "		UPDATE TB_CONTROLADO SET COD_PRODUTO = '" & sCodNovo & "' WHERE COD_PRODUTO = '" & sCodAntigo & "'" & vbNewLine &
               "END" & vbNewLine

        str &= "--kit" & vbNewLine &
               "IF EXISTS(SELECT NAME FROM sys.objects WHERE name = 'TB_KIT_TB_PRODUTO_BASICO_FK')" & vbNewLine &
               "BEGIN" & vbNewLine &
               "		ALTER TABLE TB_KIT DROP CONSTRAINT TB_KIT_TB_PRODUTO_BASICO_FK" & vbNewLine &
               "        UPDATE TB_KIT SET COD_PRODUTO = '" & sCodNovo & "' WHERE COD_PRODUTO = '" & sCodAntigo & "'" & vbNewLine &
               "END" & vbNewLine

        str &= "--fcp" & vbNewLine &
               "IF EXISTS(SELECT NAME FROM sys.objects WHERE name = 'TB_FCP_UF_TB_PRODUTO_FK')" & vbNewLine &
               "BEGIN" & vbNewLine &
               "		ALTER TABLE TB_FCP_UF DROP CONSTRAINT TB_FCP_UF_TB_PRODUTO_FK" & vbNewLine &
               "        UPDATE TB_FCP_UF SET COD_PRODUTO = '" & sCodNovo & "' WHERE COD_PRODUTO = '" & sCodAntigo & "'" & vbNewLine &
               "END" & vbNewLine

        ' The stock rows also get FLAG_CODIGO = 'S' and a new change date, which marks them as
        ' carrying a changed code.
        str &= "--PRODUTO ESTOQUE" & vbNewLine &
               "IF EXISTS(SELECT NAME FROM sys.objects WHERE name = 'TB_PRODUTO_ESTOQUE_TB_PRODUTO_BASICO_FK')" & vbNewLine &
               "BEGIN" & vbNewLine &
               "		ALTER TABLE TB_PRODUTO_ESTOQUE DROP CONSTRAINT TB_PRODUTO_ESTOQUE_TB_PRODUTO_BASICO_FK" & vbNewLine &
               "		UPDATE TB_PRODUTO_ESTOQUE SET COD_PRODUTO = '" & sCodNovo & "', FLAG_CODIGO = 'S', DTA_ULT_ALTERACAO = GETDATE()  WHERE COD_PRODUTO = '" & sCodAntigo & "'" & vbNewLine &
               "END" & vbNewLine

        str &= "IF EXISTS(SELECT NAME FROM sys.objects WHERE name = 'TB_PROMO_PRODUTO_TB_PRODUTO_BASICO_FK')" & vbNewLine &
               "BEGIN" & vbNewLine &
               vbNewLine &
               "		ALTER TABLE TB_PROMO_PRODUTO DROP CONSTRAINT TB_PROMO_PRODUTO_TB_PRODUTO_BASICO_FK" & vbNewLine &
               "		UPDATE TB_PROMO_PRODUTO SET COD_PRODUTO = '" & sCodNovo & "' WHERE COD_PRODUTO = '" & sCodAntigo & "'" & vbNewLine &
               "END" & vbNewLine

        str &= "IF EXISTS(SELECT NAME FROM sys.objects WHERE name = 'TB_INVENTARIO_PRODUTO_TB_PRODUTO_BASICO_FK')" & vbNewLine &
               "BEGIN" & vbNewLine &
               "		ALTER TABLE TB_INVENTARIO_PRODUTO DROP CONSTRAINT TB_INVENTARIO_PRODUTO_TB_PRODUTO_BASICO_FK" & vbNewLine &
               "		UPDATE TB_INVENTARIO_PRODUTO SET COD_PRODUTO = '" & sCodNovo & "' WHERE COD_PRODUTO = '" & sCodAntigo & "'" & vbNewLine &
               "END" & vbNewLine

        ' The parent row is renamed only after every child that had its constraint dropped already
        ' holds the new code, so the re-created keys below find matching rows.
        str &= "UPDATE TB_PRODUTO_BASICO " &
               "SET COD_PRODUTO = '" & sCodNovo & "', DTA_ULT_ALTERACAO = GETDATE() " &
               "WHERE COD_PRODUTO = '" & sCodAntigo & "'" & vbNewLine
        ' From here each dropped foreign key is added back if it is missing, including one that
        ' never existed before the batch. SQL Server checks existing rows when adding a foreign
        ' key this way, so a child row whose code has no parent makes the ALTER fail.
        str &= "---recriacao de foreign_key" & vbNewLine &
               "IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_PRODUTO_ESTOQUE_TB_PRODUTO_BASICO_FK')" & vbNewLine &
               "BEGIN" & vbNewLine &
               "        ALTER TABLE TB_PRODUTO_ESTOQUE" & vbNewLine &
               "	         ADD CONSTRAINT TB_PRODUTO_ESTOQUE_TB_PRODUTO_BASICO_FK FOREIGN KEY (COD_PRODUTO)" & vbNewLine &
               "           REFERENCES TB_PRODUTO_BASICO(COD_PRODUTO)" & vbNewLine &
               " End" & vbNewLine
        str &= "IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_INFO_ESTOQUE_TB_PRODUTO_BASICO_FK') " & vbNewLine &
               "BEGIN " & vbNewLine &
               "	 ALTER TABLE TB_INFO_ESTOQUE" & vbNewLine &
               "		ADD CONSTRAINT TB_INFO_ESTOQUE_TB_PRODUTO_BASICO_FK FOREIGN KEY(COD_PRODUTO) " & vbNewLine &
               "		REFERENCES TB_PRODUTO_BASICO(COD_PRODUTO) " & vbNewLine &
               "END " & vbNewLine
        str &= "IF NOT EXISTS( SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_INVENTARIO_PRODUTO_TB_PRODUTO_BASICO_FK') " & vbNewLine &
               "BEGIN " & vbNewLine &
               "	ALTER TABLE TB_INVENTARIO_PRODUTO " & vbNewLine &
               "		ADD CONSTRAINT TB_INVENTARIO_PRODUTO_TB_PRODUTO_BASICO_FK FOREIGN KEY (COD_PRODUTO) " & vbNewLine &
               "		REFERENCES TB_PRODUTO_BASICO (COD_PRODUTO) " & vbNewLine &
               "END " & vbNewLine
        str &= "IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_PROMO_PRODUTO_TB_PRODUTO_BASICO_FK')" & vbNewLine &
               "BEGIN" & vbNewLine &
               "ALTER TABLE TB_PROMO_PRODUTO" & vbNewLine &
               "	ADD CONSTRAINT TB_PROMO_PRODUTO_TB_PRODUTO_BASICO_FK FOREIGN KEY (COD_PRODUTO)" & vbNewLine &
               "	REFERENCES TB_PRODUTO_BASICO (COD_PRODUTO)" & vbNewLine &
               "END" & vbNewLine
        str &= " IF NOT EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_CONTROLADO_TB_PRODUTO_BASICO_FK')" & vbNewLine &
               " BEGIN" & vbNewLine &
               " 		ALTER TABLE TB_CONTROLADO " & vbNewLine &
               " 			ADD CONSTRAINT TB_CONTROLADO_TB_PRODUTO_BASICO_FK FOREIGN KEY (COD_PRODUTO)" & vbNewLine &
               " 			REFERENCES TB_PRODUTO_BASICO (COD_PRODUTO)" & vbNewLine &
               " END" & vbNewLine
        ' The composite key is re-created column for column against TB_ITENS_MOVIMENTACAO, so both
        ' tables must already hold the new product code in matching rows.
        str &= " IF NOT EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_ITENS_CONTROLADO_TB_ITENS_MOVIMENTACAO_FK')" & vbNewLine &
               " BEGIN" & vbNewLine &
               " 	ALTER TABLE TB_ITENS_CONTROLADO" & vbNewLine &
               " 		ADD CONSTRAINT TB_ITENS_CONTROLADO_TB_ITENS_MOVIMENTACAO_FK FOREIGN KEY(COD_LOJA, " & vbNewLine &
               "                                                                               COD_PRODUTO, " & vbNewLine &
               "                                                                               NRO_MOVIMENTACAO, " & vbNewLine &
               "                                                                               FLG_MOVIMENTACAO, " & vbNewLine &
               "                                                                               DTA_MOVIMENTACAO, " & vbNewLine &
               "                                                                               IDE_SEQFIS)" & vbNewLine &
               " 		REFERENCES TB_ITENS_MOVIMENTACAO (COD_LOJA, " & vbNewLine &
               "                                       COD_PRODUTO, " & vbNewLine &
               "                                       NRO_MOVIMENTACAO, " & vbNewLine &
               "                                       FLG_MOVIMENTACAO, " & vbNewLine &
               "                                       DTA_MOVIMENTACAO, " & vbNewLine &
               "                                       IDE_SEQFIS)" & vbNewLine &
               " END" & vbNewLine
        str &= " IF NOT EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_KIT_TB_PRODUTO_BASICO_FK')" & vbNewLine &
               "                              BEGIN" & vbNewLine &
               "                             		ALTER TABLE TB_KIT " & vbNewLine &
               "                             			ADD CONSTRAINT TB_KIT_TB_PRODUTO_BASICO_FK FOREIGN KEY(COD_PRODUTO)" & vbNewLine &
               "                             			REFERENCES TB_PRODUTO_BASICO (COD_PRODUTO)" & vbNewLine &
               " END" & vbNewLine
        str &= " IF NOT EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_FCP_UF_TB_PRODUTO_FK') " & vbNewLine &
               " BEGIN " & vbNewLine &
               "		ALTER TABLE TB_FCP_UF " & vbNewLine &
               "			ADD CONSTRAINT TB_FCP_UF_TB_PRODUTO_FK FOREIGN KEY (COD_PRODUTO) " & vbNewLine &
               "			REFERENCES TB_PRODUTO_BASICO (COD_PRODUTO) " & vbNewLine &
               " END " & vbNewLine


        Return str

    End Function

    ''' <summary>
    ''' Returns classifications filtered by optional code and description prefix, ordered by
    ''' description. Each row carries PRINCIPAL, which is the principal flag of an operation in the
    ''' given store, or 'N' when there is none.
    ''' </summary>
    Public Shared Function Classificacao(sCodClassificacao As String, sDscClassificacao As String, sCodloja As String) As String

        Dim str As String

        Try

            str = " SELECT" &
            " COD_CLASSIFICACAO, " &
            " DSC_CLASSIFICACAO, " &
            " DTA_ULT_ALTERACAO, " &
            " @PRINCIPAL " &
            " FROM TB_CLASSIFICACAO "

            ' The filters decide between WHERE and AND by searching the text for "WHERE". Until
            ' the placeholder is replaced, the text contains none, so the first filter opens the
            ' clause and the second appends with AND.
            If sCodClassificacao <> String.Empty Then

                If str.IndexOf("WHERE") >= 0 Then

                    str &= " AND COD_CLASSIFICACAO = '" & sCodClassificacao & "' "

                Else

                    str &= " WHERE " &
                    " COD_CLASSIFICACAO = '" & sCodClassificacao & "' "

                End If

            End If

            ' The description filter is a prefix match; for example, "MED" produces LIKE 'MED%'.
            If sDscClassificacao <> String.Empty Then

                If str.IndexOf("WHERE") >= 0 Then

                    str &= " AND DSC_CLASSIFICACAO LIKE '" & sDscClassificacao & "%' "

                Else

                    str &= " WHERE " &
                    " DSC_CLASSIFICACAO LIKE '" & sDscClassificacao & "%' "

                End If

            End If

            str &= " ORDER BY DSC_CLASSIFICACAO "

            ' The @PRINCIPAL placeholder is replaced only after the filters are added, because the
            ' subquery contains its own WHERE. Replacing it earlier would make the IndexOf checks
            ' see that WHERE and start the outer filter with AND. The subquery correlates on
            ' TB_CLASSIFICACAO.COD_CLASSIFICACAO and falls back to 'N' through ISNULL.
            str = str.Replace("@PRINCIPAL", " ISNULL((SELECT TOP 1 FLG_PRINCIPAL " &
             " FROM TB_OPERACAO_FISCAL " &
             " WHERE " &
             " COD_CLASSIFICACAO = TB_CLASSIFICACAO.COD_CLASSIFICACAO AND " &
             " COD_LOJA = '" & sCodloja & "' AND " &
             " FLG_PRINCIPAL = 'S'),'N') AS PRINCIPAL")

            Return str

        Catch ex As Exception

            Return String.Empty

        End Try

    End Function

    ''' <summary>
    ''' Builds a WHERE clause, or an empty string, from the non-empty fields of a PadraoSelecao. The
    ''' Altera_ methods and Altera_DemandaC append it to their statements. Only sTipo "A" or "T"
    ''' produce filters; any other value returns an empty string.
    ''' </summary>
    Public Shared Function Selecao(strutura As ProPublicas.PadraoSelecao, sTipo As String) As String

        Dim str As String

        Try

            str = String.Empty

            ' Each filter checks IndexOf("WHERE") > 0. The first appended fragment starts with a
            ' space, so " WHERE" places the keyword at index 1 and later filters correctly switch
            ' to AND. For example, attribute 1 "10" and group "G" give " WHERE ...COD_ATRIBUTO_1 =
            ' '10'  AND ...COD_GRUPO_PRODUTO = 'G' ".
            If sTipo = "A" OrElse sTipo = "T" Then

                If Not strutura.sAtributo1 = "" Then

                    ' The value "INDETERMINADO" selects products whose attribute 1 is the empty
                    ' string rather than comparing against that word. The same rule holds for
                    ' attribute 2 and the product line.
                    If strutura.sAtributo1 = "INDETERMINADO" Then

                        If str.IndexOf("WHERE") > 0 Then

                            str &= " AND TB_PRODUTO_BASICO.COD_ATRIBUTO_1 = '' "

                        Else

                            str &= " WHERE TB_PRODUTO_BASICO.COD_ATRIBUTO_1 = '' "

                        End If

                    Else

                        If str.IndexOf("WHERE") > 0 Then

                            str &= " AND TB_PRODUTO_BASICO.COD_ATRIBUTO_1 = '" & strutura.sAtributo1 & "' "

                        Else

                            str &= " WHERE TB_PRODUTO_BASICO.COD_ATRIBUTO_1 = '" & strutura.sAtributo1 & "' "

                        End If

                    End If

                End If

                If Not strutura.sAtributo2 = "" Then

                    If strutura.sAtributo2 = "INDETERMINADO" Then

                        If str.IndexOf("WHERE") > 0 Then

                            str &= " AND TB_PRODUTO_BASICO.COD_ATRIBUTO_2 = '' "

                        Else

                            str &= " WHERE TB_PRODUTO_BASICO.COD_ATRIBUTO_2 = '' "

                        End If

                    Else

                        If str.IndexOf("WHERE") > 0 Then

                            str &= " AND TB_PRODUTO_BASICO.COD_ATRIBUTO_2 = '" & strutura.sAtributo2 & "' "

                        Else

                            str &= " WHERE TB_PRODUTO_BASICO.COD_ATRIBUTO_2 = '" & strutura.sAtributo2 & "' "

                        End If

                    End If

                End If

                If Not strutura.sClassificacao = "" Then

                    If str.IndexOf("WHERE") > 0 Then

                        str &= " AND TB_PRODUTO_BASICO.COD_CLASSIFICACAO = '" & strutura.sClassificacao & "' "

                    Else

                        str &= " WHERE TB_PRODUTO_BASICO.COD_CLASSIFICACAO = '" & strutura.sClassificacao & "' "

                    End If

                End If

                ' The two description bounds form an inclusive range compared as strings under the
                ' column's collation; either bound can be given alone.
                If Not strutura.sDescricaode = "" Then

                    If str.IndexOf("WHERE") > 0 Then

                        str &= " AND DSC_PRODUTO >= '" & strutura.sDescricaode & "' "

                    Else

                        str &= " WHERE DSC_PRODUTO >= '" & strutura.sDescricaode & "' "

                    End If

                End If

                If Not strutura.sDescricaoate = "" Then

                    If str.IndexOf("WHERE") > 0 Then

                        str &= " AND DSC_PRODUTO <= '" & strutura.sDescricaoate & "' "

                    Else

                        str &= " WHERE DSC_PRODUTO <= '" & strutura.sDescricaoate & "' "

                    End If

                End If

                If Not strutura.sGrupo = "" Then

                    If str.IndexOf("WHERE") > 0 Then

                        str &= " AND TB_PRODUTO_BASICO.COD_GRUPO_PRODUTO = '" & strutura.sGrupo & "' "

                    Else

                        str &= " WHERE TB_PRODUTO_BASICO.COD_GRUPO_PRODUTO = '" & strutura.sGrupo & "' "

                    End If

                End If

                ' The kit filter names TB_PRODUTO_ESTOQUE, so it only fits statements that have
                ' that table in scope, such as the join in Altera_DemandaC.
                If Not strutura.sKit = "" Then

                    If str.IndexOf("WHERE") > 0 Then

                        str &= " AND TB_PRODUTO_ESTOQUE.FLAG_KIT = '" & strutura.sKit & "' "

                    Else

                        str &= " WHERE TB_PRODUTO_ESTOQUE.FLAG_KIT = '" & strutura.sKit & "' "

                    End If

                End If

                If Not strutura.sLinha = "" Then

                    If strutura.sLinha = "INDETERMINADO" Then

                        If str.IndexOf("WHERE") > 0 Then

                            str &= " AND TB_PRODUTO_BASICO.COD_LINHA_PRODUTO = '' "

                        Else

                            str &= " WHERE TB_PRODUTO_BASICO.COD_LINHA_PRODUTO = '' "

                        End If

                    Else

                        If str.IndexOf("WHERE") > 0 Then

                            str &= " AND TB_PRODUTO_BASICO.COD_LINHA_PRODUTO = '" & strutura.sLinha & "' "

                        Else

                            str &= " WHERE TB_PRODUTO_BASICO.COD_LINHA_PRODUTO = '" & strutura.sLinha & "' "

                        End If

                    End If

                End If

                If Not strutura.sTipo = "" Then

                    If str.IndexOf("WHERE") > 0 Then

                        str &= " AND TB_PRODUTO_BASICO.COD_TIPO_PRODUTO = '" & strutura.sTipo & "' "

                    Else

                        str &= " WHERE TB_PRODUTO_BASICO.COD_TIPO_PRODUTO = '" & strutura.sTipo & "' "

                    End If

                End If

                If Not strutura.sFabricante = "" Then

                    If str.IndexOf("WHERE") > 0 Then

                        str &= " AND TB_PRODUTO_BASICO.COD_FABRICANTE = '" & strutura.sFabricante & "' "

                    Else

                        str &= " WHERE TB_PRODUTO_BASICO.COD_FABRICANTE = '" & strutura.sFabricante & "' "

                    End If

                End If

            End If

            Return str

        Catch ex As Exception

            Return String.Empty

        End Try


    End Function

    ''' <summary>
    ''' Returns every store code and name, ordered by name.
    ''' </summary>
    Public Shared Function Lojas() As String

        Dim str As String = " SELECT " & vbNewLine &
        " COD_LOJA, " & vbNewLine &
        " DSC_LOJA " & vbNewLine &
        " FROM TB_EMPRESAS " & vbNewLine &
        " ORDER BY DSC_LOJA "

        Return str

    End Function

    ''' <summary>
    ''' Returns the next inventory number for a store along with the server's current date. The MAX
    ''' is taken after casting to INT, so existing numbers "7" and "12" give 13 instead of the
    ''' string maximum "7". A store with no inventories gets 0 + 1 = 1, and any number that is not
    ''' numeric makes the cast fail.
    ''' </summary>
    Public Shared Function NroInventario(sCodLoja As String) As String

        Try

            Dim str As String = " SELECT" & vbNewLine &
                                " (ISNULL(MAX(CAST(NRO_INVENTARIO AS INT)),0)+1) AS NRO_INVENTARIO, " & vbNewLine &
                                " GETDATE() AS DATA " & vbNewLine &
                                " FROM TB_INVENTARIO (NOLOCK) " & vbNewLine &
                                " WHERE" & vbNewLine &
                                " COD_LOJA = '" & sCodLoja & "' "

            Return str

        Catch ex As Exception

            Return String.Empty

        End Try

    End Function

    Public Shared Function Codigo_Produto() As String

        Try

            Dim str As String = " SELECT " &
                                " COD_PRODUTO, " &
                                " DSC_PRODUTO " &
                                " FROM TB_PRODUTO_BASICO " &
                                " WHERE " &
                                " COD_PRODUTO = @CODPRODUTO"

            Return str

        Catch ex As Exception

            Return String.Empty

        End Try

    End Function

    ''' <summary>
    ''' Returns a batch that registers a CFOP code only when it is absent, with an empty
    ''' description. Existing codes are left unchanged.
    ''' </summary>
    Public Shared Function CadastraCFOP(sCFOP As String, sFlgCFOP As String, sFlgOperacao As String) As String

        Dim str = " IF NOT EXISTS(SELECT COD_CFOP FROM TB_CFOP " &
                  " WHERE " &
                  " COD_CFOP = '" & sCFOP & "' ) " & vbNewLine &
                  " BEGIN " & vbNewLine

        ' Note the crossing: TIP_CFOP receives sFlgOperacao and FLAG_CFOP receives sFlgCFOP, even
        ' though the arguments arrive in the opposite order.
        str &= "    INSERT INTO TB_CFOP( " & vbNewLine &
               "		   COD_CFOP,  " & vbNewLine &
               "		   DSC_CFOP,  " & vbNewLine &
               " 	   TIP_CFOP,  " & vbNewLine &
               "		   FLAG_CFOP, " & vbNewLine &
               "       DTA_ULT_ALTERACAO) " & vbNewLine &
               "		VALUES ( " & vbNewLine &
               "		'" & sCFOP & "',  " & vbNewLine &
               "		'',  " & vbNewLine &
               "		'" & sFlgOperacao & "',  " & vbNewLine &
               "		'" & sFlgCFOP & "', " & vbNewLine &
               "    GETDATE()) " & vbNewLine

        str &= " END " & vbNewLine

        Return str

    End Function

    ''' <summary>
    ''' Returns a batch that inserts or updates the PIS percentage for a code and flag pair; the
    ''' percentage becomes a dot-decimal literal, so 1,65 becomes 1.65.
    ''' </summary>
    Public Shared Function CadastraPis(sCodPis As String, sFlgPis As String, dPer As Decimal) As String

        Dim str = " IF NOT EXISTS(SELECT COD_PIS FROM TB_PIS " &
            " WHERE " &
            " COD_PIS = '" & sCodPis & "' AND " &
            " FLAG_PIS = '" & sFlgPis & "') " & vbNewLine &
            " BEGIN " & vbNewLine

        str &= " INSERT INTO TB_PIS(COD_PIS, " & vbNewLine &
        " FLAG_PIS, " & vbNewLine &
        " PER_PIS, " & vbNewLine &
        " DTA_ULT_ALTERACAO) " & vbNewLine &
        " VALUES ( '" & sCodPis & "', " & vbNewLine &
        "'" & sFlgPis & "', " & vbNewLine &
        "" & dPer.ToString.Replace(",", ".") & ", " & vbNewLine &
        " GETDATE()) " & vbNewLine

        str &= " END " & vbNewLine &
               " ELSE " & vbNewLine &
               " BEGIN " & vbNewLine

        str &= " UPDATE TB_PIS SET " & vbNewLine &
        " PER_PIS = " & dPer.ToString.Replace(",", ".") & ", " & vbNewLine &
        " DTA_ULT_ALTERACAO = GETDATE() " & vbNewLine &
        " WHERE " & vbNewLine &
        " COD_PIS = '" & sCodPis & "' AND " & vbNewLine &
        " FLAG_PIS = '" & sFlgPis & "'" & vbNewLine

        str &= " END " & vbNewLine

        Return str

    End Function

    ''' <summary>
    ''' Same insert-or-update as CadastraPis, applied to TB_COFINS keyed by code and flag.
    ''' </summary>
    Public Shared Function CadastraCofins(sCodCofins As String, sFlgCofins As String, dPer As Decimal) As String

        Dim str As String = " IF NOT EXISTS(SELECT COD_COFINS FROM TB_COFINS " &
        " WHERE " &
        " COD_COFINS = '" & sCodCofins & "' AND " &
        " FLAG_COFINS = '" & sFlgCofins & "') " & vbNewLine &
        " BEGIN " & vbNewLine

        str &= " INSERT INTO TB_COFINS(COD_COFINS, " & vbNewLine &
        " FLAG_COFINS, " & vbNewLine &
        " PER_COFINS, " & vbNewLine &
        " DTA_ULT_ALTERACAO) " & vbNewLine &
        " VALUES ( '" & sCodCofins & "', " & vbNewLine &
        "'" & sFlgCofins & "', " & vbNewLine &
        "" & dPer.ToString.Replace(",", ".") & ", " & vbNewLine &
        " GETDATE()) " & vbNewLine

        str &= " END " & vbNewLine &
        " ELSE " & vbNewLine &
        " BEGIN " & vbNewLine

        str &= " UPDATE TB_COFINS SET " & vbNewLine &
        " PER_COFINS = " & dPer.ToString.Replace(",", ".") & ", " & vbNewLine &
        " DTA_ULT_ALTERACAO = GETDATE() " & vbNewLine &
        " WHERE " & vbNewLine &
        " COD_COFINS = '" & sCodCofins & "' AND " & vbNewLine &
        " FLAG_COFINS = '" & sFlgCofins & "'" & vbNewLine

        str &= " END " & vbNewLine

        Return str

    End Function

    ''' <summary>
    ''' Returns an UPDATE that sets the status and store on every TB_REDUCAO row of the product. The
    ''' WHERE filters only by product, so rows of all stores and UFs receive the given store code.
    ''' </summary>
    Public Shared Function AtivaReducao(sCodProd As String, sCodLoja As String, sStatus As String) As String

        Try

            Dim str As String = " UPDATE TB_REDUCAO SET " & vbNewLine &
            " STS_REDUCAO = '" & sStatus & "', " & vbNewLine &
            " DTA_ULT_ALTERACAO = GETDATE(), " & vbNewLine &
            " COD_LOJA = '" & sCodLoja & "' " & vbNewLine &
            " WHERE " & vbNewLine &
            " COD_PRODUTO = '" & sCodProd & "'" & vbNewLine

            Return str

        Catch ex As Exception

            Return String.Empty

        End Try

    End Function

    ''' <summary>
    ''' Returns a product's tax reductions in a store, with UF and tax descriptions and empty or
    ''' zero defaults for missing values. The condition on TB_REDUCAO.COD_LOJA drops the LEFT JOIN
    ''' rows that have no reduction, so a product without reductions in that store returns nothing.
    ''' </summary>
    Public Shared Function Reducao(sCodProduto As String, sCodLoja As String) As String

        Try

            Dim str As String = " SELECT  " & vbNewLine &
                                " TB_PRODUTO_BASICO.COD_PRODUTO, " & vbNewLine &
                                " TB_REDUCAO.COD_LOJA, " & vbNewLine &
                                " ISNULL(TB_REDUCAO.PER_REDUCAO, 0) AS PER_REDUCAO, " & vbNewLine &
                                " ISNULL(TB_REDUCAO.PER_TRIBUTACAO,0) AS PER_TRIBUTACAO, " & vbNewLine &
                                " ISNULL(TB_REDUCAO.COD_TRIBUTACAO,'') AS COD_TRIBUTACAO, " & vbNewLine &
                                " ISNULL(TB_REDUCAO.COD_SITUACAO,'') AS COD_SITUACAO, " & vbNewLine &
                                " ISNULL(TB_REDUCAO.UF,'') AS UF, " & vbNewLine &
                                " ISNULL(TB_UF.DSC_UF,'') AS DSC_UF, " & vbNewLine &
                                " ISNULL(TB_TRIBUTACAO.DSC_TRIBUTACAO,'') AS DSC_TRIBUTACAO " & vbNewLine &
                                " FROM TB_PRODUTO_BASICO " & vbNewLine &
                                " LEFT OUTER JOIN TB_REDUCAO ON " & vbNewLine &
                                " TB_REDUCAO.COD_PRODUTO = TB_PRODUTO_BASICO.COD_PRODUTO " & vbNewLine &
                                " LEFT OUTER JOIN TB_UF ON " & vbNewLine &
                                " TB_UF.UF = TB_REDUCAO.UF " & vbNewLine &
                                " LEFT OUTER JOIN TB_TRIBUTACAO ON " & vbNewLine &
                                " TB_TRIBUTACAO.COD_TRIBUTACAO = TB_REDUCAO.COD_TRIBUTACAO " & vbNewLine &
                                " WHERE " & vbNewLine &
                                " TB_PRODUTO_BASICO.COD_PRODUTO = '" & sCodProduto & "' AND " & vbNewLine &
                                " TB_REDUCAO.COD_LOJA = '" & sCodLoja & "' " & vbNewLine

            Return str

        Catch ex As Exception

            Return String.Empty

        End Try

    End Function

    ''' <summary>
    ''' Overload keyed by product and store only. It inserts an active reduction or updates its
    ''' percentage, filling situation, tax code and tax percentage from a principal fiscal operation
    ''' of the store.
    ''' </summary>
    Public Shared Function AtualizaReducao(sCodProd As String, sCodLoja As String, dReducao As Decimal) As String

        Try
            Dim str = " IF NOT EXISTS (SELECT COD_PRODUTO FROM TB_REDUCAO " &
                      " WHERE " &
                      " COD_PRODUTO = '" & sCodProd & "' AND " &
                      " COD_LOJA = '" & sCodLoja & "') " & vbNewLine &
                      " BEGIN " & vbNewLine

            ' Each subquery takes the TOP 1 value from an operation with FLG_PRINCIPAL = 'S' in
            ' the store. When it finds nothing or a NULL, ISNULL supplies '060', 'F' and 0 in that
            ' order. The UPDATE branch below repeats the same three subqueries.
            str &= " INSERT INTO TB_REDUCAO( " & vbNewLine &
                   " COD_PRODUTO, " & vbNewLine &
                   " STS_REDUCAO, " & vbNewLine &
                   " PER_REDUCAO, " & vbNewLine &
                   " COD_LOJA , " & vbNewLine &
                   " COD_SITUACAO, " & vbNewLine &
                   " COD_TRIBUTACAO, " & vbNewLine &
                   " PER_TRIBUTACAO, " & vbNewLine &
                   " DTA_ULT_ALTERACAO) " & vbNewLine &
                   " VALUES( " & vbNewLine &
                   "'" & sCodProd & "', " & vbNewLine &
                   "'A' , " & vbNewLine &
                   "" & dReducao.ToString.Replace(",", ".") & ", " & vbNewLine &
                   "'" & sCodLoja & "', " & vbNewLine &
                   "ISNULL((SELECT TOP 1 O.COD_SITUACAO FROM TB_PRODUTO_BASICO P  " & vbNewLine &
                   "							 LEFT OUTER JOIN TB_OPERACAO_FISCAL O ON  " & vbNewLine &
                   "							 O.COD_CLASSIFICACAO = P.COD_CLASSIFICACAO " & vbNewLine &
                   "							 WHERE  " & vbNewLine &
                   "							 FLG_PRINCIPAL = 'S' AND  " & vbNewLine &
                   "							 COD_LOJA = '" & sCodLoja & "' ),'060'), " & vbNewLine &
                   "ISNULL((SELECT TOP 1 O.COD_TRIBUTACAO FROM TB_PRODUTO_BASICO P  " & vbNewLine &
                   "							 LEFT OUTER JOIN TB_OPERACAO_FISCAL O ON  " & vbNewLine &
                   "							 O.COD_CLASSIFICACAO = P.COD_CLASSIFICACAO " & vbNewLine &
                   "							 WHERE  " & vbNewLine &
                   "							 FLG_PRINCIPAL = 'S' AND  " & vbNewLine &
                   "							 COD_LOJA = '" & sCodLoja & "' ),'F'), " & vbNewLine &
                   "ISNULL((SELECT TOP 1 O.PER_TRIBUTACAO FROM TB_PRODUTO_BASICO P  " & vbNewLine &
                   "							 LEFT OUTER JOIN TB_OPERACAO_FISCAL O ON  " & vbNewLine &
                   "							 O.COD_CLASSIFICACAO = P.COD_CLASSIFICACAO " & vbNewLine &
                   "							 WHERE  " & vbNewLine &
                   "							 FLG_PRINCIPAL = 'S' AND  " & vbNewLine &
                   "							 COD_LOJA = '" & sCodLoja & "' ),0), " & vbNewLine &
                   " GETDATE()) " & vbNewLine

            str &= " END " & vbNewLine &
                   " ELSE " & vbNewLine &
                   " BEGIN " & vbNewLine

            str &= " UPDATE TB_REDUCAO SET " & vbNewLine &
                   " PER_REDUCAO = " & dReducao.ToString.Replace(",", ".") & ", " & vbNewLine &
                   " DTA_ULT_ALTERACAO = GETDATE(), " & vbNewLine &
                   " COD_SITUACAO = ISNULL((SELECT TOP 1 O.COD_SITUACAO FROM TB_PRODUTO_BASICO P  " & vbNewLine &
                   " LEFT OUTER JOIN TB_OPERACAO_FISCAL O ON  " & vbNewLine &
                   " O.COD_CLASSIFICACAO = P.COD_CLASSIFICACAO " & vbNewLine &
                   " WHERE  " & vbNewLine &
                   " FLG_PRINCIPAL = 'S' AND  " & vbNewLine &
                   " COD_LOJA = '" & sCodLoja & "' ),'060'), " & vbNewLine &
                   " COD_TRIBUTACAO = ISNULL((SELECT TOP 1 O.COD_TRIBUTACAO FROM TB_PRODUTO_BASICO P  " & vbNewLine &
                   " LEFT OUTER JOIN TB_OPERACAO_FISCAL O ON  " & vbNewLine &
                   " O.COD_CLASSIFICACAO = P.COD_CLASSIFICACAO " & vbNewLine &
                   " WHERE  " & vbNewLine &
                   " FLG_PRINCIPAL = 'S' AND  " & vbNewLine &
                   " COD_LOJA = '" & sCodLoja & "' ),'F'), " & vbNewLine &
                   " PER_TRIBUTACAO = ISNULL((SELECT TOP 1 O.PER_TRIBUTACAO FROM TB_PRODUTO_BASICO P  " & vbNewLine &
                   " LEFT OUTER JOIN TB_OPERACAO_FISCAL O ON  " & vbNewLine &
                   " O.COD_CLASSIFICACAO = P.COD_CLASSIFICACAO " & vbNewLine &
                   " WHERE  " & vbNewLine &
                   " FLG_PRINCIPAL = 'S' AND  " & vbNewLine &
                   " COD_LOJA = '" & sCodLoja & "' ),0) " & vbNewLine &
                   " WHERE " & vbNewLine &
                   " COD_PRODUTO = '" & sCodProd & "' AND " & vbNewLine &
                   " COD_LOJA = '" & sCodLoja & "' " & vbNewLine

            str &= " END " & vbNewLine

            Return str

        Catch ex As Exception

            Return String.Empty

        End Try

    End Function

    ''' <summary>
    ''' Overload keyed by product, store and UF. It writes an active reduction with a NULL
    ''' situation, an empty tax code and a zero tax percentage, first trying to update and inserting
    ''' only when no row was updated.
    ''' </summary>
    Public Shared Function AtualizaReducao(sCodProd As String, sCodLoja As String, sUf As String, dReducao As Decimal) As String

        Dim str As String = ""

        Try

            ' UPDLOCK with SERIALIZABLE holds a key-range lock on the product, store and UF, so
            ' another session cannot insert the same key between this UPDATE and the INSERT. The
            ' locks last until the enclosing transaction ends, so the guarantee holds across both
            ' statements only when the caller runs the batch inside one transaction.
            str &= " UPDATE TB_REDUCAO with (updlock,serializable) SET " & vbNewLine &
                " sts_reducao = 'A', " & vbNewLine &
                " cod_situacao = null, " & vbNewLine &
                " cod_tributacao = '', " & vbNewLine &
                " per_tributacao = 0, " & vbNewLine &
                " PER_REDUCAO = " & dReducao.ToString.Replace(",", ".") & ", " & vbNewLine &
                " DTA_ULT_ALTERACAO = GETDATE() " & vbNewLine &
                " WHERE " & vbNewLine &
                " COD_PRODUTO = '" & sCodProd & "' AND " & vbNewLine &
                " COD_LOJA = '" & sCodLoja & "' AND " & vbNewLine &
                " UF = '" & sUf & "' " & vbNewLine &
                " " & vbNewLine

            ' @@ROWCOUNT reflects the immediately preceding statement. The check must stay
            ' directly after the UPDATE: 0 means no row had this key and the INSERT runs, while 1
            ' or more skips it.
            str &= " IF @@rowcount = 0 " &
                   " BEGIN " & vbNewLine

            str &= " INSERT INTO TB_REDUCAO( " & vbNewLine &
                   " COD_PRODUTO, " & vbNewLine &
                   " STS_REDUCAO, " & vbNewLine &
                   " PER_REDUCAO, " & vbNewLine &
                   " COD_LOJA , " & vbNewLine &
                   " COD_SITUACAO, " & vbNewLine &
                   " COD_TRIBUTACAO, " & vbNewLine &
                   " PER_TRIBUTACAO, " & vbNewLine &
                   " UF, " & vbNewLine &
                   " DTA_ULT_ALTERACAO) " & vbNewLine &
                   " VALUES( " & vbNewLine &
                   "'" & sCodProd & "', " & vbNewLine &
                   "'A' , " & vbNewLine &
                   "" & dReducao.ToString.Replace(",", ".") & ", " & vbNewLine &
                   "'" & sCodLoja & "', " & vbNewLine &
                   "NULL, " & vbNewLine &
                   "'', " & vbNewLine &
                   "0, " & vbNewLine &
                   "'" & sUf & "'," & vbNewLine &
                   " GETDATE()) " & vbNewLine

            str &= " END " & vbNewLine & " " & vbNewLine

            Return str

        Catch ex As Exception

            Return String.Empty

        End Try

    End Function

    ''' <summary>
    ''' Overload keyed by product, store, UF, tax code and tax percentage. Because the tax values
    ''' are part of the key, a different tax code or percentage creates a new row instead of
    ''' changing an existing one.
    ''' </summary>
    Public Shared Function AtualizaReducao(sCodProd As String, sCodLoja As String, dReducao As Decimal, dTrib As Decimal,
                                           sCodTrib As String, sUf As String) As String

        Try

            ' The tax percentage is compared as a dot-decimal literal, so 18 matches a stored
            ' 18.00; the comparison is numeric.
            Dim str As String = " IF NOT EXISTS (SELECT COD_PRODUTO FROM TB_REDUCAO " &
            " WHERE " &
            " COD_PRODUTO = '" & sCodProd & "' AND " &
            " COD_LOJA = '" & sCodLoja & "' AND " &
            " COD_TRIBUTACAO = '" & sCodTrib & "' AND " &
            " UF = '" & sUf & "' AND " & vbNewLine &
            " PER_TRIBUTACAO = " & dTrib.ToString.Replace(",", ".") & ") " & vbNewLine &
            " BEGIN " & vbNewLine

            str &= " INSERT INTO TB_REDUCAO( " & vbNewLine &
            " COD_PRODUTO, " & vbNewLine &
            " STS_REDUCAO, " & vbNewLine &
            " PER_REDUCAO, " & vbNewLine &
            " COD_LOJA , " & vbNewLine &
            " COD_SITUACAO, " & vbNewLine &
            " COD_TRIBUTACAO, " & vbNewLine &
            " PER_TRIBUTACAO, " & vbNewLine &
            " UF, " & vbNewLine &
            " DTA_ULT_ALTERACAO) " & vbNewLine &
            " VALUES( " & vbNewLine &
            "'" & sCodProd & "', " & vbNewLine &
            "'A' , " & vbNewLine &
            "" & dReducao.ToString.Replace(",", ".") & ", " & vbNewLine &
            "'" & sCodLoja & "', " & vbNewLine &
            "NULL, " & vbNewLine &
            "'" & sCodTrib & "', " & vbNewLine &
            "" & dTrib.ToString.Replace(",", ".") & ", " & vbNewLine &
            "'" & sUf & "'," & vbNewLine &
            " GETDATE()) " & vbNewLine

            str &= " END " & vbNewLine &
                   " ELSE " & vbNewLine &
                   " BEGIN " & vbNewLine

            ' The UPDATE filters on the same values it writes to COD_TRIBUTACAO and
            ' PER_TRIBUTACAO, so in practice only PER_REDUCAO, the date and the cleared situation
            ' change.
            str &= " UPDATE TB_REDUCAO SET " & vbNewLine &
            " PER_REDUCAO = " & dReducao.ToString.Replace(",", ".") & ", " & vbNewLine &
            " DTA_ULT_ALTERACAO = GETDATE(), " & vbNewLine &
            " COD_SITUACAO = NULL, " & vbNewLine &
            " COD_TRIBUTACAO = '" & sCodTrib & "', " & vbNewLine &
            " PER_TRIBUTACAO = " & dTrib.ToString.Replace(",", ".") & vbNewLine &
            " WHERE " & vbNewLine &
            " COD_PRODUTO = '" & sCodProd & "' AND " & vbNewLine &
            " COD_LOJA = '" & sCodLoja & "' AND " & vbNewLine &
            " COD_TRIBUTACAO = '" & sCodTrib & "' AND " & vbNewLine &
            " UF = '" & sUf & "' AND " & vbNewLine &
            " PER_TRIBUTACAO = " & dTrib.ToString.Replace(",", ".") & vbNewLine

            str &= " END " & vbNewLine

            Return str

        Catch ex As Exception

            Return String.Empty

        End Try

    End Function

    ''' <summary>
    ''' Returns the details linked to the bound product from TB_PRODUTO_RELACIONA, with the
    ''' description, status and note of each detail; detail columns are NULL when the code has no
    ''' entry in TB_PRODUTO_DETALHE.
    ''' </summary>
    Public Shared Function Detalhe() As String

        Dim str As String = " SELECT " & vbNewLine &
        " TB_PRODUTO_RELACIONA.COD_PRODUTO, " & vbNewLine &
        " TB_PRODUTO_RELACIONA.COD_DETALHE, " & vbNewLine &
        " TB_PRODUTO_RELACIONA.FLAG_DETALHE, " & vbNewLine &
        " TB_PRODUTO_RELACIONA.QTA_DETALHE, " & vbNewLine &
        " TB_PRODUTO_RELACIONA.DTA_ULT_DETALHE, " & vbNewLine &
        " TB_PRODUTO_RELACIONA.QTD_DURACAO, " & vbNewLine &
        " TB_PRODUTO_DETALHE.DSC_DETALHE, " & vbNewLine &
        " TB_PRODUTO_DETALHE.STATUS_DETALHE, " & vbNewLine &
        " TB_PRODUTO_DETALHE.DSC_OBS1 " & vbNewLine &
        " FROM TB_PRODUTO_RELACIONA  " & vbNewLine &
        " LEFT OUTER JOIN TB_PRODUTO_DETALHE ON " & vbNewLine &
        " TB_PRODUTO_RELACIONA.COD_DETALHE = TB_PRODUTO_DETALHE.COD_DETALHE  " & vbNewLine &
        " WHERE  " & vbNewLine &
        " TB_PRODUTO_RELACIONA.COD_PRODUTO = @CODPRODUTO  " & vbNewLine

        Return str

    End Function

    Public Shared Function Atualizar_Detalhe() As String

        Try

            Dim str As String = " update tb_produto_relaciona set " &
            " COD_PRODUTO = @CODPRODUTO, " &
            " cod_detalhe = @CODDETALHE, " &
            " flag_detalhe = @FLAG , " &
            " qta_detalhe = @QTD , " &
            " QTD_DURACAO = @QTDDURACAO, " & vbNewLine &
            " dta_ult_alteracao = getdate() " &
            " WHERE " &
            " COD_PRODUTO = @CODPRODUTO " & vbNewLine

            Return str

        Catch ex As Exception

            Return String.Empty

        End Try

    End Function

    ''' <summary>
    ''' Returns an INSERT of one product-detail relation from bound parameters, stamping the current
    ''' date; it does no duplicate check.
    ''' </summary>
    Public Shared Function Inserir_Detalhe() As String

        Try

            Dim str As String = " Insert into tb_produto_relaciona( " &
            " COD_PRODUTO, " &
            " cod_detalhe, " &
            " flag_detalhe, " &
            " qta_detalhe, " &
            " QTD_DURACAO, " &
            " dta_ult_alteracao ) " &
            " values( " &
            " @CODPRODUTO, " &
            " @CODDETALHE, " &
            " @FLAG, " &
            " @QTD, " &
            " @QTDDURACAO, " &
            " getdate())"

            Return str

        Catch ex As Exception

            Return String.Empty

        End Try

    End Function

    ''' <summary>
    ''' Returns every product, in every store, that uses the given alternative code, with the
    ''' manufacturer's trade name, ordered by that name and then by product code.
    ''' </summary>
    Public Shared Function CodigoAlternativo(sCodAlternativo As String) As String

        Try

            Dim str As String = "SELECT " & vbNewLine &
                                " TB_CODIGO_ALTERNATIVO.COD_PRODUTO, " & vbNewLine &
                                " TB_CODIGO_ALTERNATIVO.COD_ALTERNATIVO, " & vbNewLine &
                                " TB_CODIGO_ALTERNATIVO.DSC_ALTERNATIVO, " & vbNewLine &
                                " TB_CODIGO_ALTERNATIVO.COD_FABRICANTE, " & vbNewLine &
                                " TB_CODIGO_ALTERNATIVO.COD_LOJA, " & vbNewLine &
                                " TB_CODIGO_ALTERNATIVO.STATUS_ALTERNATIVO, " & vbNewLine &
                                " TB_CODIGO_ALTERNATIVO.DTA_ULT_ALTERACAO, " & vbNewLine &
                                " TB_FABRICANTE.DSC_FANTASIA " & vbNewLine &
                                " FROM TB_CODIGO_ALTERNATIVO " & vbNewLine &
                                " LEFT OUTER JOIN TB_FABRICANTE ON " & vbNewLine &
                                " TB_FABRICANTE.COD_FABRICANTE = TB_CODIGO_ALTERNATIVO.COD_FABRICANTE " & vbNewLine &
                                " WHERE " & vbNewLine &
                                " COD_ALTERNATIVO = '" & sCodAlternativo & "' " & vbNewLine &
                                " ORDER BY  TB_FABRICANTE.DSC_FANTASIA, TB_CODIGO_ALTERNATIVO.COD_PRODUTO "

            Return str

        Catch ex As Exception

            Return String.Empty

        End Try

    End Function

    ''' <summary>
    ''' Returns a DELETE of one alternative-code row identified by product, code, manufacturer and
    ''' store.
    ''' </summary>
    Public Shared Function Delete_Codigo_Alternativo(sCodProd As String, sCodAlt As String, sCodFab As String,
                                                     sCodLoja As String) As String

        Try

            Dim str As String = " DELETE TB_CODIGO_ALTERNATIVO " &
            " WHERE " &
            " COD_PRODUTO = '" & sCodProd & "' AND " &
            " COD_ALTERNATIVO = '" & sCodAlt & "' AND " &
            " COD_FABRICANTE = '" & sCodFab & "' AND " &
            " COD_LOJA = '" & sCodLoja & "' "

            Return str

        Catch ex As Exception

            Return String.Empty

        End Try

    End Function

    ''' <summary>
    ''' Returns a batch that removes a product from a promotion and then logs the removal in
    ''' TB_DELETADO, with flag 'M', once per store in sCodLoja. An empty array produces only the
    ''' DELETE. A Nothing array raises on Length and the Catch returns an empty string.
    ''' </summary>
    Public Shared Function DelPromoProd(sCodLoja As String(), bQtd As Boolean) As String

        Dim str As String

        Try

            ' When bQtd is True the row is also identified by the buy and pay quantities, so only
            ' that quantity rule of the promotion is removed.
            If bQtd Then

                str = " DELETE  TB_PROMO_PRODUTO " &
                " WHERE " &
                " COD_PRODUTO = @CODPRO AND " &
                " COD_PROMOCAO = @CODPROMO AND " & vbNewLine &
                " QTD_COMPRE = @QTDCOMPRE AND " & vbNewLine &
                " QTD_PAGUE = @QTDPAGUE "

            Else

                str = " DELETE  TB_PROMO_PRODUTO " &
                " WHERE " &
                " COD_PRODUTO = @CODPRO AND " &
                " COD_PROMOCAO = @CODPROMO " & vbNewLine

            End If

            ' One log block is added per store code; the store is quoted into the text while the
            ' promotion and product come from the bound parameters @CODPROMO and @CODPRO.
            For i As Integer = 0 To sCodLoja.Length - 1

                If bQtd Then

                    ' The quantities are joined as @QTDCOMPRE + ';' + @QTDPAGUE, which requires
                    ' both parameters to be bound as character types for + to concatenate. For
                    ' example, '3' and '2' are stored as '3;2' and compared in that same form in
                    ' the duplicate check.
                    str &= " IF NOT EXISTS ( SELECT COD_DELETADO FROM TB_DELETADO " &
                    " WHERE " &
                    " FLG_DELETADO = 'M' AND " &
                    " COD_AUXILIAR = @CODPRO AND " &
                    " COD_DELETADO = @CODPROMO AND " &
                    " COD_AUXILIAR_1 = (@QTDCOMPRE + ';' + @QTDPAGUE) AND " & vbNewLine &
                    " COD_LOJA = '" & sCodLoja(i) & "' ) " & vbNewLine &
                    " BEGIN " & vbNewLine &
                    "          INSERT INTO TB_DELETADO( " & vbNewLine &
                    "                      COD_DELETADO, " & vbNewLine &
                    "                      FLG_DELETADO, " & vbNewLine &
                    "                      IDE_SEQFIS, " & vbNewLine &
                    "                      COD_LOJA, " & vbNewLine &
                    "                      COD_AUXILIAR, " & vbNewLine &
                    "                      COD_AUXILIAR_1, " & vbNewLine &
                    "                      DTA_DELETADO) " & vbNewLine &
                    "                         VALUES( " & vbNewLine &
                    "                      @CODPROMO, " & vbNewLine &
                    "                      'M', " & vbNewLine &
                    "                      1, " & vbNewLine &
                    "                      '" & sCodLoja(i) & "', " & vbNewLine &
                    "                      @CODPRO, " & vbNewLine &
                    "                      (@QTDCOMPRE + ';' + @QTDPAGUE) ," & vbNewLine &
                    "                      GETDATE()) " & vbNewLine &
                    " END " & vbNewLine

                Else

                    str &= " IF NOT EXISTS ( SELECT COD_DELETADO FROM TB_DELETADO " &
                    " WHERE " &
                    " FLG_DELETADO = 'M' AND " &
                    " COD_AUXILIAR = @CODPRO AND " &
                    " COD_DELETADO = @CODPROMO AND " &
                    " COD_LOJA = '" & sCodLoja(i) & "' ) " & vbNewLine &
                    " BEGIN " & vbNewLine &
                    "          INSERT INTO TB_DELETADO( " & vbNewLine &
                    "                      COD_DELETADO, " & vbNewLine &
                    "                      FLG_DELETADO, " & vbNewLine &
                    "                      IDE_SEQFIS, " & vbNewLine &
                    "                      COD_LOJA, " & vbNewLine &
                    "                      COD_AUXILIAR, " & vbNewLine &
                    "                      DTA_DELETADO) " & vbNewLine &
                    "                         VALUES( " & vbNewLine &
                    "                      @CODPROMO, " & vbNewLine &
                    "                      'M', " & vbNewLine &
                    "                      1, " & vbNewLine &
                    "                      '" & sCodLoja(i) & "', " & vbNewLine &
                    "                      @CODPRO, " & vbNewLine &
                    "                      GETDATE()) " & vbNewLine &
                    " END " & vbNewLine

                End If

            Next

            Return str

        Catch ex As Exception

            Return String.Empty

        End Try

    End Function

    ''' <summary>
    ''' Returns two result sets in one batch: the share and table flags of the bound promotion,
    ''' followed by every store code.
    ''' </summary>
    Public Shared Function Promocao() As String

        Try

            Dim str As String = " SELECT FLAG_SHARE, FLAG_TABELA FROM TB_PROMOCAO WHERE COD_PROMOCAO = @CODPROMO " & vbNewLine

            str &= " SELECT COD_LOJA FROM TB_EMPRESAS " & vbNewLine

            Return str

        Catch ex As Exception

            Return String.Empty

        End Try

    End Function

    ''' <summary>
    ''' Returns NRO_CNPJ from TB_CLIENTE when a client with the bound CNPJ exists; an empty result
    ''' means none exists.
    ''' </summary>
    Public Shared Function RemotoLoja() As String

        Dim str As String = " SELECT " & vbNewLine &
        " NRO_CNPJ " & vbNewLine &
        " FROM TB_CLIENTE " & vbNewLine &
        " WHERE " & vbNewLine &
        " NRO_CNPJ = @NROCNPJ " & vbNewLine

        Return str

    End Function

    ''' <summary>
    ''' Returns the stock of one product in each store that has a stock row, with NULL quantities
    ''' reported as 0.
    ''' </summary>
    Public Shared Function QtdEmpresas(sCodProd As String) As String

        Dim str As String = " SELECT " & vbNewLine &
           " COD_LOJA, " & vbNewLine &
           " ISNULL(QTA_ESTOQUE,0) QTA_ESTOQUE " & vbNewLine &
           " FROM TB_PRODUTO_ESTOQUE " & vbNewLine &
           " WHERE " & vbNewLine &
           " COD_PRODUTO = '" & sCodProd & "'"

        Return str

    End Function

    ''' <summary>
    ''' Returns a DELETE of the FCP rate for one product and UF.
    ''' </summary>
    Public Shared Function DeletaFcp(sCodProduto As String, sUf As String) As String

        Dim str As String = " DELETE  TB_FCP_UF " &
        " WHERE " &
        " COD_PRODUTO = '" & sCodProduto & "' AND " &
        " UF = '" & sUf & "'" & vbNewLine

        Return str

    End Function

    ''' <summary>
    ''' Returns the FCP rates of a product, with NULL percentages reported as 0.
    ''' </summary>
    Public Shared Function SelectFcp(sCodProd As String, sUf As String) As String

        Dim str As String = " SELECT " & vbNewLine &
           " COD_PRODUTO, " & vbNewLine &
           " UF, " & vbNewLine &
           " ISNULL(PER_FCP,0) AS PER_FCP " & vbNewLine &
           " FROM TB_FCP_UF " & vbNewLine &
           " WHERE " & vbNewLine &
           " COD_PRODUTO = '" & sCodProd & "' " & vbNewLine

        ' An empty UF lists all UFs of the product in UF order; a non-empty one narrows the list
        ' to that single UF.
        If Not sUf = String.Empty Then

            str &= " AND UF = '" & sUf & "' " & vbNewLine

        End If

        str &= " ORDER BY UF " & vbNewLine

        Return str

    End Function

    ''' <summary>
    ''' Returns an UPDATE of the calculated demand on stock rows joined to their basic product and
    ''' filtered by the selection and the store. The store condition is appended with AND, which
    ''' relies on Selecao having already opened a WHERE clause.
    ''' </summary>
    Public Shared Function Altera_DemandaC(dDemanda As Decimal, oSel As ProPublicas.PadraoSelecao, sCodLoja As String) As String

        Dim str As String

        Try

            str = " UPDATE TB_PRODUTO_ESTOQUE SET " & vbNewLine &
            " QTA_DEMANDA_CALCULADA =" & dDemanda.ToString.Replace(",", ".") & " " & vbNewLine &
            " FROM TB_PRODUTO_ESTOQUE" & vbNewLine &
            " LEFT OUTER JOIN  TB_PRODUTO_BASICO ON" & vbNewLine &
            " TB_PRODUTO_BASICO.COD_PRODUTO = TB_PRODUTO_ESTOQUE.COD_PRODUTO " & vbNewLine

            ' The FROM ... LEFT JOIN puts both TB_PRODUTO_ESTOQUE and TB_PRODUTO_BASICO in scope,
            ' so every Selecao filter, including the kit flag, resolves here.
            str &= Selecao(oSel, "A")

            str &= " AND TB_PRODUTO_ESTOQUE.COD_LOJA = '" & sCodLoja & "'"

            Return str

        Catch ex As Exception

            Return String.Empty

        End Try

    End Function

    ''' <summary>
    ''' Returns the calculated demand of the bound product and store, with NULL reported as 0. The
    ''' function declares no return type, so the caller receives the string as Object.
    ''' </summary>
    Public Shared Function SelectDemandaC()

        Try

            Dim str As String = " SELECT " &
            " ISNULL(QTA_DEMANDA_CALCULADA,0) AS QTA_DEMANDA_CALCULADA" &
            " FROM TB_PRODUTO_ESTOQUE " &
            " WHERE " &
            " COD_PRODUTO = @CODPRODUTO AND " &
            " COD_LOJA = @CODLOJA"

            Return str

        Catch ex As Exception

            Return String.Empty

        End Try

    End Function

    ''' <summary>
    ''' Returns an UPDATE of the calculated demand for the bound product and store that also stamps
    ''' DTA_ULT_ALTERACAO.
    ''' </summary>
    Public Shared Function UpdateDemandaC() As String

        Try

            Dim str As String = " UPDATE TB_PRODUTO_ESTOQUE SET " &
            " QTA_DEMANDA_CALCULADA=@QTADEMANDACALCULADA, " &
            " DTA_ULT_ALTERACAO=GETDATE() " &
            " FROM TB_PRODUTO_ESTOQUE " &
            " WHERE " &
            " COD_PRODUTO = @CODPRODUTO AND " &
            " COD_LOJA = @CODLOJA"

            Return str

        Catch ex As Exception

            Return String.Empty

        End Try

    End Function

    ''' <summary>
    ''' Returns the fiscal data of a product for a regime and UF from TB_DADOS_PRODUTOS, with PIS
    ''' and COFINS percentages and MVA rates. The PIS and COFINS joins match code, flag and UF, so a
    ''' rate registered without that UF yields 0 through ISNULL.
    ''' </summary>
    Public Shared Function PesquisaDadosRemoto(sCodProd As String, sUf As String, sRegime As String) As String

        Try

            Dim str As String = " SELECT  " & vbNewLine &
            " DP.COD_PRODUTO, " & vbNewLine &
             " DP.UF, " & vbNewLine &
             " DP.FLG_OPERACAO, " & vbNewLine &
             " DP.COD_REGIME, " & vbNewLine &
             " DP.COD_PIS, " & vbNewLine &
             " DP.COD_COFINS, " & vbNewLine &
             " DP.COD_SITUACAO, " & vbNewLine &
             " ISNULL(DP.PER_SITUACAO,0) AS PER_SITUACAO, " & vbNewLine &
             " DP.COD_ORIGEM, " & vbNewLine &
             " DP.COD_TRIBUTACAO, " & vbNewLine &
             " ISNULL(DP.PER_TRIBUTACAO,0) AS PER_TRIBUTACAO, " & vbNewLine &
             " ISNULL(DP.VLR_IPI,0) AS VLR_IPI, " & vbNewLine &
             " DP.COD_MVA, " & vbNewLine &
             " DP.FLG_PIS, " & vbNewLine &
             " DP.FLG_COFINS, " & vbNewLine &
             " ISNULL(P.PER_PIS,0) AS PER_PIS, " & vbNewLine &
             " ISNULL(C.PER_COFINS,0) AS PER_COFINS, " & vbNewLine &
             " M.DSC_MVA, " & vbNewLine &
             " ISNULL(M.PER_ESTADUAL,0) AS PER_ESTADUAL, " & vbNewLine &
             " ISNULL(M.PER_INTER_ESTADUAL,0) AS PER_INTER_ESTADUAL " & vbNewLine &
             " FROM TB_DADOS_PRODUTOS DP " & vbNewLine &
             " LEFT OUTER JOIN TB_PIS P ON " & vbNewLine &
             " P.COD_PIS = DP.COD_PIS AND " & vbNewLine &
             " P.FLAG_PIS = DP.FLG_PIS AND " & vbNewLine &
             " P.UF = DP.UF " & vbNewLine &
             " LEFT OUTER JOIN TB_COFINS C ON " & vbNewLine &
             " C.COD_COFINS = DP.COD_COFINS AND " & vbNewLine &
             " C.FLAG_COFINS = DP.FLG_COFINS AND " & vbNewLine &
             " C.UF = DP.UF " & vbNewLine &
             " LEFT OUTER JOIN TB_MVA M ON " & vbNewLine &
             " M.COD_MVA = DP.COD_MVA " & vbNewLine &
             " WHERE " & vbNewLine &
             " DP.COD_PRODUTO = '" & sCodProd & "' AND " & vbNewLine &
             " DP.COD_REGIME = '" & sRegime & "' AND " & vbNewLine &
             " DP.UF = '" & sUf & "' " & vbNewLine

            Return str

        Catch ex As Exception

            Return String.Empty

        End Try

    End Function

    ''' <summary>
    ''' Returns an insert-or-update of the remote fiscal record keyed by store, product, FLG_FISCAL
    ''' and FLG_OPERACAO. It uses the same unsuffixed parameter names as UpdateProdutoRemoto with an
    ''' empty sVal, so one set of bound parameters serves both branches.
    ''' </summary>
    Public Shared Function InsertProdutoRemoto() As String

        Try

            ' The INSERT and the UPDATE write the same fields; the only difference is that the key
            ' columns are set on insert and filtered on update.
            Dim str As String = "IF NOT EXISTS(SELECT COD_PRODUTO FROM TB_PRODUTO_FISCAL_REMOTO " & vbNewLine &
                                "               WHERE " & vbNewLine &
                                "               COD_LOJA=@CODLOJA AND " & vbNewLine &
                                "               COD_PRODUTO=@CODPRODUTO AND" & vbNewLine &
                                "               FLG_FISCAL=@FLGFISCAL AND " & vbNewLine &
                                "               FLG_OPERACAO=@FLGOPERACAO)" & vbNewLine &
                                " BEGIN" & vbNewLine &
                                "  INSERT INTO TB_PRODUTO_FISCAL_REMOTO(" & vbNewLine &
                                "     COD_LOJA," & vbNewLine &
                                "     COD_PRODUTO," & vbNewLine &
                                "     FLG_FISCAL," & vbNewLine &
                                "     FLG_OPERACAO," & vbNewLine &
                                "     FLG_STATUS_REMOTO," & vbNewLine &
                                "     DSC_CLASSIFICACAO," & vbNewLine &
                                "     COD_CFOP," & vbNewLine &
                                "     COD_TRIBUTACAO," & vbNewLine &
                                "     COD_SITUACAO," & vbNewLine &
                                "     COD_ORIGEM," & vbNewLine &
                                "     PER_TRIBUTACAO," & vbNewLine &
                                "     PER_SITUACAO," & vbNewLine &
                                "     PER_MVA," & vbNewLine &
                                "     VLR_PER_IPI," & vbNewLine &
                                "     COD_PIS," & vbNewLine &
                                "     PER_PIS," & vbNewLine &
                                "     COD_COFINS," & vbNewLine &
                                "     PER_COFINS," & vbNewLine &
                                "     DTA_ULT_ALTERACAO, " & vbNewLine &
                                "     PER_DESONERADO" & vbNewLine &
                                "  )VALUES(" & vbNewLine &
                                "     @CODLOJA," & vbNewLine &
                                "     @CODPRODUTO," & vbNewLine &
                                "     @FLGFISCAL," & vbNewLine &
                                "     @FLGOPERACAO," & vbNewLine &
                                "     @FLGSTATUSREMOTO," & vbNewLine &
                                "     @DSCCLASSIFICACAO," & vbNewLine &
                                "     @CODCFOP," & vbNewLine &
                                "     @CODTRIBUTACAO," & vbNewLine &
                                "     @CODSITUACAO," & vbNewLine &
                                "     @CODORIGEM," & vbNewLine &
                                "     @PERTRIBUTACAO," & vbNewLine &
                                "     @PERSITUACAO," & vbNewLine &
                                "     @PERMVA," & vbNewLine &
                                "     @VLRIPI," & vbNewLine &
                                "     @CODPIS," & vbNewLine &
                                "     @PERPIS," & vbNewLine &
                                "     @CODCOFINS," & vbNewLine &
                                "     @PERCOFINS," & vbNewLine &
                                "     GETDATE(), " & vbNewLine &
                                "     @PERDESONERADO)" & vbNewLine &
                                "END" & vbNewLine &
                                "ELSE" & vbNewLine &
                                "BEGIN" & vbNewLine &
                                "  UPDATE TB_PRODUTO_FISCAL_REMOTO SET " & vbNewLine &
                                "     FLG_STATUS_REMOTO=@FLGSTATUSREMOTO," & vbNewLine &
                                "     DSC_CLASSIFICACAO=@DSCCLASSIFICACAO," & vbNewLine &
                                "     COD_CFOP=@CODCFOP," & vbNewLine &
                                "     COD_TRIBUTACAO=@CODTRIBUTACAO," & vbNewLine &
                                "     COD_SITUACAO=@CODSITUACAO," & vbNewLine &
                                "     COD_ORIGEM=@CODORIGEM," & vbNewLine &
                                "     PER_TRIBUTACAO=@PERTRIBUTACAO," & vbNewLine &
                                "     PER_SITUACAO=@PERSITUACAO," & vbNewLine &
                                "     PER_MVA=@PERMVA," & vbNewLine &
                                "     VLR_PER_IPI=@VLRIPI," & vbNewLine &
                                "     COD_PIS=@CODPIS," & vbNewLine &
                                "     PER_PIS=@PERPIS," & vbNewLine &
                                "     COD_COFINS=@CODCOFINS," & vbNewLine &
                                "     PER_COFINS=@PERCOFINS," & vbNewLine &
                                "     DTA_ULT_ALTERACAO = GETDATE(), " & vbNewLine &
                                "     PER_DESONERADO = @PERDESONERADO " & vbNewLine &
                                "  WHERE " & vbNewLine &
                                "     COD_LOJA=@CODLOJA And " & vbNewLine &
                                "     COD_PRODUTO=@CODPRODUTO And" & vbNewLine &
                                "     FLG_FISCAL=@FLGFISCAL And " & vbNewLine &
                                "     FLG_OPERACAO=@FLGOPERACAO" & vbNewLine &
                                "END" & vbNewLine


            Return str

        Catch ex As Exception

            Return String.Empty

        End Try

    End Function

    ''' <summary>
    ''' Returns two values for a store: the lowest FLG_ABC among the value curves (IDE_ABC 'V') and
    ''' among the quantity curves ('Q') whose PER_ABC is 0. Either value is NULL when no such curve
    ''' exists.
    ''' </summary>
    Public Shared Function Curva(sLoja As String) As String

        Dim str As String = " SELECT " & vbNewLine &
        " (SELECT TOP 1 FLG_ABC FROM TB_CURVAS WHERE COD_LOJA = '" & sLoja & "' AND IDE_ABC = 'V' AND PER_ABC = 0 ORDER BY FLG_ABC) AS VALOR, " & vbNewLine &
        " (SELECT TOP 1 FLG_ABC FROM TB_CURVAS WHERE COD_LOJA = '" & sLoja & "' AND IDE_ABC = 'Q' AND PER_ABC = 0 ORDER BY FLG_ABC) AS QTD " & vbNewLine

        Return str

    End Function

    ''' <summary>
    ''' Returns the latest DTA_MOVIMENTACAO among the sale items (FLG_MOVIMENTACAO 'V') of a product
    ''' in a store. MAX gives a single NULL row when the product has never been sold there.
    ''' </summary>
    Public Shared Function Ultima_Venda(sCodLoja As String, sCodProd As String) As String

        Try

            Dim str As String = " SELECT MAX(DTA_MOVIMENTACAO) AS DTA_ULTIMA_VENDA " &
            " FROM TB_ITENS_MOVIMENTACAO " &
            " WHERE " &
            " COD_LOJA = '" & sCodLoja & "' AND  " &
            " COD_PRODUTO = '" & sCodProd & "' AND  " &
            " FLG_MOVIMENTACAO = 'V' "


            Return str

        Catch ex As Exception

            Return String.Empty

        End Try

    End Function

#End Region

End Class
