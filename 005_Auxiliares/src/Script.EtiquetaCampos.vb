' Builds, without running it, a T-SQL script that creates TB_ETIQUETA_CAMPOS when no such table
' exists and otherwise adds whichever of its four columns are missing. The script then adds the
' composite primary key if no object named TB_ETIQUETA_CAMPOS_PK is found. Because every step is
' guarded by an existence check, the script can be run again against the same database.
Partial Public Class Script
    ''' <summary>
    ''' The function name serves as the accumulator, and each block below is appended to it in
    ''' order, so the order of the blocks is the order of the SQL.
    ''' </summary>
    Private Shared Function Etiqueta_Campos() As String
        Try
            ' This CREATE declares both key columns NOT NULL, which the later PRIMARY KEY
            ' requires.
            Etiqueta_Campos = " IF NOT EXISTS(SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_ETIQUETA_CAMPOS') " & vbCrLf &
                              " BEGIN " & vbCrLf &
                              " 			CREATE TABLE TB_ETIQUETA_CAMPOS( " & vbCrLf &
                              " 					NRO_ETIQUETA VARCHAR(10) NOT NULL, " & vbCrLf &
                              " 					IDE_SEQFIS INT NOT NULL, " & vbCrLf &
                              " 					DSC_LINHA VARCHAR(50), " & vbCrLf &
                              " 					DTA_ULT_ALTERACAO DATETIME) " & vbCrLf &
                              " END " & vbCrLf
            ' This ELSE belongs to the table check above, so the column checks run only when the
            ' table already existed.
            Etiqueta_Campos += " ELSE " & vbCrLf &
                               " BEGIN " & vbCrLf
            ' Each column check finds the table's OBJECT_ID by name, so it matches the column only
            ' on this table and not on another table with a column of the same name.
            Etiqueta_Campos += " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'NRO_ETIQUETA' AND  " & vbCrLf &
                               " 								OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ETIQUETA_CAMPOS')) " & vbCrLf &
                               " 		BEGIN " & vbCrLf &
                               " 				ALTER TABLE TB_ETIQUETA_CAMPOS " & vbCrLf &
                               " 					ADD NRO_ETIQUETA VARCHAR(10) NOT NULL " & vbCrLf &
                               " 		END " & vbCrLf
            Etiqueta_Campos += " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'IDE_SEQFIS' AND  " & vbCrLf &
                               " 								OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ETIQUETA_CAMPOS')) " & vbCrLf &
                               " 		BEGIN " & vbCrLf &
                               " 				ALTER TABLE TB_ETIQUETA_CAMPOS " & vbCrLf &
                               " 					ADD IDE_SEQFIS INT NOT NULL " & vbCrLf &
                               " 		END " & vbCrLf
            Etiqueta_Campos += " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DSC_LINHA' AND  " & vbCrLf &
                               " 								OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ETIQUETA_CAMPOS')) " & vbCrLf &
                               " 		BEGIN " & vbCrLf &
                               " 				ALTER TABLE TB_ETIQUETA_CAMPOS " & vbCrLf &
                               " 					ADD DSC_LINHA VARCHAR(50) " & vbCrLf &
                               " 		END " & vbCrLf
            ' The trailing END closes the BEGIN opened after ELSE.
            Etiqueta_Campos += " 		IF NOT EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'DTA_ULT_ALTERACAO' AND  " & vbCrLf &
                               " 								OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_ETIQUETA_CAMPOS')) " & vbCrLf &
                               " 		BEGIN " & vbCrLf &
                               " 				ALTER TABLE TB_ETIQUETA_CAMPOS " & vbCrLf &
                               " 					ADD DTA_ULT_ALTERACAO DATETIME " & vbCrLf &
                               " 		END " & vbCrLf &
                               " END " & vbCrLf & "  " & vbCrLf
            ' This block sits outside the IF/ELSE, so the key is checked after either branch. The
            ' check matches any object with this name, not only a key on this table.
            Etiqueta_Campos += " IF NOT EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_ETIQUETA_CAMPOS_PK') " & vbCrLf &
                               " BEGIN " & vbCrLf &
                               " 		ALTER TABLE TB_ETIQUETA_CAMPOS " & vbCrLf &
                               " 			ADD CONSTRAINT TB_ETIQUETA_CAMPOS_PK PRIMARY KEY(NRO_ETIQUETA, IDE_SEQFIS) " & vbCrLf &
                               " END " & vbCrLf & "  " & vbCrLf
        Catch ex As Exception
            ' On any exception the caller receives an empty script rather than a partial one.
            Etiqueta_Campos = String.Empty
        End Try
    End Function

End Class
