' Builds SQL Server DDL scripts as strings that create or patch the TB_IMPRESSORAS_FISCAL,
' TB_INVENTARIO, TB_INVENTARIO_PRODUTO and TB_ITENS_AUXILIAR tables, and add COD_LOJA or FLAG_KIT
' columns to three existing tables. Each function joins guarded T-SQL blocks. A table is created
' whole when SYS.TABLES lacks it; otherwise each expected column is looked up in SYS.COLUMNS and
' added if missing. A primary key is added only when no object with its name exists, so the
' guarded blocks can run again on a database that already has them. Only Inicial is public, and
' the private functions return their text for use inside the class. Impressora_Fiscal and
' Inventario return String.Empty when building fails.
Partial Public Class Script

#Region "Script Impressorafical"

    ''' <summary>
    ''' Returns the script for TB_IMPRESSORAS_FISCAL, built from three appended strings that form a
    ''' create-or-patch IF/ELSE followed by the primary key block. The table ends in the same shape
    ''' whichever branch runs. For example, a database that has the table but lacks DSC_AUXILIAR
    ''' gets only that column added. On an exception the caller receives String.Empty, so an empty
    ''' result means there is nothing to run, not that the schema is current.
    ''' </summary>
    Private Shared Function Impressora_Fiscal() As String

        ' Accumulates the generated T-SQL. Each fragment ends with vbNewLine, so the next fragment
        ' starts on its own line and keywords such as END and ELSE never fuse into a single token
        ' like ENDELSE.
        Dim Retorno As String
        ' Only string building runs inside the Try, so the Catch covers failures while assembling
        ' the text, not errors raised when the SQL itself is executed.
        Try

            ' First half of one IF/ELSE statement: when SYS.TABLES has no TB_IMPRESSORAS_FISCAL,
            ' the table is created with all six columns. COD_IMPRESSORAS_FISCAL and COD_LOJA are
            ' NOT NULL because the primary key added at the end covers both, and SQL Server
            ' rejects a primary key on nullable columns.
            Retorno = "IF NOT EXISTS( SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_IMPRESSORAS_FISCAL')" & vbNewLine &
                      "BEGIN" & vbNewLine &
                      vbTab & vbTab & "CREATE TABLE TB_IMPRESSORAS_FISCAL(" & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & vbTab & "COD_IMPRESSORAS_FISCAL VARCHAR(1) NOT NULL DEFAULT ''," & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & vbTab & "DSC_IMPRESSORAS_FISCAL VARCHAR(30)," & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & vbTab & "DSC_COMPLEMENTO VARCHAR(1)," & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & vbTab & "DSC_AUXILIAR VARCHAR(20)," & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & vbTab & "COD_LOJA VARCHAR(10) NOT NULL," & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & vbTab & "DTA_ULT_ALTERACAO DATETIME)" & vbNewLine &
                      "END" & vbNewLine

            ' ELSE branch for an existing table. It must be appended straight after the END above,
            ' because any statement placed between them would leave this ELSE without its IF. Each
            ' column is matched by name and by the table's OBJECT_ID, so a column with the same
            ' name on another table does not count, and only absent columns are added. The DEFAULT
            ' '' on COD_IMPRESSORAS_FISCAL gives existing rows a value, so the NOT NULL column can
            ' be added to a populated table.
            Retorno &= "ELSE" & vbNewLine &
                       "BEGIN" & vbNewLine &
                       vbTab & vbTab & "IF NOT EXISTS ( SELECT NAME FROM SYS.COLUMNS " & vbNewLine &
                       vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " WHERE NAME = 'COD_IMPRESSORAS_FISCAL' AND " & vbNewLine &
                       vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_IMPRESSORAS_FISCAL'))" & vbNewLine &
                       vbTab & vbTab & "BEGIN" & vbNewLine &
                       vbTab & vbTab & vbTab & "   ALTER TABLE TB_IMPRESSORAS_FISCAL" & vbNewLine &
                       vbTab & vbTab & vbTab & vbTab & "  ADD COD_IMPRESSORAS_FISCAL VARCHAR(1) NOT NULL DEFAULT ''" & vbNewLine &
                       vbTab & vbTab & "END" & vbNewLine &
                       vbTab & vbTab & "IF NOT EXISTS ( SELECT NAME FROM SYS.COLUMNS " & vbNewLine &
                       vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " WHERE NAME = 'DSC_IMPRESSORAS_FISCAL' AND " & vbNewLine &
                       vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_IMPRESSORAS_FISCAL'))" & vbNewLine &
                       vbTab & vbTab & "BEGIN" & vbNewLine &
                       vbTab & vbTab & vbTab & "   ALTER TABLE TB_IMPRESSORAS_FISCAL" & vbNewLine &
                       vbTab & vbTab & vbTab & vbTab & "  ADD DSC_IMPRESSORAS_FISCAL VARCHAR(30)" & vbNewLine &
                       vbTab & vbTab & "END" & vbNewLine &
                       vbTab & vbTab & "IF NOT EXISTS ( SELECT NAME FROM SYS.COLUMNS " & vbNewLine &
                       vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " WHERE NAME = 'DSC_COMPLEMENTO' AND " & vbNewLine &
                       vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_IMPRESSORAS_FISCAL'))" & vbNewLine &
                       vbTab & vbTab & "BEGIN" & vbNewLine &
                       vbTab & vbTab & vbTab & "   ALTER TABLE TB_IMPRESSORAS_FISCAL" & vbNewLine &
                       vbTab & vbTab & vbTab & vbTab & "  ADD DSC_COMPLEMENTO VARCHAR(1)" & vbNewLine &
                       vbTab & vbTab & "END" & vbNewLine &
                       vbTab & vbTab & "IF NOT EXISTS ( SELECT NAME FROM SYS.COLUMNS " & vbNewLine &
                       vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " WHERE NAME = 'DSC_AUXILIAR' AND " & vbNewLine &
                       vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_IMPRESSORAS_FISCAL'))" & vbNewLine &
                       vbTab & vbTab & "BEGIN" & vbNewLine &
                       vbTab & vbTab & vbTab & "   ALTER TABLE TB_IMPRESSORAS_FISCAL" & vbNewLine &
                       vbTab & vbTab & vbTab & vbTab & "  ADD DSC_AUXILIAR VARCHAR(20)" & vbNewLine &
                       vbTab & vbTab & "END" & vbNewLine &
                       vbTab & vbTab & "IF NOT EXISTS ( SELECT NAME FROM SYS.COLUMNS " & vbNewLine &
                       vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " WHERE NAME = 'COD_LOJA' AND " & vbNewLine &
                       vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_IMPRESSORAS_FISCAL'))" & vbNewLine &
                       vbTab & vbTab & "BEGIN" & vbNewLine &
                       vbTab & vbTab & vbTab & "   ALTER TABLE TB_IMPRESSORAS_FISCAL" & vbNewLine &
                       vbTab & vbTab & vbTab & vbTab & "  ADD COD_LOJA VARCHAR(10) NOT NULL" & vbNewLine &
                       vbTab & vbTab & "END" & vbNewLine &
                       vbTab & vbTab & "IF NOT EXISTS ( SELECT NAME FROM SYS.COLUMNS " & vbNewLine &
                       vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " WHERE NAME = 'DTA_ULT_ALTERACAO' AND " & vbNewLine &
                       vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_IMPRESSORAS_FISCAL'))" & vbNewLine &
                       vbTab & vbTab & "BEGIN" & vbNewLine &
                       vbTab & vbTab & vbTab & "   ALTER TABLE TB_IMPRESSORAS_FISCAL" & vbNewLine &
                       vbTab & vbTab & vbTab & vbTab & "  ADD DTA_ULT_ALTERACAO DATETIME" & vbNewLine &
                       vbTab & vbTab & "END" & vbNewLine &
                       "END" & vbNewLine

            ' Runs after the create/alter block because both key columns must exist first. The
            ' guard looks up the constraint name in SYS.OBJECTS, so it recognises the key only
            ' under the name TB_IMPRESSORAS_FISCAL_PK, and a rerun skips the ALTER. Renaming the
            ' constraint here would make the guard miss keys already created under the old name.
            Retorno &= "IF NOT EXISTS ( SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_IMPRESSORAS_FISCAL_PK')" & vbNewLine &
                       "BEGIN" & vbNewLine &
                       vbTab & vbTab & "ALTER TABLE TB_IMPRESSORAS_FISCAL" & vbNewLine &
                       vbTab & vbTab & vbTab & "ADD CONSTRAINT TB_IMPRESSORAS_FISCAL_PK PRIMARY KEY (COD_IMPRESSORAS_FISCAL, COD_LOJA)" & vbNewLine &
                       "END" & vbNewLine
        Catch ex As Exception
            ' An empty string means the script could not be built. Callers that concatenate
            ' results get no text for this table rather than a partial script.
            Return String.Empty
        End Try

        ' Reached only when every fragment was built, so the returned text always holds the
        ' create/alter block and the key block together.
        Return Retorno

    End Function

#End Region

#Region " Inicial "

    ''' <summary>
    ''' Public entry that patches three tables only when they already exist. It never creates a
    ''' table, so on a database without TB_PBM, TB_CEP or TB_PRODUTO_ESTOQUE the matching block does
    ''' nothing. Unlike Impressora_Fiscal and Inventario it has no Try/Catch, so any exception
    ''' reaches the caller instead of becoming an empty string.
    ''' </summary>
    Public Shared Function Inicial() As String
        ' A single IF joins both conditions with AND: COD_LOJA is added to TB_PBM only when the
        ' table exists and the column is missing, so running the script twice adds the column
        ' once. The column is nullable with no default, so it can be added to a table that already
        ' has rows.
        Dim Script As String = " IF EXISTS(SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PBM') AND " & vbNewLine &
                               "    NOT EXISTS (SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_LOJA' AND " & vbNewLine &
                               " OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PBM'))  " & vbNewLine &
                               "  BEGIN " & vbNewLine &
                               " " & vbTab & vbTab & "ALTER TABLE TB_PBM " & vbNewLine &
                               " " & vbTab & vbTab & vbTab & "ADD COD_LOJA VARCHAR(10) " & vbNewLine &
                               "  END " & vbNewLine
        ' Same effect as the TB_PBM block, written as nested IFs: the outer IF tests the table and
        ' the inner IF tests the column. Leading spaces and the trailing vbNewLine keep this
        ' fragment separate from the END of the previous block.
        Script &= " IF EXISTS(SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_CEP') " & vbNewLine &
                  " BEGIN " & vbNewLine &
                  " " & vbTab & vbTab & "IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_LOJA' AND " & vbNewLine &
                  " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_CEP')) " & vbNewLine &
                  " " & vbTab & vbTab & "    " & vbNewLine &
                  " " & vbTab & vbTab & "BEGIN " & vbNewLine &
                  " " & vbTab & vbTab & vbTab & vbTab & "ALTER TABLE TB_CEP  " & vbNewLine &
                  " " & vbTab & vbTab & vbTab & vbTab & vbTab & "ADD COD_LOJA VARCHAR(10) " & vbNewLine &
                  " " & vbTab & vbTab & "END " & vbNewLine &
                  " END " & vbNewLine

        ' Adds FLAG_KIT VARCHAR(1) NULL to TB_PRODUTO_ESTOQUE. The outer condition already
        ' requires the table to exist and the column to be missing, and the inner IF tests the
        ' table again, so the ALTER runs only when all three checks hold. On a rerun the column
        ' exists and the whole block is skipped.
        Script &= " IF EXISTS(SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PRODUTO_ESTOQUE') AND " & vbNewLine &
                  "    NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbNewLine &
                  "    " & vbTab & vbTab & "                WHERE OBJECT_ID =   " & vbNewLine &
                  vbTab & vbTab & "                  (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PRODUTO_ESTOQUE') AND " & vbNewLine &
                  vbTab & vbTab & "  NAME = 'FLAG_KIT') " & vbNewLine &
                  " BEGIN   " & vbNewLine &
                  "   IF EXISTS (SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_PRODUTO_ESTOQUE') " & vbNewLine &
                  "   BEGIN " & vbNewLine &
                  "    ALTER TABLE  TB_PRODUTO_ESTOQUE" & vbNewLine &
                  "        ADD  FLAG_KIT VARCHAR(1) NULL " & vbNewLine &
                  "   END " & vbNewLine &
                  " END   " & vbNewLine

        ' The three blocks are independent, so their order only decides which ALTER runs first in
        ' the combined script.
        Return Script
    End Function

#End Region

#Region "tb_inventário"

    ''' <summary>
    ''' Returns the script for TB_INVENTARIO and TB_INVENTARIO_PRODUTO, each built as
    ''' create-or-patch then primary key, with a column resize call placed between the two tables.
    ''' Each key block follows its own table's block, so the key columns exist when ADD CONSTRAINT
    ''' runs. Any exception during building yields String.Empty for the whole method, so neither
    ''' table gets a partial script.
    ''' </summary>
    Private Shared Function Inventario() As String

        ' Holds the script as it grows across all the appended parts. It is returned only if every
        ' part was built.
        Dim Retorno As String
        ' The Try also wraps the call to AlterColumnName.AlterarTamanhoColuna, so an exception
        ' from that call likewise makes the method return String.Empty.
        Try
            ' Creates TB_INVENTARIO with eleven columns when it is missing; otherwise the ELSE
            ' adds each missing column. VLR_ESTOQUE and VLR_INFORMADO are DECIMAL(13,3): up to ten
            ' digits before the point and three after, e.g. 1234567890.123. The ELSE adds
            ' COD_TIPO_DIGITACAO after FLG_FECHAMENTO while the CREATE lists it before, so a
            ' patched table can have a different column order from a fresh one. Read columns by
            ' name, not position.
            Retorno = "IF NOT EXISTS(SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_INVENTARIO')" & vbNewLine &
                      " BEGIN" & vbNewLine &
                      "        CREATE TABLE TB_INVENTARIO(" & vbNewLine &
                      vbTab & vbTab & vbTab & "         NRO_INVENTARIO VARCHAR(10) NOT NULL," & vbNewLine &
                      vbTab & vbTab & vbTab & "         COD_LOJA VARCHAR(10) NOT NULL , " & vbNewLine &
                      vbTab & vbTab & vbTab & "         STATUS_INVENTARIO VARCHAR(1)," & vbNewLine &
                      vbTab & vbTab & vbTab & "         TIP_INVENTARIO VARCHAR(1)," & vbNewLine &
                      vbTab & vbTab & vbTab & "         DTA_MOVIMENTACAO DATETIME," & vbNewLine &
                      vbTab & vbTab & vbTab & "         COD_USUARIO VARCHAR(10)," & vbNewLine &
                      vbTab & vbTab & vbTab & "         VLR_ESTOQUE DECIMAL(13,3)," & vbNewLine &
                      vbTab & vbTab & vbTab & "         VLR_INFORMADO DECIMAL(13,3), " & vbNewLine &
                      vbTab & vbTab & vbTab & "         DTA_ULT_ALTERACAO DATETIME, " & vbNewLine &
                      vbTab & vbTab & vbTab & "         COD_TIPO_DIGITACAO VARCHAR(1)," & vbNewLine &
                      "                 FLG_FECHAMENTO VARCHAR(2))" & vbNewLine &
                      " END" & vbNewLine &
                      " ELSE" & vbNewLine &
                      " BEGIN" & vbNewLine &
                      vbTab & "      IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'NRO_INVENTARIO' AND " & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "  OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_INVENTARIO'))" & vbNewLine &
                      vbTab & "      BEGIN" & vbNewLine &
                      vbTab & "            ALTER TABLE TB_INVENTARIO" & vbNewLine &
                      vbTab & vbTab & "            ADD NRO_INVENTARIO VARCHAR(10) NOT NULL DEFAULT ('')" & vbNewLine &
                      vbTab & "      END" & vbNewLine &
                      vbTab & "      IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'STATUS_INVENTARIO' AND " & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "  OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_INVENTARIO'))" & vbNewLine &
                      vbTab & "      BEGIN" & vbNewLine &
                      vbTab & "            ALTER TABLE TB_INVENTARIO" & vbNewLine &
                      vbTab & vbTab & "               ADD STATUS_INVENTARIO VARCHAR(1)" & vbNewLine &
                      vbTab & "      END" & vbNewLine &
                      vbTab & "      IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'TIP_INVENTARIO' AND " & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "  OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_INVENTARIO'))" & vbNewLine &
                      vbTab & "      BEGIN" & vbNewLine &
                      vbTab & "            ALTER TABLE TB_INVENTARIO" & vbNewLine &
                      vbTab & vbTab & "            ADD TIP_INVENTARIO VARCHAR(1)" & vbNewLine &
                      vbTab & "      END" & vbNewLine &
                      vbTab & "      IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DTA_MOVIMENTACAO' AND " & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "  OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_INVENTARIO'))" & vbNewLine &
                      vbTab & "      BEGIN" & vbNewLine &
                      vbTab & "            ALTER TABLE TB_INVENTARIO" & vbNewLine &
                      vbTab & vbTab & "               ADD DTA_MOVIMENTACAO DATETIME" & vbNewLine &
                      vbTab & "      END" & vbNewLine &
                      vbTab & "      IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_USUARIO' AND " & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "  OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_INVENTARIO'))" & vbNewLine &
                      vbTab & "      BEGIN" & vbNewLine &
                      vbTab & "            ALTER TABLE TB_INVENTARIO" & vbNewLine &
                      vbTab & vbTab & "            ADD COD_USUARIO VARCHAR(10)" & vbNewLine &
                      vbTab & "      END" & vbNewLine &
                      vbTab & "      IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'VLR_ESTOQUE' AND " & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "  OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_INVENTARIO'))" & vbNewLine &
                      vbTab & "      BEGIN" & vbNewLine &
                      vbTab & "            ALTER TABLE TB_INVENTARIO" & vbNewLine &
                      vbTab & vbTab & "               ADD VLR_ESTOQUE DECIMAL(13,3)" & vbNewLine &
                      vbTab & "      END" & vbNewLine &
                      vbTab & "      IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'VLR_INFORMADO' AND " & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "  OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_INVENTARIO'))" & vbNewLine &
                      vbTab & "      BEGIN" & vbNewLine &
                      vbTab & "            ALTER TABLE TB_INVENTARIO" & vbNewLine &
                      vbTab & vbTab & "            ADD VLR_INFORMADO DECIMAL(13,3)" & vbNewLine &
                      vbTab & "      END" & vbNewLine &
                      vbTab & "      IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_LOJA' AND " & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "  OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_INVENTARIO'))" & vbNewLine &
                      vbTab & "      BEGIN" & vbNewLine &
                      vbTab & "            ALTER TABLE TB_INVENTARIO" & vbNewLine &
                      vbTab & vbTab & "            ADD COD_LOJA VARCHAR(10) NOT NULL " & vbNewLine &
                      vbTab & "      END" & vbNewLine &
                      vbTab & "      IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DTA_ULT_ALTERACAO' AND " & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "  OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_INVENTARIO'))" & vbNewLine &
                      vbTab & "      BEGIN" & vbNewLine &
                      vbTab & "            ALTER TABLE TB_INVENTARIO" & vbNewLine &
                      vbTab & vbTab & "            ADD DTA_ULT_ALTERACAO DATETIME" & vbNewLine &
                      vbTab & "      END" & vbNewLine &
                      vbTab & "      IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'FLG_FECHAMENTO' AND " & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "  OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_INVENTARIO'))" & vbNewLine &
                      vbTab & "      BEGIN" & vbNewLine &
                      vbTab & "            ALTER TABLE TB_INVENTARIO" & vbNewLine &
                      vbTab & vbTab & "            ADD FLG_FECHAMENTO VARCHAR(2)" & vbNewLine &
                      vbTab & "      END" & vbNewLine &
                      vbTab & "      IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_TIPO_DIGITACAO' AND " & vbNewLine &
                      vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "  OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_INVENTARIO'))" & vbNewLine &
                      vbTab & "      BEGIN" & vbNewLine &
                      vbTab & "            ALTER TABLE TB_INVENTARIO" & vbNewLine &
                      vbTab & vbTab & "            ADD COD_TIPO_DIGITACAO VARCHAR(1)" & vbNewLine &
                      vbTab & "      END" & vbNewLine &
                      "END" & vbNewLine
            ' Primary key on (NRO_INVENTARIO, COD_LOJA). The same NRO_INVENTARIO may repeat under
            ' different COD_LOJA values but not under the same one: ('0001','A') and ('0001','B')
            ' are both accepted, while a second ('0001','A') is rejected. It follows the
            ' TB_INVENTARIO block so both NOT NULL key columns exist. After it,
            ' AlterColumnName.AlterarTamanhoColuna receives the table name and a one-item list for
            ' cod_usuario with type varchar(10), and the text it returns is appended unchanged.
            Retorno &= " IF NOT EXISTS( SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_INVENTARIO_PK')" & vbNewLine &
                       " BEGIN" & vbNewLine &
                       vbTab & "      ALTER TABLE TB_INVENTARIO" & vbNewLine &
                       vbTab & vbTab & "      ADD CONSTRAINT TB_INVENTARIO_PK PRIMARY KEY (NRO_INVENTARIO, COD_LOJA)" & vbNewLine &
                       " END" & vbNewLine
            ' 078's monthly snapshot records its header as user "VALNEVIK".
            Retorno &= AlterColumnName.AlterarTamanhoColuna("TB_INVENTARIO", New List(Of AlterColumnName) From {New AlterColumnName("cod_usuario", "varchar(10)", "", "", 5, 0)})
            ' Creates TB_INVENTARIO_PRODUTO with thirteen columns, or patches it column by column.
            ' QTD_ESTOQUE and QTD_INFORMADO are DECIMAL(14,4), e.g. 1234567890.1234. NRO_SEQ is
            ' DECIMAL(11,0), which holds whole numbers of up to eleven digits. Its COD_USUARIO is
            ' VARCHAR(5), narrower than the VARCHAR(10) in TB_INVENTARIO, so values longer than
            ' five characters cannot be stored here.
            Retorno &= " IF NOT EXISTS(SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_INVENTARIO_PRODUTO')" & vbNewLine &
                       " BEGIN" & vbNewLine &
                       "         CREATE TABLE TB_INVENTARIO_PRODUTO(" & vbNewLine &
                       vbTab & vbTab & vbTab & "            NRO_INVENTARIO VARCHAR(10) NOT NULL ," & vbNewLine &
                       vbTab & vbTab & vbTab & "            COD_LOJA VARCHAR(10) NOT NULL," & vbNewLine &
                       vbTab & vbTab & vbTab & "            COD_PRODUTO VARCHAR(14) NOT NULL," & vbNewLine &
                       vbTab & vbTab & vbTab & "            DSC_PRODUTO VARCHAR(50)," & vbNewLine &
                       vbTab & vbTab & vbTab & "            QTD_ESTOQUE DECIMAL(14,4)," & vbNewLine &
                       vbTab & vbTab & vbTab & "            QTD_INFORMADO DECIMAL (14,4)," & vbNewLine &
                       vbTab & vbTab & vbTab & "            NRO_SEQ DECIMAL(11,0)," & vbNewLine &
                       vbTab & vbTab & vbTab & "            STATUS_INVENTARIO_PRODUTO VARCHAR(1)," & vbNewLine &
                       vbTab & vbTab & vbTab & "            QTA_ESTOQUE_MINIMO DECIMAL(13,3), " & vbNewLine &
                       "                     NRO_PAGINA INT, " & vbNewLine &
                       "                     COD_USUARIO VARCHAR(5), " & vbNewLine &
                       vbTab & vbTab & vbTab & "            DTA_ULT_ALTERACAO DATETIME, " & vbNewLine &
                       "                     FLG_FECHAMENTO VARCHAR(2))" & vbNewLine &
                       " END" & vbNewLine &
                       " ELSE" & vbNewLine &
                       " BEGIN" & vbNewLine & vbNewLine &
                       vbTab & "      IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'NRO_INVENTARIO' AND " & vbNewLine &
                       vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "  OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_INVENTARIO_PRODUTO'))" & vbNewLine &
                       vbTab & "      BEGIN" & vbNewLine &
                       vbTab & "            ALTER TABLE TB_INVENTARIO_PRODUTO" & vbNewLine &
                       vbTab & vbTab & "            ADD NRO_INVENTARIO VARCHAR(10) NOT NULL DEFAULT ('')" & vbNewLine &
                       vbTab & "      END" & vbNewLine &
                       vbTab & "      IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_LOJA' AND " & vbNewLine &
                       vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "  OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_INVENTARIO_PRODUTO'))" & vbNewLine &
                       vbTab & "      BEGIN" & vbNewLine &
                       vbTab & "            ALTER TABLE TB_INVENTARIO_PRODUTO" & vbNewLine &
                       vbTab & vbTab & "            ADD COD_LOJA VARCHAR(10) NOT NULL " & vbNewLine &
                       vbTab & "      END" & vbNewLine &
                       vbTab & "      IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_PRODUTO' AND " & vbNewLine &
                       vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "  OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_INVENTARIO_PRODUTO'))" & vbNewLine &
                       vbTab & "      BEGIN" & vbNewLine &
                       vbTab & "            ALTER TABLE TB_INVENTARIO_PRODUTO" & vbNewLine &
                       vbTab & vbTab & "            ADD COD_PRODUTO VARCHAR(14) NOT NULL" & vbNewLine &
                       vbTab & "      END" & vbNewLine &
                       vbTab & "      IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DSC_PRODUTO' AND " & vbNewLine &
                       vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "  OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_INVENTARIO_PRODUTO'))" & vbNewLine &
                       vbTab & "      BEGIN" & vbNewLine &
                       vbTab & "         ALTER TABLE TB_INVENTARIO_PRODUTO" & vbNewLine &
                       vbTab & vbTab & "         ADD DSC_PRODUTO VARCHAR(50)" & vbNewLine &
                       vbTab & "      END" & vbNewLine &
                       vbTab & "      IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'QTD_ESTOQUE' AND " & vbNewLine &
                       vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "  OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_INVENTARIO_PRODUTO'))" & vbNewLine &
                       vbTab & "      BEGIN" & vbNewLine &
                       vbTab & "            ALTER TABLE TB_INVENTARIO_PRODUTO" & vbNewLine &
                       vbTab & vbTab & "            ADD QTD_ESTOQUE DECIMAL(14,4)" & vbNewLine &
                       vbTab & "      END" & vbNewLine &
                       vbTab & "      IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'QTD_INFORMADO' AND " & vbNewLine &
                       vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "  OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_INVENTARIO_PRODUTO'))" & vbNewLine &
                       vbTab & "      BEGIN" & vbNewLine &
                       vbTab & "            ALTER TABLE TB_INVENTARIO_PRODUTO" & vbNewLine &
                       vbTab & vbTab & "            ADD QTD_INFORMADO DECIMAL (14,4)" & vbNewLine &
                       vbTab & "      END" & vbNewLine &
                       vbTab & "      IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'NRO_SEQ' AND " & vbNewLine &
                       vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "  OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_INVENTARIO_PRODUTO'))" & vbNewLine &
                       vbTab & "      BEGIN" & vbNewLine &
                       vbTab & "            ALTER TABLE TB_INVENTARIO_PRODUTO" & vbNewLine &
                       vbTab & vbTab & "            ADD NRO_SEQ DECIMAL(11,0)" & vbNewLine &
                       vbTab & "      END" & vbNewLine &
                       vbTab & "      IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'STATUS_INVENTARIO_PRODUTO' AND " & vbNewLine &
                       vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "  OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_INVENTARIO_PRODUTO'))" & vbNewLine &
                       vbTab & "      BEGIN" & vbNewLine &
                       vbTab & "            ALTER TABLE TB_INVENTARIO_PRODUTO" & vbNewLine &
                       vbTab & vbTab & "            ADD STATUS_INVENTARIO_PRODUTO VARCHAR(1)" & vbNewLine &
                       vbTab & "      END" & vbNewLine &
                       vbTab & "      IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'QTA_ESTOQUE_MINIMO' AND " & vbNewLine &
                       vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "  OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_INVENTARIO_PRODUTO'))" & vbNewLine &
                       vbTab & "      BEGIN" & vbNewLine &
                       vbTab & "            ALTER TABLE TB_INVENTARIO_PRODUTO" & vbNewLine &
                       vbTab & vbTab & "            ADD QTA_ESTOQUE_MINIMO DECIMAL(13,3)" & vbNewLine &
                       vbTab & "      END" & vbNewLine &
                       vbTab & "      IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'NRO_PAGINA' AND " & vbNewLine &
                       vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "  OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_INVENTARIO_PRODUTO'))" & vbNewLine &
                       vbTab & "      BEGIN" & vbNewLine &
                       vbTab & "            ALTER TABLE TB_INVENTARIO_PRODUTO" & vbNewLine &
                       vbTab & vbTab & "            ADD NRO_PAGINA INT" & vbNewLine &
                       vbTab & "      END" & vbNewLine &
                       vbTab & "      IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_USUARIO' AND " & vbNewLine &
                       vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "  OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_INVENTARIO_PRODUTO'))" & vbNewLine &
                       vbTab & "      BEGIN" & vbNewLine &
                       vbTab & "            ALTER TABLE TB_INVENTARIO_PRODUTO" & vbNewLine &
                       vbTab & vbTab & "            ADD COD_USUARIO VARCHAR(5)" & vbNewLine &
                       vbTab & "      END" & vbNewLine &
                       vbTab & "      IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DTA_ULT_ALTERACAO' AND " & vbNewLine &
                       vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "  OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_INVENTARIO_PRODUTO'))" & vbNewLine &
                       vbTab & "      BEGIN" & vbNewLine &
                       vbTab & "            ALTER TABLE TB_INVENTARIO_PRODUTO" & vbNewLine &
                       vbTab & vbTab & "            ADD DTA_ULT_ALTERACAO DATETIME" & vbNewLine &
                       vbTab & "      END" & vbNewLine &
                       vbTab & "      IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'FLG_FECHAMENTO' AND " & vbNewLine &
                       vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "  OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_INVENTARIO_PRODUTO'))" & vbNewLine &
                       vbTab & "      BEGIN" & vbNewLine &
                       vbTab & "            ALTER TABLE TB_INVENTARIO_PRODUTO" & vbNewLine &
                       vbTab & vbTab & "            ADD FLG_FECHAMENTO VARCHAR(2)" & vbNewLine &
                       vbTab & "      END" & vbNewLine &
                       " END" & vbNewLine

            ' The key (NRO_INVENTARIO, COD_LOJA, COD_PRODUTO) extends the TB_INVENTARIO key with
            ' COD_PRODUTO, allowing one row per product within each inventory of each COD_LOJA.
            ' All three columns are NOT NULL in both branches above, as a primary key requires. As
            ' with the other key blocks, the guard matches only the constraint name.
            Retorno &= "IF NOT EXISTS( SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_INVENTARIO_PRODUTO_PK')" & vbNewLine &
                       "BEGIN" & vbNewLine &
                       vbTab & "ALTER TABLE TB_INVENTARIO_PRODUTO" & vbNewLine &
                       vbTab & vbTab & "ADD CONSTRAINT TB_INVENTARIO_PRODUTO_PK PRIMARY KEY (NRO_INVENTARIO, COD_LOJA, COD_PRODUTO)" & vbNewLine &
                       "END" & vbNewLine

        Catch ex As Exception
            ' Any failure while building, including inside AlterColumnName.AlterarTamanhoColuna,
            ' discards the scripts for both tables, so the caller gets no text for either.
            Return String.Empty
        End Try

        ' The returned text runs in this order: the TB_INVENTARIO block, its key, the resize text,
        ' the TB_INVENTARIO_PRODUTO block and its key.
        Return Retorno
    End Function

