Partial Public Class Script

    ''' <summary>
    ''' Builds one T-SQL script that adds each missing foreign key, primary key and default. The
    ''' function has no As clause, so callers receive an Object that holds the script String. Each
    ''' block checks SYS.OBJECTS for its constraint name and runs its ALTER TABLE only when no
    ''' object of that name exists. Running the script a second time therefore adds nothing already
    ''' added.
    ''' </summary>
    Private Shared Function Chave_Estrangeira()

        ' Blocks are joined with line breaks and no GO separator, so the whole result runs as a
        ' single batch. A statement that must start its own batch, such as CREATE PROCEDURE or
        ' CREATE VIEW, cannot be appended here.
        Try
            ' This first block assigns with =, so any earlier value is replaced. Every later block
            ' appends with &=. The name tested in the guard must match the name in ADD CONSTRAINT
            ' exactly. Otherwise the guard never sees the constraint it added, and the next run
            ' fails on a duplicate name. The guard checks the name only, not the table or the
            ' columns. An object with this name anywhere in the schema therefore skips the block.
            Chave_Estrangeira = "IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_ACOMP_PRODUTO_TB_GRUPO_PRODUTO_FK') " & vbNewLine &
                                "BEGIN " & vbNewLine &
                                " " & vbNewLine &
                                "ALTER TABLE TB_ACOMP_PRODUTO " & vbNewLine &
                                "			ADD  CONSTRAINT TB_ACOMP_PRODUTO_TB_GRUPO_PRODUTO_FK FOREIGN KEY(COD_GRUPO_PRODUTO) " & vbNewLine &
                                "			REFERENCES TB_GRUPO_PRODUTO (COD_GRUPO_PRODUTO) " & vbNewLine &
                                " " & vbNewLine &
                                "END " & vbNewLine

            ' ON UPDATE/ON DELETE NO ACTION: changing or deleting a product group that
            ' TB_APRESENTACAO still uses fails rather than cascading.
            Chave_Estrangeira &= "IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_GRUPO_PRODUTO_TB_APRESENTACAO_FK') " & vbNewLine &
                               "BEGIN " & vbNewLine &
                               "ALTER TABLE TB_APRESENTACAO " & vbNewLine &
                               "			ADD  CONSTRAINT TB_GRUPO_PRODUTO_TB_APRESENTACAO_FK FOREIGN KEY(COD_GRUPO_PRODUTO) " & vbNewLine &
                               "			REFERENCES TB_GRUPO_PRODUTO (COD_GRUPO_PRODUTO) " & vbNewLine &
                               "			ON UPDATE NO ACTION " & vbNewLine &
                               "			ON DELETE NO ACTION " & vbNewLine &
                               "END " & vbNewLine

            ' An ALTER without WITH NOCHECK validates existing rows. Any TB_CODIGO_ALTERNATIVO row
            ' whose COD_LOJA is missing from TB_EMPRESAS makes this add fail.
            Chave_Estrangeira &= "IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_CODIGO_ALTERNATIVO_TB_EMPRESAS_FK') " & vbNewLine &
                                 "BEGIN " & vbNewLine &
                                 "ALTER TABLE TB_CODIGO_ALTERNATIVO " & vbNewLine &
                                 "			ADD  CONSTRAINT TB_CODIGO_ALTERNATIVO_TB_EMPRESAS_FK FOREIGN KEY(COD_LOJA) " & vbNewLine &
                                 "			REFERENCES TB_EMPRESAS (COD_LOJA) " & vbNewLine &
                                 "			ON UPDATE NO ACTION " & vbNewLine &
                                 "			ON DELETE NO ACTION " & vbNewLine &
                                 "END" & vbNewLine

            ' A NULL COD_FABRICANTE passes; only non-null codes must exist in TB_FABRICANTE.
            Chave_Estrangeira &= "IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_CODIGO_ALTERNATIVO_TB_FABRICANTE_FK') " & vbNewLine &
                                 "BEGIN " & vbNewLine &
                                 "ALTER TABLE TB_CODIGO_ALTERNATIVO " & vbNewLine &
                                 "			ADD  CONSTRAINT TB_CODIGO_ALTERNATIVO_TB_FABRICANTE_FK FOREIGN KEY(COD_FABRICANTE) " & vbNewLine &
                                 "			REFERENCES TB_FABRICANTE (COD_FABRICANTE) " & vbNewLine &
                                 "			ON UPDATE NO ACTION " & vbNewLine &
                                 "			ON DELETE NO ACTION " & vbNewLine &
                                 "END " & vbNewLine

            ' Deleting a manufacturer that still has detail rows fails while this key exists.
            Chave_Estrangeira &= "IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_FABRICANTE_TB_DETALHE_FABRICANTE_FK') " & vbNewLine &
                                 "BEGIN " & vbNewLine &
                                 "ALTER TABLE TB_DETALHE_FABRICANTE  " & vbNewLine &
                                 "			 ADD  CONSTRAINT TB_FABRICANTE_TB_DETALHE_FABRICANTE_FK FOREIGN KEY(COD_FABRICANTE) " & vbNewLine &
                                 "			 REFERENCES TB_FABRICANTE (COD_FABRICANTE) " & vbNewLine &
                                 "			 ON UPDATE NO ACTION  " & vbNewLine &
                                 "			 ON DELETE NO ACTION  " & vbNewLine &
                                 "END " & vbNewLine

            ' A manufacturer type cannot be removed while TB_FABRICANTE rows still refer to it.
            Chave_Estrangeira &= "IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_TIPO_FABRICANTE_TB_FABRICANTE_FK') " & vbNewLine &
                                 "BEGIN " & vbNewLine &
                                 "ALTER TABLE TB_FABRICANTE " & vbNewLine &
                                 "			ADD  CONSTRAINT TB_TIPO_FABRICANTE_TB_FABRICANTE_FK FOREIGN KEY(COD_TIPO_FABRICANTE) " & vbNewLine &
                                 "			REFERENCES TB_TIPO_FABRICANTE (COD_TIPO_FABRICANTE) " & vbNewLine &
                                 "			ON UPDATE NO ACTION " & vbNewLine &
                                 "			ON DELETE NO ACTION " & vbNewLine &
                                 "END " & vbNewLine

            ' Without an ON clause the key uses NO ACTION, so deleting a store with
            ' TB_INTER_ESTADUAL rows fails.
            Chave_Estrangeira &= "IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_INTER_ESTADUAL_TB_EMPRESAS_FK') " & vbNewLine &
                                 "BEGIN " & vbNewLine &
                                 "ALTER TABLE TB_INTER_ESTADUAL " & vbNewLine &
                                 "		ADD CONSTRAINT TB_INTER_ESTADUAL_TB_EMPRESAS_FK FOREIGN KEY(COD_LOJA) " & vbNewLine &
                                 "			REFERENCES TB_EMPRESAS (COD_LOJA)  " & vbNewLine &
                                 "END " & vbNewLine

            ' Lots must carry a COD_LOJA found in TB_EMPRESAS. Existing orphan lots stop the add.
            Chave_Estrangeira &= "IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_LOTE_TB_EMPRESAS_FK') " & vbNewLine &
                                 "BEGIN " & vbNewLine &
                                 "ALTER TABLE TB_LOTE " & vbNewLine &
                                 "		ADD CONSTRAINT TB_LOTE_TB_EMPRESAS_FK FOREIGN KEY(COD_LOJA) " & vbNewLine &
                                 "			REFERENCES TB_EMPRESAS (COD_LOJA)  " & vbNewLine &
                                 "			ON UPDATE NO ACTION " & vbNewLine &
                                 "			ON DELETE NO ACTION " & vbNewLine &
                                 "END " & vbNewLine

            ' Store key on TB_NOTA. A store still referenced by notes cannot be deleted.
            Chave_Estrangeira &= "IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_NOTA_TB_EMPRESAS_FK') " & vbNewLine &
                                 "BEGIN " & vbNewLine &
                                 "ALTER TABLE TB_NOTA " & vbNewLine &
                                 "	ADD CONSTRAINT TB_NOTA_TB_EMPRESAS_FK FOREIGN KEY(COD_LOJA) " & vbNewLine &
                                 "		REFERENCES TB_EMPRESAS (COD_LOJA) " & vbNewLine &
                                 "		ON UPDATE NO ACTION " & vbNewLine &
                                 "		ON DELETE NO ACTION " & vbNewLine &
                                 "END " & vbNewLine

            ' The constraint name says TB_EMPRESA, but the referenced table is TB_EMPRESAS. The
            ' guard compares the name exactly as written.
            Chave_Estrangeira &= "IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_OCORRENCIA_TB_EMPRESA_FK') " & vbNewLine &
                                 "BEGIN " & vbNewLine &
                                 "ALTER TABLE TB_OCORRENCIA " & vbNewLine &
                                 "			ADD  CONSTRAINT TB_OCORRENCIA_TB_EMPRESA_FK FOREIGN KEY(COD_LOJA) " & vbNewLine &
                                 "			REFERENCES TB_EMPRESAS (COD_LOJA) " & vbNewLine &
                                 "			ON UPDATE NO ACTION " & vbNewLine &
                                 "			ON DELETE NO ACTION " & vbNewLine &
                                 "END " & vbNewLine

            ' Each occurrence needs an existing occurrence type when COD_TIPO_OCORRENCIA is not
            ' NULL.
            Chave_Estrangeira &= "IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_OCORRENCIA_TB_TIPO_OCORRENCIA_FK') " & vbNewLine &
                                 "BEGIN " & vbNewLine &
                                 "ALTER TABLE TB_OCORRENCIA " & vbNewLine &
                                 "			ADD  CONSTRAINT TB_OCORRENCIA_TB_TIPO_OCORRENCIA_FK FOREIGN KEY(COD_TIPO_OCORRENCIA) " & vbNewLine &
                                 "			REFERENCES TB_TIPO_OCORRENCIA (COD_TIPO_OCORRENCIA) " & vbNewLine &
                                 "			ON UPDATE NO ACTION " & vbNewLine &
                                 "			ON DELETE NO ACTION " & vbNewLine &
                                 "END " & vbNewLine

            ' Orders must belong to a store in TB_EMPRESAS.
            Chave_Estrangeira &= "IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_PEDIDO_TB_EMPRESAS_FK') " & vbNewLine &
                                "BEGIN " & vbNewLine &
                                "ALTER TABLE TB_PEDIDO  " & vbNewLine &
                                "	         ADD CONSTRAINT TB_PEDIDO_TB_EMPRESAS_FK FOREIGN KEY (COD_LOJA) " & vbNewLine &
                                "	         REFERENCES TB_EMPRESAS (COD_LOJA) " & vbNewLine &
                                "END " & vbNewLine

            ' Order product rows are tied to TB_EMPRESAS directly through COD_LOJA.
            Chave_Estrangeira &= "IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_PEDIDO_PRODUTO_TB_EMPRESAS_FK') " & vbNewLine &
                                 "BEGIN " & vbNewLine &
                                 "ALTER TABLE TB_PEDIDO_PRODUTO " & vbNewLine &
                                 "	         ADD CONSTRAINT TB_PEDIDO_PRODUTO_TB_EMPRESAS_FK FOREIGN KEY (COD_LOJA) " & vbNewLine &
                                 "	         REFERENCES TB_EMPRESAS (COD_LOJA) " & vbNewLine &
                                 "END " & vbNewLine

            ' A product's first attribute must exist in TB_ATRIBUTO_1. Attribute rows in use
            ' cannot be deleted.
            Chave_Estrangeira &= "IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_ATRIBUTO_1_TB_PRODUTO_BASICO_FK') " & vbNewLine &
                                 "BEGIN " & vbNewLine &
                                 "ALTER TABLE TB_PRODUTO_BASICO " & vbNewLine &
                                 "			ADD  CONSTRAINT TB_ATRIBUTO_1_TB_PRODUTO_BASICO_FK FOREIGN KEY(COD_ATRIBUTO_1) " & vbNewLine &
                                 "			REFERENCES TB_ATRIBUTO_1 (COD_ATRIBUTO_1) " & vbNewLine &
                                 "			ON UPDATE NO ACTION " & vbNewLine &
                                 "			ON DELETE NO ACTION " & vbNewLine &
                                 "END " & vbNewLine

            ' Same rule for the second attribute against TB_ATRIBUTO_2.
            Chave_Estrangeira &= "IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_ATRIBUTO_2_TB_PRODUTO_BASICO_FK') " & vbNewLine &
                                 "BEGIN " & vbNewLine &
                                 "ALTER TABLE TB_PRODUTO_BASICO " & vbNewLine &
                                 "			ADD  CONSTRAINT TB_ATRIBUTO_2_TB_PRODUTO_BASICO_FK FOREIGN KEY(COD_ATRIBUTO_2) " & vbNewLine &
                                 "			REFERENCES TB_ATRIBUTO_2 (COD_ATRIBUTO_2) " & vbNewLine &
                                 "			ON UPDATE NO ACTION " & vbNewLine &
                                 "			ON DELETE NO ACTION " & vbNewLine &
                                 "END " & vbNewLine

            ' A product's manufacturer must exist in TB_FABRICANTE, and a manufacturer with
            ' products cannot be deleted.
            Chave_Estrangeira &= "IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_FABRICANTE_TB_PRODUTO_BASICO_FK') " & vbNewLine &
                                 "BEGIN " & vbNewLine &
                                 "ALTER TABLE TB_PRODUTO_BASICO " & vbNewLine &
                                 "			ADD  CONSTRAINT TB_FABRICANTE_TB_PRODUTO_BASICO_FK FOREIGN KEY(COD_FABRICANTE) " & vbNewLine &
                                 "			REFERENCES TB_FABRICANTE (COD_FABRICANTE) " & vbNewLine &
                                 "			ON UPDATE NO ACTION " & vbNewLine &
                                 "			ON DELETE NO ACTION " & vbNewLine &
                                 "END " & vbNewLine

            ' Products and presentations both reference TB_GRUPO_PRODUTO through separate keys.
            Chave_Estrangeira &= "IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_GRUPO_PRODUTO_TB_PRODUTO_BASICO_FK') " & vbNewLine &
                                 "BEGIN " & vbNewLine &
                                 "ALTER TABLE TB_PRODUTO_BASICO " & vbNewLine &
                                 "			ADD  CONSTRAINT TB_GRUPO_PRODUTO_TB_PRODUTO_BASICO_FK FOREIGN KEY(COD_GRUPO_PRODUTO) " & vbNewLine &
                                 "			REFERENCES TB_GRUPO_PRODUTO (COD_GRUPO_PRODUTO) " & vbNewLine &
                                 "			ON UPDATE NO ACTION " & vbNewLine &
                                 "			ON DELETE NO ACTION " & vbNewLine &
                                 "END " & vbNewLine

            ' A product line cannot be removed while products still use it.
            Chave_Estrangeira &= "IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_LINHA_PRODUTO_TB_PRODUTO_BASICO_FK') " & vbNewLine &
                                 "BEGIN " & vbNewLine &
                                 "ALTER TABLE TB_PRODUTO_BASICO " & vbNewLine &
                                 "			ADD  CONSTRAINT TB_LINHA_PRODUTO_TB_PRODUTO_BASICO_FK FOREIGN KEY(COD_LINHA_PRODUTO) " & vbNewLine &
                                 "			REFERENCES TB_LINHA_PRODUTO (COD_LINHA_PRODUTO) " & vbNewLine &
                                 "			ON UPDATE NO ACTION " & vbNewLine &
                                 "			ON DELETE NO ACTION " & vbNewLine &
                                 "END " & vbNewLine

            ' Product types in use by TB_PRODUTO_BASICO are protected from deletion.
            Chave_Estrangeira &= "IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_PRODUTO_BASICO_TB_TIPO_PRODUTO_FK') " & vbNewLine &
                                 "BEGIN " & vbNewLine &
                                 "ALTER TABLE TB_PRODUTO_BASICO " & vbNewLine &
                                 "			ADD  CONSTRAINT TB_PRODUTO_BASICO_TB_TIPO_PRODUTO_FK FOREIGN KEY(COD_TIPO_PRODUTO) " & vbNewLine &
                                 "			REFERENCES TB_TIPO_PRODUTO (COD_TIPO_PRODUTO) " & vbNewLine &
                                 "			ON UPDATE NO ACTION " & vbNewLine &
                                 "			ON DELETE NO ACTION " & vbNewLine &
                                 "END " & vbNewLine

            ' No ON clause here; SQL Server then uses NO ACTION, which matches the blocks that
            ' spell it out.
            Chave_Estrangeira &= "IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_PRODUTO_BASICO_TB_UNIDADE_MEDIDA_FK') " & vbNewLine &
                                 "BEGIN " & vbNewLine &
                                 "ALTER TABLE TB_PRODUTO_BASICO " & vbNewLine &
                                 "			ADD  CONSTRAINT TB_PRODUTO_BASICO_TB_UNIDADE_MEDIDA_FK FOREIGN KEY(COD_UNIDADE_MEDIDA) " & vbNewLine &
                                 "			REFERENCES TB_UNIDADE_MEDIDA (COD_UNIDADE_MEDIDA) " & vbNewLine &
                                 "END " & vbNewLine

            ' Height, width and length each reference TB_UNIDADE_MEDIDA through their own
            ' constraint. One unit row may be used by several columns of the same product.
            Chave_Estrangeira &= "IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_PRODUTO_BASICO_ALTURA_TB_UNIDADE_MEDIDA_FK') " & vbNewLine &
                                 "BEGIN " & vbNewLine &
                                 "ALTER TABLE TB_PRODUTO_BASICO " & vbNewLine &
                                 "			ADD  CONSTRAINT TB_PRODUTO_BASICO_ALTURA_TB_UNIDADE_MEDIDA_FK FOREIGN KEY(COD_ALTURA) " & vbNewLine &
                                 "			REFERENCES TB_UNIDADE_MEDIDA (COD_UNIDADE_MEDIDA) " & vbNewLine &
                                 "END " & vbNewLine

            Chave_Estrangeira &= "IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_PRODUTO_BASICO_LARGURA_TB_UNIDADE_MEDIDA_FK') " & vbNewLine &
                                 "BEGIN " & vbNewLine &
                                 "ALTER TABLE TB_PRODUTO_BASICO " & vbNewLine &
                                 "			ADD  CONSTRAINT TB_PRODUTO_BASICO_LARGURA_TB_UNIDADE_MEDIDA_FK FOREIGN KEY(COD_LARGURA) " & vbNewLine &
                                 "			REFERENCES TB_UNIDADE_MEDIDA (COD_UNIDADE_MEDIDA) " & vbNewLine &
                                 "END " & vbNewLine

            Chave_Estrangeira &= "IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_PRODUTO_BASICO_COMPRIMENTO_TB_UNIDADE_MEDIDA_FK') " & vbNewLine &
                                 "BEGIN " & vbNewLine &
                                 "ALTER TABLE TB_PRODUTO_BASICO " & vbNewLine &
                                 "			ADD  CONSTRAINT TB_PRODUTO_BASICO_COMPRIMENTO_TB_UNIDADE_MEDIDA_FK FOREIGN KEY(COD_COMPRIMENTO) " & vbNewLine &
                                 "			REFERENCES TB_UNIDADE_MEDIDA (COD_UNIDADE_MEDIDA) " & vbNewLine &
                                 "END " & vbNewLine

            ' COD_UNIDADE references TB_UNIDADE, a different table from TB_UNIDADE_MEDIDA used
            ' above.
            Chave_Estrangeira &= "IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_UNIDADE_TB_PRODUTO_BASICO_FK') " & vbNewLine &
                                 "BEGIN " & vbNewLine &
                                 "ALTER TABLE TB_PRODUTO_BASICO " & vbNewLine &
                                 "			ADD  CONSTRAINT TB_UNIDADE_TB_PRODUTO_BASICO_FK FOREIGN KEY(COD_UNIDADE) " & vbNewLine &
                                 "			REFERENCES TB_UNIDADE (COD_UNIDADE) " & vbNewLine &
                                 "			ON UPDATE NO ACTION " & vbNewLine &
                                 "			ON DELETE NO ACTION " & vbNewLine &
                                 "END " & vbNewLine

            ' Stock rows must point to an existing product address when COD_ENDERECO_PRODUTO is
            ' not NULL.
            Chave_Estrangeira &= "IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_ENDERECO_PRODUTO_TB_PRODUTO_ESTOQUE_FK') " & vbNewLine &
                                 "BEGIN " & vbNewLine &
                                 "ALTER TABLE TB_PRODUTO_ESTOQUE " & vbNewLine &
                                 "			ADD  CONSTRAINT TB_ENDERECO_PRODUTO_TB_PRODUTO_ESTOQUE_FK FOREIGN KEY(COD_ENDERECO_PRODUTO) " & vbNewLine &
                                 "			REFERENCES TB_ENDERECO_PRODUTO (COD_ENDERECO_PRODUTO) " & vbNewLine &
                                 "			ON UPDATE NO ACTION " & vbNewLine &
                                 "			ON DELETE NO ACTION " & vbNewLine &
                                 "END " & vbNewLine

            ' Stock is tied to a store; existing stock rows with an unknown COD_LOJA stop the add.
            Chave_Estrangeira &= "IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_PRODUTO_ESTOQUE_TB_EMPRESA_FK') " & vbNewLine &
                                 "BEGIN " & vbNewLine &
                                 "ALTER TABLE TB_PRODUTO_ESTOQUE " & vbNewLine &
                                 "			ADD  CONSTRAINT TB_PRODUTO_ESTOQUE_TB_EMPRESA_FK FOREIGN KEY(COD_LOJA) " & vbNewLine &
                                 "			REFERENCES TB_EMPRESAS (COD_LOJA) " & vbNewLine &
                                 "			ON UPDATE NO ACTION " & vbNewLine &
                                 "			ON DELETE NO ACTION " & vbNewLine &
                                 "END " & vbNewLine

            ' The constraint name mentions PRODUTO_FABRICANTE, but the table altered is
            ' TB_PRODUTO_FORNECEDOR. The guard checks the name as written.
            Chave_Estrangeira &= "IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_PRODUTO_FABRICANTE_TB_FABRICANTE_FK') " & vbNewLine &
                                 "BEGIN " & vbNewLine &
                                 "ALTER TABLE TB_PRODUTO_FORNECEDOR " & vbNewLine &
                                 "			ADD  CONSTRAINT TB_PRODUTO_FABRICANTE_TB_FABRICANTE_FK FOREIGN KEY(COD_FABRICANTE) " & vbNewLine &
                                 "			REFERENCES TB_FABRICANTE (COD_FABRICANTE) " & vbNewLine &
                                 "END " & vbNewLine

            ' Promotion store rows must name a store in TB_EMPRESAS.
            Chave_Estrangeira &= "IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_PROMO_LOJA_TB_EMPRESAS_FK') " & vbNewLine &
                           "BEGIN " & vbNewLine &
                           "ALTER TABLE TB_PROMO_LOJA " & vbNewLine &
                           "	ADD CONSTRAINT TB_PROMO_LOJA_TB_EMPRESAS_FK FOREIGN KEY (COD_LOJA) " & vbNewLine &
                           "	REFERENCES TB_EMPRESAS (COD_LOJA) " & vbNewLine &
                           "END " & vbNewLine

            ' Promotion product rows must name a product in TB_PRODUTO_BASICO.
            Chave_Estrangeira &= "IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_PROMO_PRODUTO_TB_PRODUTO_BASICO_FK') " & vbNewLine &
                           "BEGIN " & vbNewLine &
                           "ALTER TABLE TB_PROMO_PRODUTO " & vbNewLine &
                           "	ADD CONSTRAINT TB_PROMO_PRODUTO_TB_PRODUTO_BASICO_FK FOREIGN KEY (COD_PRODUTO) " & vbNewLine &
                           "	REFERENCES TB_PRODUTO_BASICO (COD_PRODUTO) " & vbNewLine &
                           "END " & vbNewLine

            ' Promotion line rows must name a product line in TB_LINHA_PRODUTO.
            Chave_Estrangeira &= "IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_PROMO_LINHA_TB_LINHA_PRODUTO_FK') " & vbNewLine &
                    "BEGIN " & vbNewLine &
                    "ALTER TABLE TB_PROMO_LINHA " & vbNewLine &
                    "	ADD CONSTRAINT TB_PROMO_LINHA_TB_LINHA_PRODUTO_FK FOREIGN KEY (COD_LINHA_PRODUTO) " & vbNewLine &
                    "	REFERENCES TB_LINHA_PRODUTO (COD_LINHA_PRODUTO) " & vbNewLine &
                    "END " & vbNewLine

            ' General notes are tied to a store.
            Chave_Estrangeira &= "IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_NOTA_GERAL_TB_EMPRESAS_FK') " & vbNewLine &
                                 "BEGIN " & vbNewLine &
                                 "ALTER TABLE TB_NOTA_GERAL " & vbNewLine &
                                 "	ADD CONSTRAINT TB_NOTA_GERAL_TB_EMPRESAS_FK FOREIGN KEY (COD_LOJA) " & vbNewLine &
                                 "	REFERENCES TB_EMPRESAS (COD_LOJA) " & vbNewLine &
                                 "END " & vbNewLine


            Chave_Estrangeira &= "IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_NOTA_GERAL_TB_FABRICANTE_FK') " & vbNewLine &
                                "BEGIN " & vbNewLine &
                                "ALTER TABLE TB_FABRICANTE " & vbNewLine &
                                "	ADD CONSTRAINT TB_NOTA_GERAL_TB_FABRICANTE_FK FOREIGN KEY (COD_FABRICANTE) " & vbNewLine &
                                "	REFERENCES TB_FABRICANTE (COD_FABRICANTE) " & vbNewLine &
                                "END " & vbNewLine

            ' A product-supplier row is tied to a store as well as to a manufacturer, through two
            ' separate keys.
            Chave_Estrangeira &= "IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_EMPRESAS_TB_PRODUTO_FORNECEDOR_FK') " & vbNewLine &
                                 "BEGIN " & vbNewLine &
                                 "ALTER TABLE TB_PRODUTO_FORNECEDOR  " & vbNewLine &
                                 "	ADD CONSTRAINT TB_EMPRESAS_TB_PRODUTO_FORNECEDOR_FK FOREIGN KEY (COD_LOJA) " & vbNewLine &
                                 "	REFERENCES TB_EMPRESAS (COD_LOJA) " & vbNewLine &
                                 "END " & vbNewLine

            ' Selection pattern rows belong to a store.
            Chave_Estrangeira &= "IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_PADRAO_SELECAO_TB_EMPRESAS_FK') " & vbNewLine &
                                 "BEGIN " & vbNewLine &
                                 "ALTER TABLE TB_PADRAO_SELECAO " & vbNewLine &
                                 "	ADD CONSTRAINT TB_PADRAO_SELECAO_TB_EMPRESAS_FK FOREIGN KEY (COD_LOJA) " & vbNewLine &
                                 "	REFERENCES TB_EMPRESAS (COD_LOJA) " & vbNewLine &
                                 "END " & vbNewLine


            ' Pattern lines are checked against both TB_EMPRESAS and TB_LINHA_PRODUTO, each by its
            ' own key.
            Chave_Estrangeira &= "IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_LINHA_PADRAO_TB_EMPRESAS_FK') " & vbNewLine &
                                 "BEGIN " & vbNewLine &
                                 "ALTER TABLE TB_LINHA_PADRAO " & vbNewLine &
                                 "	ADD CONSTRAINT TB_LINHA_PADRAO_TB_EMPRESAS_FK FOREIGN KEY (COD_LOJA) " & vbNewLine &
                                 "	REFERENCES TB_EMPRESAS (COD_LOJA) " & vbNewLine &
                                 "END " & vbNewLine

            Chave_Estrangeira &= "IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_LINHA_PADRAO_TB_LINHA_PRODUTO_FK') " & vbNewLine &
                                 "BEGIN " & vbNewLine &
                                 "ALTER TABLE TB_LINHA_PADRAO " & vbNewLine &
                                 "	ADD CONSTRAINT TB_LINHA_PADRAO_TB_LINHA_PRODUTO_FK FOREIGN KEY (COD_LINHA_PRODUTO) " & vbNewLine &
                                 "	REFERENCES TB_LINHA_PRODUTO (COD_LINHA_PRODUTO) " & vbNewLine &
                                 "END " & vbNewLine


            ' Stock movements must belong to an existing store.
            Chave_Estrangeira &= "IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_MOVIMENTACAO_TB_EMPRESAS_FK') " & vbNewLine &
                                 "BEGIN " & vbNewLine &
                                 "ALTER TABLE TB_MOVIMENTACAO " & vbNewLine &
                                 "	ADD CONSTRAINT TB_MOVIMENTACAO_TB_EMPRESAS_FK FOREIGN KEY (COD_LOJA) " & vbNewLine &
                                 "	REFERENCES TB_EMPRESAS (COD_LOJA) " & vbNewLine &
                                 "END " & vbNewLine


            ' Checks the origin store of a transfer against TB_EMPRESAS.
            Chave_Estrangeira &= "IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_TRANSLOJA_TB_EMPRESAS_FK') " & vbNewLine &
                                 "BEGIN " & vbNewLine &
                                 "ALTER TABLE TB_TRANSLOJA " & vbNewLine &
                                 "	ADD CONSTRAINT TB_TRANSLOJA_TB_EMPRESAS_FK FOREIGN KEY (COD_LOJA_ORIGEM) " & vbNewLine &
                                 "	REFERENCES TB_EMPRESAS (COD_LOJA) " & vbNewLine &
                                 "END " & vbNewLine

            Chave_Estrangeira &= "IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_TRANSLOJA_TB_EMPRESAS_FK') " & vbNewLine &
                                 "BEGIN " & vbNewLine &
                                 "ALTER TABLE TB_TRANSLOJA " & vbNewLine &
                                 "	ADD CONSTRAINT TB_TRANSLOJA_TB_EMPRESAS_FK FOREIGN KEY (COD_LOJA_DESTINO) " & vbNewLine &
                                 "	REFERENCES TB_EMPRESAS (COD_LOJA) " & vbNewLine &
                                 "END " & vbNewLine

            ' MVA rows are tied to a store. TB_OPERACAO_FISCAL later references TB_MVA by COD_MVA.
            Chave_Estrangeira &= "IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_MVA_TB_EMPRESAS_FK') " & vbNewLine &
                     "BEGIN " & vbNewLine &
                     "ALTER TABLE TB_MVA " & vbNewLine &
                     "	ADD CONSTRAINT TB_MVA_TB_EMPRESAS_FK FOREIGN KEY (COD_LOJA) " & vbNewLine &
                     "	REFERENCES TB_EMPRESAS (COD_LOJA) " & vbNewLine &
                     "END " & vbNewLine

            ' Lowercase keywords behave the same as uppercase in T-SQL. The leading space before
            ' IF has no effect.
            Chave_Estrangeira &= " IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_CLIENTE_TB_CLI_OBS_FK') " & vbNewLine &
                                 "BEGIN " & vbNewLine &
                                 "alter table TB_CLI_OBS " & vbNewLine &
                                 "	add constraint TB_CLIENTE_TB_CLI_OBS_FK foreign key ( " & vbNewLine &
                                 "		COD_CLIENTE) " & vbNewLine &
                                 "	 references TB_CLIENTE ( " & vbNewLine &
                                 "		COD_CLIENTE) on update no action on delete no action " & vbNewLine &
                                 "END " & vbNewLine

            ' Observation types in use by TB_CLI_OBS cannot be deleted.
            Chave_Estrangeira &= " IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_TIPO_OBS_TB_CLI_OBS_FK') " & vbNewLine &
                                 "BEGIN " & vbNewLine &
                                 "alter table TB_CLI_OBS " & vbNewLine &
                                 "	add constraint TB_TIPO_OBS_TB_CLI_OBS_FK foreign key ( " & vbNewLine &
                                 "		COD_TIPO_OBS) " & vbNewLine &
                                 "	 references TB_TIPO_OBS ( " & vbNewLine &
                                 "		COD_TIPO_OBS) on update no action on delete no action " & vbNewLine &
                                 "END " & vbNewLine

            ' A blocked product line row must belong to an existing client.
            Chave_Estrangeira &= " IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_CLIENTE_TB_LINHA_PROD_BLOQ_FK') " & vbNewLine &
                                 "BEGIN " & vbNewLine &
                                 "alter table TB_LINHA_PROD_BLOQ " & vbNewLine &
                                 "	add constraint TB_CLIENTE_TB_LINHA_PROD_BLOQ_FK foreign key ( " & vbNewLine &
                                 "		COD_CLIENTE) " & vbNewLine &
                                 "	 references TB_CLIENTE ( " & vbNewLine &
                                 "		COD_CLIENTE) on update no action on delete no action " & vbNewLine &
                                 "End " & vbNewLine &
                                 " " & vbNewLine

            ' The guard literal ends with the name and no trailing space, so the match is exact.
            Chave_Estrangeira &= " IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_LINHA_PRODUTO_TB_LINHA_PROD_BLOQ_FK')" & vbNewLine &
                                 "BEGIN" & vbNewLine &
                                 "alter table TB_LINHA_PROD_BLOQ" & vbNewLine &
                                 "	add constraint TB_LINHA_PRODUTO_TB_LINHA_PROD_BLOQ_FK foreign key (COD_LINHA_PRODUTO)" & vbNewLine &
                                 "	    references TB_LINHA_PRODUTO (COD_LINHA_PRODUTO) " & vbNewLine &
                                 "      on update no action on delete no action  " & vbNewLine &
                                 " END " & vbNewLine

            ' Addresses belong to a client and cannot outlive it; deleting a client with addresses
            ' fails.
            Chave_Estrangeira &= " IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_CLIENTE_TB_ENDERECOS_FK') " & vbNewLine &
                                 "BEGIN " & vbNewLine &
                                 "alter table TB_ENDERECOS " & vbNewLine &
                                 "	add constraint TB_CLIENTE_TB_ENDERECOS_FK foreign key ( " & vbNewLine &
                                 "		COD_CLIENTE) " & vbNewLine &
                                 "	 references TB_CLIENTE ( " & vbNewLine &
                                 "		COD_CLIENTE) on update no action on delete no action " & vbNewLine &
                                 " END " & vbNewLine

            ' Each address must carry an existing address type.
            Chave_Estrangeira &= " IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_TIPO_ENDERECO_TB_ENDERECOS_FK') " & vbNewLine &
                                 "BEGIN " & vbNewLine &
                                 "alter table TB_ENDERECOS " & vbNewLine &
                                 "	add constraint TB_TIPO_ENDERECO_TB_ENDERECOS_FK foreign key ( " & vbNewLine &
                                 "		COD_TIPO_ENDERECO) " & vbNewLine &
                                 "	 references TB_TIPO_ENDERECO ( " & vbNewLine &
                                 "		COD_TIPO_ENDERECO) on update no action on delete no action " & vbNewLine &
                                 " END " & vbNewLine

            ' Contacts belong to an existing client.
            Chave_Estrangeira &= " IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_CLIENTE_TB_CONTATO_FK') " & vbNewLine &
                                 "BEGIN " & vbNewLine &
                                 "alter table TB_CONTATO " & vbNewLine &
                                 "	add constraint TB_CLIENTE_TB_CONTATO_FK foreign key ( " & vbNewLine &
                                 "		COD_CLIENTE) " & vbNewLine &
                                 "	 references TB_CLIENTE ( " & vbNewLine &
                                 "		COD_CLIENTE) on update no action on delete no action " & vbNewLine &
                                 " END " & vbNewLine

            ' Each contact must carry an existing contact type.
            Chave_Estrangeira &= " IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_TIPO_CONTATO_TB_CONTATO_FK') " & vbNewLine &
                                 "BEGIN " & vbNewLine &
                                 "alter table TB_CONTATO " & vbNewLine &
                                 "	add constraint TB_TIPO_CONTATO_TB_CONTATO_FK foreign key ( " & vbNewLine &
                                 "		COD_TIPO_CONTATO) " & vbNewLine &
                                 "	 references TB_TIPO_CONTATO ( " & vbNewLine &
                                 "		COD_TIPO_CONTATO) on update no action on delete no action " & vbNewLine &
                                 " END " & vbNewLine

            ' The columns pair by position: COD_CLIENTE with COD_CLIENTE, and COD_CONSUMIDOR_RELAC
            ' with COD_CONSUMIDOR. TB_CONSUMIDOR_PRINC needs a primary or unique key on that pair.
            ' A row with either column NULL is not checked.
            Chave_Estrangeira &= " IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_CONSUMIDOR_PRINC_TB_CONSUMIDOR_SEC_FK') " & vbNewLine &
                                 "BEGIN " & vbNewLine &
                                 "alter table TB_CONSUMIDOR_SEC " & vbNewLine &
                                 "	add constraint TB_CONSUMIDOR_PRINC_TB_CONSUMIDOR_SEC_FK foreign key ( " & vbNewLine &
                                 "		COD_CLIENTE, " & vbNewLine &
                                 "		COD_CONSUMIDOR_RELAC) " & vbNewLine &
                                 "	 references TB_CONSUMIDOR_PRINC ( " & vbNewLine &
                                 "		COD_CLIENTE, " & vbNewLine &
                                 "		COD_CONSUMIDOR) on update no action on delete no action  " & vbNewLine &
                                 " END " & vbNewLine

            ' A main consumer must belong to an existing client. TB_CONSUMIDOR_SEC in turn
            ' references this table through the client and consumer pair.
            Chave_Estrangeira &= " IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_CLIENTE_TB_CONSUMIDOR_PRINC_FK') " & vbNewLine &
                                 "BEGIN " & vbNewLine &
                                 "alter table TB_CONSUMIDOR_PRINC " & vbNewLine &
                                 "	add constraint TB_CLIENTE_TB_CONSUMIDOR_PRINC_FK foreign key ( " & vbNewLine &
                                 "		COD_CLIENTE) " & vbNewLine &
                                 "	 references TB_CLIENTE ( " & vbNewLine &
                                 "		COD_CLIENTE) on update no action on delete no action  " & vbNewLine &
                                 " END " & vbNewLine

            ' Main consumers and clients both reference TB_GRUPO by COD_GRUPO.
            Chave_Estrangeira &= " IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_GRUPO_TB_CONSUMIDOR_PRINC_FK') " & vbNewLine &
                                 "BEGIN " & vbNewLine &
                                 "alter table TB_CONSUMIDOR_PRINC " & vbNewLine &
                                 "	add constraint TB_GRUPO_TB_CONSUMIDOR_PRINC_FK foreign key ( " & vbNewLine &
                                 "		COD_GRUPO) " & vbNewLine &
                                 "	 references TB_GRUPO ( " & vbNewLine &
                                 "		COD_GRUPO) on update no action on delete no action " & vbNewLine &
                                 " END " & vbNewLine

            ' Main consumers must name an existing sector when COD_SETOR is not NULL.
            Chave_Estrangeira &= " IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_SETOR_TB_CONSUMIDOR_PRINC_FK') " & vbNewLine &
                                 "BEGIN " & vbNewLine &
                                 "alter table TB_CONSUMIDOR_PRINC " & vbNewLine &
                                 "	add constraint TB_SETOR_TB_CONSUMIDOR_PRINC_FK foreign key ( " & vbNewLine &
                                 "		COD_SETOR) " & vbNewLine &
                                 "	 references TB_SETOR ( " & vbNewLine &
                                 "		COD_SETOR) on update no action on delete no action  " & vbNewLine &
                                 " END " & vbNewLine

            ' UF values of main consumers must exist in TB_UF.
            Chave_Estrangeira &= " IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_UF_TB_CONSUMIDOR_PRINC_FK') " & vbNewLine &
                                 "BEGIN " & vbNewLine &
                                 "alter table TB_CONSUMIDOR_PRINC " & vbNewLine &
                                 "	add constraint TB_UF_TB_CONSUMIDOR_PRINC_FK foreign key ( " & vbNewLine &
                                 "		UF) " & vbNewLine &
                                 "	 references TB_UF ( " & vbNewLine &
                                 "		UF) on update no action on delete no action   " & vbNewLine &
                                 " END " & vbNewLine

            ' Client groups in use cannot be deleted.
            Chave_Estrangeira &= " IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_GRUPO_TB_CLIENTE_FK') " & vbNewLine &
                                 "BEGIN " & vbNewLine &
                                 "alter table TB_CLIENTE " & vbNewLine &
                                 "	add constraint TB_GRUPO_TB_CLIENTE_FK foreign key ( " & vbNewLine &
                                 "		COD_GRUPO) " & vbNewLine &
                                 "	 references TB_GRUPO ( " & vbNewLine &
                                 "		COD_GRUPO) on update no action on delete no action  " & vbNewLine &
                                 " End " & vbNewLine

            ' A client's COD_PROMOCAO must exist in TB_PROMOCAO.
            Chave_Estrangeira &= " IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_PROMOCAO_TB_CLIENTE_FK') " & vbNewLine &
                                 "BEGIN " & vbNewLine &
                                 "alter table TB_CLIENTE " & vbNewLine &
                                 "	add constraint TB_PROMOCAO_TB_CLIENTE_FK foreign key ( " & vbNewLine &
                                 "		COD_PROMOCAO) " & vbNewLine &
                                 "	 references TB_PROMOCAO ( " & vbNewLine &
                                 "		COD_PROMOCAO) on update no action on delete no action " & vbNewLine &
                                 " END " & vbNewLine

            ' A client's sector must exist in TB_SETOR.
            Chave_Estrangeira &= " IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_SETOR_TB_CLIENTE_FK') " & vbNewLine &
                                 "BEGIN " & vbNewLine &
                                 "alter table TB_CLIENTE " & vbNewLine &
                                 "	add constraint TB_SETOR_TB_CLIENTE_FK foreign key ( " & vbNewLine &
                                 "		COD_SETOR) " & vbNewLine &
                                 "	 references TB_SETOR ( " & vbNewLine &
                                 "		COD_SETOR) on update no action on delete no action  " & vbNewLine &
                                 " END " & vbNewLine

            ' A client's type must exist in TB_TIPO_CLIENTE.
            Chave_Estrangeira &= " IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_TIPO_CLIENTE_TB_CLIENTE_FK') " & vbNewLine &
                                 "BEGIN " & vbNewLine &
                                 "alter table TB_CLIENTE " & vbNewLine &
                                 "	add constraint TB_TIPO_CLIENTE_TB_CLIENTE_FK foreign key ( " & vbNewLine &
                                 "		COD_TIPO_CLIENTE) " & vbNewLine &
                                 "	 references TB_TIPO_CLIENTE ( " & vbNewLine &
                                 "		COD_TIPO_CLIENTE) on update no action on delete no action  " & vbNewLine &
                                 " END " & vbNewLine

            ' A client's condition must exist in TB_CONDICAO_CLIENTE.
            Chave_Estrangeira &= " IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_CONDICAO_CLIENTE_TB_CLIENTE_FK') " & vbNewLine &
                                 "BEGIN " & vbNewLine &
                                 "alter table TB_CLIENTE " & vbNewLine &
                                 "	add constraint TB_CONDICAO_CLIENTE_TB_CLIENTE_FK foreign key ( " & vbNewLine &
                                 "		COD_CONDICAO_CLIENTE) " & vbNewLine &
                                 "	 references TB_CONDICAO_CLIENTE ( " & vbNewLine &
                                 "		COD_CONDICAO_CLIENTE) on update no action on delete no action  " & vbNewLine &
                                 " END " & vbNewLine


            ' A client's risk code must exist in TB_RISCO_CLIENTE.
            Chave_Estrangeira &= " IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_RISCO_CLIENTE_TB_CLIENTE_FK') " & vbNewLine &
                                    "BEGIN " & vbNewLine &
                                    "alter table TB_CLIENTE " & vbNewLine &
                                    "	add constraint TB_RISCO_CLIENTE_TB_CLIENTE_FK foreign key ( " & vbNewLine &
                                    "		COD_RISCO_CLIENTE) " & vbNewLine &
                                    "	 references TB_RISCO_CLIENTE ( " & vbNewLine &
                                    "		COD_RISCO_CLIENTE) on update no action on delete no action  " & vbNewLine &
                                    " END " & vbNewLine

            ' A client's discount type must exist in TB_TIPO_DESCONTO.
            Chave_Estrangeira &= " IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_TIPO_DESCONTO_TB_CLIENTE_FK') " & vbNewLine &
                                 "BEGIN " & vbNewLine &
                                 "alter table TB_CLIENTE " & vbNewLine &
                                 "	add constraint TB_TIPO_DESCONTO_TB_CLIENTE_FK foreign key ( " & vbNewLine &
                                 "		COD_TIPO_DESCONTO) " & vbNewLine &
                                 "	 references TB_TIPO_DESCONTO ( " & vbNewLine &
                                 "		COD_TIPO_DESCONTO) on update no action on delete no action " & vbNewLine &
                                 " END " & vbNewLine

            ' A client's document type must exist in TB_TIPO_DOCUMENTO.
            Chave_Estrangeira &= " IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_TIPO_DOCUMENTO_TB_CLIENTE_FK') " & vbNewLine &
                                  "BEGIN " & vbNewLine &
                                  "alter table TB_CLIENTE " & vbNewLine &
                                  "	add constraint TB_TIPO_DOCUMENTO_TB_CLIENTE_FK foreign key ( " & vbNewLine &
                                  "		COD_TIPO_DOCUMENTO) " & vbNewLine &
                                  "	 references TB_TIPO_DOCUMENTO ( " & vbNewLine &
                                  "		COD_TIPO_DOCUMENTO) on update no action on delete no action  " & vbNewLine &
                                  " END " & vbNewLine

            ' A client's UF must exist in TB_UF. Like the other keys on TB_CLIENTE, existing rows
            ' are validated when it is added.
            Chave_Estrangeira &= " IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_UF_TB_CLIENTE_FK') " & vbNewLine &
                                   "BEGIN " & vbNewLine &
                                   "alter table TB_CLIENTE " & vbNewLine &
                                   "	add constraint TB_UF_TB_CLIENTE_FK foreign key ( " & vbNewLine &
                                   "		UF) " & vbNewLine &
                                   "	 references TB_UF ( " & vbNewLine &
                                   "		UF) on update no action on delete no action  " & vbNewLine &
                                   " END " & vbNewLine

            ' Adding a primary key fails in three cases: IDE_ARQUIVO_FTP is nullable, it holds
            ' duplicate values, or TB_ARQUIVO_FTP already has a primary key under another name. A
            ' table holds only one primary key.
            Chave_Estrangeira &= " IF NOT EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_ARQUIVO_FTP_PK') " & vbNewLine &
                                  " BEGIN " & vbNewLine &
                                  "	  ALTER TABLE TB_ARQUIVO_FTP " & vbNewLine &
                                  "		ADD CONSTRAINT TB_ARQUIVO_FTP_PK PRIMARY KEY (IDE_ARQUIVO_FTP) " & vbNewLine &
                                  " END " & vbNewLine


            ' Keys TB_ARQUIVO_EMAIL on COD_FABRICANTE alone, so the table can hold at most one row
            ' per COD_FABRICANTE.
            Chave_Estrangeira &= " IF NOT EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_ARQUIVO_EMAIL_PK') " & vbNewLine &
                                 " BEGIN " & vbNewLine &
                                 " 	  ALTER TABLE TB_ARQUIVO_EMAIL " & vbNewLine &
                                 "		ADD CONSTRAINT TB_ARQUIVO_EMAIL_PK PRIMARY KEY (COD_FABRICANTE) " & vbNewLine &
                                 " END " & vbNewLine

            ' Uniqueness applies to the five columns together. For example, two rows may share
            ' COD_ARQUIVO_FTP and COD_CAMPO as long as QTA_REGISTRO, NUM_INICIO or NUM_FINAL
            ' differ. All five columns must be NOT NULL.
            Chave_Estrangeira &= " IF NOT EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_ARQUIVO_LAYOUT_PK') " & vbNewLine &
                                " BEGIN " & vbNewLine &
                                "	  ALTER TABLE TB_ARQUIVO_LAYOUT " & vbNewLine &
                                "			ADD CONSTRAINT TB_ARQUIVO_LAYOUT_PK PRIMARY KEY (COD_ARQUIVO_FTP,  " & vbNewLine &
                                "															QTA_REGISTRO,  " & vbNewLine &
                                "															COD_CAMPO,  " & vbNewLine &
                                "															NUM_INICIO,  " & vbNewLine &
                                "															NUM_FINAL) " & vbNewLine &
                                " END " & vbNewLine

            ' WITH CHECK validates existing rows when the key is added. The CHECK CONSTRAINT that
            ' follows enables enforcement. Both sit inside the same BEGIN...END, so they run only
            ' when the key was just created.
            Chave_Estrangeira &= " IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_GRUPO_COMISSAO_LINHA_TB_GRUPO_COMISSAO_FK') " & vbNewLine &
                                    " BEGIN " & vbNewLine &
                                    "       ALTER TABLE TB_GRUPO_COMISSAO_LINHA  " & vbNewLine &
                                    "	            WITH CHECK ADD  CONSTRAINT TB_GRUPO_COMISSAO_LINHA_TB_GRUPO_COMISSAO_FK FOREIGN KEY (COD_GRUPO_COMISSAO)" & vbNewLine &
                                    "	            REFERENCES TB_GRUPO_COMISSAO (COD_GRUPO_COMISSAO)" & vbNewLine &
                                    "       ALTER TABLE TB_GRUPO_COMISSAO_LINHA " & vbNewLine &
                                    "	            CHECK CONSTRAINT TB_GRUPO_COMISSAO_LINHA_TB_GRUPO_COMISSAO_FK" & vbNewLine &
                                    " END " & vbNewLine

            ' Same two-step pattern: add with validation, then enable. Existing rows with a
            ' COD_LINHA_PRODUTO missing from TB_LINHA_PRODUTO make the add fail.
            Chave_Estrangeira &= " IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_GRUPO_COMISSAO_LINHA_TB_LINHA_PRODUTO_FK') " & vbNewLine &
                                 " BEGIN " & vbNewLine &
                                 "       ALTER TABLE TB_GRUPO_COMISSAO_LINHA  " & vbNewLine &
                                 "	         WITH CHECK ADD  CONSTRAINT TB_GRUPO_COMISSAO_LINHA_TB_LINHA_PRODUTO_FK FOREIGN KEY(COD_LINHA_PRODUTO)" & vbNewLine &
                                 "	         REFERENCES TB_LINHA_PRODUTO (COD_LINHA_PRODUTO)" & vbNewLine &
                                 "" & vbNewLine &
                                 "       ALTER TABLE TB_GRUPO_COMISSAO_LINHA " & vbNewLine &
                                 "	         CHECK CONSTRAINT TB_GRUPO_COMISSAO_LINHA_TB_LINHA_PRODUTO_FK " & vbNewLine &
                                 "END" & vbNewLine

            ' COD_LOJA_LOGADO is the referencing column here, not COD_LOJA. A NULL value is
            ' allowed and not checked.
            Chave_Estrangeira &= " IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_USUARIO_SISTEMA_TB_EMPRESAS_FK') " & vbNewLine &
                                 " BEGIN " & vbNewLine &
                                 "       ALTER TABLE TB_USUARIO_SISTEMA  " & vbNewLine &
                                 "       	WITH CHECK ADD  CONSTRAINT TB_USUARIO_SISTEMA_TB_EMPRESAS_FK FOREIGN KEY(COD_LOJA_LOGADO)" & vbNewLine &
                                 "	         REFERENCES TB_EMPRESAS (COD_LOJA)" & vbNewLine &
                                 "" & vbNewLine &
                                 "       ALTER TABLE TB_USUARIO_SISTEMA " & vbNewLine &
                                 "	         CHECK CONSTRAINT TB_USUARIO_SISTEMA_TB_EMPRESAS_FK" & vbNewLine &
                                 " END" & vbNewLine

            ' Existing users whose COD_GRUPO_COMISSAO is absent from TB_GRUPO_COMISSAO make the
            ' WITH CHECK add fail. The CHECK CONSTRAINT line is then not reached.
            Chave_Estrangeira &= " IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_USUARIO_SISTEMA_TB_GRUPO_COMISSAO_FK') " & vbNewLine &
                                 " BEGIN " & vbNewLine &
                                 "       ALTER TABLE TB_USUARIO_SISTEMA  " & vbNewLine &
                                 "	         WITH CHECK ADD  CONSTRAINT TB_USUARIO_SISTEMA_TB_GRUPO_COMISSAO_FK FOREIGN KEY(COD_GRUPO_COMISSAO)" & vbNewLine &
                                 "	         REFERENCES TB_GRUPO_COMISSAO (COD_GRUPO_COMISSAO)" & vbNewLine &
                                 "" & vbNewLine &
                                 "       ALTER TABLE TB_USUARIO_SISTEMA " & vbNewLine &
                                 "	         CHECK CONSTRAINT TB_USUARIO_SISTEMA_TB_GRUPO_COMISSAO_FK " & vbNewLine &
                                 " END" & vbNewLine

            ' ID_MODULO_LOGADO pairs with ID_MODULO of TB_MODULOS_IXROVEL. The names differ; only the
            ' values and types have to match.
            Chave_Estrangeira &= " IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_USUARIO_SISTEMA_TB_MODULOS_IXROVEL_FK') " & vbNewLine &
                                 " BEGIN " & vbNewLine &
                                 "       ALTER TABLE TB_USUARIO_SISTEMA  " & vbNewLine &
                                 "	      WITH CHECK ADD  CONSTRAINT TB_USUARIO_SISTEMA_TB_MODULOS_IXROVEL_FK FOREIGN KEY(ID_MODULO_LOGADO)" & vbNewLine &
                                 "	      REFERENCES  TB_MODULOS_IXROVEL (ID_MODULO)" & vbNewLine &
                                 "" & vbNewLine &
                                 "       ALTER TABLE TB_USUARIO_SISTEMA " & vbNewLine &
                                 "	      CHECK CONSTRAINT TB_USUARIO_SISTEMA_TB_MODULOS_IXROVEL_FK" & vbNewLine &
                                 " END" & vbNewLine

            ' A DEFAULT affects only INSERTs that leave out COD_FABRICANTE; existing rows and
            ' explicit NULLs keep their values. A column holds one default, so this fails if
            ' COD_FABRICANTE already has a default under another name.
            Chave_Estrangeira &= " IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_USUARIO_SISTEMA_COD_FABRICANTE_DF') " & vbNewLine &
                                 " BEGIN " & vbNewLine &
                                 "     ALTER TABLE TB_USUARIO_SISTEMA " & vbNewLine &
                                 "	      ADD CONSTRAINT TB_USUARIO_SISTEMA_COD_FABRICANTE_DF  DEFAULT ('') FOR COD_FABRICANTE" & vbNewLine &
                                 " END" & vbNewLine

            ' Layouts must name an existing reconciliation type. WITH CHECK validates current rows
            ' before CHECK CONSTRAINT enables the key.
            Chave_Estrangeira &= " IF NOT EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_LAYOUT_CONCILIACAO_TB_TIPO_CONCILIACAO_FK') " & vbNewLine &
                                 " BEGIN " & vbNewLine &
                                 "     ALTER TABLE TB_LAYOUT_CONCILIACAO   " & vbNewLine &
                                 "  	WITH CHECK ADD CONSTRAINT TB_LAYOUT_CONCILIACAO_TB_TIPO_CONCILIACAO_FK FOREIGN KEY(COD_TIPO_CONCILIACAO) " & vbNewLine &
                                 "         REFERENCES TB_TIPO_CONCILIACAO(COD_TIPO_CONCILIACAO) " & vbNewLine &
                                 " " & vbNewLine &
                                 "     ALTER TABLE TB_LAYOUT_CONCILIACAO  " & vbNewLine &
                                 "  	CHECK CONSTRAINT TB_LAYOUT_CONCILIACAO_TB_TIPO_CONCILIACAO_FK " & vbNewLine &
                                 " END " & vbNewLine

            ' Card companies are tied to a store and validated the same way.
            Chave_Estrangeira &= " IF NOT EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_EMPRESA_CARTAO_TB_EMPRESAS_FK') " & vbNewLine &
                                 " BEGIN " & vbNewLine &
                                 "     ALTER TABLE TB_EMPRESA_CARTAO    " & vbNewLine &
                                 "  	WITH CHECK ADD CONSTRAINT TB_EMPRESA_CARTAO_TB_EMPRESAS_FK FOREIGN KEY(COD_LOJA) " & vbNewLine &
                                 "     REFERENCES TB_EMPRESAS(COD_LOJA) " & vbNewLine &
                                 " " & vbNewLine &
                                 "     ALTER TABLE TB_EMPRESA_CARTAO  " & vbNewLine &
                                 "  	   CHECK CONSTRAINT TB_EMPRESA_CARTAO_TB_EMPRESAS_FK " & vbNewLine &
                                 " END " & vbNewLine


            ' Card reconciliations and layouts both reference TB_TIPO_CONCILIACAO.
            Chave_Estrangeira &= " IF NOT EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_CONCILIACAO_CARTOES_TB_TIPO_CONCILIACAO_FK') " & vbNewLine &
                                 " BEGIN " & vbNewLine &
                                 "     ALTER TABLE TB_CONCILIACAO_CARTOES   " & vbNewLine &
                                 "  	   WITH CHECK ADD CONSTRAINT TB_CONCILIACAO_CARTOES_TB_TIPO_CONCILIACAO_FK FOREIGN KEY(COD_TIPO_CONCILIACAO) " & vbNewLine &
                                 "        REFERENCES TB_TIPO_CONCILIACAO(COD_TIPO_CONCILIACAO) " & vbNewLine &
                                 " " & vbNewLine &
                                 "     ALTER TABLE TB_CONCILIACAO_CARTOES  " & vbNewLine &
                                 "        CHECK CONSTRAINT TB_CONCILIACAO_CARTOES_TB_TIPO_CONCILIACAO_FK " & vbNewLine &
                                 " END " & vbNewLine

            ' Bracketed names such as [ID_MODULO] mean the same as the bare names. The guard still
            ' compares against the unbracketed text.
            Chave_Estrangeira &= " IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_ACESSOS_TB_MODULOS_IXROVEL_FK') " & vbNewLine &
                                 " BEGIN " & vbNewLine &
                                 "     ALTER TABLE TB_ACESSOS  " & vbNewLine &
                                 "           WITH CHECK ADD  CONSTRAINT [TB_ACESSOS_TB_MODULOS_IXROVEL_FK] FOREIGN KEY([ID_MODULO]) " & vbNewLine &
                                 "           REFERENCES TB_MODULOS_IXROVEL (ID_MODULO) " & vbNewLine &
                                 " " & vbNewLine &
                                 "     ALTER TABLE TB_ACESSOS CHECK CONSTRAINT TB_ACESSOS_TB_MODULOS_IXROVEL_FK " & vbNewLine &
                                 " END " & vbNewLine


            ' An access row must name an existing system user. Users with access rows cannot be
            ' deleted.
            Chave_Estrangeira &= " IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_ACESSOS_TB_USUARIO_SISTEMA_FK') " & vbNewLine &
                                " BEGIN " & vbNewLine &
                                "        ALTER TABLE TB_ACESSOS " & vbNewLine &
                                "              WITH CHECK ADD  CONSTRAINT TB_ACESSOS_TB_USUARIO_SISTEMA_FK FOREIGN KEY	(COD_USUARIO_SISTEMA) " & vbNewLine &
                                "              REFERENCES TB_USUARIO_SISTEMA (COD_USUARIO_SISTEMA) " & vbNewLine &
                                "        ALTER TABLE TB_ACESSOS CHECK CONSTRAINT TB_ACESSOS_TB_USUARIO_SISTEMA_FK " & vbNewLine &
                                "" & vbNewLine &
                                " END " & vbNewLine


            ' An access row must also name an existing store.
            Chave_Estrangeira &= " IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_ACESSOS_TB_EMPRESAS_FK') " & vbNewLine &
                                " BEGIN " & vbNewLine &
                                "        ALTER TABLE TB_ACESSOS " & vbNewLine &
                                "              WITH CHECK ADD  CONSTRAINT [TB_ACESSOS_TB_EMPRESAS_FK] FOREIGN KEY(COD_LOJA) " & vbNewLine &
                                "              REFERENCES TB_EMPRESAS (COD_LOJA) " & vbNewLine &
                                "        ALTER TABLE TB_ACESSOS CHECK CONSTRAINT TB_ACESSOS_TB_EMPRESAS_FK " & vbNewLine &
                                "" & vbNewLine &
                                " END " & vbNewLine

            ' New access rows that omit ACESSO_TOTAL get 'N'. Rows already in TB_ACESSOS are not
            ' changed.
            Chave_Estrangeira &= " IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_ACESSOS_ACESSO_TOTAL_DF') " & vbNewLine &
                                " BEGIN " & vbNewLine &
                                "        ALTER TABLE TB_ACESSOS " & vbNewLine &
                                "              ADD  CONSTRAINT TB_ACESSOS_ACESSO_TOTAL_DF  DEFAULT ('N') FOR ACESSO_TOTAL " & vbNewLine &
                                "" & vbNewLine &
                                " END " & vbNewLine

            ' A prize type used in TB_PREMIO_LOJA must exist in TB_TIPO_PREMIO. Deleting that type
            ' fails while store prizes still use it.
            Chave_Estrangeira &= "IF NOT EXISTS ( SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_PREMIO_LOJA_TB_TIPO_PREMIO_FK')" & vbNewLine &
            "BEGIN" & vbNewLine &
            "		ALTER TABLE TB_PREMIO_LOJA" & vbNewLine &
            "			 ADD CONSTRAINT TB_PREMIO_LOJA_TB_TIPO_PREMIO_FK FOREIGN KEY (COD_TIPO_PREMIO)" & vbNewLine &
            "			 REFERENCES TB_TIPO_PREMIO (COD_TIPO_PREMIO)" & vbNewLine &
            "END" & vbNewLine

            ' Composite reference: the pair (COD_PREMIO, COD_TIPO_PREMIO) must exist in TB_PREMIO.
            ' Together with the key above on COD_TIPO_PREMIO alone, two constraints now cover
            ' COD_TIPO_PREMIO.
            Chave_Estrangeira &= "IF NOT EXISTS ( SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_PREMIO_LOJA_TB_PREMIO_FK')" & vbNewLine &
            "BEGIN" & vbNewLine &
            "		ALTER TABLE TB_PREMIO_LOJA" & vbNewLine &
            "			ADD CONSTRAINT TB_PREMIO_LOJA_TB_PREMIO_FK FOREIGN KEY(COD_PREMIO,COD_TIPO_PREMIO)" & vbNewLine &
            "			REFERENCES TB_PREMIO (COD_PREMIO,COD_TIPO_PREMIO)" & vbNewLine &
            "END" & vbNewLine

            ' Store prizes must belong to a store in TB_EMPRESAS.
            Chave_Estrangeira &= "IF NOT EXISTS ( SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_PREMIO_LOJA_TB_EMPRESAS_FK')" & vbNewLine &
            "BEGIN" & vbNewLine &
            "		ALTER TABLE TB_PREMIO_LOJA" & vbNewLine &
            "			 ADD CONSTRAINT TB_PREMIO_LOJA_TB_EMPRESAS_FK FOREIGN KEY(COD_LOJA)" & vbNewLine &
            "			 REFERENCES TB_EMPRESAS (COD_LOJA)" & vbNewLine &
            "END" & vbNewLine

            ' A fiscal operation's IDE_CFOP must exist in TB_CFOP.
            Chave_Estrangeira &= "IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_OPERACAO_FISCAL_TB_CFOP_FK')" & vbNewLine &
                    "BEGIN" & vbNewLine &
                    "ALTER TABLE TB_OPERACAO_FISCAL" & vbNewLine &
                    "	ADD CONSTRAINT TB_OPERACAO_FISCAL_TB_CFOP_FK FOREIGN KEY (IDE_CFOP)" & vbNewLine &
                    "	REFERENCES TB_CFOP (IDE_CFOP)" & vbNewLine &
                    "END" & vbNewLine

            ' A fiscal operation's situation code must exist in TB_SITUACAO.
            Chave_Estrangeira &= "IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_OPERACAO_FISCAL_TB_SITUACAO_FK')" & vbNewLine &
                                "BEGIN	" & vbNewLine &
                                "ALTER TABLE TB_OPERACAO_FISCAL" & vbNewLine &
                                "	ADD CONSTRAINT TB_OPERACAO_FISCAL_TB_SITUACAO_FK FOREIGN KEY (COD_SITUACAO)" & vbNewLine &
                                "	REFERENCES TB_SITUACAO (COD_SITUACAO)" & vbNewLine &
                                "END" & vbNewLine

            ' A fiscal operation's origin code must exist in TB_ORIGEM.
            Chave_Estrangeira &= "IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_OPERACAO_FISCAL_TB_ORIGEM_FK')" & vbNewLine &
                                   "BEGIN	" & vbNewLine &
                                   "ALTER TABLE TB_OPERACAO_FISCAL" & vbNewLine &
                                   "	ADD CONSTRAINT TB_OPERACAO_FISCAL_TB_ORIGEM_FK FOREIGN KEY (COD_ORIGEM)" & vbNewLine &
                                   "	REFERENCES TB_ORIGEM (COD_ORIGEM)" & vbNewLine &
                                   "END" & vbNewLine

            ' A fiscal operation's COD_MVA must exist in TB_MVA.
            Chave_Estrangeira &= "IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_OPERACAO_FISCAL_TB_MVA_FK')" & vbNewLine &
                                  "BEGIN	" & vbNewLine &
                                  "ALTER TABLE TB_OPERACAO_FISCAL" & vbNewLine &
                                  "	ADD CONSTRAINT TB_OPERACAO_FISCAL_TB_MVA_FK FOREIGN KEY (COD_MVA)" & vbNewLine &
                                  "	REFERENCES TB_MVA (COD_MVA)" & vbNewLine &
                                  "END" & vbNewLine

            ' A fiscal operation's taxation code must exist in TB_TRIBUTACAO.
            Chave_Estrangeira &= "IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_OPERACAO_FISCAL_TB_TRIBUTACAO_FK')" & vbNewLine &
                      "BEGIN	" & vbNewLine &
                      "ALTER TABLE TB_OPERACAO_FISCAL" & vbNewLine &
                      "	ADD CONSTRAINT TB_OPERACAO_FISCAL_TB_TRIBUTACAO_FK FOREIGN KEY (COD_TRIBUTACAO)" & vbNewLine &
                      "	REFERENCES TB_TRIBUTACAO (COD_TRIBUTACAO)" & vbNewLine &
                      "END" & vbNewLine

            ' FLG_PIS pairs with FLAG_PIS by position. The names differ, and the value pair must
            ' exist in TB_PIS.
            Chave_Estrangeira &= "IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_OPERACAO_FISCAL_TB_PIS_FK')" & vbNewLine &
                      "BEGIN	" & vbNewLine &
                      "ALTER TABLE TB_OPERACAO_FISCAL" & vbNewLine &
                      "	ADD CONSTRAINT TB_OPERACAO_FISCAL_TB_PIS_FK FOREIGN KEY (COD_PIS,FLG_PIS)" & vbNewLine &
                      "	REFERENCES TB_PIS (COD_PIS,FLAG_PIS)" & vbNewLine &
                      "END" & vbNewLine

            ' FLG_COFINS pairs with FLAG_COFINS; the pair must exist in TB_COFINS.
            Chave_Estrangeira &= "IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_OPERACAO_FISCAL_TB_COFINS_FK')" & vbNewLine &
                        "BEGIN	" & vbNewLine &
                        "ALTER TABLE TB_OPERACAO_FISCAL" & vbNewLine &
                        "	ADD CONSTRAINT TB_OPERACAO_FISCAL_TB_COFINS_FK FOREIGN KEY (COD_COFINS,FLG_COFINS)" & vbNewLine &
                        "	REFERENCES TB_COFINS (COD_COFINS,FLAG_COFINS)" & vbNewLine &
                        "END" & vbNewLine

            Chave_Estrangeira &= "IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_OPERACAO_FISCAL_TB_CFOP_FK')" & vbNewLine &
                        "BEGIN	" & vbNewLine &
                        "ALTER TABLE TB_OPERACAO_FISCAL" & vbNewLine &
                        "	ADD CONSTRAINT TB_OPERACAO_FISCAL_TB_CFOP_FK FOREIGN KEY (COD_CFOP)" & vbNewLine &
                        "	REFERENCES TB_COFINS (COD_CFOP)" & vbNewLine &
                        "END" & vbNewLine


            ' Magnetic file rows are tied to a store.
            Chave_Estrangeira &= "IF NOT EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_ARQUIVO_MAGNETICO_TB_EMPRESAS_FK')" & vbNewLine &
                    "BEGIN" & vbNewLine &
                    "	  ALTER TABLE TB_ARQUIVO_MAGNETICO " & vbNewLine &
                    "		ADD CONSTRAINT TB_ARQUIVO_MAGNETICO_TB_EMPRESAS_FK FOREIGN KEY (COD_LOJA)" & vbNewLine &
                    "		REFERENCES TB_EMPRESAS (COD_LOJA)" & vbNewLine &
                    "END" & vbNewLine

            ' TEF rows are tied to a store.
            Chave_Estrangeira &= "IF NOT EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_TEF_TB_EMPRESAS_FK')" & vbNewLine &
                     "BEGIN" & vbNewLine &
                     "	  ALTER TABLE  TB_TEF" & vbNewLine &
                     "		ADD CONSTRAINT TB_TEF_TB_EMPRESAS_FK FOREIGN KEY (COD_LOJA)" & vbNewLine &
                     "		REFERENCES TB_EMPRESAS (COD_LOJA)" & vbNewLine &
                     "END" & vbNewLine

            ' Cheque queries are tied to a store.
            Chave_Estrangeira &= "IF NOT EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_CONSULTA_CHEQUE_TB_EMPRESAS_FK')" & vbNewLine &
                     "BEGIN" & vbNewLine &
                     "	  ALTER TABLE TB_CONSULTA_CHEQUE" & vbNewLine &
                     "		ADD CONSTRAINT TB_CONSULTA_CHEQUE_TB_EMPRESAS_FK FOREIGN KEY (COD_LOJA)" & vbNewLine &
                     "		REFERENCES TB_EMPRESAS (COD_LOJA)" & vbNewLine &
                     "END" & vbNewLine

            ' Check printers belong to a store. TB_TERMINAL later relies on the printer and store
            ' pair.
            Chave_Estrangeira &= "IF NOT EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_IMPRESSORAS_CHEQUE_TB_EMPRESAS_FK')" & vbNewLine &
                     "BEGIN" & vbNewLine &
                     "	  ALTER TABLE TB_IMPRESSORAS_CHEQUE" & vbNewLine &
                     "		ADD CONSTRAINT TB_IMPRESSORAS_CHEQUE_TB_EMPRESAS_FK FOREIGN KEY (COD_LOJA)" & vbNewLine &
                     "		REFERENCES TB_EMPRESAS (COD_LOJA)" & vbNewLine &
                     "END" & vbNewLine

            ' Fiscal printers belong to a store.
            Chave_Estrangeira &= "IF NOT EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_IMPRESSORAS_FISCAL_TB_EMPRESAS_FK')" & vbNewLine &
                     "BEGIN" & vbNewLine &
                     "	  ALTER TABLE TB_IMPRESSORAS_FISCAL" & vbNewLine &
                     "		ADD CONSTRAINT TB_IMPRESSORAS_FISCAL_TB_EMPRESAS_FK FOREIGN KEY (COD_LOJA)" & vbNewLine &
                     "		REFERENCES TB_EMPRESAS (COD_LOJA)" & vbNewLine &
                     "END" & vbNewLine

            ' The inventory number is unique only together with COD_LOJA. The same NRO_INVENTARIO
            ' may exist in two stores, and each product row points to its own store's inventory.
            Chave_Estrangeira &= " IF NOT EXISTS( SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_INVENTARIO_PRODUTO_TB_INVENTARIO_FK')" & vbNewLine &
                    " BEGIN" & vbNewLine &
                    "	      ALTER TABLE TB_INVENTARIO_PRODUTO" & vbNewLine &
                    "		         ADD CONSTRAINT TB_INVENTARIO_PRODUTO_TB_INVENTARIO_FK FOREIGN KEY (NRO_INVENTARIO, COD_LOJA)" & vbNewLine &
                    "		         REFERENCES TB_INVENTARIO (NRO_INVENTARIO, COD_LOJA)" & vbNewLine &
                    "  END" & vbNewLine

            ' Inventory items must name a product in TB_PRODUTO_BASICO.
            Chave_Estrangeira &= "IF NOT EXISTS( SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_INVENTARIO_PRODUTO_TB_PRODUTO_BASICO_FK')" & vbNewLine &
                    "BEGIN" & vbNewLine &
                    "	ALTER TABLE TB_INVENTARIO_PRODUTO" & vbNewLine &
                    "		ADD CONSTRAINT TB_INVENTARIO_PRODUTO_TB_PRODUTO_BASICO_FK FOREIGN KEY (COD_PRODUTO)" & vbNewLine &
                    "		REFERENCES TB_PRODUTO_BASICO (COD_PRODUTO)" & vbNewLine &
                    "END" & vbNewLine

            ' Inventories belong to a store. Inventory items reference the inventory through the
            ' number and store pair.
            Chave_Estrangeira &= "IF NOT EXISTS( SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_INVENTARIO_TB_EMPRESAS_FK')" & vbNewLine &
                    "BEGIN" & vbNewLine &
                    "	ALTER TABLE TB_INVENTARIO" & vbNewLine &
                    "		ADD CONSTRAINT TB_INVENTARIO_TB_EMPRESAS_FK FOREIGN KEY (COD_LOJA)" & vbNewLine &
                    "		REFERENCES TB_EMPRESAS (COD_LOJA)" & vbNewLine &
                    "END" & vbNewLine

            ' A bank's UF must exist in TB_UF.
            Chave_Estrangeira &= "IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_BANCO_UF_FK')" & vbNewLine &
                     "BEGIN" & vbNewLine &
                     "	  ALTER TABLE TB_BANCO" & vbNewLine &
                     "		ADD CONSTRAINT TB_BANCO_UF_FK FOREIGN KEY (UF)" & vbNewLine &
                     "		REFERENCES TB_UF (UF)" & vbNewLine &
                     "END" & vbNewLine


            ' COD_BANCO alone does not identify a bank here. The pair with FLG_TIPO must match a
            ' key of TB_BANCO.
            Chave_Estrangeira &= "IF NOT EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_DADOS_BANCO_TB_BANCO_FK')" & vbNewLine &
                    "BEGIN" & vbNewLine &
                    "	 ALTER TABLE TB_DADOS_BANCO" & vbNewLine &
                    "		ADD CONSTRAINT TB_DADOS_BANCO_TB_BANCO_FK FOREIGN KEY (COD_BANCO, FLG_TIPO)" & vbNewLine &
                    "		REFERENCES TB_BANCO(COD_BANCO, FLG_TIPO)" & vbNewLine &
                    "END" & vbNewLine

            ' Bank data rows are tied to a store.
            Chave_Estrangeira &= "IF NOT EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_DADOS_BANCO_TB_EMPRESAS_FK')" & vbNewLine &
                     "BEGIN" & vbNewLine &
                     "	 ALTER TABLE TB_DADOS_BANCO" & vbNewLine &
                     "		ADD CONSTRAINT TB_DADOS_BANCO_TB_EMPRESAS_FK FOREIGN KEY (COD_LOJA)" & vbNewLine &
                     "		REFERENCES TB_EMPRESAS(COD_LOJA)" & vbNewLine &
                     "END" & vbNewLine

            ' The UF of bank data must exist in TB_UF.
            Chave_Estrangeira &= "IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_DADOS_BANCO_UF_FK')" & vbNewLine &
                    "BEGIN" & vbNewLine &
                    "	  ALTER TABLE TB_DADOS_BANCO" & vbNewLine &
                    "		ADD CONSTRAINT TB_DADOS_BANCO_UF_FK FOREIGN KEY (UF)" & vbNewLine &
                    "		REFERENCES TB_UF (UF)" & vbNewLine &
                    "END" & vbNewLine

            ' Stock info rows must name an existing product.
            Chave_Estrangeira &= "IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_INFO_ESTOQUE_TB_PRODUTO_BASICO_FK')" & vbNewLine &
                   "BEGIN" & vbNewLine &
                   "	 ALTER TABLE TB_INFO_ESTOQUE " & vbNewLine &
                   "		ADD CONSTRAINT TB_INFO_ESTOQUE_TB_PRODUTO_BASICO_FK FOREIGN KEY(COD_PRODUTO)" & vbNewLine &
                   "		REFERENCES TB_PRODUTO_BASICO(COD_PRODUTO)" & vbNewLine &
                   "END" & vbNewLine

            ' Stock info rows must name an existing store.
            Chave_Estrangeira &= "IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_INFO_ESTOQUE_TB_EMPRESAS_FK')" & vbNewLine &
                   "BEGIN" & vbNewLine &
                   "		ALTER TABLE TB_INFO_ESTOQUE " & vbNewLine &
                   "			ADD CONSTRAINT TB_INFO_ESTOQUE_TB_EMPRESAS_FK FOREIGN KEY (COD_LOJA)" & vbNewLine &
                   "			REFERENCES TB_EMPRESAS(COD_LOJA)" & vbNewLine &
                   "END" & vbNewLine

            ' Movement items carry their store directly. The controlled items key depends on a
            ' six-column key of this table.
            Chave_Estrangeira &= "IF NOT EXISTS( SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_ITENS_MOVIMENTACAO_TB_EMPRESAS_FK')" & vbNewLine &
                    "BEGIN" & vbNewLine &
                    "	ALTER TABLE TB_ITENS_MOVIMENTACAO" & vbNewLine &
                    "		ADD CONSTRAINT TB_ITENS_MOVIMENTACAO_TB_EMPRESAS_FK FOREIGN KEY (COD_LOJA)" & vbNewLine &
                    "		REFERENCES TB_EMPRESAS (COD_LOJA)" & vbNewLine &
                    "END" & vbNewLine

            ' Sales belong to a store. Sale details reference a sale by number, date-time and
            ' store together.
            Chave_Estrangeira &= "IF NOT EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_VENDAS_TB_EMPRESAS_FK')" & vbNewLine &
                    "BEGIN" & vbNewLine &
                    "		ALTER TABLE TB_VENDAS" & vbNewLine &
                    "			ADD CONSTRAINT TB_VENDAS_TB_EMPRESAS_FK FOREIGN KEY (COD_LOJA)" & vbNewLine &
                    "			REFERENCES TB_EMPRESAS (COD_LOJA)" & vbNewLine &
                    "END" & vbNewLine

            ' Sale details are also checked against the store directly.
            Chave_Estrangeira &= "IF NOT EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_DADOS_VENDAS_TB_EMPRESAS_FK')" & vbNewLine &
                      "BEGIN" & vbNewLine &
                      "		ALTER TABLE TB_DADOS_VENDAS" & vbNewLine &
                      "			ADD CONSTRAINT TB_DADOS_VENDAS_TB_EMPRESAS_FK FOREIGN KEY (COD_LOJA)" & vbNewLine &
                      "			REFERENCES TB_EMPRESAS (COD_LOJA)" & vbNewLine &
                      "END" & vbNewLine

            ' Each sale detail must match one sale on number, date-time and store together.
            ' DTA_HRA_VENDA must equal the stored value exactly, not just the same day.
            Chave_Estrangeira &= "IF NOT EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_DADOS_VENDAS_TB_VENDAS_FK')" & vbNewLine &
                      "BEGIN" & vbNewLine &
                      "		ALTER TABLE TB_DADOS_VENDAS" & vbNewLine &
                      "			ADD CONSTRAINT TB_DADOS_VENDAS_TB_VENDAS_FK FOREIGN KEY (NRO_VENDA, DTA_HRA_VENDA, COD_LOJA)" & vbNewLine &
                      "			REFERENCES TB_VENDAS (NRO_VENDA, DTA_HRA_VENDA,COD_LOJA)" & vbNewLine &
                      "END" & vbNewLine

            ' Payments belong to a store.
            Chave_Estrangeira &= "IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_PAGAMENTOS_TB_EMPRESAS_FK')" & vbNewLine &
                      "BEGIN" & vbNewLine &
                      "		ALTER TABLE TB_PAGAMENTOS" & vbNewLine &
                      "			ADD CONSTRAINT TB_PAGAMENTOS_TB_EMPRESAS_FK FOREIGN KEY (COD_LOJA)" & vbNewLine &
                      "			REFERENCES TB_EMPRESAS (COD_LOJA)" & vbNewLine &
                      "END" & vbNewLine

            ' COD_MEIO_PAGAMENTO pairs with COD_MEIO_PAGTO of TB_MEIOS_PAGTO.
            Chave_Estrangeira &= "IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_PAGAMENTOS_TB_MEIOS_PAGTO_FK')" & vbNewLine &
                      "BEGIN" & vbNewLine &
                      "		ALTER TABLE TB_PAGAMENTOS" & vbNewLine &
                      "			ADD CONSTRAINT TB_PAGAMENTOS_TB_MEIOS_PAGTO_FK FOREIGN KEY (COD_MEIO_PAGAMENTO)" & vbNewLine &
                      "			REFERENCES TB_MEIOS_PAGTO(COD_MEIO_PAGTO)" & vbNewLine &
                      "END" & vbNewLine

            ' Stock rows must name a product in TB_PRODUTO_BASICO.
            Chave_Estrangeira &= "IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_PRODUTO_ESTOQUE_TB_PRODUTO_BASICO_FK') " & vbNewLine &
                        "BEGIN " & vbNewLine &
                        "        ALTER TABLE TB_PRODUTO_ESTOQUE " & vbNewLine &
                        "	         ADD CONSTRAINT TB_PRODUTO_ESTOQUE_TB_PRODUTO_BASICO_FK FOREIGN KEY (COD_PRODUTO) " & vbNewLine &
                        "           REFERENCES TB_PRODUTO_BASICO(COD_PRODUTO) " & vbNewLine &
                        " End " & vbNewLine

            Chave_Estrangeira &= " IF EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_DESCONO_VENDEDOR' AND  " & vbNewLine &
                                 " 								  OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_EMPRESAS')) AND " & vbNewLine &
                                 "   NOT EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_EMPRESAS_TB_TIPO_DESCONTO_FK') " & vbNewLine &
                                 " BEGIN	 " & vbNewLine &
                                 " 		ALTER TABLE TB_EMPRESAS " & vbNewLine &
                                 " 			ADD CONSTRAINT TB_EMPRESAS_TB_TIPO_DESCONTO_FK FOREIGN KEY(COD_DESCONTO_VENDEDOR) " & vbNewLine &
                                 " 			REFERENCES TB_TIPO_DESCONTO (COD_TIPO_DESCONTO) " & vbNewLine &
                                 " END  " & vbNewLine

            ' Also requires that TB_EMPRESAS already has a COD_TABELA_PADRAO column. A database
            ' without that column skips this block instead of failing. If TB_EMPRESAS itself is
            ' missing, the inner subquery yields NULL and the EXISTS is false.
            Chave_Estrangeira &= " IF EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_TABELA_PADRAO' AND  " & vbNewLine &
                                 " 								  OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_EMPRESAS')) AND " & vbNewLine &
                                 "   NOT EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_EMPRESAS_TB_PROMOCAO_FK') " & vbNewLine &
                                 " BEGIN	 " & vbNewLine &
                                 " 		ALTER TABLE TB_EMPRESAS " & vbNewLine &
                                 " 			ADD CONSTRAINT TB_EMPRESAS_TB_PROMOCAO_FK FOREIGN KEY(COD_TABELA_PADRAO) " & vbNewLine &
                                 " 			REFERENCES TB_PROMOCAO (COD_PROMOCAO) " & vbNewLine &
                                 " END  " & vbNewLine

            ' Each chart-of-accounts entry must name an existing cost center when COD_CENTRO_CUSTO
            ' is not NULL.
            Chave_Estrangeira &= " IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_PLANO_CONTAS_TB_CENTRO_CUSTO_FK') " & vbNewLine &
                                 " BEGIN " & vbNewLine &
                                 "         ALTER TABLE TB_PLANO_CONTAS " & vbNewLine &
                                 "			   ADD  CONSTRAINT TB_PLANO_CONTAS_TB_CENTRO_CUSTO_FK FOREIGN KEY(COD_CENTRO_CUSTO) " & vbNewLine &
                                 "			   REFERENCES TB_CENTRO_CUSTO (COD_CENTRO_CUSTO) " & vbNewLine &
                                 " END " & vbNewLine


            ' Credit sales are tied to a store.
            Chave_Estrangeira &= " IF NOT EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_CREDIARIO_TB_EMPRESAS_FK') " & vbNewLine &
                                 " BEGIN " & vbNewLine &
                                 " 		ALTER TABLE TB_CREDIARIO " & vbNewLine &
                                 " 			ADD CONSTRAINT TB_CREDIARIO_TB_EMPRESAS_FK FOREIGN KEY(COD_LOJA) " & vbNewLine &
                                 " 			REFERENCES TB_EMPRESAS (COD_LOJA) " & vbNewLine &
                                 " END " & vbNewLine

            ' Gifts must belong to an existing client.
            Chave_Estrangeira &= " IF NOT EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_BRINDE_TB_CLIENTE_FK') " & vbNewLine &
                                 " BEGIN " & vbNewLine &
                                 " 		ALTER TABLE TB_BRINDE " & vbNewLine &
                                 " 			ADD CONSTRAINT TB_BRINDE_TB_CLIENTE_FK FOREIGN KEY (COD_CLIENTE) " & vbNewLine &
                                 " 			REFERENCES TB_CLIENTE (COD_CLIENTE) " & vbNewLine &
                                 " END " & vbNewLine

            ' Gift prizes must name an existing gift by IDE_BRINDE.
            Chave_Estrangeira &= " IF NOT EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_BRINDE_PREMIO_TB_BRINDE_FK') " & vbNewLine &
                                 " BEGIN " & vbNewLine &
                                 " 		ALTER TABLE TB_BRINDE_PREMIO " & vbNewLine &
                                 " 			ADD CONSTRAINT TB_BRINDE_PREMIO_TB_BRINDE_FK FOREIGN KEY (IDE_BRINDE) " & vbNewLine &
                                 " 			REFERENCES TB_BRINDE (IDE_BRINDE) " & vbNewLine &
                                 " END " & vbNewLine


            ' Despite the _PK suffix in its name, this adds a foreign key on COD_LOJA. The guard
            ' matches the name as written.
            Chave_Estrangeira &= " IF NOT EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_COMISSAO_TB_EMPRESAS_PK') " & vbNewLine &
                                 " BEGIN " & vbNewLine &
                                 " 		ALTER TABLE TB_COMISSAO " & vbNewLine &
                                 " 			ADD CONSTRAINT TB_COMISSAO_TB_EMPRESAS_PK FOREIGN KEY (COD_LOJA) " & vbNewLine &
                                 " 			REFERENCES TB_EMPRESAS (COD_LOJA) " & vbNewLine &
                                 " END " & vbNewLine

            ' Blocked lines must belong to an existing client.
            Chave_Estrangeira &= " IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_LINHA_BLOQUEADA_TB_CLIENTE_FK') " & vbNewLine &
                                 " BEGIN " & vbNewLine &
                                 " 		ALTER TABLE TB_LINHA_BLOQUEADA " & vbNewLine &
                                 " 			ADD CONSTRAINT TB_LINHA_BLOQUEADA_TB_CLIENTE_FK FOREIGN KEY (COD_CLIENTE) " & vbNewLine &
                                 " 			REFERENCES TB_CLIENTE (COD_CLIENTE) " & vbNewLine &
                                 " END " & vbNewLine

            ' Blocked lines must name an existing product line.
            Chave_Estrangeira &= " IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_LINHA_BLOQUEADA_TB_LINHA_PRODUTO_FK') " & vbNewLine &
                                 " BEGIN " & vbNewLine &
                                 " 		ALTER TABLE TB_LINHA_BLOQUEADA " & vbNewLine &
                                 " 			ADD CONSTRAINT TB_LINHA_BLOQUEADA_TB_LINHA_PRODUTO_FK FOREIGN KEY (COD_LINHA_PRODUTO) " & vbNewLine &
                                 " 			REFERENCES TB_LINHA_PRODUTO (COD_LINHA_PRODUTO) " & vbNewLine &
                                 " END " & vbNewLine

            ' Blocked lines must name an existing store.
            Chave_Estrangeira &= " IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_LINHA_BLOQUEADA_TB_EMPRESAS_FK') " & vbNewLine &
                                 " BEGIN " & vbNewLine &
                                 " 		ALTER TABLE TB_LINHA_BLOQUEADA " & vbNewLine &
                                 " 			ADD CONSTRAINT TB_LINHA_BLOQUEADA_TB_EMPRESAS_FK FOREIGN KEY (COD_LOJA) " & vbNewLine &
                                 " 			REFERENCES TB_EMPRESAS (COD_LOJA) " & vbNewLine &
                                 " END " & vbNewLine


            ' COD_INTER_ESTADUAL is checked against TB_UF.UF, so each non-null value must be a
            ' state already in TB_UF.
            Chave_Estrangeira &= " IF NOT EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_INTER_ESTADUAL_TB_UF_FK') " & vbNewLine &
                                 " BEGIN " & vbNewLine &
                                 " 		ALTER TABLE TB_INTER_ESTADUAL " & vbNewLine &
                                 " 			ADD CONSTRAINT TB_INTER_ESTADUAL_TB_UF_FK FOREIGN KEY (COD_INTER_ESTADUAL) " & vbNewLine &
                                 " 			REFERENCES TB_UF (UF) " & vbNewLine &
                                 " END " & vbNewLine


            ' Label fields must belong to a label in TB_ETIQUETAS.
            Chave_Estrangeira &= " IF NOT EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_ETIQUETA_CAMPOS_TB_ETIQUETAS_FK') " & vbNewLine &
                                 " BEGIN " & vbNewLine &
                                 " 		ALTER TABLE TB_ETIQUETA_CAMPOS " & vbNewLine &
                                 " 			ADD CONSTRAINT TB_ETIQUETA_CAMPOS_TB_ETIQUETAS_FK FOREIGN KEY(NRO_ETIQUETA) " & vbNewLine &
                                 " 			REFERENCES TB_ETIQUETAS (NRO_ETIQUETA )  " & vbNewLine &
                                 " END " & vbNewLine


            ' A financial title's reversal reason must exist in TB_MOTIVO_ESTORNO when it is set.
            Chave_Estrangeira &= " IF NOT EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_TITULO_FINANCEIRO_TB_MOTIVO_ESTORNO_FK') " & vbNewLine &
                                 " BEGIN " & vbNewLine &
                                 " 		ALTER TABLE TB_TITULO_FINANCEIRO " & vbNewLine &
                                 " 			ADD CONSTRAINT TB_TITULO_FINANCEIRO_TB_MOTIVO_ESTORNO_FK FOREIGN KEY(COD_MOTIVO_ESTORNO) " & vbNewLine &
                                 " 			REFERENCES TB_MOTIVO_ESTORNO (COD_MOTIVO_ESTORNO )  " & vbNewLine &
                                 " END " & vbNewLine


            ' Municipalities must belong to a state in TB_UF.
            Chave_Estrangeira &= " IF NOT EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_MUNICIPIO_TB_UF_FK') " & vbNewLine &
                                 " BEGIN " & vbNewLine &
                                 " 	ALTER TABLE TB_MUNICIPIO " & vbNewLine &
                                 " 		ADD CONSTRAINT TB_MUNICIPIO_TB_UF_FK FOREIGN KEY (UF) " & vbNewLine &
                                 " 		REFERENCES TB_UF (UF) " & vbNewLine &
                                 " END " & vbNewLine

            ' Campaign attributes must belong to a campaign in TB_CAMPANHA.
            Chave_Estrangeira &= "IF NOT EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_CAMPANHA_ATRIBUTO_TB_CAMPANHA_FK') " & vbNewLine &
                            "BEGIN " & vbNewLine &
                            "	ALTER TABLE TB_CAMPANHA_ATRIBUTO " & vbNewLine &
                            "		ADD CONSTRAINT TB_CAMPANHA_ATRIBUTO_TB_CAMPANHA_FK FOREIGN KEY (COD_CAMPANHA) " & vbNewLine &
                            "		REFERENCES TB_CAMPANHA (COD_CAMPANHA)  " & vbNewLine &
                            "END " & vbNewLine

            ' COD_ATRIBUTO is checked against COD_ATRIBUTO_1 of TB_ATRIBUTO_1.
            Chave_Estrangeira &= "IF NOT EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_CAMPANHA_ATRIBUTO_TB_ATRIBUTO_1_FK') " & vbNewLine &
                            "BEGIN " & vbNewLine &
                            "	ALTER TABLE TB_CAMPANHA_ATRIBUTO " & vbNewLine &
                            "		ADD CONSTRAINT TB_CAMPANHA_ATRIBUTO_TB_ATRIBUTO_1_FK FOREIGN KEY (COD_ATRIBUTO) " & vbNewLine &
                            "		REFERENCES TB_ATRIBUTO_1(COD_ATRIBUTO_1)  " & vbNewLine &
                            "END " & vbNewLine


            ' A payment plan's COD_MEIO_PAGAMENTO must exist as COD_MEIO_PAGTO in TB_MEIOS_PAGTO.
            Chave_Estrangeira &= " IF NOT EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_PLANO_PAGAMENTO_TB_MEIO_PAGTO_FK') " & vbNewLine &
                                 " BEGIN " & vbNewLine &
                                 " 	ALTER TABLE TB_PLANO_PAGAMENTO " & vbNewLine &
                                 " 		ADD CONSTRAINT TB_PLANO_PAGAMENTO_TB_MEIO_PAGTO_FK FOREIGN KEY (COD_MEIO_PAGAMENTO) " & vbNewLine &
                                 " 		REFERENCES TB_MEIOS_PAGTO (COD_MEIO_PAGTO) " & vbNewLine &
                                 " END " & vbNewLine


            ' Supplier discounts are tied to a store.
            Chave_Estrangeira &= " IF NOT EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_FORNECEDOR_DESCONTO_TB_EMPRESAS_FK') " & vbNewLine &
                                 " BEGIN " & vbNewLine &
                                 " 		ALTER TABLE TB_FORNECEDOR_DESCONTO " & vbNewLine &
                                 " 			ADD CONSTRAINT TB_FORNECEDOR_DESCONTO_TB_EMPRESAS_FK FOREIGN KEY(COD_LOJA) " & vbNewLine &
                                 " 			REFERENCES TB_EMPRESAS (COD_LOJA) " & vbNewLine &
                                 " END " & vbNewLine

            ' Supplier discounts name a manufacturer in TB_FABRICANTE.
            Chave_Estrangeira &= " IF NOT EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_FORNECEDOR_DESCONTO_TB_FABRICANTE_FK') " & vbNewLine &
                                 " BEGIN " & vbNewLine &
                                 " 		ALTER TABLE TB_FORNECEDOR_DESCONTO " & vbNewLine &
                                 " 			ADD CONSTRAINT TB_FORNECEDOR_DESCONTO_TB_FABRICANTE_FK FOREIGN KEY(COD_FABRICANTE) " & vbNewLine &
                                 " 			REFERENCES TB_FABRICANTE (COD_FABRICANTE) " & vbNewLine &
                                 " END " & vbNewLine

            ' COD_FORNECEDOR is checked against TB_FABRICANTE, the same table used for
            ' COD_FABRICANTE in the block above. Both columns draw from TB_FABRICANTE rows.
            Chave_Estrangeira &= " IF NOT EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_FORNECEDOR_DESCONTO_TB_FORNECEDOR_FK') " & vbNewLine &
                                 " BEGIN " & vbNewLine &
                                 " 		ALTER TABLE TB_FORNECEDOR_DESCONTO " & vbNewLine &
                                 " 			ADD CONSTRAINT TB_FORNECEDOR_DESCONTO_TB_FORNECEDOR_FK FOREIGN KEY(COD_FORNECEDOR) " & vbNewLine &
                                 " 			REFERENCES TB_FABRICANTE (COD_FABRICANTE) " & vbNewLine &
                                 " END " & vbNewLine &
                                 "  " & vbNewLine



            ' Supplier discounts may be limited to a product line, which must exist.
            Chave_Estrangeira &= " IF NOT EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_FORNECEDOR_DESCONTO_TB_LINHA_PRODUTO_FK') " & vbNewLine &
                                 " BEGIN " & vbNewLine &
                                 " 		ALTER TABLE TB_FORNECEDOR_DESCONTO " & vbNewLine &
                                 " 			ADD CONSTRAINT TB_FORNECEDOR_DESCONTO_TB_LINHA_PRODUTO_FK FOREIGN KEY(COD_LINHA_PRODUTO) " & vbNewLine &
                                 " 			REFERENCES TB_LINHA_PRODUTO (COD_LINHA_PRODUTO) " & vbNewLine &
                                 " END " & vbNewLine


            ' Supplier discounts may be limited to a first attribute, which must exist in
            ' TB_ATRIBUTO_1.
            Chave_Estrangeira &= " IF NOT EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_FORNECEDOR_DESCONTO_TB_ATRIBUTO_1_FK') " & vbNewLine &
                                 " BEGIN " & vbNewLine &
                                 " 		ALTER TABLE TB_FORNECEDOR_DESCONTO " & vbNewLine &
                                 " 			ADD CONSTRAINT TB_FORNECEDOR_DESCONTO_TB_ATRIBUTO_1_FK FOREIGN KEY(COD_ATRIBUTO_1) " & vbNewLine &
                                 " 			REFERENCES TB_ATRIBUTO_1 (COD_ATRIBUTO_1) " & vbNewLine &
                                 " END " & vbNewLine

            ' The short name TB_PLANO_CONTAS_FK is what the guard looks for. Any object with that
            ' exact name skips the block.
            Chave_Estrangeira &= " IF NOT EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME='TB_PLANO_CONTAS_FK')" & vbNewLine &
                                 " BEGIN" & vbNewLine &
                                 " 	 ALTER TABLE TB_PLANO_CONTAS" & vbNewLine &
                                 " 		ADD CONSTRAINT TB_PLANO_CONTAS_FK FOREIGN KEY(COD_TIPO_PLANO_CONTAS)" & vbNewLine &
                                 " 		REFERENCES TB_TIPO_PLANO_CONTAS(COD_TIPO_PLANO_CONTAS)" & vbNewLine &
                                 " END" & vbNewLine

            ' Controlled entries must name a product in TB_PRODUTO_BASICO.
            Chave_Estrangeira &= " IF NOT EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_CONTROLADO_TB_PRODUTO_BASICO_FK') " & vbNewLine &
                                 " BEGIN " & vbNewLine &
                                 " 		ALTER TABLE TB_CONTROLADO  " & vbNewLine &
                                 " 			ADD CONSTRAINT TB_CONTROLADO_TB_PRODUTO_BASICO_FK FOREIGN KEY (COD_PRODUTO) " & vbNewLine &
                                 " 			REFERENCES TB_PRODUTO_BASICO (COD_PRODUTO) " & vbNewLine &
                                 " END " & vbNewLine


            ' Controlled entries must name an existing prescription type.
            Chave_Estrangeira &= " IF NOT EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_CONTROLADO_TB_RECEITUARIO_FK') " & vbNewLine &
                                 " BEGIN " & vbNewLine &
                                 " 		ALTER TABLE TB_CONTROLADO  " & vbNewLine &
                                 " 			ADD CONSTRAINT TB_CONTROLADO_TB_RECEITUARIO_FK FOREIGN KEY (COD_RECEITUARIO) " & vbNewLine &
                                 " 			REFERENCES TB_RECEITUARIO (COD_RECEITUARIO) " & vbNewLine &
                                 " END " & vbNewLine


            ' Controlled entries must name an existing book type.
            Chave_Estrangeira &= " IF NOT EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_CONTROLADO_TB_TIPO_LIVRO_FK') " & vbNewLine &
                                 " BEGIN " & vbNewLine &
                                 " 		ALTER TABLE TB_CONTROLADO  " & vbNewLine &
                                 " 			ADD CONSTRAINT TB_CONTROLADO_TB_TIPO_LIVRO_FK FOREIGN KEY (COD_TIPO_LIVRO) " & vbNewLine &
                                 " 			REFERENCES TB_TIPO_LIVRO (COD_TIPO_LIVRO) " & vbNewLine &
                                 " END " & vbNewLine


            ' Six columns pair by position with a key of TB_ITENS_MOVIMENTACAO on the same six. A
            ' NULL in any of them leaves the row unchecked.
            Chave_Estrangeira &= " IF NOT EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_ITENS_CONTROLADO_TB_ITENS_MOVIMENTACAO_FK') " & vbNewLine &
                                 " BEGIN " & vbNewLine &
                                 " 	ALTER TABLE TB_ITENS_CONTROLADO " & vbNewLine &
                                 " 		ADD CONSTRAINT TB_ITENS_CONTROLADO_TB_ITENS_MOVIMENTACAO_FK FOREIGN KEY(COD_LOJA,  COD_PRODUTO,  NRO_MOVIMENTACAO,  FLG_MOVIMENTACAO,  DTA_MOVIMENTACAO,  IDE_SEQFIS) " & vbNewLine &
                                 " 		REFERENCES TB_ITENS_MOVIMENTACAO (COD_LOJA,  COD_PRODUTO,  NRO_MOVIMENTACAO,  FLG_MOVIMENTACAO,  DTA_MOVIMENTACAO,  IDE_SEQFIS) " & vbNewLine &
                                 " END " & vbNewLine


            ' FLG_TIPO is checked against COD_TIPO_CONFIGURACAO, so every non-null FLG_TIPO must
            ' be a registered configuration type.
            Chave_Estrangeira &= " IF NOT EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_CONFIGURACAO_TB_TIPO_CONFIGURACAO_FK') " & vbNewLine &
                                 " BEGIN " & vbNewLine &
                                 " 		ALTER TABLE TB_CONFIGURACAO " & vbNewLine &
                                 " 			ADD CONSTRAINT TB_CONFIGURACAO_TB_TIPO_CONFIGURACAO_FK FOREIGN KEY(FLG_TIPO) " & vbNewLine &
                                 " 			REFERENCES TB_TIPO_CONFIGURACAO(COD_TIPO_CONFIGURACAO) " & vbNewLine &
                                 " END " & vbNewLine

            ' Because COD_LOJA is part of the reference, a terminal can only point to a check
            ' printer registered for its own store. COD_IMPRESSORA_CHEQUE pairs with
            ' COD_IMPRESSORAS_CHEQUE by position.
            Chave_Estrangeira &= " IF NOT EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_TERMINAL_TB_IMPRESSORAS_CHEQUE_FK') " & vbNewLine &
                                 " BEGIN " & vbNewLine &
                                 " 		ALTER TABLE TB_TERMINAL " & vbNewLine &
                                 " 			ADD CONSTRAINT TB_TERMINAL_TB_IMPRESSORAS_CHEQUE_FK FOREIGN KEY(COD_IMPRESSORA_CHEQUE, COD_LOJA) " & vbNewLine &
                                 " 			REFERENCES TB_IMPRESSORAS_CHEQUE (COD_IMPRESSORAS_CHEQUE, COD_LOJA) " & vbNewLine &
                                 " END " & vbNewLine

            ' As with the printer key, the scale must belong to the same COD_LOJA as the terminal.
            Chave_Estrangeira &= " IF NOT EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_TERMINAL_TB_BALANCA_FK') " & vbNewLine &
                                 " BEGIN " & vbNewLine &
                                 " 		ALTER TABLE TB_TERMINAL " & vbNewLine &
                                 " 			ADD CONSTRAINT TB_TERMINAL_TB_BALANCA_FK FOREIGN KEY(COD_BALANCA, COD_LOJA) " & vbNewLine &
                                 " 			REFERENCES TB_BALANCA (COD_BALANCA, COD_LOJA) " & vbNewLine &
                                 " END " & vbNewLine

            ' Only COD_GAVETA is referenced, without COD_LOJA, so any row of TB_GAVETAS is
            ' accepted whatever its store.
            Chave_Estrangeira &= " IF NOT EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_TERMINAL_TB_GAVETAS_FK') " & vbNewLine &
                                 " BEGIN " & vbNewLine &
                                 " 		ALTER TABLE TB_TERMINAL " & vbNewLine &
                                 " 			ADD CONSTRAINT TB_TERMINAL_TB_GAVETAS_FK FOREIGN KEY(COD_GAVETA) " & vbNewLine &
                                 " 			REFERENCES TB_GAVETAS (COD_GAVETAS) " & vbNewLine &
                                 " END " & vbNewLine


            ' NF-e rows are tied to a store.
            Chave_Estrangeira &= " IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_NFE_TB_EMPRESAS_FK') " & vbNewLine &
                                 " BEGIN " & vbNewLine &
                                 " 		ALTER TABLE TB_NFE " & vbNewLine &
                                 " 			ADD CONSTRAINT TB_NFE_TB_EMPRESAS_FK FOREIGN KEY(COD_LOJA) " & vbNewLine &
                                 " 			REFERENCES TB_EMPRESAS(COD_LOJA) " & vbNewLine &
                                 " END " & vbNewLine


            ' Kits must name a product in TB_PRODUTO_BASICO.
            Chave_Estrangeira &= " IF NOT EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_KIT_TB_PRODUTO_BASICO_FK') " & vbNewLine &
                                 " BEGIN " & vbNewLine &
                                "		ALTER TABLE TB_KIT  " & vbNewLine &
                                 "			ADD CONSTRAINT TB_KIT_TB_PRODUTO_BASICO_FK FOREIGN KEY(COD_PRODUTO) " & vbNewLine &
                                 "			REFERENCES TB_PRODUTO_BASICO (COD_PRODUTO) " & vbNewLine &
                                 " END " & vbNewLine


            ' Cash withdrawal data must name an account in TB_PLANO_CONTAS.
            Chave_Estrangeira &= " IF NOT EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_DADOS_SANGRIA_TB_PLANO_CONTAS_FK') " & vbNewLine &
                                 " BEGIN " & vbNewLine &
                                 " 		ALTER TABLE TB_DADOS_SANGRIA " & vbNewLine &
                                 " 			ADD CONSTRAINT TB_DADOS_SANGRIA_TB_PLANO_CONTAS_FK FOREIGN KEY(COD_PLANO_CONTAS) " & vbNewLine &
                                 " 			REFERENCES TB_PLANO_CONTAS(COD_PLANO_CONTAS) " & vbNewLine &
                                 " END " & vbNewLine


            ' One append carries two independent guarded blocks. Either one can be skipped without
            ' affecting the other.
            Chave_Estrangeira &= " IF NOT EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_EMPRESAS_TB_ICMS_RELACIONADO_FK') " & vbNewLine &
                                 " BEGIN  " & vbNewLine &
                                 " 		ALTER TABLE TB_ICMS_RELACIONADO " & vbNewLine &
                                 " 			ADD CONSTRAINT TB_EMPRESAS_TB_ICMS_RELACIONADO_FK FOREIGN KEY (COD_LOJA) " & vbNewLine &
                                 " 			REFERENCES TB_EMPRESAS (COD_LOJA) " & vbNewLine &
                                 " END " & vbNewLine &
                                 "  " & vbNewLine &
                                 " IF NOT EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_UF_TB_ICMS_RELACIONADO_FK') " & vbNewLine &
                                 " BEGIN  " & vbNewLine &
                                 " 		ALTER TABLE TB_ICMS_RELACIONADO " & vbNewLine &
                                 " 			ADD CONSTRAINT TB_UF_TB_ICMS_RELACIONADO_FK FOREIGN KEY (UF) " & vbNewLine &
                                 " 			REFERENCES TB_UF (UF) " & vbNewLine &
                                 " END " & vbNewLine


            ' Runs only when TB_ORCAMENTOS and its key TB_ORCAMENTOS_PK both exist and the item
            ' foreign key is still missing. The column order of the existing key decides which
            ' ALTER runs.
            Chave_Estrangeira &= " IF EXISTS(SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_ORCAMENTOS') AND " & vbNewLine &
                                 "    EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_ORCAMENTOS_PK') AND " & vbNewLine &
                                 "    NOT EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_ITENS_ORCAMENTO_TB_ORCAMENTOS_FK') " & vbNewLine &
                                 " BEGIN " & vbNewLine &
                                 " 		IF (SELECT ORDINAL_POSITION FROM INFORMATION_SCHEMA.KEY_COLUMN_USAGE  " & vbNewLine &
                                 " 									WHERE  " & vbNewLine &
                                 " 									CONSTRAINT_NAME = 'TB_ORCAMENTOS_PK' AND " & vbNewLine &
                                 " 									COLUMN_NAME = 'COD_LOJA') = 1  " & vbNewLine &
                                 " 		BEGIN " & vbNewLine &
                                 " 				  ALTER TABLE TB_ITENS_ORCAMENTO   " & vbNewLine &
                                 "   						ADD CONSTRAINT TB_ITENS_ORCAMENTO_TB_ORCAMENTOS_FK FOREIGN KEY (COD_LOJA, NRO_ORCAMENTO, DTA_ORCAMENTO)   " & vbNewLine &
                                 "  						REFERENCES TB_ORCAMENTOS (COD_LOJA, NRO_ORCAMENTO, DTA_ORCAMENTO)  " & vbNewLine &
                                 " 		END " & vbNewLine &
                                 " 		ELSE IF (SELECT ORDINAL_POSITION FROM INFORMATION_SCHEMA.KEY_COLUMN_USAGE  " & vbNewLine &
                                 " 									WHERE  " & vbNewLine &
                                 " 									CONSTRAINT_NAME = 'TB_ORCAMENTOS_PK' AND " & vbNewLine &
                                 " 									COLUMN_NAME = 'NRO_ORCAMENTO') = 1  " & vbNewLine &
                                 " 		BEGIN " & vbNewLine &
                                 " 				 ALTER TABLE TB_ITENS_ORCAMENTO   " & vbNewLine &
                                 "   						ADD CONSTRAINT TB_ITENS_ORCAMENTO_TB_ORCAMENTOS_FK FOREIGN KEY (COD_LOJA, NRO_ORCAMENTO, DTA_ORCAMENTO)   " & vbNewLine &
                                 "  						REFERENCES TB_ORCAMENTOS (NRO_ORCAMENTO, COD_LOJA , DTA_ORCAMENTO)  " & vbNewLine &
                                 " 		END " & vbNewLine &
                                 " 		ELSE " & vbNewLine &
                                 " 		BEGIN " & vbNewLine &
                                 " 			   ALTER TABLE TB_ORCAMENTOS " & vbNewLine &
                                 " 				DROP CONSTRAINT TB_ORCAMENTOS_PK 	 " & vbNewLine &
                                 " 		END " & vbNewLine &
                                 " END " & vbNewLine

            ' Same three-way choice as the TB_ORCAMENTOS block, applied to TB_ORCAMENTOS_REMOTO
            ' and its items. In the drop branch no foreign key is added in this run. Later runs
            ' then skip the block until a key named TB_ORCAMENTOS_REMOTO_PK exists again, because
            ' the guard requires that name.
            Chave_Estrangeira &= " IF EXISTS(SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_ORCAMENTOS_REMOTO') AND " & vbNewLine &
                                 "    EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_ORCAMENTOS_REMOTO_PK') AND " & vbNewLine &
                                 "    NOT EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_ITENS_ORCAMENTO_REMOTO_TB_ORCAMENTOS_REMOTO_FK') " & vbNewLine &
                                 " BEGIN " & vbNewLine &
                                 " 		IF (SELECT ORDINAL_POSITION FROM INFORMATION_SCHEMA.KEY_COLUMN_USAGE  " & vbNewLine &
                                 " 									WHERE  " & vbNewLine &
                                 " 									CONSTRAINT_NAME = 'TB_ORCAMENTOS_REMOTO_PK' AND " & vbNewLine &
                                 " 									COLUMN_NAME = 'COD_LOJA') = 1  " & vbNewLine &
                                 " 		BEGIN " & vbNewLine &
                                 " 				  ALTER TABLE TB_ITENS_ORCAMENTO_REMOTO   " & vbNewLine &
                                 "   						ADD CONSTRAINT TB_ITENS_ORCAMENTO_REMOTO_TB_ORCAMENTOS_REMOTO_FK FOREIGN KEY (COD_LOJA, NRO_ORCAMENTO, DTA_ORCAMENTO)   " & vbNewLine &
                                 "  						REFERENCES TB_ORCAMENTOS_REMOTO (COD_LOJA, NRO_ORCAMENTO, DTA_ORCAMENTO)  " & vbNewLine &
                                 " 		END " & vbNewLine &
                                 " 		ELSE IF (SELECT ORDINAL_POSITION FROM INFORMATION_SCHEMA.KEY_COLUMN_USAGE  " & vbNewLine &
                                 " 									WHERE  " & vbNewLine &
                                 " 									CONSTRAINT_NAME = 'TB_ORCAMENTOS_REMOTO_PK' AND " & vbNewLine &
                                 " 									COLUMN_NAME = 'NRO_ORCAMENTO') = 1  " & vbNewLine &
                                 " 		BEGIN " & vbNewLine &
                                 " 				 ALTER TABLE TB_ITENS_ORCAMENTO_REMOTO   " & vbNewLine &
                                 "   						ADD CONSTRAINT TB_ITENS_ORCAMENTO_REMOTO_TB_ORCAMENTOS_REMOTO_FK FOREIGN KEY (COD_LOJA, NRO_ORCAMENTO, DTA_ORCAMENTO)   " & vbNewLine &
                                 "  						REFERENCES TB_ORCAMENTOS_REMOTO (NRO_ORCAMENTO, COD_LOJA , DTA_ORCAMENTO)  " & vbNewLine &
                                 " 		END " & vbNewLine &
                                 " 		ELSE " & vbNewLine &
                                 " 		BEGIN " & vbNewLine &
                                 " 			   ALTER TABLE TB_ORCAMENTOS_REMOTO " & vbNewLine &
                                 " 				DROP CONSTRAINT TB_ORCAMENTOS_REMOTO_PK 	 " & vbNewLine &
                                 " 		END " & vbNewLine &
                                 " END " & vbNewLine

            ' Needs a primary or unique key on TB_ORCAMENTOS over exactly COD_LOJA, NRO_ORCAMENTO
            ' and DTA_ORCAMENTO. This block runs after the TB_ORCAMENTOS block. If that block
            ' dropped TB_ORCAMENTOS_PK in this run and no other matching key exists, this ALTER
            ' has nothing to reference.
            Chave_Estrangeira &= " IF NOT EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_ORCAMENTO_PBM_FK')" & vbNewLine &
                         " BEGIN" & vbNewLine &
                         "		ALTER TABLE TB_ORCAMENTO_PBM" & vbNewLine &
                         "			ADD CONSTRAINT TB_ORCAMENTO_PBM_FK FOREIGN KEY (COD_LOJA, " & vbNewLine &
                         "															NRO_ORCAMENTO, " & vbNewLine &
                         "															DTA_ORCAMENTO)" & vbNewLine &
                         "			REFERENCES TB_ORCAMENTOS (COD_LOJA, " & vbNewLine &
                         "									  NRO_ORCAMENTO, " & vbNewLine &
                         "									  DTA_ORCAMENTO)" & vbNewLine &
                         " END" & vbNewLine

            ' Depends on a key of TB_ORCAMENTOS_REMOTO over COD_LOJA, NRO_ORCAMENTO and
            ' DTA_ORCAMENTO. The remote budget block earlier in the batch may have dropped
            ' TB_ORCAMENTOS_REMOTO_PK.
            Chave_Estrangeira &= " IF NOT EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_ORCAMENTO_PBM_REMOTO_FK')" & vbNewLine &
                                 " BEGIN" & vbNewLine &
                                 "		ALTER TABLE TB_ORCAMENTO_PBM_REMOTO" & vbNewLine &
                                 "			ADD CONSTRAINT TB_ORCAMENTO_PBM_REMOTO_FK FOREIGN KEY (COD_LOJA, " & vbNewLine &
                                 "															NRO_ORCAMENTO, " & vbNewLine &
                                 "															DTA_ORCAMENTO)" & vbNewLine &
                                 "			REFERENCES TB_ORCAMENTOS_REMOTO (COD_LOJA, " & vbNewLine &
                                 "									  NRO_ORCAMENTO, " & vbNewLine &
                                 "									  DTA_ORCAMENTO)" & vbNewLine &
                                 " END" & vbNewLine

            ' NF-e registration rows are tied to a store.
            Chave_Estrangeira &= "IF NOT EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_NFE_CAD_TB_EMPRESAS_FK')" & vbNewLine &
                     "BEGIN" & vbNewLine &
                     "	  ALTER TABLE  TB_NFE_CAD" & vbNewLine &
                     "		ADD CONSTRAINT TB_NFE_CAD_TB_EMPRESAS_FK FOREIGN KEY (COD_LOJA)" & vbNewLine &
                     "		REFERENCES TB_EMPRESAS (COD_LOJA)" & vbNewLine &
                     "END" & vbNewLine

            ' The constraint name mentions TB_PRODUTO, but the referenced table is
            ' TB_PRODUTO_BASICO.
            Chave_Estrangeira &= " IF NOT EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_FCP_UF_TB_PRODUTO_FK')" & vbNewLine &
                                 " BEGIN" & vbNewLine &
                                 "		ALTER TABLE TB_FCP_UF" & vbNewLine &
                                 "			ADD CONSTRAINT TB_FCP_UF_TB_PRODUTO_FK FOREIGN KEY (COD_PRODUTO)" & vbNewLine &
                                 "			REFERENCES TB_PRODUTO_BASICO (COD_PRODUTO)" & vbNewLine &
                                 " END" & vbNewLine

            ' The UF of FCP rows must exist in TB_UF.
            Chave_Estrangeira &= " IF NOT EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_FCP_UF_TB_UF_FK')" & vbNewLine &
                                 " BEGIN" & vbNewLine &
                                 "		ALTER TABLE TB_FCP_UF" & vbNewLine &
                                 "			ADD CONSTRAINT TB_FCP_UF_TB_UF_FK FOREIGN KEY (UF)" & vbNewLine &
                                 "			REFERENCES TB_UF (UF)" & vbNewLine &
                                 " END" & vbNewLine

            ' Budget payments are tied to a store.
            Chave_Estrangeira &= " IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_PAGTO_ORCAMENTO_TB_EMPRESAS_FK')" & vbNewLine &
                                 " BEGIN" & vbNewLine &
                                 "	ALTER TABLE TB_PAGTO_ORCAMENTO" & vbNewLine &
                                 "	ADD CONSTRAINT TB_PAGTO_ORCAMENTO_TB_EMPRESAS_FK FOREIGN KEY (COD_LOJA)" & vbNewLine &
                                 "	REFERENCES TB_EMPRESAS (COD_LOJA)" & vbNewLine &
                                 " END" & vbNewLine

            ' A budget payment's COD_MEIO_PAGAMENTO must exist in TB_MEIOS_PAGTO.
            Chave_Estrangeira &= " IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_PAGTO_ORCAMENTO_TB_MEIOS_PAGTO_FK')" & vbNewLine &
                                 " BEGIN" & vbNewLine &
                                 "	ALTER TABLE TB_PAGTO_ORCAMENTO" & vbNewLine &
                                 "	ADD CONSTRAINT TB_PAGTO_ORCAMENTO_TB_MEIOS_PAGTO_FK FOREIGN KEY (COD_MEIO_PAGAMENTO)" & vbNewLine &
                                 "    REFERENCES TB_MEIOS_PAGTO(COD_MEIO_PAGTO)" & vbNewLine &
                                 " END" & vbNewLine

            ' Remote budget payments use the same payment method table as local ones.
            Chave_Estrangeira &= " IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_PAGTO_ORCAMENTO_REMOTO_TB_MEIOS_PAGTO_FK')" & vbNewLine &
                                 " BEGIN" & vbNewLine &
                                 "	ALTER TABLE TB_PAGTO_ORCAMENTO_REMOTO" & vbNewLine &
                                 "	ADD CONSTRAINT TB_PAGTO_ORCAMENTO_REMOTO_TB_MEIOS_PAGTO_FK FOREIGN KEY (COD_MEIO_PAGAMENTO)" & vbNewLine &
                                 "    REFERENCES TB_MEIOS_PAGTO(COD_MEIO_PAGTO)" & vbNewLine &
                                 " END" & vbNewLine

            ' A payment row must point to an existing budget through all three columns together; a
            ' match on COD_LOJA alone is not enough. If any of the three is NULL, SQL Server does
            ' not check the row.
            Chave_Estrangeira &= " IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_PAGTO_ORCAMENTO_TB_ORCAMENTOS_FK')" & vbNewLine &
                                 " BEGIN" & vbNewLine &
                                 "	ALTER TABLE TB_PAGTO_ORCAMENTO" & vbNewLine &
                                 "	ADD CONSTRAINT TB_PAGTO_ORCAMENTO_TB_ORCAMENTOS_FK FOREIGN KEY (COD_LOJA,NRO_ORCAMENTO, DTA_ORCAMENTO)" & vbNewLine &
                                 "    REFERENCES TB_ORCAMENTOS(COD_LOJA, NRO_ORCAMENTO, DTA_ORCAMENTO)" & vbNewLine &
                                 " END " & vbNewLine

            ' Same three-column rule as the local payment key, against TB_ORCAMENTOS_REMOTO. It
            ' relies on the key that the remote budget block may have dropped in this run.
            Chave_Estrangeira &= " IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_PAGTO_ORCAMENTO_REMOTO_TB_ORCAMENTOS_REMOTO_FK')" & vbNewLine &
                                 " BEGIN" & vbNewLine &
                                 "	ALTER TABLE TB_PAGTO_ORCAMENTO_REMOTO" & vbNewLine &
                                 "	ADD CONSTRAINT TB_PAGTO_ORCAMENTO_REMOTO_TB_ORCAMENTOS_REMOTO_FK FOREIGN KEY (COD_LOJA,NRO_ORCAMENTO, DTA_ORCAMENTO)" & vbNewLine &
                                 "    REFERENCES TB_ORCAMENTOS_REMOTO(COD_LOJA, NRO_ORCAMENTO, DTA_ORCAMENTO)" & vbNewLine &
                                 " END " & vbNewLine

            ' UF values in TB_REDUCAO must exist in TB_UF.
            Chave_Estrangeira &= "IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_REDUCAO_UF_FK')" & vbNewLine &
                                 "BEGIN" & vbNewLine &
                                 "	  ALTER TABLE TB_REDUCAO" & vbNewLine &
                                 "		ADD CONSTRAINT TB_REDUCAO_UF_FK FOREIGN KEY (UF)" & vbNewLine &
                                 "		REFERENCES TB_UF (UF)" & vbNewLine &
                                 "END" & vbNewLine


            ' Two guarded blocks in one append; the store key and the CFOP key are checked
            ' separately.
            Chave_Estrangeira &= " IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_PLANO_CONTABEIS_TB_EMPRESAS_FK')" & vbNewLine &
                                " BEGIN" & vbNewLine &
                                "	ALTER TABLE TB_PLANO_CONTABEIS" & vbNewLine &
                                "		ADD CONSTRAINT TB_PLANO_CONTABEIS_TB_EMPRESAS_FK FOREIGN KEY (COD_LOJA)" & vbNewLine &
                                "		REFERENCES TB_EMPRESAS (COD_LOJA)" & vbNewLine &
                                " END" & vbNewLine & vbNewLine &
                                " IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_PLANO_CONTABEIS_TB_CFOP_FK')" & vbNewLine &
                                " BEGIN" & vbNewLine &
                                "	ALTER TABLE TB_PLANO_CONTABEIS" & vbNewLine &
                                "		ADD CONSTRAINT TB_PLANO_CONTABEIS_TB_CFOP_FK FOREIGN KEY (IDE_CFOP)" & vbNewLine &
                                "		REFERENCES TB_CFOP (IDE_CFOP)" & vbNewLine &
                                " END" & vbNewLine

            ' Depends on the same TB_ORCAMENTOS key as the other budget children. It fails while
            ' that key is missing.
            Chave_Estrangeira &= " IF NOT EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_ORCAMENTO_AUXILIAR_TB_ORCAMENTOS_FK')" & vbNewLine &
                                 " BEGIN" & vbNewLine &
                                 "	ALTER TABLE TB_ORCAMENTO_AUXILIAR" & vbNewLine &
                                 "		ADD CONSTRAINT TB_ORCAMENTO_AUXILIAR_TB_ORCAMENTOS_FK FOREIGN KEY(COD_LOJA,NRO_ORCAMENTO,DTA_ORCAMENTO)" & vbNewLine &
                                 "		REFERENCES TB_ORCAMENTOS (COD_LOJA,NRO_ORCAMENTO,DTA_ORCAMENTO)" & vbNewLine &
                                 " END" & vbNewLine

            ' The five columns pair by position with a primary or unique key of TB_ITENS_ORCAMENTO
            ' on the same five columns. Each auxiliary item row must name one exact budget item of
            ' one store.
            Chave_Estrangeira &= " IF NOT EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_ITENS_AUXILIAR_TB_ORCAMENTO_FK')" & vbNewLine &
                        " BEGIN" & vbNewLine &
                        "	ALTER TABLE TB_ITENS_AUXILIAR" & vbNewLine &
                        "		ADD CONSTRAINT TB_ITENS_AUXILIAR_TB_ORCAMENTO_FK FOREIGN KEY(COD_LOJA, COD_PRODUTO,NRO_ORCAMENTO,DTA_ORCAMENTO, IDE_SEQFIS)" & vbNewLine &
                        "		REFERENCES TB_ITENS_ORCAMENTO (COD_LOJA, COD_PRODUTO,NRO_ORCAMENTO,DTA_ORCAMENTO, IDE_SEQFIS)" & vbNewLine &
                        " END" & vbNewLine

            ' Also depends on the TB_ORCAMENTOS key over COD_LOJA, NRO_ORCAMENTO and
            ' DTA_ORCAMENTO.
            Chave_Estrangeira &= " IF NOT EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_CREDIARIO_AUXILIAR_TB_ORCAMENTO_FK')" & vbNewLine &
                                 " BEGIN" & vbNewLine &
                                 "	ALTER TABLE TB_CREDIARIO_AUXILIAR " & vbNewLine &
                                 "		ADD CONSTRAINT TB_CREDIARIO_AUXILIAR_TB_ORCAMENTO_FK FOREIGN KEY(COD_LOJA,NRO_ORCAMENTO,DTA_ORCAMENTO)" & vbNewLine &
                                 "		REFERENCES TB_ORCAMENTOS (COD_LOJA,NRO_ORCAMENTO,DTA_ORCAMENTO)" & vbNewLine &
                                 " END" & vbNewLine


            ' An order due date must match one order on IDE_PEDIDO, COD_LOJA and COD_RELACIONA
            ' together. TB_PEDIDO needs a key on those three columns.
            Chave_Estrangeira &= " IF NOT EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_PEDIDO_VENCIMENTO_TB_PEDIDO_FK')" & vbNewLine &
                                 " BEGIN" & vbNewLine &
                                 "	    ALTER TABLE TB_PEDIDO_VENCIMENTO" & vbNewLine &
                                 "		    ADD CONSTRAINT TB_PEDIDO_VENCIMENTO_TB_PEDIDO_FK FOREIGN KEY(IDE_PEDIDO,COD_LOJA,COD_RELACIONA)" & vbNewLine &
                                 "		    REFERENCES TB_PEDIDO (IDE_PEDIDO,COD_LOJA,COD_RELACIONA)" & vbNewLine &
                                 " END" & vbNewLine


        Catch ex As Exception
            ' Any exception while the text is built throws away every block appended so far. The
            ' caller gets an empty script, never a partial one.
            Chave_Estrangeira = String.Empty
        End Try

    End Function

End Class
