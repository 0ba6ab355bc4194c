' Builds, without running it, a T-SQL script for the table TB_PRODUTO_DETALHE and returns it as
' text. The script creates the table with all five columns if it is absent; otherwise it adds each
' column that is missing. It then adds the primary key on COD_DETALHE if no object with that
' constraint name exists yet. Every step is guarded by an existence check, so running the script
' again changes nothing.
Imports System.Data.SqlClient
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Bson
Imports System.ServiceProcess
Imports System.Web.Script.Serialization

Partial Public Class Script

    ''' <summary>
    ''' The function name serves as the result variable. The first statement assigns the table
    ''' block, and the later `+=` appends the key block after it.
    ''' </summary>
    Private Shared Function Produto_Detalhe() As String
        ' Any exception while building the string yields "" instead of propagating, so a caller
        ' must treat an empty result as a failure.
        Try
            ' The CREATE branch and the ALTER branch declare the same types and nullability for
            ' each column, so a column change must be made in both places. Each ALTER branch looks
            ' up the table's OBJECT_ID in SYS.TABLES and checks SYS.COLUMNS for that column name.
            ' For example, if the table exists with only COD_DETALHE and DSC_DETALHE, the ELSE
            ' part adds STATUS_DETALHE, DSC_OBS1 and DTA_ULT_ALTERACAO.
            Produto_Detalhe = "IF NOT EXISTS (SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_PRODUTO_DETALHE')  " & vbNewLine &
                     "BEGIN " & vbNewLine &
                     "CREATE TABLE TB_PRODUTO_DETALHE( " & vbNewLine &
                     "			 COD_DETALHE VARCHAR(14) NOT NULL," & vbNewLine &
                     "			 DSC_DETALHE VARCHAR(100) NOT NULL," & vbNewLine &
                     "			 STATUS_DETALHE CHAR(1) NULL," & vbNewLine &
                     "			 DSC_OBS1 TEXT NULL," & vbNewLine &
                     "			 DTA_ULT_ALTERACAO DATETIME NULL) " & vbNewLine &
                     " " & vbNewLine &
                     "END " & vbNewLine &
                     "ELSE " & vbNewLine &
                     "BEGIN " & vbNewLine &
                     " " & vbNewLine &
                     "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbNewLine &
                     "					WHERE OBJECT_ID =   " & vbNewLine &
                     "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PRODUTO_DETALHE') AND " & vbNewLine &
                     "						  NAME = 'COD_DETALHE') " & vbNewLine &
                     "		BEGIN   " & vbNewLine &
                     "			ALTER TABLE  TB_PRODUTO_DETALHE " & vbNewLine &
                     "				ADD  COD_DETALHE VARCHAR(14) NOT NULL " & vbNewLine &
                     " " & vbNewLine &
                     "		END   " & vbNewLine &
                     "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbNewLine &
                     "					WHERE OBJECT_ID =   " & vbNewLine &
                     "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PRODUTO_DETALHE') AND " & vbNewLine &
                     "						  NAME = 'DSC_DETALHE') " & vbNewLine &
                     "		BEGIN   " & vbNewLine &
                     "			ALTER TABLE  TB_PRODUTO_DETALHE " & vbNewLine &
                     "				ADD  DSC_DETALHE VARCHAR(100) NOT NULL " & vbNewLine &
                     " " & vbNewLine &
                     "		END   " & vbNewLine &
                     "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbNewLine &
                     "					WHERE OBJECT_ID =   " & vbNewLine &
                     "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PRODUTO_DETALHE') AND " & vbNewLine &
                     "						  NAME = 'STATUS_DETALHE') " & vbNewLine &
                     "		BEGIN   " & vbNewLine &
                     "			ALTER TABLE  TB_PRODUTO_DETALHE " & vbNewLine &
                     "				ADD  STATUS_DETALHE CHAR(1) NULL " & vbNewLine &
                     " " & vbNewLine &
                     "		END   " & vbNewLine &
                     "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbNewLine &
                     "					WHERE OBJECT_ID =   " & vbNewLine &
                     "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PRODUTO_DETALHE') AND " & vbNewLine &
                     "						  NAME = 'DSC_OBS1') " & vbNewLine &
                     "		BEGIN   " & vbNewLine &
                     "			ALTER TABLE  TB_PRODUTO_DETALHE " & vbNewLine &
                     "				ADD  DSC_OBS1 TEXT NULL " & vbNewLine &
                     " " & vbNewLine &
                     "		END   " & vbNewLine &
                     "	IF NOT EXISTS (SELECT * FROM SYS.COLUMNS  " & vbNewLine &
                     "					WHERE OBJECT_ID =   " & vbNewLine &
                     "						 (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_PRODUTO_DETALHE') AND " & vbNewLine &
                     "						  NAME = 'DTA_ULT_ALTERACAO') " & vbNewLine &
                     "		BEGIN   " & vbNewLine &
                     "			ALTER TABLE  TB_PRODUTO_DETALHE " & vbNewLine &
                     "				ADD  DTA_ULT_ALTERACAO DATETIME NULL " & vbNewLine &
                     " " & vbNewLine &
                     "		END   " & vbNewLine &
                     " " & vbNewLine &
                     "END " & vbNewLine

            ' Appended after the table block, so by this point the table and COD_DETALHE already
            ' exist. COD_DETALHE is NOT NULL in both branches, as a primary key requires. The
            ' check looks the constraint up by name in SYS.OBJECTS, so a rerun skips it.
            Produto_Detalhe += " IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_PRODUTO_DETALHE_PK') " & vbNewLine &
                      " BEGIN " & vbNewLine &
                      "     ALTER TABLE TB_PRODUTO_DETALHE  " & vbNewLine &
                      "	      ADD CONSTRAINT TB_PRODUTO_DETALHE_PK PRIMARY KEY (COD_DETALHE) " & vbNewLine &
                      " END " & vbNewLine

        Catch ex As Exception
            ' An empty string is the only failure signal this function gives.
            Produto_Detalhe = ""
        End Try
    End Function

End Class
