' Builds T-SQL command text as strings and returns it, without opening a connection or running
' anything. One method composes a complete batch that renames a product code across many tables:
' it updates the child tables, drops certain foreign keys if they exist, updates the parent
' TB_PRODUTO_BASICO row, then adds those foreign keys back. Another method refreshes the
' modification date of active products. The remaining methods each return an "update if the row
' exists, otherwise insert" script built on named @ parameters. The caller must bind those
' parameters and execute the text. On an exception these builders return String.Empty instead of
' throwing.
Imports System.Data.SqlClient

Partial Public Class CommandSql

    ''' <summary>
    ''' Returns one multi-statement batch with statements separated by CRLF, and the caller runs it
    ''' as a whole. The order inside the batch matters. Unconstrained child tables come first, then
    ''' each guarded block drops a foreign key and renames that child. The parent TB_PRODUTO_BASICO
    ''' is renamed after all of those, and the dropped keys are re-added at the end. If no row holds
    ''' sCodAntigo, every UPDATE affects zero rows and the batch still completes.
    ''' </summary>
    Public Shared Function AlteraCodigo(ByVal sCodAntigo As String, ByVal sCodNovo As String) As String

        ' Both codes are placed between single quotes in every statement, so each embedded quote
        ' is doubled to keep the literal closed. For example, AB'1 becomes AB''1 and is emitted as
        ' 'AB''1', which SQL Server reads back as AB'1.
        sCodAntigo = Replace(sCodAntigo, "'", "''")
        sCodNovo = Replace(sCodNovo, "'", "''")

        ' These tables are renamed with plain UPDATEs and no constraint handling in this batch.
        ' Each statement ends with CRLF so the next one starts on its own line.
        Dim sSql As String = "UPDATE TB_PRODUTO_FORNECEDOR SET COD_PRODUTO = '" & sCodNovo & "' WHERE COD_PRODUTO = '" & sCodAntigo & "'" & vbCrLf &
                             "UPDATE TB_PRODUTO_RELACIONA SET COD_PRODUTO = '" & sCodNovo & "' WHERE COD_PRODUTO = '" & sCodAntigo & "'" & vbCrLf &
                             "UPDATE TB_REDUCAO SET COD_PRODUTO = '" & sCodNovo & "' WHERE COD_PRODUTO = '" & sCodAntigo & "'" & vbCrLf &
                             "UPDATE TB_ENCOMENDAS SET COD_PRODUTO = '" & sCodNovo & "' WHERE COD_PRODUTO = '" & sCodAntigo & "'" & vbCrLf &
                             "UPDATE TB_CODIGO_ALTERNATIVO SET COD_PRODUTO = '" & sCodNovo & "' WHERE COD_PRODUTO = '" & sCodAntigo & "'" & vbCrLf

        ' Appends three more plain child-table renames in the same form as the block above.
        sSql += "UPDATE TB_PRODUTO_AUXILIAR SET COD_PRODUTO = '" & sCodNovo & "' WHERE COD_PRODUTO = '" & sCodAntigo & "'" & vbCrLf &
                "UPDATE TB_PEDIDO_PRODUTO SET COD_PRODUTO = '" & sCodNovo & "' WHERE COD_PRODUTO = '" & sCodAntigo & "'" & vbCrLf &
                "UPDATE TB_ITENS_COMISSAO SET COD_PRODUTO = '" & sCodNovo & "' WHERE COD_PRODUTO = '" & sCodAntigo & "'" & vbCrLf

        ' The foreign key from TB_ITENS_CONTROLADO to TB_ITENS_MOVIMENTACAO includes COD_PRODUTO
        ' in its composite key. Dropping it first lets the child rows take the new code before the
        ' parent movement rows do; the parent rows are renamed in the next block. The key is
        ' re-added near the end of the batch. The T-SQL "--" line is only a comment inside the
        ' batch.
        sSql += "--itens_controlado" & vbCrLf &
                "IF EXISTS(SELECT NAME FROM sys.objects WHERE name = 'TB_ITENS_CONTROLADO_TB_ITENS_MOVIMENTACAO_FK')" & vbCrLf &
                "BEGIN" & vbCrLf &
                vbTab & vbTab & "ALTER TABLE TB_ITENS_CONTROLADO DROP CONSTRAINT TB_ITENS_CONTROLADO_TB_ITENS_MOVIMENTACAO_FK" & vbCrLf &
                "END" & vbCrLf &
                "        UPDATE TB_ITENS_CONTROLADO SET COD_PRODUTO = '" & sCodNovo & "' WHERE COD_PRODUTO = '" & sCodAntigo & "'" & vbCrLf

        ' TB_ITENS_MOVIMENTACAO is renamed here, after its controlled-items constraint was dropped
        ' above. By the time the constraint is re-added, both sides carry the new code.
        sSql += "UPDATE TB_ITENS_MOVIMENTACAO SET COD_PRODUTO = '" & sCodNovo & "' WHERE COD_PRODUTO = '" & sCodAntigo & "'" & vbCrLf &
                "UPDATE TB_PRODUTO_FISCAL_REMOTO SET COD_PRODUTO = '" & sCodNovo & "' WHERE COD_PRODUTO = '" & sCodAntigo & "'" & vbCrLf &
                "UPDATE TB_LOTE SET COD_PRODUTO = '" & sCodNovo & "' WHERE COD_PRODUTO = '" & sCodAntigo & "'" & vbCrLf &
                "UPDATE TB_PRECO SET COD_PRODUTO = '" & sCodNovo & "' WHERE COD_PRODUTO = '" & sCodAntigo & "'" & vbCrLf &
                "UPDATE TB_DEV_PROD SET COD_PRODUTO = '" & sCodNovo & "' WHERE COD_PRODUTO = '" & sCodAntigo & "'" & vbCrLf &
                "UPDATE TB_ITENS_RECEITA SET COD_PRODUTO = '" & sCodNovo & "' WHERE COD_PRODUTO = '" & sCodAntigo & "'" & vbCrLf &
                "UPDATE TB_ITENS_ORCAMENTO SET COD_PRODUTO = '" & sCodNovo & "' WHERE COD_PRODUTO = '" & sCodAntigo & "'" & vbCrLf &
                "UPDATE TB_ECOMD SET COD_PRODUTO = '" & sCodNovo & "' WHERE COD_PRODUTO = '" & sCodAntigo & "'" & vbCrLf &
                "UPDATE TB_DADOS_OPERACAO SET COD_PRODUTO = '" & sCodNovo & "' WHERE COD_PRODUTO = '" & sCodAntigo & "'" & vbCrLf

        ' Each guarded block drops the constraint and then updates the child table. The child
        ' update follows the IF, so it runs whether or not the constraint exists.
        sSql += "--info_estoque" & vbCrLf &
                "IF EXISTS(SELECT NAME FROM sys.objects WHERE name = 'TB_INFO_ESTOQUE_TB_PRODUTO_BASICO_FK')" & vbCrLf &
                "BEGIN" & vbCrLf &
                vbTab & vbTab & "ALTER TABLE TB_INFO_ESTOQUE DROP CONSTRAINT TB_INFO_ESTOQUE_TB_PRODUTO_BASICO_FK" & vbCrLf &
                "END" & vbCrLf &
                "        UPDATE TB_INFO_ESTOQUE SET COD_PRODUTO = '" & sCodNovo & "' WHERE COD_PRODUTO = '" & sCodAntigo & "'" & vbCrLf

        ' Same drop-then-rename pattern for TB_CONTROLADO against TB_PRODUTO_BASICO. The leading
        ' tabs on the UPDATE are whitespace only and do not place it inside the IF.
        sSql += "--controlado" & vbCrLf &
                "IF EXISTS(SELECT NAME FROM sys.objects WHERE name = 'TB_CONTROLADO_TB_PRODUTO_BASICO_FK')" & vbCrLf &
                "BEGIN" & vbCrLf &
                vbTab & vbTab & "ALTER TABLE TB_CONTROLADO DROP CONSTRAINT TB_CONTROLADO_TB_PRODUTO_BASICO_FK" & vbCrLf &
                "END" & vbCrLf &
                vbTab & vbTab & "UPDATE TB_CONTROLADO SET COD_PRODUTO = '" & sCodNovo & "' WHERE COD_PRODUTO = '" & sCodAntigo & "'" & vbCrLf

        ' Same drop-then-rename pattern for TB_KIT. The constraint is re-added after the parent
        ' update.
        sSql += "--kit" & vbCrLf &
                "IF EXISTS(SELECT NAME FROM sys.objects WHERE name = 'TB_KIT_TB_PRODUTO_BASICO_FK')" & vbCrLf &
                "BEGIN" & vbCrLf &
                vbTab & vbTab & "ALTER TABLE TB_KIT DROP CONSTRAINT TB_KIT_TB_PRODUTO_BASICO_FK" & vbCrLf &
                "END" & vbCrLf &
                "        UPDATE TB_KIT SET COD_PRODUTO = '" & sCodNovo & "' WHERE COD_PRODUTO = '" & sCodAntigo & "'" & vbCrLf

        ' The TB_FCP_UF constraint name omits BASICO, but the re-add later in the batch still
        ' points it at TB_PRODUTO_BASICO(COD_PRODUTO). Any change to this name has to be made in
        ' both places.
        sSql += "--fcp" & vbCrLf &
                "IF EXISTS(SELECT NAME FROM sys.objects WHERE name = 'TB_FCP_UF_TB_PRODUTO_FK')" & vbCrLf &
                "BEGIN" & vbCrLf &
                vbTab & vbTab & "ALTER TABLE TB_FCP_UF DROP CONSTRAINT TB_FCP_UF_TB_PRODUTO_FK" & vbCrLf &
                "END" & vbCrLf &
                "        UPDATE TB_FCP_UF SET COD_PRODUTO = '" & sCodNovo & "' WHERE COD_PRODUTO = '" & sCodAntigo & "'" & vbCrLf

        ' TB_PRODUTO_ESTOQUE is the only child whose rename also sets FLAG_CODIGO to 'S' and
        ' stamps DTA_ULT_ALTERACAO with GETDATE(). Every other child update changes only
        ' COD_PRODUTO.
        sSql += "--PRODUTO ESTOQUE" & vbCrLf &
                "IF EXISTS(SELECT NAME FROM sys.objects WHERE name = 'TB_PRODUTO_ESTOQUE_TB_PRODUTO_BASICO_FK')" & vbCrLf &
                "BEGIN" & vbCrLf &
                vbTab & vbTab & "ALTER TABLE TB_PRODUTO_ESTOQUE DROP CONSTRAINT TB_PRODUTO_ESTOQUE_TB_PRODUTO_BASICO_FK" & vbCrLf &
                "END" & vbCrLf &
                vbTab & vbTab & "UPDATE TB_PRODUTO_ESTOQUE SET COD_PRODUTO = '" & sCodNovo & "', FLAG_CODIGO = 'S', DTA_ULT_ALTERACAO = GETDATE() " & " WHERE COD_PRODUTO = '" & sCodAntigo & "'" & vbCrLf

        ' Unlike its neighbours, this promotion block has no "--" label line. The extra blank line
        ' after BEGIN is whitespace only.
        sSql += "IF EXISTS(SELECT NAME FROM sys.objects WHERE name = 'TB_PROMO_PRODUTO_TB_PRODUTO_BASICO_FK')" & vbCrLf &
                "BEGIN" & vbCrLf & vbCrLf &
                vbTab & vbTab & "ALTER TABLE TB_PROMO_PRODUTO DROP CONSTRAINT TB_PROMO_PRODUTO_TB_PRODUTO_BASICO_FK" & vbCrLf &
                "END" & vbCrLf &
                vbTab & vbTab & "UPDATE TB_PROMO_PRODUTO SET COD_PRODUTO = '" & sCodNovo & "' WHERE COD_PRODUTO = '" & sCodAntigo & "'" & vbCrLf

        ' The inventory block follows the same pattern as the others: a conditional drop, then an
        ' unconditional rename of TB_INVENTARIO_PRODUTO.
        sSql += "IF EXISTS(SELECT NAME FROM sys.objects WHERE name = 'TB_INVENTARIO_PRODUTO_TB_PRODUTO_BASICO_FK')" & vbCrLf &
                "BEGIN" & vbCrLf &
                vbTab & vbTab & "ALTER TABLE TB_INVENTARIO_PRODUTO DROP CONSTRAINT TB_INVENTARIO_PRODUTO_TB_PRODUTO_BASICO_FK" & vbCrLf &
                "END" & vbCrLf &
                vbTab & vbTab & "UPDATE TB_INVENTARIO_PRODUTO SET COD_PRODUTO = '" & sCodNovo & "' WHERE COD_PRODUTO = '" & sCodAntigo & "'" & vbCrLf

        ' The parent row is renamed only after every child whose constraint is dropped above has
        ' been renamed. This way no re-added key finds a child pointing at a missing parent.
        ' DTA_ULT_ALTERACAO is also stamped here.
        sSql += "UPDATE TB_PRODUTO_BASICO SET COD_PRODUTO = '" & sCodNovo & "', DTA_ULT_ALTERACAO = GETDATE() WHERE COD_PRODUTO = '" & sCodAntigo & "'" & vbCrLf

        ' Each IF NOT EXISTS block adds its constraint back. Such a constraint would also be
        ' created if it was absent before the batch ran. ADD CONSTRAINT checks existing rows by
        ' default, so the statement fails if any child row still holds a code that has no match in
        ' TB_PRODUTO_BASICO.
        sSql += "---recriacao de foreign_key" & vbCrLf &
                "IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_PRODUTO_ESTOQUE_TB_PRODUTO_BASICO_FK')" & vbCrLf &
                "BEGIN" & vbCrLf &
                "        ALTER TABLE TB_PRODUTO_ESTOQUE" & vbCrLf &
                vbTab & "         ADD CONSTRAINT TB_PRODUTO_ESTOQUE_TB_PRODUTO_BASICO_FK FOREIGN KEY (COD_PRODUTO)" & vbCrLf &
                "           REFERENCES TB_PRODUTO_BASICO(COD_PRODUTO)" & vbCrLf &
                " End" & vbCrLf

        ' Re-adds the TB_INFO_ESTOQUE key on COD_PRODUTO, using the same name that the drop block
        ' checked for.
        sSql += "IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_INFO_ESTOQUE_TB_PRODUTO_BASICO_FK') " & vbCrLf &
                "BEGIN " & vbCrLf &
                vbTab & " ALTER TABLE TB_INFO_ESTOQUE" & vbCrLf &
                vbTab & vbTab & "ADD CONSTRAINT TB_INFO_ESTOQUE_TB_PRODUTO_BASICO_FK FOREIGN KEY(COD_PRODUTO) " & vbCrLf &
                vbTab & vbTab & "REFERENCES TB_PRODUTO_BASICO(COD_PRODUTO) " & vbCrLf &
                "END " & vbCrLf

        ' Re-adds the TB_INVENTARIO_PRODUTO key, pairing with the inventory drop block above.
        sSql += "IF NOT EXISTS( SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_INVENTARIO_PRODUTO_TB_PRODUTO_BASICO_FK') " & vbCrLf &
                "BEGIN " & vbCrLf &
                vbTab & "ALTER TABLE TB_INVENTARIO_PRODUTO " & vbCrLf &
                vbTab & vbTab & "ADD CONSTRAINT TB_INVENTARIO_PRODUTO_TB_PRODUTO_BASICO_FK FOREIGN KEY (COD_PRODUTO) " & vbCrLf &
                vbTab & vbTab & "REFERENCES TB_PRODUTO_BASICO (COD_PRODUTO) " & vbCrLf &
                "END " & vbCrLf

        ' Re-adds the TB_PROMO_PRODUTO key, pairing with the unlabeled promotion drop block.
        sSql += "IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_PROMO_PRODUTO_TB_PRODUTO_BASICO_FK')" & vbCrLf &
                "BEGIN" & vbCrLf &
                "ALTER TABLE TB_PROMO_PRODUTO" & vbCrLf &
                vbTab & "ADD CONSTRAINT TB_PROMO_PRODUTO_TB_PRODUTO_BASICO_FK FOREIGN KEY (COD_PRODUTO)" & vbCrLf &
                vbTab & "REFERENCES TB_PRODUTO_BASICO (COD_PRODUTO)" & vbCrLf &
                "END" & vbCrLf

        ' Re-adds the TB_CONTROLADO key. The leading spaces and tabs are whitespace only.
        sSql += " IF NOT EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_CONTROLADO_TB_PRODUTO_BASICO_FK')" & vbCrLf &
                " BEGIN" & vbCrLf &
                " " & vbTab & vbTab & "ALTER TABLE TB_CONTROLADO " & vbCrLf &
                " " & vbTab & vbTab & vbTab & "ADD CONSTRAINT TB_CONTROLADO_TB_PRODUTO_BASICO_FK FOREIGN KEY (COD_PRODUTO)" & vbCrLf &
                " " & vbTab & vbTab & vbTab & "REFERENCES TB_PRODUTO_BASICO (COD_PRODUTO)" & vbCrLf &
                " END" & vbCrLf

        ' Restores the six-column composite key from TB_ITENS_CONTROLADO to TB_ITENS_MOVIMENTACAO.
        ' The column order must match on both sides: COD_LOJA, COD_PRODUTO, NRO_MOVIMENTACAO,
        ' FLG_MOVIMENTACAO, DTA_MOVIMENTACAO, IDE_SEQFIS. Both tables were renamed earlier, so
        ' rows that matched before still match on the new code.
        sSql += " IF NOT EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_ITENS_CONTROLADO_TB_ITENS_MOVIMENTACAO_FK')" & vbCrLf &
                " BEGIN" & vbCrLf &
                " " & vbTab & "ALTER TABLE TB_ITENS_CONTROLADO" & vbCrLf &
                " " & vbTab & vbTab & "ADD CONSTRAINT TB_ITENS_CONTROLADO_TB_ITENS_MOVIMENTACAO_FK FOREIGN KEY(COD_LOJA, " & vbCrLf &
                "                                                                               COD_PRODUTO, " & vbCrLf &
                "                                                                               NRO_MOVIMENTACAO, " & vbCrLf &
                "                                                                               FLG_MOVIMENTACAO, " & vbCrLf &
                "                                                                               DTA_MOVIMENTACAO, " & vbCrLf &
                "                                                                               IDE_SEQFIS)" & vbCrLf &
                " " & vbTab & vbTab & "REFERENCES TB_ITENS_MOVIMENTACAO (COD_LOJA, " & vbCrLf &
                "                                       COD_PRODUTO, " & vbCrLf &
                "                                       NRO_MOVIMENTACAO, " & vbCrLf &
                "                                       FLG_MOVIMENTACAO, " & vbCrLf &
                "                                       DTA_MOVIMENTACAO, " & vbCrLf &
                "                                       IDE_SEQFIS)" & vbCrLf &
                " END" & vbCrLf

        ' Re-adds the TB_KIT key. The wide indentation inside the string is whitespace only.
        sSql += " IF NOT EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_KIT_TB_PRODUTO_BASICO_FK')" & vbCrLf &
                "                              BEGIN" & vbCrLf &
                "                             " & vbTab & vbTab & "ALTER TABLE TB_KIT " & vbCrLf &
                "                             " & vbTab & vbTab & vbTab & "ADD CONSTRAINT TB_KIT_TB_PRODUTO_BASICO_FK FOREIGN KEY(COD_PRODUTO)" & vbCrLf &
                "                             " & vbTab & vbTab & vbTab & "REFERENCES TB_PRODUTO_BASICO (COD_PRODUTO)" & vbCrLf &
                " END" & vbCrLf

        ' Re-adds the TB_FCP_UF key, under the name the fcp drop block looked up.
        sSql += " IF NOT EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_FCP_UF_TB_PRODUTO_FK') " & vbCrLf &
                " BEGIN " & vbCrLf &
                vbTab & vbTab & "ALTER TABLE TB_FCP_UF " & vbCrLf &
                vbTab & vbTab & vbTab & "ADD CONSTRAINT TB_FCP_UF_TB_PRODUTO_FK FOREIGN KEY (COD_PRODUTO) " & vbCrLf &
                vbTab & vbTab & vbTab & "REFERENCES TB_PRODUTO_BASICO (COD_PRODUTO) " & vbCrLf &
                " END " & vbCrLf

        ' The result is text only and nothing has run yet. The caller decides how to execute the
        ' batch and whether to wrap it in a transaction.
        Return sSql

    End Function

    ''' <summary>
    ''' Touches DTA_ULT_ALTERACAO for every TB_PRODUTO_BASICO row whose code has a
    ''' TB_PRODUTO_ESTOQUE row counted as active, and changes no other column. ISNULL maps a NULL
    ''' STATUS_PRODUTO to 'A'. So a stock row with STATUS_PRODUTO NULL qualifies, 'A' qualifies, and
    ''' 'I' does not. A product counts once here even if several stock rows match.
    ''' </summary>
    Public Shared Function AtuPrdNcm() As String
        Dim sSql As String = "UPDATE TB_PRODUTO_BASICO SET " & vbCrLf &
                             "DTA_ULT_ALTERACAO = GETDATE() " & vbCrLf &
                             " WHERE " & vbCrLf &
                             " COD_PRODUTO IN (SELECT COD_PRODUTO FROM TB_PRODUTO_ESTOQUE WHERE ISNULL(STATUS_PRODUTO,'A') = 'A')"
        Return sSql
    End Function

    Public Shared Function UpdateAcessos() As String
        Dim sSql As String

        ' Only string concatenation runs inside the Try. On any exception the method returns
        ' String.Empty rather than throwing.
        Try
            sSql = " IF EXISTS(SELECT ID_MODULO FROM TB_MODULOS_IXROVEL " & vbCrLf &
                   "                    WHERE ID_MODULO=@IDMODULO)" & vbCrLf &
                   " BEGIN " & vbCrLf

            ' The inner IF picks between updating ACESSO_TOTAL and the date on the existing row,
            ' or inserting a new row with the same three key values. This makes repeated calls
            ' with the same key keep one row per key.
            sSql += " IF EXISTS(SELECT COD_USUARIO_SISTEMA FROM TB_ACESSOS " & vbCrLf &
                        "                    WHERE COD_USUARIO_SISTEMA=@CODUSUARIOSISTEMA AND ID_MODULO=@IDMODULO AND COD_LOJA=@CODLOJA)" & vbCrLf &
                    "  BEGIN" & vbCrLf &
                    "     UPDATE TB_ACESSOS SET " & vbCrLf &
                    "        ACESSO_TOTAL=@ACESSOTOTAL," & vbCrLf &
                    "        DTA_ULT_ALTERACAO=GETDATE()" & vbCrLf &
                    "     WHERE COD_USUARIO_SISTEMA=@CODUSUARIOSISTEMA AND ID_MODULO=@IDMODULO AND COD_LOJA=@CODLOJA" & vbCrLf &
                    "  END" & vbCrLf &
                    "  ELSE" & vbCrLf &
                    "  BEGIN" & vbCrLf &
                    "     INSERT INTO TB_ACESSOS " & vbCrLf &
                    "        (COD_USUARIO_SISTEMA, ID_MODULO, COD_LOJA, ACESSO_TOTAL, DTA_ULT_ALTERACAO)" & vbCrLf &
                    "        VALUES" & vbCrLf &
                    "        (@CODUSUARIOSISTEMA, @IDMODULO, @CODLOJA, @ACESSOTOTAL, GETDATE())" & vbCrLf &
                    "  END"

            ' The inner script ends with "  END" and no line break. The closing text starts with a
            ' space, so the two ENDs stay separate tokens.
            sSql += " END " & vbCrLf

        Catch ex As Exception
            sSql = String.Empty
        End Try
        Return sSql
    End Function

    Public Shared Function UpdateAcompProduto() As String
        Dim sSql As String
        Try
            sSql = " IF EXISTS(SELECT COD_ACOMP_PRODUTO FROM TB_ACOMP_PRODUTO " & vbCrLf &
                   "                    WHERE COD_ACOMP_PRODUTO=@CODACOMPPRODUTO AND FLAG_ACOMP=@FLAGACOMP AND COD_GRUPO_PRODUTO=@CODGRUPOPRODUTO)" & vbCrLf &
                   "  BEGIN" & vbCrLf &
                   "     UPDATE TB_ACOMP_PRODUTO SET " & vbCrLf &
                   "        COD_ACOMP_PRODUTO=@CODACOMPPRODUTO," & vbCrLf &
                   "        DSC_ACOMP_PRODUTO=@DSCACOMPPRODUTO," & vbCrLf &
                   "        FLAG_ACOMP=@FLAGACOMP," & vbCrLf &
                   "        COD_GRUPO_PRODUTO=@CODGRUPOPRODUTO," & vbCrLf &
                   "        DTA_ULT_ALTERACAO=GETDATE()" & vbCrLf &
                   "     WHERE COD_ACOMP_PRODUTO=@CODACOMPPRODUTO AND FLAG_ACOMP=@FLAGACOMP AND COD_GRUPO_PRODUTO=@CODGRUPOPRODUTO" & vbCrLf &
                   "  END" & vbCrLf &
                   "  ELSE" & vbCrLf &
                   "  BEGIN" & vbCrLf &
                   "     INSERT INTO TB_ACOMP_PRODUTO " & vbCrLf &
                   "        (COD_ACOMP_PRODUTO, DSC_ACOMP_PRODUTO, FLAG_ACOMP, COD_GRUPO_PRODUTO, DTA_ULT_ALTERACAO)" & vbCrLf &
                   "        VALUES" & vbCrLf &
                   "        (@CODACOMPPRODUTO, @DSCACOMPPRODUTO, @FLAGACOMP, @CODGRUPOPRODUTO, GETDATE())" & vbCrLf &
                   "  END"

        Catch ex As Exception
            ' Same failure convention as the other builders: an empty string is returned instead
            ' of an exception.
            sSql = String.Empty
        End Try
        Return sSql
    End Function

    ''' <summary>
    ''' Upserts a presentation row keyed by COD_APRESENTACAO plus COD_GRUPO_PRODUTO. The same code
    ''' under a different group becomes a separate row rather than an update. Key columns are
    ''' rewritten with their own values, so only the description and the date actually change.
    ''' </summary>
    Public Shared Function UpdateApresentacao() As String
        Dim sSql As String
        Try
            sSql = " IF EXISTS(SELECT COD_APRESENTACAO FROM TB_APRESENTACAO WHERE COD_APRESENTACAO=@CODAPRESENTACAO AND COD_GRUPO_PRODUTO=@CODGRUPOPRODUTO)" & vbCrLf &
                   "  BEGIN" & vbCrLf &
                   "     UPDATE TB_APRESENTACAO SET " & vbCrLf &
                   "        COD_APRESENTACAO=@CODAPRESENTACAO," & vbCrLf &
                   "        DSC_APRESENTACAO=@DSCAPRESENTACAO," & vbCrLf &
                   "        COD_GRUPO_PRODUTO=@CODGRUPOPRODUTO," & vbCrLf &
                   "        DTA_ULT_ALTERACAO=GETDATE()" & vbCrLf &
                   "     WHERE COD_APRESENTACAO=@CODAPRESENTACAO AND " & vbCrLf &
                   "           COD_GRUPO_PRODUTO=@CODGRUPOPRODUTO" & vbCrLf &
                   "  END" & vbCrLf &
                   "  ELSE" & vbCrLf &
                   "  BEGIN" & vbCrLf &
                   "     INSERT INTO TB_APRESENTACAO " & vbCrLf &
                   "        (COD_APRESENTACAO, DSC_APRESENTACAO,  COD_GRUPO_PRODUTO, DTA_ULT_ALTERACAO)" & vbCrLf &
                   "        VALUES" & vbCrLf &
                   "        (@CODAPRESENTACAO, @DSCAPRESENTACAO, @CODGRUPOPRODUTO, GETDATE())" & vbCrLf &
                   "  END"

        Catch ex As Exception
            sSql = String.Empty
        End Try
        Return sSql
    End Function

    ''' <summary>
    ''' Upserts a magnetic-file row keyed by code plus COD_LOJA. The description and status are
    ''' updated, while the key columns are rewritten unchanged. The insert's column list and VALUES
    ''' list line up one to one in the same order.
    ''' </summary>
    Public Shared Function UpdateArquivoMagnetico() As String
        Dim sSql As String
        Try
            sSql = " IF EXISTS(SELECT COD_ARQUIVO_MAGNETICO FROM TB_ARQUIVO_MAGNETICO WHERE COD_ARQUIVO_MAGNETICO=@CODARQUIVOMAGNETICO AND COD_LOJA=@CODLOJA)" & vbCrLf &
                   "  BEGIN" & vbCrLf &
                   "     UPDATE TB_ARQUIVO_MAGNETICO SET " & vbCrLf &
                   "        COD_ARQUIVO_MAGNETICO=@CODARQUIVOMAGNETICO," & vbCrLf &
                   "        DSC_ARQUIVO_MAGNETICO=@DSCARQUIVOMAGNETICO," & vbCrLf &
                   "        STATUS_ARQUIVO_MAGNETICO=@STATUSARQUIVOMAGNETICO," & vbCrLf &
                   "        COD_LOJA=@CODLOJA," & vbCrLf &
                   "        DTA_ULT_ALTERACAO=GETDATE()" & vbCrLf &
                   "     WHERE COD_ARQUIVO_MAGNETICO=@CODARQUIVOMAGNETICO AND " & vbCrLf &
                   "           COD_LOJA=@CODLOJA" & vbCrLf &
                   "  END" & vbCrLf &
                   "  ELSE" & vbCrLf &
                   "  BEGIN" & vbCrLf &
                   "     INSERT INTO TB_ARQUIVO_MAGNETICO " & vbCrLf &
                   "        (COD_ARQUIVO_MAGNETICO, DSC_ARQUIVO_MAGNETICO,  STATUS_ARQUIVO_MAGNETICO, COD_LOJA, DTA_ULT_ALTERACAO)" & vbCrLf &
                   "        VALUES" & vbCrLf &
                   "        (@CODARQUIVOMAGNETICO, @DSCARQUIVOMAGNETICO, @STATUSARQUIVOMAGNETICO, @CODLOJA, GETDATE())" & vbCrLf &
                   "  END"

        Catch ex As Exception
            sSql = String.Empty
        End Try
        Return sSql
    End Function

    ''' <summary>
    ''' Upserts TB_ATRIBUTO_1 on the single key COD_ATRIBUTO_1. Only the description and the date
    ''' are written on update.
    ''' </summary>
    Public Shared Function UpdateAtributo1() As String
        Dim sSql As String
        Try
            sSql = " IF EXISTS(SELECT COD_ATRIBUTO_1 FROM TB_ATRIBUTO_1 WHERE COD_ATRIBUTO_1=@CODATRIBUTO1)" & vbCrLf &
                   "  BEGIN" & vbCrLf &
                   "     UPDATE TB_ATRIBUTO_1 SET " & vbCrLf &
                   "        DSC_ATRIBUTO_1=@DSCATRIBUTO1," & vbCrLf &
                   "        DTA_ULT_ALTERACAO=GETDATE()" & vbCrLf &
                   "     WHERE COD_ATRIBUTO_1=@CODATRIBUTO1 " & vbCrLf &
                   "  END" & vbCrLf &
                   "  ELSE" & vbCrLf &
                   "  BEGIN" & vbCrLf &
                   "     INSERT INTO TB_ATRIBUTO_1 " & vbCrLf &
                   "        (COD_ATRIBUTO_1, DSC_ATRIBUTO_1, DTA_ULT_ALTERACAO)" & vbCrLf &
                   "        VALUES" & vbCrLf &
                   "        (@CODATRIBUTO1, @DSCATRIBUTO1, GETDATE())" & vbCrLf &
                   "  END"

        Catch ex As Exception
            sSql = String.Empty
        End Try
        Return sSql
    End Function

    ''' <summary>
    ''' Same single-key upsert shape as the first attribute table, applied to TB_ATRIBUTO_2 and its
    ''' own parameter names.
    ''' </summary>
    Public Shared Function UpdateAtributo2() As String
        Dim sSql As String
        Try
            sSql = " IF EXISTS(SELECT COD_ATRIBUTO_2 FROM TB_ATRIBUTO_2 WHERE COD_ATRIBUTO_2=@CODATRIBUTO2)" & vbCrLf &
                   "  BEGIN" & vbCrLf &
                   "     UPDATE TB_ATRIBUTO_2 SET " & vbCrLf &
                   "        DSC_ATRIBUTO_2=@DSCATRIBUTO2," & vbCrLf &
                   "        DTA_ULT_ALTERACAO=GETDATE()" & vbCrLf &
                   "     WHERE COD_ATRIBUTO_2=@CODATRIBUTO2 " & vbCrLf &
                   "  END" & vbCrLf &
                   "  ELSE" & vbCrLf &
                   "  BEGIN" & vbCrLf &
                   "     INSERT INTO TB_ATRIBUTO_2 " & vbCrLf &
                   "        (COD_ATRIBUTO_2, DSC_ATRIBUTO_2,  DTA_ULT_ALTERACAO)" & vbCrLf &
                   "        VALUES" & vbCrLf &
                   "        (@CODATRIBUTO2, @DSCATRIBUTO2,  GETDATE())" & vbCrLf &
                   "  END"

        Catch ex As Exception
            sSql = String.Empty
        End Try
        Return sSql
    End Function

    ''' <summary>
    ''' Upserts a scale keyed by COD_BALANCA plus COD_LOJA. The update leaves both key columns alone
    ''' and writes DSC_BALANCA, FLG_PADRAO, DSC_AUXILIAR and the date. The insert lists COD_LOJA
    ''' first, and its VALUES follow that same order.
    ''' </summary>
    Public Shared Function UpdateBalanca() As String
        Dim sSql As String

        Try
            sSql = " IF EXISTS(SELECT COD_BALANCA FROM TB_BALANCA WHERE  COD_BALANCA = @CODBALANCA AND COD_LOJA = @CODLOJA) " & vbCrLf &
                    " BEGIN" & vbCrLf &
                    "     UPDATE TB_BALANCA SET  " & vbCrLf &
                    "            DSC_BALANCA=@DSCBALANCA," & vbCrLf &
                    "            FLG_PADRAO = @FLGPADRAO," & vbCrLf &
                    "            DSC_AUXILIAR = @DSCAUXILIAR, " & vbCrLf &
                    "            DTA_ULT_ALTERACAO=GETDATE()" & vbCrLf &
                    "            WHERE " & vbCrLf &
                    "            COD_BALANCA = @CODBALANCA AND " & vbCrLf &
                    "            COD_LOJA = @CODLOJA " & vbCrLf &
                    " END" & vbCrLf &
                    " ELSE" & vbCrLf &
                    " BEGIN" & vbCrLf &
                    "     INSERT INTO TB_BALANCA( " & vbCrLf &
                    "                 COD_LOJA, " & vbCrLf &
                    "                 COD_BALANCA, " & vbCrLf &
                    "                 DSC_BALANCA, " & vbCrLf &
                    "                 FLG_PADRAO, " & vbCrLf &
                    "                 DSC_AUXILIAR, " & vbCrLf &
                    "                 DTA_ULT_ALTERACAO)" & vbCrLf &
                    "                 VALUES( " & vbCrLf &
                    "                 @CODLOJA, " & vbCrLf &
                    "                 @CODBALANCA, " & vbCrLf &
                    "                 @DSCBALANCA, " & vbCrLf &
                    "                 @FLGPADRAO, " & vbCrLf &
                    "                 @DSCAUXILIAR, " & vbCrLf &
                    "                 GETDATE())" & vbCrLf &
                    " END" & vbCrLf

        Catch ex As Exception
            ' An exception here also yields String.Empty, matching the other upsert builders.
            sSql = String.Empty
        End Try
        Return sSql
    End Function

    ''' <summary>
    ''' Upserts a bank record keyed by COD_BANCO plus FLG_TIPO, so the same code can exist once per
    ''' type. The insert names 24 columns: 23 bound parameters plus GETDATE() for DTA_ULT_ALTERACAO.
    ''' When a field is added, it must go into the SET list, the column list and the VALUES list at
    ''' the same position.
    ''' </summary>
    Public Shared Function UpdateBanco() As String
        Dim sSql As String

        Try
            sSql = " IF EXISTS(SELECT COD_BANCO FROM TB_BANCO WHERE COD_BANCO=@CODBANCO AND FLG_TIPO=@FLGTIPO)" & vbCrLf &
                   "  BEGIN" & vbCrLf &
                   "     UPDATE TB_BANCO SET " & vbCrLf &
                   "        DSC_BANCO=@DSCBANCO," & vbCrLf &
                   "        IDE_TRANSACAO=@IDETRANSACAO," & vbCrLf &
                   "        NRO_CGCPF=@NROCGCPF," & vbCrLf &
                   "        NRO_DIAPRC=@NRODIAPRC," & vbCrLf &
                   "        NRO_DIAS=@NRODIAS," & vbCrLf &
                   "        PER_TAXA_FINANCEIRA=@PERTAXAFINANCEIRA," & vbCrLf &
                   "        STS_BANCO=@STSBANCO," & vbCrLf &
                   "        VLR_LIMITE=@VLRLIMITE," & vbCrLf &
                   "        DSC_CONTATO=@DSCCONTATO," & vbCrLf &
                   "        DSC_EMAIL=@DSCEMAIL," & vbCrLf &
                   "        INS_ESTADUAL=@INSESTADUAL," & vbCrLf &
                   "        NRO_CEP=@NROCEP," & vbCrLf &
                   "        DSC_ENDERECO=@DSCENDERECO," & vbCrLf &
                   "        DSC_BAIRRO=@DSCBAIRRO," & vbCrLf &
                   "        DSC_CIDADE=@DSCCIDADE," & vbCrLf &
                   "        UF=@UF," & vbCrLf &
                   "        DSC_COMPLEMENTO=@DSCCOMPLEMENTO," & vbCrLf &
                   "        NRO_FONE=@NROFONE," & vbCrLf &
                   "        NRO_DDD=@NRODDD," & vbCrLf &
                   "        NRO_MAQUINA=@NROMAQUINA," & vbCrLf &
                   "        COD_CARTAO=@CODCARTAO," & vbCrLf &
                   "        DTA_ULT_ALTERACAO=GETDATE()" & vbCrLf &
                   "     WHERE COD_BANCO=@CODBANCO AND FLG_TIPO=@FLGTIPO " & vbCrLf &
                   "  END" & vbCrLf &
                   "  ELSE" & vbCrLf &
                   "  BEGIN" & vbCrLf &
                   "     INSERT INTO TB_BANCO " & vbCrLf &
                   "        (COD_BANCO, FLG_TIPO, DSC_BANCO, IDE_TRANSACAO, NRO_CGCPF," & vbCrLf &
                   "         NRO_DIAPRC, NRO_DIAS, PER_TAXA_FINANCEIRA, STS_BANCO, VLR_LIMITE," & vbCrLf &
                   "         DSC_CONTATO, DSC_EMAIL, INS_ESTADUAL, NRO_CEP, DSC_ENDERECO," & vbCrLf &
                   "         DSC_BAIRRO, DSC_CIDADE, UF, DSC_COMPLEMENTO, NRO_FONE," & vbCrLf &
                   "         NRO_DDD, NRO_MAQUINA, COD_CARTAO, DTA_ULT_ALTERACAO)" & vbCrLf &
                   "        VALUES" & vbCrLf &
                   "        (@CODBANCO, @FLGTIPO, @DSCBANCO, @IDETRANSACAO, @NROCGCPF," & vbCrLf &
                   "         @NRODIAPRC, @NRODIAS, @PERTAXAFINANCEIRA, @STSBANCO, @VLRLIMITE," & vbCrLf &
                   "         @DSCCONTATO, @DSCEMAIL, @INSESTADUAL, @NROCEP, @DSCENDERECO," & vbCrLf &
                   "         @DSCBAIRRO, @DSCCIDADE, @UF, @DSCCOMPLEMENTO, @NROFONE," & vbCrLf &
                   "         @NRODDD, @NROMAQUINA, @CODCARTAO, GETDATE())" & vbCrLf &
                   "  END"


        Catch ex As Exception
            ' The blank lines before Catch have no effect, and failure handling is the same as
            ' elsewhere.
            sSql = String.Empty
        End Try
        Return sSql
    End Function
    ''' <summary>
    ''' Upserts a postal-code row keyed by NRO_CEP alone. The update rewrites address, municipality,
    ''' UF, municipality code and user, plus the date.
    ''' </summary>
    Public Shared Function UpdateCep() As String
        Dim sSql As String

        Try
            sSql = " IF EXISTS(SELECT NRO_CEP FROM TB_CEP WHERE NRO_CEP=@NROCEP)" & vbCrLf &
                    "  BEGIN" & vbCrLf &
                    "     UPDATE TB_CEP SET " & vbCrLf &
                    "        DSC_ENDERECO=@DSCENDERECO," & vbCrLf &
                    "        DSC_MUNICIPIO=@DSCMUNICIPIO," & vbCrLf &
                    "        UF=@UF," & vbCrLf &
                    "        COD_MUNICIPIO=@CODMUNICIPIO," & vbCrLf &
                    "        COD_USUARIO=@CODUSUARIO," & vbCrLf &
                    "        DTA_ULT_ALTERACAO=GETDATE()" & vbCrLf &
                    "     WHERE NRO_CEP=@NROCEP " & vbCrLf &
                    "  END" & vbCrLf &
                    "  ELSE" & vbCrLf &
                    "  BEGIN" & vbCrLf &
                    "     INSERT INTO TB_CEP " & vbCrLf &
                    "        (NRO_CEP, DSC_ENDERECO, DSC_MUNICIPIO, UF, COD_MUNICIPIO, COD_USUARIO, DTA_ULT_ALTERACAO)" & vbCrLf &
                    "        VALUES" & vbCrLf &
                    "        (@NROCEP, @DSCENDERECO, @DSCMUNICIPIO, @UF, @CODMUNICIPIO, @CODUSUARIO, GETDATE())" & vbCrLf &
                    "  END"

        Catch ex As Exception
            ' Returns an empty string on an exception, like the other methods.
            sSql = String.Empty
        End Try
        Return sSql
    End Function

    ''' <summary>
    ''' Upserts a CFOP row keyed by COD_CFOP. DSC_CFOP, TIP_CFOP and FLAG_CFOP are written on both
    ''' paths, and the caller binds four parameters.
    ''' </summary>
    Public Shared Function UpdateCfop() As String
        Dim sSql As String

        Try
            sSql = " IF EXISTS(SELECT COD_CFOP FROM TB_CFOP WHERE COD_CFOP=@CODCFOP)" & vbCrLf &
                   "  BEGIN" & vbCrLf &
                   "     UPDATE TB_CFOP SET " & vbCrLf &
                   "        DSC_CFOP=@DSCCFOP," & vbCrLf &
                   "        TIP_CFOP=@TIPCFOP," & vbCrLf &
                   "        FLAG_CFOP=@FLAGCFOP," & vbCrLf &
                   "        DTA_ULT_ALTERACAO=GETDATE()" & vbCrLf &
                   "     WHERE COD_CFOP=@CODCFOP" & vbCrLf &
                   "  END" & vbCrLf &
                   "  ELSE" & vbCrLf &
                   "  BEGIN" & vbCrLf &
                   "     INSERT INTO TB_CFOP " & vbCrLf &
                   "        (COD_CFOP, DSC_CFOP, TIP_CFOP, FLAG_CFOP, DTA_ULT_ALTERACAO)" & vbCrLf &
                   "        VALUES" & vbCrLf &
                   "        (@CODCFOP, @DSCCFOP, @TIPCFOP, @FLAGCFOP, GETDATE())" & vbCrLf &
                   "  END"

        Catch ex As Exception
            sSql = String.Empty
        End Try
        ' The script ends with "  END" and no trailing line break. A caller that appends further
        ' statements must add its own separator.
        Return sSql
    End Function

End Class
