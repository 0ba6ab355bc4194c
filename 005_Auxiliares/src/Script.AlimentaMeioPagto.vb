' Builds T-SQL scripts as strings that seed two lookup tables, TB_MEIOS_PAGTO with twelve
' payment-mean rows and TB_MODULOS with eleven module rows; nothing here opens a connection or
' runs SQL. The caller must run each returned string as one batch against a database where both
' tables and their columns already exist. The payment-mean script handles three states of its
' table: empty, partly filled, and filled, and is written so it can be run again without
' duplicating rows. The module script only fills an empty table. Both methods return String.Empty
' if building the text throws, so an empty result means there is nothing to run.
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Converters

Partial Public Class Script

    ''' <summary>
    ''' Returns the seeding script for TB_MEIOS_PAGTO by assigning the text to the function name, so
    ''' the value returned is whatever the Try block built. Codes are inserted as quoted strings
    ''' ('1' through '12'), so comparisons in the script are text comparisons, and any caller that
    ''' looks rows up by code must use the same text form.
    ''' </summary>
    Public Shared Function Alimenta_MeioPagto() As String
        ' Only the string concatenation sits inside the Try. If it throws, control goes to the
        ' Catch, which replaces the result with String.Empty, so no partial script is ever
        ' returned.
        Try

            Alimenta_MeioPagto = "IF (SELECT COUNT(*) FROM TB_MEIOS_PAGTO) = 0  " & vbCrLf &
                                "BEGIN " & vbCrLf & _
                                "	  INSERT INTO TB_MEIOS_PAGTO( " & vbCrLf & _
                                "				  COD_MEIO_PAGTO,  " & vbCrLf & _
                                "				  DSC_MEIO_PAGTO, " & vbCrLf & _
                                "				  FLAG_FATURAVEL, " & vbCrLf & _
                                "				  COD_WEB) " & vbCrLf & _
                                "				  (SELECT  " & vbCrLf & _
                                "				  '1','Dinheiro','N','DN' UNION ALL SELECT " & vbCrLf & _
                                "				  '2','Cheque','N','CH' UNION ALL SELECT " & vbCrLf & _
                                "				  '3','Cartão','N','CA' UNION ALL SELECT " & vbCrLf & _
                                "				  '4','Prazo','S',NULL UNION ALL SELECT " & vbCrLf & _
                                "				  '5','Outros','N','TK' UNION ALL SELECT " & vbCrLf & _
                                "				  '6','TEF','N','CR' UNION ALL SELECT " & vbCrLf & _
                                "				  '7','Cheque Consulta','N','CT' UNION ALL SELECT " & vbCrLf & _
                                "				  '8','Normal','N','NO' UNION ALL SELECT " & vbCrLf & _
                                "             '9','Conta Corrente','S','CC' UNION ALL SELECT " & vbCrLf & _
                                "             '10','Convênio','S','CN' UNION ALL SELECT " & _
                                "             '11','Crediário','S','RE' UNION ALL SELECT " & _
                                "             '12','PIX','N','PX') " & vbCrLf & _
                                "END " & vbCrLf & _
                                "ELSE " & vbCrLf & _
                                "BEGIN " & vbCrLf & _
                                "	 IF Not EXISTS ( SELECT COD_MEIO_PAGTO FROM TB_MEIOS_PAGTO WHERE COD_MEIO_PAGTO = '1') " & vbCrLf & _
                                "	 BEGIN " & vbCrLf & _
                                "		   INSERT INTO TB_MEIOS_PAGTO( " & vbCrLf & _
                                "				  COD_MEIO_PAGTO,  " & vbCrLf & _
                                "				  DSC_MEIO_PAGTO, " & vbCrLf & _
                                "				  FLAG_FATURAVEL, " & vbCrLf & _
                                "				  COD_WEB) " & vbCrLf & _
                                "					VALUES( " & vbCrLf & _
                                "				  '1','Dinheiro','N','DN') " & vbCrLf & _
                                "	 END " & vbCrLf & _
                                "	 IF NOT EXISTS ( SELECT COD_MEIO_PAGTO FROM TB_MEIOS_PAGTO WHERE COD_MEIO_PAGTO = '2') " & vbCrLf & _
                                "	 BEGIN " & vbCrLf & _
                                "		   INSERT INTO TB_MEIOS_PAGTO( " & vbCrLf & _
                                "				  COD_MEIO_PAGTO,  " & vbCrLf & _
                                "				  DSC_MEIO_PAGTO, " & vbCrLf & _
                                "				  FLAG_FATURAVEL, " & vbCrLf & _
                                "				  COD_WEB) " & vbCrLf & _
                                "					VALUES( " & vbCrLf & _
                                "				  '2','Cheque','N','CH') " & vbCrLf & _
                                "	 END " & vbCrLf & _
                                "	 IF NOT EXISTS ( SELECT COD_MEIO_PAGTO FROM TB_MEIOS_PAGTO WHERE COD_MEIO_PAGTO = '3') " & vbCrLf & _
                                "	 BEGIN " & vbCrLf & _
                                "		   INSERT INTO TB_MEIOS_PAGTO( " & vbCrLf & _
                                "				  COD_MEIO_PAGTO,  " & vbCrLf & _
                                "				  DSC_MEIO_PAGTO, " & vbCrLf & _
                                "				  FLAG_FATURAVEL, " & vbCrLf & _
                                "				  COD_WEB) " & vbCrLf & _
                                "					VALUES( " & vbCrLf & _
                                "				  '3','Cartão','N','CA') " & vbCrLf & _
                                "	 END " & vbCrLf & _
                                "	 IF NOT EXISTS ( SELECT COD_MEIO_PAGTO FROM TB_MEIOS_PAGTO WHERE COD_MEIO_PAGTO = '4') " & vbCrLf & _
                                "	 BEGIN " & vbCrLf & _
                                "		   INSERT INTO TB_MEIOS_PAGTO( " & vbCrLf & _
                                "				  COD_MEIO_PAGTO,  " & vbCrLf & _
                                "				  DSC_MEIO_PAGTO, " & vbCrLf & _
                                "				  FLAG_FATURAVEL, " & vbCrLf & _
                                "				  COD_WEB) " & vbCrLf & _
                                "					VALUES( " & vbCrLf & _
                                "				  '4','Prazo','S',NULL) " & vbCrLf & _
                                "	 END " & vbCrLf & _
                                "	 IF NOT EXISTS ( SELECT COD_MEIO_PAGTO FROM TB_MEIOS_PAGTO WHERE COD_MEIO_PAGTO = '5') " & vbCrLf & _
                                "	 BEGIN " & vbCrLf & _
                                "		   INSERT INTO TB_MEIOS_PAGTO( " & vbCrLf & _
                                "				  COD_MEIO_PAGTO,  " & vbCrLf & _
                                "				  DSC_MEIO_PAGTO, " & vbCrLf & _
                                "				  FLAG_FATURAVEL, " & vbCrLf & _
                                "				  COD_WEB) " & vbCrLf & _
                                "					VALUES( " & vbCrLf & _
                                "				  '5','Outros','N','TK') " & vbCrLf & _
                                "	 END " & vbCrLf & _
                                "	 IF NOT EXISTS ( SELECT COD_MEIO_PAGTO FROM TB_MEIOS_PAGTO WHERE COD_MEIO_PAGTO = '6') " & vbCrLf & _
                                "	 BEGIN " & vbCrLf & _
                                "		   INSERT INTO TB_MEIOS_PAGTO( " & vbCrLf & _
                                "				  COD_MEIO_PAGTO,  " & vbCrLf & _
                                "				  DSC_MEIO_PAGTO, " & vbCrLf & _
                                "				  FLAG_FATURAVEL, " & vbCrLf & _
                                "				  COD_WEB) " & vbCrLf & _
                                "					VALUES( " & vbCrLf & _
                                "				  '6','TEF','N','CR') " & vbCrLf & _
                                "	 END " & vbCrLf & _
                                "	 IF NOT EXISTS ( SELECT COD_MEIO_PAGTO FROM TB_MEIOS_PAGTO WHERE COD_MEIO_PAGTO = '7') " & vbCrLf & _
                                "	 BEGIN " & vbCrLf & _
                                "		   INSERT INTO TB_MEIOS_PAGTO( " & vbCrLf & _
                                "				  COD_MEIO_PAGTO,  " & vbCrLf & _
                                "				  DSC_MEIO_PAGTO, " & vbCrLf & _
                                "				  FLAG_FATURAVEL, " & vbCrLf & _
                                "				  COD_WEB) " & vbCrLf & _
                                "					VALUES( " & vbCrLf & _
                                "				  '7','Cheque Consulta','N','CT') " & vbCrLf & _
                                "	 END " & vbCrLf & _
                                "	 IF NOT EXISTS ( SELECT COD_MEIO_PAGTO FROM TB_MEIOS_PAGTO WHERE COD_MEIO_PAGTO = '8') " & vbCrLf & _
                                "	 BEGIN " & vbCrLf & _
                                "		   INSERT INTO TB_MEIOS_PAGTO( " & vbCrLf & _
                                "				  COD_MEIO_PAGTO,  " & vbCrLf & _
                                "				  DSC_MEIO_PAGTO, " & vbCrLf & _
                                "				  FLAG_FATURAVEL, " & vbCrLf & _
                                "				  COD_WEB) " & vbCrLf & _
                                "					VALUES( " & vbCrLf & _
                                "				  '8','Normal','N','NO') " & vbCrLf & _
                                "	 END " & vbCrLf & _
                                "	 IF NOT EXISTS ( SELECT COD_MEIO_PAGTO FROM TB_MEIOS_PAGTO WHERE COD_MEIO_PAGTO = '9') " & vbCrLf & _
                                "	 BEGIN " & vbCrLf & _
                                "		   INSERT INTO TB_MEIOS_PAGTO( " & vbCrLf & _
                                "				  COD_MEIO_PAGTO,  " & vbCrLf & _
                                "				  DSC_MEIO_PAGTO, " & vbCrLf & _
                                "				  FLAG_FATURAVEL, " & vbCrLf & _
                                "				  COD_WEB) " & vbCrLf & _
                                "					VALUES( " & vbCrLf & _
                                "				  '9','Conta Corrente','S','CC') " & vbCrLf & _
                                "	 END " & vbCrLf & _
                                "   ELSE " & vbCrLf & _
                                "   BEGIN " & vbCrLf & _
                                "        UPDATE TB_MEIOS_PAGTO SET " & vbCrLf & _
                                "        FLAG_FATURAVEL = 'S' " & vbCrLf & _
                                "        WHERE " & vbCrLf & _
                                "        COD_MEIO_PAGTO = '9' " & vbCrLf & _
                                "   END " & vbCrLf & _
                                "	 IF NOT EXISTS ( SELECT COD_MEIO_PAGTO FROM TB_MEIOS_PAGTO WHERE COD_MEIO_PAGTO = '10') " & vbCrLf & _
                                "	 BEGIN " & vbCrLf & _
                                "		   INSERT INTO TB_MEIOS_PAGTO( " & vbCrLf & _
                                "				  COD_MEIO_PAGTO,  " & vbCrLf & _
                                "				  DSC_MEIO_PAGTO, " & vbCrLf & _
                                "				  FLAG_FATURAVEL, " & vbCrLf & _
                                "				  COD_WEB) " & vbCrLf & _
                                "					VALUES( " & vbCrLf & _
                                "				  '10','Convênio','S','CN') " & vbCrLf & _
                                "	 END " & vbCrLf & _
                                "   ELSE " & vbCrLf & _
                                "   BEGIN " & vbCrLf & _
                                "        UPDATE TB_MEIOS_PAGTO SET " & vbCrLf & _
                                "        FLAG_FATURAVEL = 'S' " & vbCrLf & _
                                "        WHERE " & vbCrLf & _
                                "        COD_MEIO_PAGTO = '10' " & vbCrLf & _
                                "   END " & vbCrLf & _
                                "	 IF NOT EXISTS ( SELECT COD_MEIO_PAGTO FROM TB_MEIOS_PAGTO WHERE COD_MEIO_PAGTO = '11') " & vbCrLf & _
                                "	 BEGIN " & vbCrLf & _
                                "		   INSERT INTO TB_MEIOS_PAGTO( " & vbCrLf & _
                                "				  COD_MEIO_PAGTO,  " & vbCrLf & _
                                "				  DSC_MEIO_PAGTO, " & vbCrLf & _
                                "				  FLAG_FATURAVEL, " & vbCrLf & _
                                "				  COD_WEB) " & vbCrLf & _
                                "					VALUES( " & vbCrLf & _
                                "				  '11','Crediário','S','RE') " & vbCrLf & _
                                "	 END " & vbCrLf & _
                                "   ELSE " & vbCrLf & _
                                "   BEGIN " & vbCrLf & _
                                "        UPDATE TB_MEIOS_PAGTO SET " & vbCrLf & _
                                "        FLAG_FATURAVEL = 'S' " & vbCrLf & _
                                "        WHERE " & vbCrLf & _
                                "        COD_MEIO_PAGTO = '11' " & vbCrLf & _
                                "   END " & vbCrLf & _
                                "	 IF NOT EXISTS ( SELECT COD_MEIO_PAGTO FROM TB_MEIOS_PAGTO WHERE COD_MEIO_PAGTO = '12') " & vbCrLf & _
                                "	 BEGIN " & vbCrLf & _
                                "		   INSERT INTO TB_MEIOS_PAGTO( " & vbCrLf & _
                                "				  COD_MEIO_PAGTO,  " & vbCrLf & _
                                "				  DSC_MEIO_PAGTO, " & vbCrLf & _
                                "				  FLAG_FATURAVEL, " & vbCrLf & _
                                "				  COD_WEB) " & vbCrLf & _
                                "					VALUES( " & vbCrLf & _
                                "				  '12','PIX','N','PX') " & vbCrLf & _
                                "	 END " & vbCrLf & _
                                "   ELSE " & vbCrLf & _
                                "   BEGIN " & vbCrLf & _
                                "        UPDATE TB_MEIOS_PAGTO SET " & vbCrLf & _
                                "        FLAG_FATURAVEL = 'N' " & vbCrLf & _
                                "        WHERE " & vbCrLf & _
                                "        COD_MEIO_PAGTO = '12' " & vbCrLf & _
                                "   END " & vbCrLf & _
                                "END " & vbCrLf

        Catch ex As Exception
            ' Reached only when building the string throws. The empty string tells the caller to
            ' skip execution, rather than passing the exception on.
            Return String.Empty
        End Try
    End Function

    ''' <summary>
    ''' Returns the seeding script for TB_MODULOS, again by assigning to the function name. Unlike
    ''' the payment-mean script, there is no per-row check. The rows go in only when the table has
    ''' no rows at all, so if even one module already exists, none of the missing IDs are added and
    ''' existing rows are never updated.
    ''' </summary>
    Public Shared Function Alimenta_Modulos() As String
        ' Same pattern as the payment-mean method: only the concatenation is guarded, and a
        ' failure leads to String.Empty in the Catch below.
        Try

            ' IF NOT EXISTS (SELECT ID_MODULO FROM TB_MODULOS) is true only for an empty table, so
            ' a repeated run does nothing once any row is present. Example: on an empty table, IDs
            ' 1 to 11 are inserted in one INSERT ... SELECT chain. If the table holds just ID 3,
            ' the test is false and the table stays with that single row. IDs are unquoted numbers
            ' here, while the payment-mean codes are quoted strings, so ID_MODULO is expected to
            ' take numeric values. The tab inside each literal separates the ID from the
            ' description as whitespace. Each line begins with vbCrLf, so the script starts on the
            ' same line as IF and the closing End shares its line with the eleventh row. Because
            ' all eleven rows are one statement, a single failing value (for example a description
            ' longer than DSC_MODULO allows) stops the whole insert. The accented descriptions are
            ' plain, non-N-prefixed literals, so how they are stored depends on the column type
            ' and the database collation.
            Alimenta_Modulos = " IF NOT EXISTS (SELECT ID_MODULO FROM TB_MODULOS) " &
                               vbCrLf & " BEGIN " &
                               vbCrLf & " INSERT INTO TB_MODULOS " &
                               vbCrLf & "     (ID_MODULO, DSC_MODULO) " &
                               vbCrLf & " select 1,	'CADASTRO DE DEPENDENTES' " &
                               vbCrLf & " Union ALL " &
                               vbCrLf & " select 2,	'ALTERAÇÃO DE DEPENDENTES' " &
                               vbCrLf & " Union ALL " &
                               vbCrLf & " select 3,	'ALTERAÇÃO DE LIMITE DE CRÉDITO' " &
                               vbCrLf & " Union ALL " &
                               vbCrLf & " select 4,	'CADASTRO DE DEP. DE DEPENDENTES' " &
                               vbCrLf & " Union ALL " &
                               vbCrLf & " select 5,	'VISUALIZAÇÃO DE RELATÓRIOS' " &
                               vbCrLf & " Union ALL " &
                               vbCrLf & " select 6,	'CADASTRO DE USUÁRIOS' " &
                               vbCrLf & " Union ALL " &
                               vbCrLf & " select 7,	'ACESSOS AOS USUÁRIOS' " &
                               vbCrLf & " Union ALL " &
                               vbCrLf & " select 8,	'PESQUISA DE DEPENDENTES' " &
                               vbCrLf & " Union ALL " &
                               vbCrLf & " select 9,	'ALTERAÇÃO DE DEP. DEPENDENTES' " &
                               vbCrLf & " Union ALL " &
                               vbCrLf & " select 10,	'PESQUISA DE USUÁRIOS' " &
                               vbCrLf & " Union ALL " &
                               vbCrLf & " select 11,	'ALTERAÇÃO DE USUÁRIOS' " &
                               vbCrLf & " End "
        Catch ex As Exception
            ' Reached only if building the module script throws. Callers get String.Empty and
            ' should not run it.
            Return String.Empty
        End Try
    End Function

End Class
