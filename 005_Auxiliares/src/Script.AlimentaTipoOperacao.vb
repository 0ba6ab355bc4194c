' Builds T-SQL batches as plain strings that seed lookup tables with fixed code and description
' rows; nothing here touches a database, so a caller must run the returned text for rows to
' appear. Each shared function is independent, returns one complete batch, and can be called in
' any order or more than once. Most batches guard each row with its own existence check on the
' code, so running them again inserts only the codes that are still missing. The product-type
' batch instead inserts all of its rows only when its table is empty. The plan-of-accounts batch
' also checks that its table exists first.
Partial Public Class Script


    ''' <summary>
    ''' Alimenta Tipo Operacao
    ''' </summary>
    Public Shared Function Alimenta_Tipo_Operacao() As String
        ' Declared without a value: it is set either by the first assignment inside the Try or by
        ' the Catch, so every path reaches the Return with a string.
        Dim retorno As String

        ' The Try covers only concatenation of string literals. If it ever fails, the caller gets
        ' an empty string rather than an exception, and must read an empty result as "nothing to
        ' run".
        Try

            ' Each block is a self-contained IF NOT EXISTS … BEGIN INSERT … END keyed on one code,
            ' ending in vbCrLf so the next block starts on its own line. GETDATE() sits inside the
            ' SQL text, so DTA_ULT_ALTERACAO takes the server's clock when the script runs, not
            ' when this string is built.
            retorno = " IF NOT EXISTS (SELECT COD_TIPO_OPERACAO FROM TB_TIPO_OPERACAO WHERE COD_TIPO_OPERACAO = 'A') " & vbCrLf & _
                      " BEGIN " & vbCrLf & _
                      "          INSERT INTO TB_TIPO_OPERACAO( " & vbCrLf & _
                      "                      COD_TIPO_OPERACAO, " & vbCrLf & _
                      "                      DSC_TIPO_OPERACAO, " & vbCrLf & _
                      "                      DTA_ULT_ALTERACAO)VALUES( " & vbCrLf & _
                      "                      'A','CONVÊNIO',GETDATE()) " & vbCrLf & _
                      " END " & vbCrLf

            ' From here on &= appends, so block order is execution order. The blocks do not depend
            ' on each other: if the table already holds 'A' and 'C', one run inserts only 'B',
            ' 'D', 'M', 'T' and 'V', five rows, and a second run inserts none.
            retorno &= " IF NOT EXISTS (SELECT COD_TIPO_OPERACAO FROM TB_TIPO_OPERACAO WHERE COD_TIPO_OPERACAO = 'B') " & vbCrLf & _
                       " BEGIN " & vbCrLf & _
                       "          INSERT INTO TB_TIPO_OPERACAO( " & vbCrLf & _
                       "                      COD_TIPO_OPERACAO, " & vbCrLf & _
                       "                      DSC_TIPO_OPERACAO, " & vbCrLf & _
                       "                      DTA_ULT_ALTERACAO)VALUES( " & vbCrLf & _
                       "                      'B','COMPRA',GETDATE()) " & vbCrLf & _
                       " END " & vbCrLf

            ' Same pattern for 'C'. A new code is added by copying one whole block and changing
            ' the code in both the WHERE and the VALUES; if the two differ, the check never finds
            ' the inserted row and every run inserts it again.
            retorno &= " IF NOT EXISTS (SELECT COD_TIPO_OPERACAO FROM TB_TIPO_OPERACAO WHERE COD_TIPO_OPERACAO = 'C') " & vbCrLf & _
                       " BEGIN " & vbCrLf & _
                       "          INSERT INTO TB_TIPO_OPERACAO( " & vbCrLf & _
                       "                      COD_TIPO_OPERACAO, " & vbCrLf & _
                       "                      DSC_TIPO_OPERACAO, " & vbCrLf & _
                       "                      DTA_ULT_ALTERACAO)VALUES( " & vbCrLf & _
                       "                      'C','CANCELAMENTO',GETDATE()) " & vbCrLf & _
                       " END " & vbCrLf

            ' The description literal carries accented characters and has no N prefix, so SQL
            ' Server reads it as a varchar literal, and those characters are stored through the
            ' database's default code page.
            retorno &= " IF NOT EXISTS (SELECT COD_TIPO_OPERACAO FROM TB_TIPO_OPERACAO WHERE COD_TIPO_OPERACAO = 'D') " & vbCrLf & _
                       " BEGIN " & vbCrLf & _
                       "          INSERT INTO TB_TIPO_OPERACAO( " & vbCrLf & _
                       "                      COD_TIPO_OPERACAO, " & vbCrLf & _
                       "                      DSC_TIPO_OPERACAO, " & vbCrLf & _
                       "                      DTA_ULT_ALTERACAO)VALUES( " & vbCrLf & _
                       "                      'D','DEVOLUÇÃO',GETDATE()) " & vbCrLf & _
                       " END " & vbCrLf

            ' 'M' is stored with an unaccented description, unlike 'D' and 'T' around it; the text
            ' is kept exactly as written.
            retorno &= " IF NOT EXISTS (SELECT COD_TIPO_OPERACAO FROM TB_TIPO_OPERACAO WHERE COD_TIPO_OPERACAO = 'M') " & vbCrLf & _
                       " BEGIN " & vbCrLf & _
                       "          INSERT INTO TB_TIPO_OPERACAO( " & vbCrLf & _
                       "                      COD_TIPO_OPERACAO, " & vbCrLf & _
                       "                      DSC_TIPO_OPERACAO, " & vbCrLf & _
                       "                      DTA_ULT_ALTERACAO)VALUES( " & vbCrLf & _
                       "                      'M','MOVIMENTACAO',GETDATE()) " & vbCrLf & _
                       " END " & vbCrLf

            ' The 'T' description is also accented, like 'D' above.
            retorno &= " IF NOT EXISTS (SELECT COD_TIPO_OPERACAO FROM TB_TIPO_OPERACAO WHERE COD_TIPO_OPERACAO = 'T') " & vbCrLf & _
                       " BEGIN " & vbCrLf & _
                       "          INSERT INTO TB_TIPO_OPERACAO( " & vbCrLf & _
                       "                      COD_TIPO_OPERACAO, " & vbCrLf & _
                       "                      DSC_TIPO_OPERACAO, " & vbCrLf & _
                       "                      DTA_ULT_ALTERACAO)VALUES( " & vbCrLf & _
                       "                      'T','TRANSFERÊNCIA',GETDATE()) " & vbCrLf & _
                       " END " & vbCrLf

            ' Last of the seven codes in this batch: 'A', 'B', 'C', 'D', 'M', 'T' and 'V'.
            retorno &= " IF NOT EXISTS (SELECT COD_TIPO_OPERACAO FROM TB_TIPO_OPERACAO WHERE COD_TIPO_OPERACAO = 'V') " & vbCrLf & _
                       " BEGIN " & vbCrLf & _
                       "          INSERT INTO TB_TIPO_OPERACAO( " & vbCrLf & _
                       "                      COD_TIPO_OPERACAO, " & vbCrLf & _
                       "                      DSC_TIPO_OPERACAO, " & vbCrLf & _
                       "                      DTA_ULT_ALTERACAO)VALUES( " & vbCrLf & _
                       "                      'V','VENDA',GETDATE()) " & vbCrLf & _
                       " END " & vbCrLf

        Catch ex As Exception

            ' Replaces any half-built text, so a failure never returns a partial script.
            retorno = String.Empty

        End Try

        ' On success the text holds seven guarded blocks.
        Return retorno

    End Function

    ''' <summary>
    ''' Returns fifteen guarded INSERT blocks for TB_TIPO_PLANO_CONTAS, all nested in one outer IF
    ''' that checks the table exists. Unlike the other functions here it has no Try, so any
    ''' exception while building the string goes to the caller instead of becoming an empty string.
    ''' </summary>
    Public Shared Function Alimenta_Tipo_Plano_Contas() As String

        ' Only ever assigned to string literals and to concatenations of them, so it is never
        ' Nothing at the Return.
        Dim retorno As String

        ' Each block checks sys.tables for the table name as well as for its code, and the whole
        ' script is wrapped in the same check at the end, so no block runs where
        ' TB_TIPO_PLANO_CONTAS is not present. The name test is on the bare table
        ' name, with no schema, so a table of that name in any schema satisfies it.
        retorno = " IF EXISTS(SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_TIPO_PLANO_CONTAS') AND " & vbCrLf & _
                    "    NOT EXISTS(SELECT COD_TIPO_PLANO_CONTAS FROM TB_TIPO_PLANO_CONTAS WHERE COD_TIPO_PLANO_CONTAS = 'IN') " & vbCrLf & _
                    " BEGIN " & vbCrLf & _
                    " 		INSERT INTO TB_TIPO_PLANO_CONTAS(" & vbCrLf & _
                    " 					COD_TIPO_PLANO_CONTAS," & vbCrLf & _
                    " 					DSC_TIPO_PLANO_CONTAS," & vbCrLf & _
                    " 					FLG_TIPO," & vbCrLf & _
                    " 					DTA_ULT_ALTERACAO)" & vbCrLf & _
                    " 					VALUES(" & vbCrLf & _
                    " 					'IN'," & vbCrLf & _
                    " 					'DESPESAS FIXAS'," & vbCrLf & _
                    " 					'P'," & vbCrLf & _
                    " 					GETDATE())" & vbCrLf & _
                    " END " & vbCrLf

        ' Each block repeats the sys.tables test along with the code test. The outer wrapper added
        ' at the end already covers this, so every block is guarded twice.
        retorno &= " IF EXISTS(SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_TIPO_PLANO_CONTAS') AND " & vbCrLf & _
                        "    NOT EXISTS(SELECT COD_TIPO_PLANO_CONTAS FROM TB_TIPO_PLANO_CONTAS WHERE COD_TIPO_PLANO_CONTAS = 'IV') " & vbCrLf & _
                        " BEGIN " & vbCrLf & _
                        " 		INSERT INTO TB_TIPO_PLANO_CONTAS(" & vbCrLf & _
                        " 					COD_TIPO_PLANO_CONTAS," & vbCrLf & _
                        " 					DSC_TIPO_PLANO_CONTAS," & vbCrLf & _
                        " 					FLG_TIPO," & vbCrLf & _
                        " 					DTA_ULT_ALTERACAO)" & vbCrLf & _
                        " 					VALUES(" & vbCrLf & _
                        " 					'IV'," & vbCrLf & _
                        " 					'DESPESAS VARIAVEIS'," & vbCrLf & _
                        " 					'P'," & vbCrLf & _
                        " 					GETDATE())" & vbCrLf & _
                        " END " & vbCrLf

        ' 'IP' is the third of the five codes at the start of this batch that carry FLG_TIPO 'P'.
        retorno &= " IF EXISTS(SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_TIPO_PLANO_CONTAS') AND " & vbCrLf & _
                        "    NOT EXISTS(SELECT COD_TIPO_PLANO_CONTAS FROM TB_TIPO_PLANO_CONTAS WHERE COD_TIPO_PLANO_CONTAS = 'IP') " & vbCrLf & _
                        " BEGIN " & vbCrLf & _
                        " 		INSERT INTO TB_TIPO_PLANO_CONTAS(" & vbCrLf & _
                        " 					COD_TIPO_PLANO_CONTAS," & vbCrLf & _
                        " 					DSC_TIPO_PLANO_CONTAS," & vbCrLf & _
                        " 					FLG_TIPO," & vbCrLf & _
                        " 					DTA_ULT_ALTERACAO)" & vbCrLf & _
                        " 					VALUES(" & vbCrLf & _
                        " 					'IP'," & vbCrLf & _
                        " 					'IMPOSTO'," & vbCrLf & _
                        " 					'P'," & vbCrLf & _
                        " 					GETDATE())" & vbCrLf & _
                        " END " & vbCrLf

        ' FLG_TIPO is the only column, besides code and description, that varies between blocks;
        ' it is still 'P' here.
        retorno &= " IF EXISTS(SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_TIPO_PLANO_CONTAS') AND " & vbCrLf & _
                        "    NOT EXISTS(SELECT COD_TIPO_PLANO_CONTAS FROM TB_TIPO_PLANO_CONTAS WHERE COD_TIPO_PLANO_CONTAS = 'CM') " & vbCrLf & _
                        " BEGIN " & vbCrLf & _
                        " 		INSERT INTO TB_TIPO_PLANO_CONTAS(" & vbCrLf & _
                        " 					COD_TIPO_PLANO_CONTAS," & vbCrLf & _
                        " 					DSC_TIPO_PLANO_CONTAS," & vbCrLf & _
                        " 					FLG_TIPO," & vbCrLf & _
                        " 					DTA_ULT_ALTERACAO)" & vbCrLf & _
                        " 					VALUES(" & vbCrLf & _
                        " 					'CM'," & vbCrLf & _
                        " 					'COMISSÃO'," & vbCrLf & _
                        " 					'P'," & vbCrLf & _
                        " 					GETDATE())" & vbCrLf & _
                        " END " & vbCrLf

        ' Last 'P' block: 'IN', 'IV', 'IP', 'CM' and 'PD' are the five rows with FLG_TIPO 'P'.
        retorno &= " IF EXISTS(SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_TIPO_PLANO_CONTAS') AND " & vbCrLf & _
                        "    NOT EXISTS(SELECT COD_TIPO_PLANO_CONTAS FROM TB_TIPO_PLANO_CONTAS WHERE COD_TIPO_PLANO_CONTAS = 'PD') " & vbCrLf & _
                        " BEGIN " & vbCrLf & _
                        " 		INSERT INTO TB_TIPO_PLANO_CONTAS(" & vbCrLf & _
                        " 					COD_TIPO_PLANO_CONTAS," & vbCrLf & _
                        " 					DSC_TIPO_PLANO_CONTAS," & vbCrLf & _
                        " 					FLG_TIPO," & vbCrLf & _
                        " 					DTA_ULT_ALTERACAO)" & vbCrLf & _
                        " 					VALUES(" & vbCrLf & _
                        " 					'PD'," & vbCrLf & _
                        " 					'FORNECEDOR'," & vbCrLf & _
                        " 					'P'," & vbCrLf & _
                        " 					GETDATE())" & vbCrLf & _
                        " END " & vbCrLf

        ' From 'CL' on, every block sets FLG_TIPO to 'R'; that is ten rows, 'CL' through 'PX'. A
        ' new code has to be given the right flag by hand, since nothing checks it.
        retorno &= " IF EXISTS(SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_TIPO_PLANO_CONTAS') AND " & vbCrLf & _
                        "    NOT EXISTS(SELECT COD_TIPO_PLANO_CONTAS FROM TB_TIPO_PLANO_CONTAS WHERE COD_TIPO_PLANO_CONTAS = 'CL') " & vbCrLf & _
                        " BEGIN " & vbCrLf & _
                        " 		INSERT INTO TB_TIPO_PLANO_CONTAS(" & vbCrLf & _
                        " 					COD_TIPO_PLANO_CONTAS," & vbCrLf & _
                        " 					DSC_TIPO_PLANO_CONTAS," & vbCrLf & _
                        " 					FLG_TIPO," & vbCrLf & _
                        " 					DTA_ULT_ALTERACAO)" & vbCrLf & _
                        " 					VALUES(" & vbCrLf & _
                        " 					'CL'," & vbCrLf & _
                        " 					'CLIENTE'," & vbCrLf & _
                        " 					'R'," & vbCrLf & _
                        " 					GETDATE())" & vbCrLf & _
                        " END " & vbCrLf

        ' 'CA' and the later 'CR' have different descriptions and codes; only the code is checked
        ' for duplicates, so equal descriptions would not stop an insert.
        retorno &= " IF EXISTS(SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_TIPO_PLANO_CONTAS') AND " & vbCrLf & _
                        "    NOT EXISTS(SELECT COD_TIPO_PLANO_CONTAS FROM TB_TIPO_PLANO_CONTAS WHERE COD_TIPO_PLANO_CONTAS = 'CA') " & vbCrLf & _
                        " BEGIN " & vbCrLf & _
                        " 		INSERT INTO TB_TIPO_PLANO_CONTAS(" & vbCrLf & _
                        " 					COD_TIPO_PLANO_CONTAS," & vbCrLf & _
                        " 					DSC_TIPO_PLANO_CONTAS," & vbCrLf & _
                        " 					FLG_TIPO," & vbCrLf & _
                        " 					DTA_ULT_ALTERACAO)" & vbCrLf & _
                        " 					VALUES(" & vbCrLf & _
                        " 					'CA'," & vbCrLf & _
                        " 					'CARTÃO'," & vbCrLf & _
                        " 					'R'," & vbCrLf & _
                        " 					GETDATE())" & vbCrLf & _
                        " END " & vbCrLf

        ' This block and the ones after it have extra spaces around commas and at line ends.
        ' Whitespace inside the SQL text has no effect on what runs.
        retorno &= " IF EXISTS(SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_TIPO_PLANO_CONTAS') AND " & vbCrLf & _
                        "    NOT EXISTS(SELECT COD_TIPO_PLANO_CONTAS FROM TB_TIPO_PLANO_CONTAS WHERE COD_TIPO_PLANO_CONTAS = 'CC') " & vbCrLf & _
                        " BEGIN " & vbCrLf & _
                        " 		INSERT INTO TB_TIPO_PLANO_CONTAS( " & vbCrLf & _
                        " 					COD_TIPO_PLANO_CONTAS, " & vbCrLf & _
                        "  					DSC_TIPO_PLANO_CONTAS, " & vbCrLf & _
                        "  					FLG_TIPO, " & vbCrLf & _
                        "  					DTA_ULT_ALTERACAO) " & vbCrLf & _
                        "  					VALUES( " & vbCrLf & _
                        "  					'CC', " & vbCrLf & _
                        "  					'CONTA CORRENTE', " & vbCrLf & _
                        "  					'R', " & vbCrLf & _
                        "  					GETDATE()) " & vbCrLf & _
                        " END " & vbCrLf

        ' Same guarded pattern for 'CH', with FLG_TIPO 'R'.
        retorno &= " IF EXISTS(SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_TIPO_PLANO_CONTAS') AND " & vbCrLf & _
                        "    NOT EXISTS(SELECT COD_TIPO_PLANO_CONTAS FROM TB_TIPO_PLANO_CONTAS WHERE COD_TIPO_PLANO_CONTAS = 'CH') " & vbCrLf & _
                        " BEGIN " & vbCrLf & _
                        " 		INSERT INTO TB_TIPO_PLANO_CONTAS(" & vbCrLf & _
                        " 					COD_TIPO_PLANO_CONTAS," & vbCrLf & _
                        " 					DSC_TIPO_PLANO_CONTAS," & vbCrLf & _
                        " 					FLG_TIPO," & vbCrLf & _
                        " 					DTA_ULT_ALTERACAO)" & vbCrLf & _
                        " 					VALUES(" & vbCrLf & _
                        " 					'CH'," & vbCrLf & _
                        " 					'CHEQUE'," & vbCrLf & _
                        " 					'R'," & vbCrLf & _
                        " 					GETDATE())" & vbCrLf & _
                        " END " & vbCrLf

        ' The 'CN' description is unaccented. Matching on description rather than code would need
        ' to use this exact text.
        retorno &= " IF EXISTS(SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_TIPO_PLANO_CONTAS') AND " & vbCrLf & _
                        "    NOT EXISTS(SELECT COD_TIPO_PLANO_CONTAS FROM TB_TIPO_PLANO_CONTAS WHERE COD_TIPO_PLANO_CONTAS = 'CN') " & vbCrLf & _
                        " BEGIN " & vbCrLf & _
                        " 		INSERT INTO TB_TIPO_PLANO_CONTAS( " & vbCrLf & _
                        " 					COD_TIPO_PLANO_CONTAS, " & vbCrLf & _
                        "  					DSC_TIPO_PLANO_CONTAS, " & vbCrLf & _
                        "  					FLG_TIPO, " & vbCrLf & _
                        "  					DTA_ULT_ALTERACAO) " & vbCrLf & _
                        "  					VALUES( " & vbCrLf & _
                        "  					'CN', " & vbCrLf & _
                        "  					'CONVENIO', " & vbCrLf & _
                        "  					'R', " & vbCrLf & _
                        "  					GETDATE()) " & vbCrLf & _
                        " END " & vbCrLf

        ' 'DN' follows the same 'R' pattern.
        retorno &= " IF EXISTS(SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_TIPO_PLANO_CONTAS') AND " & vbCrLf & _
                        "    NOT EXISTS(SELECT COD_TIPO_PLANO_CONTAS FROM TB_TIPO_PLANO_CONTAS WHERE COD_TIPO_PLANO_CONTAS = 'DN') " & vbCrLf & _
                        " BEGIN " & vbCrLf & _
                        " 		INSERT INTO TB_TIPO_PLANO_CONTAS( " & vbCrLf & _
                        " 					COD_TIPO_PLANO_CONTAS, " & vbCrLf & _
                        "  					DSC_TIPO_PLANO_CONTAS, " & vbCrLf & _
                        "  					FLG_TIPO, " & vbCrLf & _
                        "  					DTA_ULT_ALTERACAO) " & vbCrLf & _
                        "  					VALUES( " & vbCrLf & _
                        "  					'DN', " & vbCrLf & _
                        "  					'DINHEIRO', " & vbCrLf & _
                        "  					'R', " & vbCrLf & _
                        "  					GETDATE()) " & vbCrLf & _
                        " END " & vbCrLf

        ' 'RE' follows the same 'R' pattern.
        retorno &= " IF EXISTS(SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_TIPO_PLANO_CONTAS') AND " & vbCrLf & _
                        "    NOT EXISTS(SELECT COD_TIPO_PLANO_CONTAS FROM TB_TIPO_PLANO_CONTAS WHERE COD_TIPO_PLANO_CONTAS = 'RE') " & vbCrLf & _
                        " BEGIN " & vbCrLf & _
                        " 		INSERT INTO TB_TIPO_PLANO_CONTAS( " & vbCrLf & _
                        " 					COD_TIPO_PLANO_CONTAS, " & vbCrLf & _
                        "  					DSC_TIPO_PLANO_CONTAS, " & vbCrLf & _
                        "  					FLG_TIPO, " & vbCrLf & _
                        "  					DTA_ULT_ALTERACAO) " & vbCrLf & _
                        "  					VALUES( " & vbCrLf & _
                        "  					'RE', " & vbCrLf & _
                        "  					'CREDIARIO', " & vbCrLf & _
                        "  					'R', " & vbCrLf & _
                        "  					GETDATE()) " & vbCrLf & _
                        " END " & vbCrLf

        ' 'TK' is stored with the description 'OUTROS'. The code and the description are kept as
        ' written.
        retorno &= " IF EXISTS(SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_TIPO_PLANO_CONTAS') AND " & vbCrLf & _
                        "    NOT EXISTS(SELECT COD_TIPO_PLANO_CONTAS FROM TB_TIPO_PLANO_CONTAS WHERE COD_TIPO_PLANO_CONTAS = 'TK') " & vbCrLf & _
                        " BEGIN " & vbCrLf & _
                        " 		INSERT INTO TB_TIPO_PLANO_CONTAS( " & vbCrLf & _
                        " 					COD_TIPO_PLANO_CONTAS, " & vbCrLf & _
                        "  					DSC_TIPO_PLANO_CONTAS, " & vbCrLf & _
                        "  					FLG_TIPO, " & vbCrLf & _
                        "  					DTA_ULT_ALTERACAO) " & vbCrLf & _
                        "  					VALUES( " & vbCrLf & _
                        "  					'TK', " & vbCrLf & _
                        "  					'OUTROS', " & vbCrLf & _
                        "  					'R', " & vbCrLf & _
                        "  					GETDATE()) " & vbCrLf & _
                        " END " & vbCrLf

        ' Here the accented description again depends on the database code page, as with the other
        ' non-N literals.
        retorno &= " IF EXISTS(SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_TIPO_PLANO_CONTAS') AND " & vbCrLf & _
                        "    NOT EXISTS(SELECT COD_TIPO_PLANO_CONTAS FROM TB_TIPO_PLANO_CONTAS WHERE COD_TIPO_PLANO_CONTAS = 'CR') " & vbCrLf & _
                        " BEGIN " & vbCrLf & _
                        " 		INSERT INTO TB_TIPO_PLANO_CONTAS( " & vbCrLf & _
                        " 					COD_TIPO_PLANO_CONTAS, " & vbCrLf & _
                        "  					DSC_TIPO_PLANO_CONTAS, " & vbCrLf & _
                        "  					FLG_TIPO, " & vbCrLf & _
                        "  					DTA_ULT_ALTERACAO) " & vbCrLf & _
                        "  					VALUES( " & vbCrLf & _
                        "  					'CR', " & vbCrLf & _
                        "  					'CARTÃO TEF', " & vbCrLf & _
                        "  					'R', " & vbCrLf & _
                        "  					GETDATE()) " & vbCrLf & _
                        " END " & vbCrLf

        ' Last inner block. After this, retorno holds all fifteen guarded inserts and has not yet
        ' been wrapped.
        retorno &= " IF EXISTS(SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_TIPO_PLANO_CONTAS') AND " & vbCrLf & _
                        "    NOT EXISTS(SELECT COD_TIPO_PLANO_CONTAS FROM TB_TIPO_PLANO_CONTAS WHERE COD_TIPO_PLANO_CONTAS = 'PX') " & vbCrLf & _
                        " BEGIN " & vbCrLf & _
                        " 		INSERT INTO TB_TIPO_PLANO_CONTAS( " & vbCrLf & _
                        " 					COD_TIPO_PLANO_CONTAS, " & vbCrLf & _
                        "  					DSC_TIPO_PLANO_CONTAS, " & vbCrLf & _
                        "  					FLG_TIPO, " & vbCrLf & _
                        "  					DTA_ULT_ALTERACAO) " & vbCrLf & _
                        "  					VALUES( " & vbCrLf & _
                        "  					'PX', " & vbCrLf & _
                        "  					'PIX', " & vbCrLf & _
                        "  					'R', " & vbCrLf & _
                        "  					GETDATE()) " & vbCrLf & _
                        " END " & vbCrLf

        ' Has to come after every append, because the right side reads the full accumulated text.
        ' The result has the shape IF EXISTS(table) BEGIN <fifteen blocks> END. Wrapping earlier
        ' would leave any later blocks outside the outer guard.
        retorno = " IF EXISTS(SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_TIPO_PLANO_CONTAS') " & vbCrLf & _
                  " BEGIN " & vbCrLf & retorno & " END " & vbCrLf

        ' Returns the wrapped batch; no failure path turns it into an empty string.
        Return retorno

    End Function

    ''' <summary>
    ''' Unlike the per-code guards elsewhere, one COUNT(*) = 0 test gates all four inserts together.
    ''' If TB_TIPO_PRODUTO holds any row at all, even only 'N', the whole block is skipped and 'E',
    ''' 'P' and 'V' stay missing. On an empty table one run adds four rows.
    ''' </summary>
    Public Shared Function Alimenta_Tipo_Produto() As String
        ' Set either by the Try or by the Catch before the Return.
        Dim retorno As String

        ' As in the other functions with a Try, a failure here yields an empty string.
        Try
            ' The four INSERTs share the one BEGIN … END, so they run only together, in the order
            ' 'E', 'P', 'N', 'V'. A blank line separates each statement.
            retorno = "IF ((SELECT COUNT(*) FROM TB_TIPO_PRODUTO) = 0)  " & vbCrLf & _
                      "BEGIN " & vbCrLf & _
                      "		INSERT INTO TB_tipo_produto( " & vbCrLf & _
                      "		COD_TIPO_PRODUTO,  " & vbCrLf & _
                      "		DSC_TIPO_PRODUTO,  " & vbCrLf & _
                      "		DTA_ULT_ALTERACAO)" & vbCrLf & _
                      "		VALUES( " & vbCrLf & _
                      "		'E',  " & vbCrLf & _
                      "		'ESPECIAL',  " & vbCrLf & _
                      "		GETDATE()) " & vbCrLf & _
                      " " & vbCrLf & _
                      "		INSERT INTO TB_tipo_produto( " & vbCrLf & _
                      "		COD_TIPO_PRODUTO,  " & vbCrLf & _
                      "		DSC_TIPO_PRODUTO,  " & vbCrLf & _
                      "		DTA_ULT_ALTERACAO)" & vbCrLf & _
                      "		VALUES( " & vbCrLf & _
                      "		'P',  " & vbCrLf & _
                      "		'PESO',  " & vbCrLf & _
                      "		GETDATE()) " & vbCrLf & _
                      " " & vbCrLf & _
                      "		INSERT INTO TB_tipo_produto( " & vbCrLf & _
                      "		COD_TIPO_PRODUTO,  " & vbCrLf & _
                      "		DSC_TIPO_PRODUTO,  " & vbCrLf & _
                      "		DTA_ULT_ALTERACAO)" & vbCrLf & _
                      "		VALUES( " & vbCrLf & _
                      "		'N',  " & vbCrLf & _
                      "		'NORMAL',  " & vbCrLf & _
                      "		GETDATE()) " & vbCrLf & _
                      " " & vbCrLf & _
                      "		INSERT INTO TB_tipo_produto( " & vbCrLf & _
                      "		COD_TIPO_PRODUTO,  " & vbCrLf & _
                      "		DSC_TIPO_PRODUTO,  " & vbCrLf & _
                      "		DTA_ULT_ALTERACAO)" & vbCrLf & _
                      "		VALUES( " & vbCrLf & _
                      "		'V',  " & vbCrLf & _
                      "		'VALOR',  " & vbCrLf & _
                      "		GETDATE()) " & vbCrLf & _
                      "END " & vbCrLf

        Catch ex As Exception

            ' An empty result tells the caller there is nothing to run.
            retorno = String.Empty

        End Try

        ' On success the batch holds one guarded block of four inserts.
        Return retorno

    End Function

    ''' <summary>
    ''' Seeds TB_TIPO_SEQUENCIAL with four codes, each under its own guard. There is no Try and no
    ''' DTA_ULT_ALTERACAO column in these inserts, so only code and description are written.
    ''' </summary>
    Public Shared Function Alimenta_Tipo_Sequencial() As String

        ' Assigned once, by a single concatenated expression.
        Dim retorno As String

        ' Uses COUNT(*) < 1 per code instead of NOT EXISTS; per code the outcome is the same,
        ' insert only when absent. If 'D' and 'V' are already present, one run inserts 'O' and 'P'
        ' only. The blank "  " lines between blocks have no effect on the SQL.
        retorno = " IF (SELECT COUNT(*) FROM TB_TIPO_SEQUENCIAL WHERE COD_TIPO_SEQUENCIAL = 'D') < 1 " & vbCrLf & _
                    " BEGIN " & vbCrLf & _
                    " 		INSERT INTO TB_TIPO_SEQUENCIAL( " & vbCrLf & _
                    " 					COD_TIPO_SEQUENCIAL, " & vbCrLf & _
                    " 					DSC_TIPO_SEQUENCIAL) " & vbCrLf & _
                    " 					VALUES( " & vbCrLf & _
                    " 					'D', " & vbCrLf & _
                    " 					'DAV') " & vbCrLf & _
                    " END " & vbCrLf & _
                    "  " & vbCrLf & _
                    " IF (SELECT COUNT(*) FROM TB_TIPO_SEQUENCIAL WHERE COD_TIPO_SEQUENCIAL = 'O') < 1 " & vbCrLf & _
                    " BEGIN " & vbCrLf & _
                    " 		INSERT INTO TB_TIPO_SEQUENCIAL( " & vbCrLf & _
                    " 					COD_TIPO_SEQUENCIAL, " & vbCrLf & _
                    " 					DSC_TIPO_SEQUENCIAL) " & vbCrLf & _
                    " 					VALUES( " & vbCrLf & _
                    " 					'O', " & vbCrLf & _
                    " 					'ORCAMENTO') " & vbCrLf & _
                    " END " & vbCrLf & _
                    "  " & vbCrLf & _
                    " IF (SELECT COUNT(*) FROM TB_TIPO_SEQUENCIAL WHERE COD_TIPO_SEQUENCIAL = 'P') < 1 " & vbCrLf & _
                    " BEGIN " & vbCrLf & _
                    " 		INSERT INTO TB_TIPO_SEQUENCIAL( " & vbCrLf & _
                    " 					COD_TIPO_SEQUENCIAL, " & vbCrLf & _
                    " 					DSC_TIPO_SEQUENCIAL) " & vbCrLf & _
                    " 					VALUES( " & vbCrLf & _
                    " 					'P', " & vbCrLf & _
                    " 					'PRE-VENDA') " & vbCrLf & _
                    " END " & vbCrLf & _
                    "  " & vbCrLf & _
                    " IF (SELECT COUNT(*) FROM TB_TIPO_SEQUENCIAL WHERE COD_TIPO_SEQUENCIAL = 'V') < 1 " & vbCrLf & _
                    " BEGIN " & vbCrLf & _
                    " 		INSERT INTO TB_TIPO_SEQUENCIAL( " & vbCrLf & _
                    " 					COD_TIPO_SEQUENCIAL, " & vbCrLf & _
                    " 					DSC_TIPO_SEQUENCIAL) " & vbCrLf & _
                    " 					VALUES( " & vbCrLf & _
                    " 					'V', " & vbCrLf & _
                    " 					'VENDA') " & vbCrLf & _
                    " END " & vbCrLf


        ' Returns four guarded blocks: 'D', 'O', 'P' and 'V'.
        Return retorno

    End Function

    ''' <summary>
    ''' Seeds TB_TIPO_SERVICO with five codes. 'IN' and 'IV' also appear as codes in the
    ''' plan-of-accounts batch, but these rows go into a separate table and are checked only against
    ''' TB_TIPO_SERVICO.
    ''' </summary>
    Public Shared Function Alimenta_Tipo_Servico() As String
        ' Set either by the Try or by the Catch before the Return.
        Dim retorno As String
        ' A failure while building the text returns an empty string instead of throwing.
        Try

            ' First guarded block, for 'PD'. Each later block is appended with &= and keeps its
            ' own NOT EXISTS test.
            retorno = " IF NOT EXISTS (SELECT COD_TIPO_SERVICO FROM TB_TIPO_SERVICO WHERE COD_TIPO_SERVICO = 'PD') " & vbCrLf & _
                        " BEGIN " & vbCrLf & _
                        " 		INSERT INTO TB_TIPO_SERVICO( " & vbCrLf & _
                        " 		            COD_TIPO_SERVICO,  " & vbCrLf & _
                        " 		            DSC_TIPO_SERVICO,  " & vbCrLf & _
                        " 		            DTA_ULT_ALTERACAO) " & vbCrLf & _
                        " 		            VALUES( " & vbCrLf & _
                        " 		            'PD', " & vbCrLf & _
                        " 		            'PEDIDO', " & vbCrLf & _
                        " 		            GETDATE()) " & vbCrLf & _
                        " END " & vbCrLf

            ' 'CA' in this table is independent of 'CA' in TB_TIPO_PLANO_CONTAS; seeding one does
            ' not seed the other.
            retorno &= " IF NOT EXISTS (SELECT COD_TIPO_SERVICO FROM TB_TIPO_SERVICO WHERE COD_TIPO_SERVICO = 'CA') " & vbCrLf & _
                        " BEGIN " & vbCrLf & _
                        " 		INSERT INTO TB_TIPO_SERVICO( " & vbCrLf & _
                        " 		            COD_TIPO_SERVICO,  " & vbCrLf & _
                        " 		            DSC_TIPO_SERVICO,  " & vbCrLf & _
                        " 		            DTA_ULT_ALTERACAO) " & vbCrLf & _
                        " 		            VALUES( " & vbCrLf & _
                        " 		            'CA', " & vbCrLf & _
                        " 		            'CARTÃO', " & vbCrLf & _
                        " 		            GETDATE()) " & vbCrLf & _
                        " END " & vbCrLf

            ' 'CH' follows the same guarded pattern.
            retorno &= " IF NOT EXISTS (SELECT COD_TIPO_SERVICO FROM TB_TIPO_SERVICO WHERE COD_TIPO_SERVICO = 'CH') " & vbCrLf & _
                        " BEGIN " & vbCrLf & _
                        " 		INSERT INTO TB_TIPO_SERVICO( " & vbCrLf & _
                        " 		            COD_TIPO_SERVICO,  " & vbCrLf & _
                        " 		            DSC_TIPO_SERVICO,  " & vbCrLf & _
                        " 		            DTA_ULT_ALTERACAO) " & vbCrLf & _
                        " 		            VALUES( " & vbCrLf & _
                        " 		            'CH', " & vbCrLf & _
                        " 		            'CHEQUE', " & vbCrLf & _
                        " 		            GETDATE()) " & vbCrLf & _
                        " END " & vbCrLf

            ' The 'IN' description matches the plan-of-accounts 'IN' row.
            retorno &= " IF NOT EXISTS (SELECT COD_TIPO_SERVICO FROM TB_TIPO_SERVICO WHERE COD_TIPO_SERVICO = 'IN') " & vbCrLf & _
                        " BEGIN " & vbCrLf & _
                        " 		INSERT INTO TB_TIPO_SERVICO( " & vbCrLf & _
                        " 		            COD_TIPO_SERVICO,  " & vbCrLf & _
                        " 		            DSC_TIPO_SERVICO,  " & vbCrLf & _
                        " 		            DTA_ULT_ALTERACAO) " & vbCrLf & _
                        " 		            VALUES( " & vbCrLf & _
                        " 		            'IN', " & vbCrLf & _
                        " 		            'DESPESAS FIXAS', " & vbCrLf & _
                        " 		            GETDATE()) " & vbCrLf & _
                        " END " & vbCrLf

            ' Here 'IV' carries the accented description, while the plan-of-accounts 'IV' row is
            ' unaccented, so comparing descriptions across the two tables does not match.
            retorno &= " IF NOT EXISTS (SELECT COD_TIPO_SERVICO FROM TB_TIPO_SERVICO WHERE COD_TIPO_SERVICO = 'IV') " & vbCrLf & _
                        " BEGIN " & vbCrLf & _
                        " 		INSERT INTO TB_TIPO_SERVICO( " & vbCrLf & _
                        " 		            COD_TIPO_SERVICO,  " & vbCrLf & _
                        " 		            DSC_TIPO_SERVICO,  " & vbCrLf & _
                        " 		            DTA_ULT_ALTERACAO) " & vbCrLf & _
                        " 		            VALUES( " & vbCrLf & _
                        " 		            'IV', " & vbCrLf & _
                        " 		            'DESPESAS VARIÁVEIS', " & vbCrLf & _
                        " 		            GETDATE()) " & vbCrLf & _
                        " END " & vbCrLf

        Catch ex As Exception

            ' Any half-built text is replaced with an empty string.
            retorno = String.Empty

        End Try

        ' On success the text holds five guarded blocks: 'PD', 'CA', 'CH', 'IN' and 'IV'.
        Return retorno

    End Function

    ''' <summary>
    ''' Seeds TB_TIPO_TERMINAL with five single-letter codes, each under its own NOT EXISTS guard.
    ''' Like the sequencial batch, it writes only code and description.
    ''' </summary>
    Public Shared Function Alimenta_Tipo_Terminal() As String

        ' Set either by the Try or by the Catch before the Return.
        Dim retorno As String

        ' A failure here yields an empty string.
        Try

            ' The 'F' block opens the batch, and later blocks are appended after it. An existing
            ' 'F' row skips only this insert.
            retorno = " IF NOT EXISTS(SELECT COD_TIPO_TERMINAL FROM TB_TIPO_TERMINAL WHERE COD_TIPO_TERMINAL = 'F') " & vbCrLf & _
                        " BEGIN " & vbCrLf & _
                        " 		INSERT INTO TB_TIPO_TERMINAL( " & vbCrLf & _
                        " 					COD_TIPO_TERMINAL, " & vbCrLf & _
                        " 					DSC_TIPO_TERMINAL) " & vbCrLf & _
                        " 					VALUES( " & vbCrLf & _
                        " 					'F', " & vbCrLf & _
                        " 					'FISCAL') " & vbCrLf & _
                        " END " & vbCrLf

            ' 'G' follows the same guarded pattern.
            retorno &= " IF NOT EXISTS(SELECT COD_TIPO_TERMINAL FROM TB_TIPO_TERMINAL WHERE COD_TIPO_TERMINAL = 'G') " & vbCrLf & _
                        " BEGIN " & vbCrLf & _
                        " 		INSERT INTO TB_TIPO_TERMINAL( " & vbCrLf & _
                        " 					COD_TIPO_TERMINAL, " & vbCrLf & _
                        " 					DSC_TIPO_TERMINAL) " & vbCrLf & _
                        " 					VALUES( " & vbCrLf & _
                        " 					'G', " & vbCrLf & _
                        " 					'NFCE') " & vbCrLf & _
                        " END " & vbCrLf

            ' The 'H' description is accented and has no N prefix, so it is stored through the
            ' database's default code page.
            retorno &= " IF NOT EXISTS(SELECT COD_TIPO_TERMINAL FROM TB_TIPO_TERMINAL WHERE COD_TIPO_TERMINAL = 'H') " & vbCrLf & _
                        " BEGIN " & vbCrLf & _
                        " 		INSERT INTO TB_TIPO_TERMINAL( " & vbCrLf & _
                        " 					COD_TIPO_TERMINAL, " & vbCrLf & _
                        " 					DSC_TIPO_TERMINAL) " & vbCrLf & _
                        " 					VALUES( " & vbCrLf & _
                        " 					'H', " & vbCrLf & _
                        " 					'HOMOLOGAÇÃO') " & vbCrLf & _
                        " END " & vbCrLf

            ' The extra leading space on this block and the next has no effect on the SQL.
            retorno &= "  IF NOT EXISTS(SELECT COD_TIPO_TERMINAL FROM TB_TIPO_TERMINAL WHERE COD_TIPO_TERMINAL = 'N') " & vbCrLf & _
                        " BEGIN " & vbCrLf & _
                        " 		INSERT INTO TB_TIPO_TERMINAL( " & vbCrLf & _
                        " 					COD_TIPO_TERMINAL, " & vbCrLf & _
                        " 					DSC_TIPO_TERMINAL) " & vbCrLf & _
                        " 					VALUES( " & vbCrLf & _
                        " 					'N', " & vbCrLf & _
                        " 					'NOTA') " & vbCrLf & _
                        " END " & vbCrLf

            ' Last block. 'F', 'G', 'H', 'N' and 'S' are all the codes this batch inserts.
            retorno &= "  IF NOT EXISTS(SELECT COD_TIPO_TERMINAL FROM TB_TIPO_TERMINAL WHERE COD_TIPO_TERMINAL = 'S') " & vbCrLf & _
                        " BEGIN " & vbCrLf & _
                        " 		INSERT INTO TB_TIPO_TERMINAL( " & vbCrLf & _
                        " 					COD_TIPO_TERMINAL, " & vbCrLf & _
                        " 					DSC_TIPO_TERMINAL) " & vbCrLf & _
                        " 					VALUES( " & vbCrLf & _
                        " 					'S', " & vbCrLf & _
                        " 					'SAT') " & vbCrLf & _
                        " END " & vbCrLf

        Catch ex As Exception

            ' Any half-built text is replaced with an empty string.
            retorno = String.Empty

        End Try

        ' On success the text holds five guarded blocks.
        Return retorno

    End Function

End Class
