' Builds T-SQL upgrade text for the auxiliary tables, each Private Shared function returning one
' String that the caller runs against SQL Server. The hand-written functions wrap every change in
' IF checks on sys.tables, sys.columns or sys.objects, so the text does nothing once the change is
' in place and can be run again. The e-commerce functions instead fill lists of DropColumnDefault,
' AlterColumnName or DropTable items and append the text their Shared methods return. No function
' shares state with another; within one text, the order of the blocks matters where one step has
' to clear the way for the next.
Partial Public Class Script

    ''' <summary>
    ''' Joins five independent guarded blocks for TB_DELETADO into one string, so any block whose
    ''' condition is false is simply skipped while the others still run.
    ''' </summary>
    Private Shared Function AltDeletado() As String

        Dim SB As String = ""
        ' The column is dropped only while both the table and the column exist; after a first run
        ' the column check is false and the block is inert.
        SB += " IF EXISTS(SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_DELETADO') AND  " & _
              "   EXISTS(SELECT NAME FROM sys.columns WHERE name = 'QTD_COMPRE' AND  " & vbCrLf & _
              "           OBJECT_ID = (SELECT OBJECT_ID FROM sys.tables WHERE name = 'TB_DELETADO')) " & vbCrLf & _
              " BEGIN " & vbCrLf & _
              "      ALTER TABLE TB_DELETADO " & vbCrLf & _
              "         DROP COLUMN QTD_COMPRE " & vbCrLf & _
              " END " & vbCrLf

        SB += " IF EXISTS(SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_DELETADO') AND  " & _
              "   EXISTS(SELECT NAME FROM sys.columns WHERE name = 'QTD_PAGUE' AND  " & vbCrLf & _
              "           OBJECT_ID = (SELECT OBJECT_ID FROM sys.tables WHERE name = 'TB_DELETADO')) " & vbCrLf & _
              " BEGIN " & vbCrLf & _
              "      ALTER TABLE TB_DELETADO " & vbCrLf & _
              "         DROP COLUMN QTD_PAGUE " & vbCrLf & _
              " END " & vbCrLf

        ' The foreign key is added only when TB_TIPO_DELETADO already holds at least one row and
        ' no object with the constraint name exists. A new constraint is checked against existing
        ' data by default, so every non-null FLG_DELETADO must match a COD_TIPO_DELETADO or the
        ' ALTER fails.
        SB += " IF EXISTS(SELECT NAME FROM SYS.TABLES WHERE name = 'TB_TIPO_DELETADO') AND " & vbCrLf &
              "   EXISTS(SELECT NAME FROM SYS.TABLES WHERE name = 'TB_DELETADO') " & vbCrLf &
              " BEGIN " & vbCrLf &
              "		IF (SELECT COUNT(*) FROM TB_TIPO_DELETADO) > 0 AND  " & vbCrLf &
              "			NOT EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_DELETADO_TB_TIPO_DELETADO_FK') " & vbCrLf &
              "		BEGIN " & vbCrLf &
              "				ALTER TABLE TB_DELETADO " & vbCrLf &
              "					ADD CONSTRAINT TB_DELETADO_TB_TIPO_DELETADO_FK FOREIGN KEY (FLG_DELETADO) " & vbCrLf &
              "					REFERENCES TB_TIPO_DELETADO (COD_TIPO_DELETADO) " & vbCrLf &
              "		END " & vbCrLf &
              " END " & vbCrLf

        ' There is no separate table check: if the table or column is missing, the subquery yields
        ' NULL, NULL < 200 is not true, and the block is skipped. For example, a VARCHAR(100)
        ' column reads 100, is widened, and then reads 200, so a rerun skips it.
        SB += " IF (SELECT MAX_LENGTH FROM SYS.COLUMNS WHERE NAME = 'DSC_DELETADO' AND  " & vbCrLf &
              " 		OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_DELETADO')) < 200 " & vbCrLf &
              " BEGIN " & vbCrLf &
              " 		ALTER TABLE TB_DELETADO " & vbCrLf &
              " 			ALTER COLUMN DSC_DELETADO VARCHAR(200) " & vbCrLf &
              " END " & vbCrLf

        ' Widening keeps every existing COD_AUXILIAR value, because a longer VARCHAR can hold all
        ' values of a shorter one.
        SB += " IF (SELECT MAX_LENGTH FROM SYS.COLUMNS WHERE NAME = 'COD_AUXILIAR' AND  " & vbCrLf &
              " 		OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_DELETADO')) < 200 " & vbCrLf &
              " BEGIN " & vbCrLf &
              " 		ALTER TABLE TB_DELETADO " & vbCrLf &
              " 			ALTER COLUMN COD_AUXILIAR VARCHAR(200) " & vbCrLf &
              " END " & vbCrLf

        Return SB
    End Function

    ''' <summary>
    ''' Five column checks are nested under one TB_ECF existence test, so none of them runs when the
    ''' table is absent.
    ''' </summary>
    Private Shared Function AltEcf() As String
        Dim SB As String

        ' The NRO_VENDA columns are widened only when their length is exactly 6, going from 6 to
        ' 7. The COO columns are widened from any length below 9; for example, a length of 6
        ' becomes VARCHAR(9), which reads 9 on the next run and is left alone.
        SB = " IF EXISTS(SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_ECF') " & vbCrLf &
             " BEGIN " & vbCrLf &
             " 	   IF (SELECT MAX_LENGTH FROM SYS.COLUMNS WHERE NAME = 'NRO_VENDA_INICIAL' AND " & vbCrLf &
             " 		    OBJECT_ID = (SELECT OBJECT_ID  FROM SYS.TABLES WHERE NAME = 'TB_ECF')) = 6 " & vbCrLf &
             " 	   BEGIN " & vbCrLf &
             " 		   ALTER TABLE TB_ECF " & vbCrLf &
             " 		   	ALTER COLUMN NRO_VENDA_INICIAL VARCHAR(7)  " & vbCrLf &
             " 	   END " & vbCrLf &
             " 	   IF (SELECT MAX_LENGTH FROM SYS.COLUMNS WHERE NAME = 'NRO_VENDA_FINAL' AND " & vbCrLf &
             " 		    OBJECT_ID = (SELECT OBJECT_ID  FROM SYS.TABLES WHERE NAME = 'TB_ECF')) = 6 " & vbCrLf &
             " 	   BEGIN " & vbCrLf &
             " 		    ALTER TABLE TB_ECF " & vbCrLf &
             " 		   	ALTER COLUMN NRO_VENDA_FINAL VARCHAR(7)  " & vbCrLf &
             " 	   END " & vbCrLf &
             " 		IF (SELECT MAX_LENGTH FROM SYS.COLUMNS WHERE NAME = 'COO_FINAL' AND OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ECF')) < 9 " & vbCrLf &
             " 		BEGIN  " & vbCrLf &
             " 			ALTER TABLE TB_ECF " & vbCrLf &
             " 				ALTER COLUMN COO_FINAL VARCHAR(9) " & vbCrLf &
             " 		END " & vbCrLf &
             "       IF (SELECT MAX_LENGTH FROM SYS.COLUMNS WHERE NAME = 'COO_INICIAL' AND OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ECF')) < 9 " & vbCrLf &
             " 		BEGIN  " & vbCrLf &
             " 			ALTER TABLE TB_ECF " & vbCrLf &
             " 				ALTER COLUMN COO_INICIAL VARCHAR(9) " & vbCrLf &
             " 		END " & vbCrLf &
             " 		IF (SELECT MAX_LENGTH FROM SYS.COLUMNS WHERE NAME = 'COO_REDUCAOZ' AND OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ECF')) < 9 " & vbCrLf &
             " 		BEGIN  " & vbCrLf &
             " 			ALTER TABLE TB_ECF " & vbCrLf &
             " 				ALTER COLUMN COO_REDUCAOZ VARCHAR(9) " & vbCrLf &
             " 		END " & vbCrLf &
             " END " & vbCrLf

        Return SB
    End Function

    ''' <summary>
    ''' Builds the tb_ecomc text in two parts, the default-related drops first and the resize
    ''' second, concatenated in that order.
    ''' </summary>
    Private Shared Function Alt_ECOMC() As String
        Dim lstDropColumnDefault As List(Of DropColumnDefault)
        Dim lstAlterColumnName As List(Of AlterColumnName)
        Dim SQLFim As String
        SQLFim = ""

        lstDropColumnDefault = New List(Of DropColumnDefault)
        lstAlterColumnName = New List(Of AlterColumnName)

        lstDropColumnDefault.Add(New DropColumnDefault("ide_transportadora"))
        lstDropColumnDefault.Add(New DropColumnDefault("nro_track"))
        lstDropColumnDefault.Add(New DropColumnDefault("sts_track"))
        lstDropColumnDefault.Add(New DropColumnDefault("ide_recibo_tracking"))
        lstDropColumnDefault.Add(New DropColumnDefault("nro_envio"))

        ' The table name and the five column items go to DropColumnDefault.StringSQL, and its
        ' returned text is appended to SQLFim.
        SQLFim += DropColumnDefault.StringSQL("tb_ecomc", lstDropColumnDefault)

        lstAlterColumnName.Clear()
        ' The arguments are passed to AlterColumnName as they stand; only this one item reaches
        ' AlterarTamanhoColuna for TB_ECOMC.
        lstAlterColumnName.Add(New AlterColumnName("nro_ecommerce", "varchar(70)", "", "", 30, 0))

        SQLFim += AlterColumnName.AlterarTamanhoColuna("TB_ECOMC", lstAlterColumnName)

        Return SQLFim
    End Function

    ''' <summary>
    ''' Builds two pieces of text for TB_ECOMD with one list that is refilled between the two calls.
    ''' </summary>
    Private Shared Function Alt_ECOMD() As String
        Dim lstAlterColumnName As List(Of AlterColumnName)
        Dim SQLFim As String
        SQLFim = ""

        lstAlterColumnName = New List(Of AlterColumnName)

        lstAlterColumnName.Clear()
        lstAlterColumnName.Add(New AlterColumnName("cod_ecommerce", "varchar(02)", "", "", 30, 0))
        lstAlterColumnName.Add(New AlterColumnName("nro_ecommerce", "varchar(70)", "", "", 30, 0))
        lstAlterColumnName.Add(New AlterColumnName("ide_produto", "varchar(70)", "", "", 30, 0))
        lstAlterColumnName.Add(New AlterColumnName("dsc_transportadora", "varchar(100)", "", "", 50, 0))

        SQLFim += AlterColumnName.AlterarTamanhoColuna("TB_ECOMD", lstAlterColumnName)

        ' Without this Clear, StringSQLNull would also receive the four resize items added above,
        ' not just the ide_produto entry.
        lstAlterColumnName.Clear()
        lstAlterColumnName.Add(New AlterColumnName("ide_produto", "", "", "varchar", 70, 0))

        SQLFim += AlterColumnName.StringSQLNull("TB_ECOMD", lstAlterColumnName)

        Return SQLFim
    End Function

    ''' <summary>
    ''' Returns whatever DropTable.StringSQL produces for a one-item list naming tb_ecommerce with
    ''' the flag True.
    ''' </summary>
    Private Shared Function AlteCommerce() As String
        Dim lstDropTable As List(Of DropTable)
        Dim SQLFim As String

        SQLFim = ""

        lstDropTable = New List(Of DropTable)

        lstDropTable.Add(New DropTable("tb_ecommerce", True))

        SQLFim += DropTable.StringSQL(lstDropTable)

        Return SQLFim
    End Function

    Private Shared Function AlteCommerce_Config() As String
        Dim lstDropColumn As List(Of DropColumnDefault)
        Dim SQLFim As String

        ' A collection initializer fills the list with the five FLAG_ columns in one expression
        ' instead of separate Add calls.
        lstDropColumn = New List(Of DropColumnDefault) From {
            New DropColumnDefault("FLAG_VENDA"),
            New DropColumnDefault("FLAG_ESTOQUE"),
            New DropColumnDefault("FLAG_PRECO"),
            New DropColumnDefault("FLAG_RASTREIO"),
            New DropColumnDefault("FLAG_CORREIO")
        }

        ' SQLFim is assigned directly rather than appended, since this is the only text the
        ' function returns.
        SQLFim = DropColumnDefault.StringSQL("TB_ECOMMERCE_CONFIG", lstDropColumn)

        Return SQLFim
    End Function

    ''' <summary>
    ''' Same shape as AlteCommerce, naming tb_ecommerce_venda instead.
    ''' </summary>
    Private Shared Function AlteCommerce_Venda() As String
        Dim lstDropTable As List(Of DropTable)
        Dim SQLFim As String

        SQLFim = ""

        lstDropTable = New List(Of DropTable)

        lstDropTable.Add(New DropTable("tb_ecommerce_venda", True))

        SQLFim += DropTable.StringSQL(lstDropTable)

        Return SQLFim
    End Function

    Private Shared Function AltEndereco() As String
        Dim SB As String

        ' NRO_CEP is converted to VARCHAR(8) only while its SYSTEM_TYPE_ID in sys.columns equals
        ' 106. Once converted, the column has the varchar type id, which is not 106, so a rerun
        ' skips it. Existing values must fit in 8 characters or the ALTER fails.
        SB = " IF EXISTS (SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_ENDERECOS') " & vbCrLf &
             " BEGIN " & vbCrLf &
             "       IF (SELECT SYSTEM_TYPE_ID FROM SYS.COLUMNS  WHERE OBJECT_ID =  " & vbCrLf &
             "             (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ENDERECOS') AND " & vbCrLf &
             "                  NAME = 'NRO_CEP') = 106 " & vbCrLf &
             "       BEGIN " & vbCrLf &
             "             ALTER TABLE TB_ENDERECOS " & vbCrLf &
             "                ALTER COLUMN NRO_CEP VARCHAR(8) " & vbCrLf &
             "       END " & vbCrLf &
             " END " & vbCrLf
        Return SB
    End Function

    Private Shared Function AltEntrega() As String
        Dim SB As String

        ' The foreign key is dropped before NRO_ORCAMENTO is altered, because SQL Server refuses
        ' to alter a column that a foreign key references. The NOT NULL in the ALTER means any row
        ' with a NULL NRO_ORCAMENTO makes the statement fail.
        SB = " IF EXISTS(SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_ENTREGAS') " & vbCrLf &
             " BEGIN " & vbCrLf &
             " 	 " & vbCrLf &
             " 	 IF (SELECT MAX_LENGTH FROM SYS.COLUMNS WHERE NAME = 'NRO_ORCAMENTO' AND " & vbCrLf &
             " 			OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ENTREGAS') ) < 15  " & vbCrLf &
             " 	 BEGIN " & vbCrLf &
             " 			 IF EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_ENTREGAS_TB_ORCAMENTOS_FK') " & vbCrLf &
             " 			 BEGIN " & vbCrLf &
             " 				  ALTER TABLE TB_ENTREGAS " & vbCrLf &
             " 				DROP CONSTRAINT TB_ENTREGAS_TB_ORCAMENTOS_FK " & vbCrLf &
             " 			 END " & vbCrLf &
             "  " & vbCrLf &
             " 		    ALTER TABLE TB_ENTREGAS " & vbCrLf &
             " 				ALTER COLUMN NRO_ORCAMENTO VARCHAR(15) NOT NULL " & vbCrLf &
             " 	 END " & vbCrLf &
             "     IF (SELECT MAX_LENGTH FROM SYS.COLUMNS WHERE NAME = 'NRO_TELEFONE' AND OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ENTREGAS')) = 10 " & vbCrLf &
             "     BEGIN " & vbCrLf &
             "        ALTER TABLE TB_ENTREGAS " & vbCrLf &
             "            ALTER COLUMN NRO_TELEFONE VARCHAR(20) " & vbCrLf &
             "     END " & vbCrLf &
             " END " & vbCrLf

        Return SB
    End Function


    ''' <summary>
    ''' Builds three blocks for TB_FABRICANTE: two column widenings and one move of type 'D' rows to
    ''' 'F'.
    ''' </summary>
    Private Shared Function AltFabricante() As String
        Dim SB As String
        ' The table check and the length check are joined with AND, and the length subquery yields
        ' NULL when the column is missing, so the ALTER runs only for an existing column shorter
        ' than 100. NULL is written out so the column stays nullable after the change.
        SB = " IF EXISTS(SELECT NAME FROM sys.tables WHERE name = 'TB_FABRICANTE') AND " & vbCrLf &
             "	 (SELECT MAX_LENGTH FROM sys.columns " & vbCrLf &
             "				  WHERE " & vbCrLf &
             "				  name = 'DSC_EMAIL' AND   " & vbCrLf &
             "				  OBJECT_ID = (SELECT OBJECT_ID FROM sys.tables   " & vbCrLf &
             "												WHERE   " & vbCrLf &
             "												name = 'TB_FABRICANTE')) < 100  " & vbCrLf &
             " BEGIN  " & vbCrLf &
             "	 " & vbCrLf &
             "	ALTER TABLE TB_FABRICANTE  " & vbCrLf &
             "		ALTER COLUMN DSC_EMAIL VARCHAR(100) NULL  " & vbCrLf &
             "  " & vbCrLf &
             " END " & vbCrLf

        ' Same guard and widening as the DSC_EMAIL block, applied to DSC_SITE, so the two columns
        ' change independently.
        SB += " IF EXISTS(SELECT NAME FROM sys.tables WHERE name = 'TB_FABRICANTE') AND " & vbCrLf &
             "	 (SELECT MAX_LENGTH FROM sys.columns " & vbCrLf &
             "				  WHERE " & vbCrLf &
             "				  name = 'DSC_SITE' AND   " & vbCrLf &
             "				  OBJECT_ID = (SELECT OBJECT_ID FROM sys.tables   " & vbCrLf &
             "												WHERE   " & vbCrLf &
             "												name = 'TB_FABRICANTE')) < 100  " & vbCrLf &
             " BEGIN  " & vbCrLf &
             "	 " & vbCrLf &
             "	ALTER TABLE TB_FABRICANTE  " & vbCrLf &
             "		ALTER COLUMN DSC_SITE VARCHAR(100) NULL  " & vbCrLf &
             "  " & vbCrLf &
             " END " & vbCrLf

        ' Rows are moved from type 'D' to 'F' before 'D' is deleted, so no TB_FABRICANTE row still
        ' carries 'D' when the type goes. Once 'D' is gone the IF on 'D' is false, so a rerun does
        ' nothing.
        SB += " IF EXISTS(SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_TIPO_FABRICANTE') AND " & vbCrLf &
             "   EXISTS(SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_FABRICANTE') " & vbCrLf &
             " BEGIN " & vbCrLf &
             " IF EXISTS(SELECT COD_TIPO_FABRICANTE FROM TB_TIPO_FABRICANTE WHERE COD_TIPO_FABRICANTE = 'D')" & vbCrLf &
             " BEGIN" & vbCrLf &
             "		IF EXISTS (SELECT TOP 1 COD_TIPO_FABRICANTE FROM TB_FABRICANTE WHERE COD_TIPO_FABRICANTE = 'D')" & vbCrLf &
             "		BEGIN" & vbCrLf &
             "			UPDATE TB_FABRICANTE SET " & vbCrLf &
             "			COD_TIPO_FABRICANTE = 'F' ," & vbCrLf &
             "			DTA_ULT_ALTERACAO = GETDATE()" & vbCrLf &
             "			WHERE" & vbCrLf &
             "			COD_TIPO_FABRICANTE = 'D'" & vbCrLf &
             "		END" & vbCrLf &
             "		DELETE TB_TIPO_FABRICANTE WHERE COD_TIPO_FABRICANTE = 'D'" & vbCrLf &
             " END" & vbCrLf &
             " END" + vbCrLf
        ' Returns all three blocks as a single string, in the order they were appended.
        Return SB

    End Function

End Class
