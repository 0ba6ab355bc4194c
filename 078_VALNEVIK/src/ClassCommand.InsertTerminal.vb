' Builds, but does not run, a T-SQL script that upserts one terminal row keyed by terminal code
' and store code. Each text field of the incoming structure is first turned into a SQL literal:
' quoted with embedded single quotes doubled, or the bare word NULL when missing. The literals are
' then spliced into a script that inserts the row when no match exists. Otherwise it updates the
' row only if the incoming last-change date is newer than the stored one. The caller gets the
' script text and is left to execute it.
Imports Conexao.Conexao.SQLExecute
Imports System.Data.SqlClient

Partial Public Class ClassCommand

#Region "TB_TERMINAL"

    ''' <summary>
    ''' Returns the script as a string; assigning to the function name sets the return value, once
    ''' at the end of the Try or as an empty string in the Catch. The parameter's string fields are
    ''' overwritten in place with their literal forms, so after the normalization steps they no
    ''' longer hold raw values.
    ''' </summary>
    Public Shared Function InsertTerminal(ByVal strTerminal As ClassEstrutura.TB_TERMINAL) As String
        ' All normalization happens before the script is built. The script reuses each field
        ' several times (insert list, existence check, update SET and WHERE clauses), and every
        ' use must see the same literal.
        Try

            ' Every block below follows the same rule: Nothing or an empty string becomes the
            ' unquoted word NULL, and anything else becomes a quoted literal. A value of only
            ' spaces is not empty, so "  " becomes '  ' and is stored as spaces, not NULL.
            If strTerminal.sCOD_BALANCA Is Nothing OrElse strTerminal.sCOD_BALANCA = String.Empty Then
                strTerminal.sCOD_BALANCA = "NULL"
            Else
                ' Doubling each single quote keeps the value inside its literal; for example Joe's
                ' becomes 'Joe''s' in the script text.
                strTerminal.sCOD_BALANCA = "'" + strTerminal.sCOD_BALANCA.Replace("'", "''") + "'"
            End If

            If strTerminal.sCOD_GAVETA Is Nothing OrElse strTerminal.sCOD_GAVETA = String.Empty Then
                strTerminal.sCOD_GAVETA = "NULL"
            Else
                strTerminal.sCOD_GAVETA = "'" + strTerminal.sCOD_GAVETA.Replace("'", "''") + "'"
            End If

            If strTerminal.sCOD_IMPRESSORA_CHEQUE Is Nothing OrElse strTerminal.sCOD_IMPRESSORA_CHEQUE = String.Empty Then
                strTerminal.sCOD_IMPRESSORA_CHEQUE = "NULL"
            Else
                strTerminal.sCOD_IMPRESSORA_CHEQUE = "'" + strTerminal.sCOD_IMPRESSORA_CHEQUE.Replace("'", "''") + "'"
            End If

            If strTerminal.sCOD_IMPRESSORA_FISCAL Is Nothing OrElse strTerminal.sCOD_IMPRESSORA_FISCAL = String.Empty Then
                strTerminal.sCOD_IMPRESSORA_FISCAL = "NULL"
            Else
                strTerminal.sCOD_IMPRESSORA_FISCAL = "'" + strTerminal.sCOD_IMPRESSORA_FISCAL.Replace("'", "''") + "'"
            End If

            If strTerminal.sCOD_LOJA Is Nothing OrElse strTerminal.sCOD_LOJA = String.Empty Then
                strTerminal.sCOD_LOJA = "NULL"
            Else
                strTerminal.sCOD_LOJA = "'" + strTerminal.sCOD_LOJA.Replace("'", "''") + "'"
            End If

            ' COD_TERMINAL and COD_LOJA form the lookup key used in the existence check and in the
            ' WHERE of the update. If either ends up as NULL, a condition such as
            ' COD_TERMINAL=NULL is never true in SQL, so NOT EXISTS holds and the script takes the
            ' insert branch.
            If strTerminal.sCOD_TERMINAL Is Nothing OrElse strTerminal.sCOD_TERMINAL = String.Empty Then
                strTerminal.sCOD_TERMINAL = "NULL"
            Else
                strTerminal.sCOD_TERMINAL = "'" + strTerminal.sCOD_TERMINAL.Replace("'", "''") + "'"
            End If

            If strTerminal.sCOD_TIPO_PORTA Is Nothing OrElse strTerminal.sCOD_TIPO_PORTA = String.Empty Then
                strTerminal.sCOD_TIPO_PORTA = "NULL"
            Else
                strTerminal.sCOD_TIPO_PORTA = "'" + strTerminal.sCOD_TIPO_PORTA.Replace("'", "''") + "'"
            End If

            If strTerminal.sCOD_TIPO_PORTAB Is Nothing OrElse strTerminal.sCOD_TIPO_PORTAB = String.Empty Then
                strTerminal.sCOD_TIPO_PORTAB = "NULL"
            Else
                strTerminal.sCOD_TIPO_PORTAB = "'" + strTerminal.sCOD_TIPO_PORTAB.Replace("'", "''") + "'"
            End If

            If strTerminal.sCOD_TIPO_PORTAC Is Nothing OrElse strTerminal.sCOD_TIPO_PORTAC = String.Empty Then
                strTerminal.sCOD_TIPO_PORTAC = "NULL"
            Else
                strTerminal.sCOD_TIPO_PORTAC = "'" + strTerminal.sCOD_TIPO_PORTAC.Replace("'", "''") + "'"
            End If

            If strTerminal.sCOD_TIPO_PORTAG Is Nothing OrElse strTerminal.sCOD_TIPO_PORTAG = String.Empty Then
                strTerminal.sCOD_TIPO_PORTAG = "NULL"
            Else
                strTerminal.sCOD_TIPO_PORTAG = "'" + strTerminal.sCOD_TIPO_PORTAG.Replace("'", "''") + "'"
            End If

            If strTerminal.sDSC_TERMINAL Is Nothing OrElse strTerminal.sDSC_TERMINAL = String.Empty Then
                strTerminal.sDSC_TERMINAL = "NULL"
            Else
                strTerminal.sDSC_TERMINAL = "'" + strTerminal.sDSC_TERMINAL.Replace("'", "''") + "'"
            End If

            ' The date arrives as text and is only quoted here, not parsed or checked. Whatever
            ' text is given is what the server compares against the stored value and writes to the
            ' row.
            If strTerminal.sDTA_ULT_ALTERACAO Is Nothing OrElse strTerminal.sDTA_ULT_ALTERACAO = String.Empty Then
                strTerminal.sDTA_ULT_ALTERACAO = "NULL"
            Else
                strTerminal.sDTA_ULT_ALTERACAO = "'" + strTerminal.sDTA_ULT_ALTERACAO.Replace("'", "''") + "'"
            End If

            If strTerminal.sFLG_ARQUIVO_TEXTO Is Nothing OrElse strTerminal.sFLG_ARQUIVO_TEXTO = String.Empty Then
                strTerminal.sFLG_ARQUIVO_TEXTO = "NULL"
            Else
                strTerminal.sFLG_ARQUIVO_TEXTO = "'" + strTerminal.sFLG_ARQUIVO_TEXTO.Replace("'", "''") + "'"
            End If

            If strTerminal.sFLG_IDENTIFICACAO Is Nothing OrElse strTerminal.sFLG_IDENTIFICACAO = String.Empty Then
                strTerminal.sFLG_IDENTIFICACAO = "NULL"
            Else
                strTerminal.sFLG_IDENTIFICACAO = "'" + strTerminal.sFLG_IDENTIFICACAO.Replace("'", "''") + "'"
            End If

            If strTerminal.sFLG_REDUCAO Is Nothing OrElse strTerminal.sFLG_REDUCAO = String.Empty Then
                strTerminal.sFLG_REDUCAO = "NULL"
            Else
                strTerminal.sFLG_REDUCAO = "'" + strTerminal.sFLG_REDUCAO.Replace("'", "''") + "'"
            End If

            If strTerminal.sFLG_TIPO_TERMINAL Is Nothing OrElse strTerminal.sFLG_TIPO_TERMINAL = String.Empty Then
                strTerminal.sFLG_TIPO_TERMINAL = "NULL"
            Else
                strTerminal.sFLG_TIPO_TERMINAL = "'" + strTerminal.sFLG_TIPO_TERMINAL.Replace("'", "''") + "'"
            End If

            If strTerminal.sIDE_PORTA Is Nothing OrElse strTerminal.sIDE_PORTA = String.Empty Then
                strTerminal.sIDE_PORTA = "NULL"
            Else
                strTerminal.sIDE_PORTA = "'" + strTerminal.sIDE_PORTA.Replace("'", "''") + "'"
            End If

            If strTerminal.sIDE_PORTA_BALANCA Is Nothing OrElse strTerminal.sIDE_PORTA_BALANCA = String.Empty Then
                strTerminal.sIDE_PORTA_BALANCA = "NULL"
            Else
                strTerminal.sIDE_PORTA_BALANCA = "'" + strTerminal.sIDE_PORTA_BALANCA.Replace("'", "''") + "'"
            End If

            If strTerminal.sIDE_PORTA_CHEQUE Is Nothing OrElse strTerminal.sIDE_PORTA_CHEQUE = String.Empty Then
                strTerminal.sIDE_PORTA_CHEQUE = "NULL"
            Else
                strTerminal.sIDE_PORTA_CHEQUE = "'" + strTerminal.sIDE_PORTA_CHEQUE.Replace("'", "''") + "'"
            End If

            If strTerminal.sIDE_PORTA_GAVETA Is Nothing OrElse strTerminal.sIDE_PORTA_GAVETA = String.Empty Then
                strTerminal.sIDE_PORTA_GAVETA = "NULL"
            Else
                strTerminal.sIDE_PORTA_GAVETA = "'" + strTerminal.sIDE_PORTA_GAVETA.Replace("'", "''") + "'"
            End If

            If strTerminal.sNRO_MODELO Is Nothing OrElse strTerminal.sNRO_MODELO = String.Empty Then
                strTerminal.sNRO_MODELO = "NULL"
            Else
                strTerminal.sNRO_MODELO = "'" + strTerminal.sNRO_MODELO.Replace("'", "''") + "'"
            End If

            If strTerminal.sNRO_SERIE Is Nothing OrElse strTerminal.sNRO_SERIE = String.Empty Then
                strTerminal.sNRO_SERIE = "NULL"
            Else
                strTerminal.sNRO_SERIE = "'" + strTerminal.sNRO_SERIE.Replace("'", "''") + "'"
            End If

            ' The script has two branches. With no row for the key, a full INSERT runs;
            ' QTD_VIAS_CUPOM is the one integer field and goes in as its plain number. With an
            ' existing row, the UPDATE runs only when the stored DTA_ULT_ALTERACAO is less than
            ' the incoming one. If either side is NULL the comparison is unknown, IF treats it as
            ' false, and the row is left unchanged. An equal date also skips the update, so
            ' sending the same record twice changes nothing the second time. The key columns are
            ' never updated. The NOLOCK hints read the existing row without taking shared locks.
            InsertTerminal = " IF NOT EXISTS(SELECT COD_TERMINAL FROM TB_TERMINAL (NOLOCK) 
                WHERE COD_TERMINAL=" & strTerminal.sCOD_TERMINAL & " AND COD_LOJA=" & strTerminal.sCOD_LOJA & ")
  BEGIN
   INSERT INTO TB_TERMINAL (
      COD_TERMINAL,
      COD_LOJA,
      DSC_TERMINAL,
      FLG_TIPO_TERMINAL,
      FLG_IDENTIFICACAO,
      FLG_REDUCAO,
      COD_BALANCA,
      COD_TIPO_PORTAB,
      IDE_PORTA_BALANCA,
      COD_GAVETA,
      COD_TIPO_PORTAG,
      IDE_PORTA_GAVETA,
      COD_IMPRESSORA_CHEQUE,
      COD_TIPO_PORTAC,
      IDE_PORTA_CHEQUE,
      COD_IMPRESSORA_FISCAL,
      IDE_PORTA,
      COD_TIPO_PORTA,
      FLG_ARQUIVO_TEXTO,
      QTD_VIAS_CUPOM,
      NRO_MODELO,
      NRO_SERIE,
      DTA_ULT_ALTERACAO
     ) VALUES (
      " & strTerminal.sCOD_TERMINAL & ",
      " & strTerminal.sCOD_LOJA & ",
      " & strTerminal.sDSC_TERMINAL & ",
      " & strTerminal.sFLG_TIPO_TERMINAL & ",
      " & strTerminal.sFLG_IDENTIFICACAO & ",
      " & strTerminal.sFLG_REDUCAO & ",
      " & strTerminal.sCOD_BALANCA & ",
      " & strTerminal.sCOD_TIPO_PORTAB & ",
      " & strTerminal.sIDE_PORTA_BALANCA & ",
      " & strTerminal.sCOD_GAVETA & ",
      " & strTerminal.sCOD_TIPO_PORTAG & ",
      " & strTerminal.sIDE_PORTA_GAVETA & ",
      " & strTerminal.sCOD_IMPRESSORA_CHEQUE & ",
      " & strTerminal.sCOD_TIPO_PORTAC & ",
      " & strTerminal.sIDE_PORTA_CHEQUE & ",
      " & strTerminal.sCOD_IMPRESSORA_FISCAL & ",
      " & strTerminal.sIDE_PORTA & ",
      " & strTerminal.sCOD_TIPO_PORTA & ",
      " & strTerminal.sFLG_ARQUIVO_TEXTO & ",
       " & strTerminal.iQTD_VIAS_CUPOM & ",
      " & strTerminal.sNRO_MODELO & ", 
      " & strTerminal.sNRO_SERIE & ",
      " & strTerminal.sDTA_ULT_ALTERACAO & ")
   END
   ELSE
   BEGIN
      IF ((SELECT DTA_ULT_ALTERACAO FROM TB_TERMINAL (NOLOCK) 
            WHERE COD_TERMINAL=" & strTerminal.sCOD_TERMINAL & " AND COD_LOJA=" & strTerminal.sCOD_LOJA & " )<" & strTerminal.sDTA_ULT_ALTERACAO & ")
      BEGIN
         UPDATE TB_TERMINAL SET
            DSC_TERMINAL=" & strTerminal.sDSC_TERMINAL & ",
            FLG_TIPO_TERMINAL=" & strTerminal.sFLG_TIPO_TERMINAL & ",
            FLG_IDENTIFICACAO=" & strTerminal.sFLG_IDENTIFICACAO & ",
            FLG_REDUCAO=" & strTerminal.sFLG_REDUCAO & ",
            COD_BALANCA=" & strTerminal.sCOD_BALANCA & ",
            COD_TIPO_PORTAB=" & strTerminal.sCOD_TIPO_PORTAB & ",
            IDE_PORTA_BALANCA=" & strTerminal.sIDE_PORTA_BALANCA & ",
            COD_GAVETA=" & strTerminal.sCOD_GAVETA & ",
            COD_TIPO_PORTAG=" & strTerminal.sCOD_TIPO_PORTAG & ",
            IDE_PORTA_GAVETA=" & strTerminal.sIDE_PORTA_GAVETA & ",
            COD_IMPRESSORA_CHEQUE=" & strTerminal.sCOD_IMPRESSORA_CHEQUE & ",
            COD_TIPO_PORTAC=" & strTerminal.sCOD_TIPO_PORTAC & ",
            IDE_PORTA_CHEQUE=" & strTerminal.sIDE_PORTA_CHEQUE & ",
            COD_IMPRESSORA_FISCAL=" & strTerminal.sCOD_IMPRESSORA_FISCAL & ",
            IDE_PORTA=" & strTerminal.sIDE_PORTA & ",
            COD_TIPO_PORTA=" & strTerminal.sCOD_TIPO_PORTA & ",
            FLG_ARQUIVO_TEXTO=" & strTerminal.sFLG_ARQUIVO_TEXTO & ",
            QTD_VIAS_CUPOM=" & strTerminal.iQTD_VIAS_CUPOM & ",
            NRO_MODELO=" & strTerminal.sNRO_MODELO & ", 
            NRO_SERIE=" & strTerminal.sNRO_SERIE & ",
            DTA_ULT_ALTERACAO=" & strTerminal.sDTA_ULT_ALTERACAO & "
         WHERE
            COD_TERMINAL=" & strTerminal.sCOD_TERMINAL & " AND 
            COD_LOJA=" & strTerminal.sCOD_LOJA & "
      END
   END
"

        Catch Err As Exception
            ' Any exception inside the Try yields an empty string instead of a script, and the
            ' exception itself is discarded, so callers should treat an empty result as failure.
            InsertTerminal = String.Empty
        End Try
    End Function

#End Region

End Class