#End Region

#Region " Itens_Auxiliar "

    ''' <summary>
    ''' Returns the script for TB_ITENS_AUXILIAR: create the table with eight columns or add
    ''' whichever are missing, then a five-column primary key. There is no Try/Catch, so an
    ''' exception propagates instead of being turned into String.Empty as in Impressora_Fiscal and
    ''' Inventario.
    ''' </summary>
    Private Shared Function Itens_Auxiliar() As String

        ' Declared without a value, so it starts as Nothing. The first &= still yields just the
        ' appended text, because the Visual Basic & operator treats Nothing as an empty string.
        Dim Retorno As String
        ' Every key column is NOT NULL in both branches, as the primary key below requires. The
        ' two TEXT columns, DSC_OBSERVACAO and DSC_NFE_MENSAGEM, stay out of the key because SQL
        ' Server cannot use TEXT columns in an index.
        Retorno &= " IF NOT EXISTS (SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_ITENS_AUXILIAR')" & vbNewLine &
                   " BEGIN" & vbNewLine &
                   vbTab & " CREATE TABLE TB_ITENS_AUXILIAR(" & vbNewLine &
                   vbTab & vbTab & vbTab & vbTab & "  NRO_ORCAMENTO VARCHAR(15) NOT NULL," & vbNewLine &
                   vbTab & vbTab & vbTab & vbTab & "  DTA_ORCAMENTO DATETIME NOT NULL," & vbNewLine &
                   vbTab & vbTab & vbTab & vbTab & "  COD_LOJA VARCHAR(10) NOT NULL," & vbNewLine &
                   vbTab & vbTab & vbTab & vbTab & "  COD_PRODUTO varchar(14) NOT NULL," & vbNewLine &
                   vbTab & vbTab & vbTab & vbTab & "  IDE_SEQFIS INT NOT NULL," & vbNewLine &
                   vbTab & vbTab & vbTab & vbTab & "  DSC_OBSERVACAO TEXT," & vbNewLine &
                   vbTab & vbTab & vbTab & "     DSC_NFE_MENSAGEM TEXT," & vbNewLine &
                   vbTab & vbTab & vbTab & vbTab & "  NRO_CFOP VARCHAR(4))" & vbNewLine &
                   " END" & vbNewLine &
                   " ELSE" & vbNewLine &
                   " BEGIN" & vbNewLine &
                   vbTab & "IF NOT EXISTS (SELECT NAME FROM SYS.COLUMNS WHERE name = 'NRO_ORCAMENTO' AND " & vbNewLine &
                   vbTab & "                      OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ITENS_AUXILIAR'))" & vbNewLine &
                   vbTab & "BEGIN" & vbNewLine &
                   vbTab & vbTab & "ALTER TABLE TB_ITENS_AUXILIAR" & vbNewLine &
                   vbTab & vbTab & vbTab & "ADD NRO_ORCAMENTO VARCHAR(15) NOT NULL" & vbNewLine &
                   vbTab & "END" & vbNewLine &
                   vbTab & "IF NOT EXISTS (SELECT NAME FROM SYS.COLUMNS WHERE name = 'DTA_ORCAMENTO' AND " & vbNewLine &
                   vbTab & "                      OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ITENS_AUXILIAR'))" & vbNewLine &
                   vbTab & "BEGIN" & vbNewLine &
                   vbTab & vbTab & "ALTER TABLE TB_ITENS_AUXILIAR" & vbNewLine &
                   vbTab & vbTab & vbTab & "ADD DTA_ORCAMENTO DATETIME NOT NULL" & vbNewLine &
                   vbTab & "END" & vbNewLine &
                   vbTab & "IF NOT EXISTS (SELECT NAME FROM SYS.COLUMNS WHERE name = 'COD_LOJA' AND " & vbNewLine &
                   vbTab & "                      OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ITENS_AUXILIAR'))" & vbNewLine &
                   vbTab & "BEGIN" & vbNewLine &
                   vbTab & vbTab & "ALTER TABLE TB_ITENS_AUXILIAR" & vbNewLine &
                   vbTab & vbTab & vbTab & "ADD COD_LOJA VARCHAR(10) NOT NULL" & vbNewLine &
                   vbTab & "END" & vbNewLine &
                   vbTab & "IF NOT EXISTS (SELECT NAME FROM SYS.COLUMNS WHERE name = 'COD_PRODUTO' AND " & vbNewLine &
                   vbTab & "                      OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ITENS_AUXILIAR'))" & vbNewLine &
                   vbTab & "BEGIN" & vbNewLine &
                   vbTab & vbTab & "ALTER TABLE TB_ITENS_AUXILIAR" & vbNewLine &
                   vbTab & vbTab & vbTab & "ADD COD_PRODUTO varchar(14) NOT NULL" & vbNewLine &
                   vbTab & "END" & vbNewLine &
                   vbTab & "IF NOT EXISTS (SELECT NAME FROM SYS.COLUMNS WHERE name = 'IDE_SEQFIS' AND " & vbNewLine &
                   vbTab & "                      OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ITENS_AUXILIAR'))" & vbNewLine &
                   vbTab & "BEGIN" & vbNewLine &
                   vbTab & vbTab & "ALTER TABLE TB_ITENS_AUXILIAR" & vbNewLine &
                   vbTab & vbTab & vbTab & "ADD IDE_SEQFIS INT NOT NULL" & vbNewLine &
                   vbTab & "END" & vbNewLine &
                   vbTab & "IF NOT EXISTS (SELECT NAME FROM SYS.COLUMNS WHERE name = 'DSC_OBSERVACAO' AND " & vbNewLine &
                   vbTab & "                      OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ITENS_AUXILIAR'))" & vbNewLine &
                   vbTab & "BEGIN" & vbNewLine &
                   vbTab & vbTab & "ALTER TABLE TB_ITENS_AUXILIAR" & vbNewLine &
                   vbTab & vbTab & vbTab & "ADD DSC_OBSERVACAO TEXT" & vbNewLine &
                   vbTab & "END" & vbNewLine &
                   vbTab & "IF NOT EXISTS (SELECT NAME FROM SYS.COLUMNS WHERE name = 'DSC_NFE_MENSAGEM' AND " & vbNewLine &
                   vbTab & "                      OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ITENS_AUXILIAR'))" & vbNewLine &
                   vbTab & "BEGIN" & vbNewLine &
                   vbTab & vbTab & "ALTER TABLE TB_ITENS_AUXILIAR" & vbNewLine &
                   vbTab & vbTab & vbTab & "ADD DSC_NFE_MENSAGEM TEXT" & vbNewLine &
                   vbTab & "END" & vbNewLine &
                   vbTab & "IF NOT EXISTS (SELECT NAME FROM SYS.COLUMNS WHERE name = 'NRO_CFOP' AND " & vbNewLine &
                   vbTab & "                      OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ITENS_AUXILIAR'))" & vbNewLine &
                   vbTab & "BEGIN" & vbNewLine &
                   vbTab & vbTab & "ALTER TABLE TB_ITENS_AUXILIAR" & vbNewLine &
                   vbTab & vbTab & vbTab & "ADD NRO_CFOP VARCHAR(4)" & vbNewLine &
                   vbTab & "END" & vbNewLine &
                   " END" & vbNewLine

        ' Key on (NRO_ORCAMENTO, DTA_ORCAMENTO, COD_LOJA, COD_PRODUTO, IDE_SEQFIS). The same
        ' COD_PRODUTO can appear more than once in one NRO_ORCAMENTO if IDE_SEQFIS differs, e.g.
        ' rows with IDE_SEQFIS 1 and 2. It is appended after the create/alter block, so all five
        ' columns exist when the constraint is added.
        Retorno &= " IF NOT EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_ITENS_AUXILIAR_PK')" & vbNewLine &
                   " BEGIN" & vbNewLine &
                   vbTab & " ALTER TABLE TB_ITENS_AUXILIAR" & vbNewLine &
                   vbTab & vbTab & "ADD CONSTRAINT TB_ITENS_AUXILIAR_PK PRIMARY KEY (NRO_ORCAMENTO,DTA_ORCAMENTO,COD_LOJA, COD_PRODUTO, IDE_SEQFIS)" & vbNewLine &
                   " END" & vbNewLine

        ' Returns the full text in every case that reaches this line; there is no empty-string
        ' fallback in this function.
        Return Retorno

    End Function

#End Region

End Class
