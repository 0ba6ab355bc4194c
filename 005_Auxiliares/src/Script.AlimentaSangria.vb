' Builds T-SQL seed scripts, returned as strings, that fill default rows into several tables. None
' of the functions touches a database; each returns text for the caller to run. Every script here
' that is tied to a store refers to the parameter @CODLOJA, so the caller must supply that
' parameter when executing it. The hand-written scripts guard each insert with an existence or
' count test, so running them again against a database that already holds the rows adds nothing.
' The eCommerce script is assembled by UpdateInsertDefault instead of literal SQL. The functions
' share no state and can be called in any order.
Imports System.Windows.Forms

Imports Auxiliares.Publicas


Partial Public Class Script
    Public Shared Function Alimenta_Dados_Sangria() As String

        ' The condition requires the table to appear in SYS.TABLES and no row for this store with
        ' an empty COD_RELACIONADO and FLG_RELACIONADO equal to the block's code. COD_PLANO_CONTAS
        ' is not tested, so a row with a different account but the same flag counts as present.
        ' The tabs and spaces only lay out the SQL text. To add a code, copy a whole block and
        ' change the code in all three places: the WHERE clause and the two VALUES entries.
        Dim StrScript As String = " IF EXISTS(SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_DADOS_SANGRIA') AND " & vbCrLf &
            "    NOT EXISTS(SELECT COD_PLANO_CONTAS FROM TB_DADOS_SANGRIA  " & vbCrLf &
                " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "  WHERE  " & vbCrLf &
                " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "  COD_RELACIONADO = '' AND " & vbCrLf &
                " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "  FLG_RELACIONADO = 'CA' AND " & vbCrLf &
                "                              COD_LOJA = @CODLOJA) " & vbCrLf &
                " BEGIN " & vbCrLf &
                " " & vbTab & vbTab & "INSERT INTO TB_DADOS_SANGRIA( " & vbCrLf &
                " " & vbTab & vbTab & vbTab & vbTab & vbTab & "COD_PLANO_CONTAS, " & vbCrLf &
                " " & vbTab & vbTab & vbTab & vbTab & vbTab & "COD_RELACIONADO, " & vbCrLf &
                " " & vbTab & vbTab & vbTab & vbTab & vbTab & "FLG_RELACIONADO, " & vbCrLf &
                " " & vbTab & vbTab & vbTab & vbTab & vbTab & "COD_LOJA, " & vbCrLf &
                " " & vbTab & vbTab & vbTab & vbTab & vbTab & "FLG_PRINCIPAL) " & vbCrLf &
                " " & vbTab & vbTab & vbTab & vbTab & vbTab & "VALUES( " & vbCrLf &
                " " & vbTab & vbTab & vbTab & vbTab & vbTab & "'CA', " & vbCrLf &
                " " & vbTab & vbTab & vbTab & vbTab & vbTab & "'', " & vbCrLf &
                " " & vbTab & vbTab & vbTab & vbTab & vbTab & "'CA', " & vbCrLf &
                " " & vbTab & vbTab & vbTab & vbTab & vbTab & "@CODLOJA, " & vbCrLf &
                " " & vbTab & vbTab & vbTab & vbTab & vbTab & "'S') " & vbCrLf &
                " END " & vbCrLf

        ' Same pattern with code CC. The vbCrLf after each block's END keeps the next appended IF
        ' on its own line, so the blocks do not run together into one token.
        StrScript += " IF EXISTS(SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_DADOS_SANGRIA') AND " & vbCrLf &
            "    NOT EXISTS(SELECT COD_PLANO_CONTAS FROM TB_DADOS_SANGRIA  " & vbCrLf &
                " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "  WHERE  " & vbCrLf &
                " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "  COD_RELACIONADO = '' AND " & vbCrLf &
                " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "  FLG_RELACIONADO = 'CC' AND " & vbCrLf &
                "                              COD_LOJA = @CODLOJA) " & vbCrLf &
                " BEGIN " & vbCrLf &
                " " & vbTab & vbTab & "INSERT INTO TB_DADOS_SANGRIA( " & vbCrLf &
                " " & vbTab & vbTab & vbTab & vbTab & vbTab & "COD_PLANO_CONTAS, " & vbCrLf &
                " " & vbTab & vbTab & vbTab & vbTab & vbTab & "COD_RELACIONADO, " & vbCrLf &
                " " & vbTab & vbTab & vbTab & vbTab & vbTab & "FLG_RELACIONADO, " & vbCrLf &
                " " & vbTab & vbTab & vbTab & vbTab & vbTab & "COD_LOJA, " & vbCrLf &
                " " & vbTab & vbTab & vbTab & vbTab & vbTab & "FLG_PRINCIPAL) " & vbCrLf &
                " " & vbTab & vbTab & vbTab & vbTab & vbTab & "VALUES( " & vbCrLf &
                " " & vbTab & vbTab & vbTab & vbTab & vbTab & "'CC', " & vbCrLf &
                " " & vbTab & vbTab & vbTab & vbTab & vbTab & "'', " & vbCrLf &
                " " & vbTab & vbTab & vbTab & vbTab & vbTab & "'CC', " & vbCrLf &
                " " & vbTab & vbTab & vbTab & vbTab & vbTab & "@CODLOJA, " & vbCrLf &
                " " & vbTab & vbTab & vbTab & vbTab & vbTab & "'S') " & vbCrLf &
                " END " & vbCrLf

        ' CH block. The column list and the VALUES list must keep the same order
        ' (COD_PLANO_CONTAS, COD_RELACIONADO, FLG_RELACIONADO, COD_LOJA, FLG_PRINCIPAL), because
        ' the INSERT maps values to columns by position.
        StrScript += " IF EXISTS(SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_DADOS_SANGRIA') AND " & vbCrLf &
            "    NOT EXISTS(SELECT COD_PLANO_CONTAS FROM TB_DADOS_SANGRIA  " & vbCrLf &
                " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "  WHERE  " & vbCrLf &
                " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "  COD_RELACIONADO = '' AND " & vbCrLf &
                " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "  FLG_RELACIONADO = 'CH' AND " & vbCrLf &
                "                             COD_LOJA = @CODLOJA) " & vbCrLf &
                " BEGIN " & vbCrLf &
                " " & vbTab & vbTab & "INSERT INTO TB_DADOS_SANGRIA( " & vbCrLf &
                " " & vbTab & vbTab & vbTab & vbTab & vbTab & "COD_PLANO_CONTAS, " & vbCrLf &
                " " & vbTab & vbTab & vbTab & vbTab & vbTab & "COD_RELACIONADO, " & vbCrLf &
                " " & vbTab & vbTab & vbTab & vbTab & vbTab & "FLG_RELACIONADO, " & vbCrLf &
                " " & vbTab & vbTab & vbTab & vbTab & vbTab & "COD_LOJA, " & vbCrLf &
                " " & vbTab & vbTab & vbTab & vbTab & vbTab & "FLG_PRINCIPAL) " & vbCrLf &
                " " & vbTab & vbTab & vbTab & vbTab & vbTab & "VALUES( " & vbCrLf &
                " " & vbTab & vbTab & vbTab & vbTab & vbTab & "'CH', " & vbCrLf &
                " " & vbTab & vbTab & vbTab & vbTab & vbTab & "'', " & vbCrLf &
                " " & vbTab & vbTab & vbTab & vbTab & vbTab & "'CH', " & vbCrLf &
                " " & vbTab & vbTab & vbTab & vbTab & vbTab & "@CODLOJA, " & vbCrLf &
                " " & vbTab & vbTab & vbTab & vbTab & vbTab & "'S') " & vbCrLf &
                " END " & vbCrLf

        ' CN block. The subquery's COD_LOJA = @CODLOJA makes the check per store, so another
        ' store's CN row does not stop this store from getting its own.
        StrScript += " IF EXISTS(SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_DADOS_SANGRIA') AND " & vbCrLf &
            "    NOT EXISTS(SELECT COD_PLANO_CONTAS FROM TB_DADOS_SANGRIA  " & vbCrLf &
                " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "  WHERE  " & vbCrLf &
                " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "  COD_RELACIONADO = '' AND " & vbCrLf &
                " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "  FLG_RELACIONADO = 'CN' AND " & vbCrLf &
                "                              COD_LOJA = @CODLOJA) " & vbCrLf &
                " BEGIN " & vbCrLf &
                " " & vbTab & vbTab & "INSERT INTO TB_DADOS_SANGRIA( " & vbCrLf &
                " " & vbTab & vbTab & vbTab & vbTab & vbTab & "COD_PLANO_CONTAS, " & vbCrLf &
                " " & vbTab & vbTab & vbTab & vbTab & vbTab & "COD_RELACIONADO, " & vbCrLf &
                " " & vbTab & vbTab & vbTab & vbTab & vbTab & "FLG_RELACIONADO, " & vbCrLf &
                " " & vbTab & vbTab & vbTab & vbTab & vbTab & "COD_LOJA, " & vbCrLf &
                " " & vbTab & vbTab & vbTab & vbTab & vbTab & "FLG_PRINCIPAL) " & vbCrLf &
                " " & vbTab & vbTab & vbTab & vbTab & vbTab & "VALUES( " & vbCrLf &
                " " & vbTab & vbTab & vbTab & vbTab & vbTab & "'CN', " & vbCrLf &
                " " & vbTab & vbTab & vbTab & vbTab & vbTab & "'', " & vbCrLf &
                " " & vbTab & vbTab & vbTab & vbTab & vbTab & "'CN', " & vbCrLf &
                " " & vbTab & vbTab & vbTab & vbTab & vbTab & "@CODLOJA, " & vbCrLf &
                " " & vbTab & vbTab & vbTab & vbTab & vbTab & "'S') " & vbCrLf &
                " END " & vbCrLf

        ' DN block, identical in shape; only the three literal codes differ from its neighbours.
        StrScript += " IF EXISTS(SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_DADOS_SANGRIA') AND " & vbCrLf &
            "    NOT EXISTS(SELECT COD_PLANO_CONTAS FROM TB_DADOS_SANGRIA  " & vbCrLf &
                " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "  WHERE  " & vbCrLf &
                " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "  COD_RELACIONADO = '' AND " & vbCrLf &
                " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "  FLG_RELACIONADO = 'DN' AND " & vbCrLf &
                "                             COD_LOJA = @CODLOJA) " & vbCrLf &
                " BEGIN " & vbCrLf &
                " " & vbTab & vbTab & "INSERT INTO TB_DADOS_SANGRIA( " & vbCrLf &
                " " & vbTab & vbTab & vbTab & vbTab & vbTab & "COD_PLANO_CONTAS, " & vbCrLf &
                " " & vbTab & vbTab & vbTab & vbTab & vbTab & "COD_RELACIONADO, " & vbCrLf &
                " " & vbTab & vbTab & vbTab & vbTab & vbTab & "FLG_RELACIONADO, " & vbCrLf &
                " " & vbTab & vbTab & vbTab & vbTab & vbTab & "COD_LOJA, " & vbCrLf &
                " " & vbTab & vbTab & vbTab & vbTab & vbTab & "FLG_PRINCIPAL) " & vbCrLf &
                " " & vbTab & vbTab & vbTab & vbTab & vbTab & "VALUES( " & vbCrLf &
                " " & vbTab & vbTab & vbTab & vbTab & vbTab & "'DN', " & vbCrLf &
                " " & vbTab & vbTab & vbTab & vbTab & vbTab & "'', " & vbCrLf &
                " " & vbTab & vbTab & vbTab & vbTab & vbTab & "'DN', " & vbCrLf &
                " " & vbTab & vbTab & vbTab & vbTab & vbTab & "@CODLOJA, " & vbCrLf &
                " " & vbTab & vbTab & vbTab & vbTab & vbTab & "'S') " & vbCrLf &
                " END " & vbCrLf

        ' TK block. Like every block, it inserts at most one row per run, because the NOT EXISTS
        ' test and the INSERT share the same code and store.
        StrScript += " IF EXISTS(SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_DADOS_SANGRIA') AND " & vbCrLf &
            "    NOT EXISTS(SELECT COD_PLANO_CONTAS FROM TB_DADOS_SANGRIA  " & vbCrLf &
                " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "  WHERE  " & vbCrLf &
                " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "  COD_RELACIONADO = '' AND " & vbCrLf &
                " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "  FLG_RELACIONADO = 'TK' AND " & vbCrLf &
                "                             COD_LOJA = @CODLOJA) " & vbCrLf &
                " BEGIN " & vbCrLf &
                " " & vbTab & vbTab & "INSERT INTO TB_DADOS_SANGRIA( " & vbCrLf &
                " " & vbTab & vbTab & vbTab & vbTab & vbTab & "COD_PLANO_CONTAS, " & vbCrLf &
                " " & vbTab & vbTab & vbTab & vbTab & vbTab & "COD_RELACIONADO, " & vbCrLf &
                " " & vbTab & vbTab & vbTab & vbTab & vbTab & "FLG_RELACIONADO, " & vbCrLf &
                " " & vbTab & vbTab & vbTab & vbTab & vbTab & "COD_LOJA, " & vbCrLf &
                " " & vbTab & vbTab & vbTab & vbTab & vbTab & "FLG_PRINCIPAL) " & vbCrLf &
                " " & vbTab & vbTab & vbTab & vbTab & vbTab & "VALUES( " & vbCrLf &
                " " & vbTab & vbTab & vbTab & vbTab & vbTab & "'TK', " & vbCrLf &
                " " & vbTab & vbTab & vbTab & vbTab & vbTab & "'', " & vbCrLf &
                " " & vbTab & vbTab & vbTab & vbTab & vbTab & "'TK', " & vbCrLf &
                " " & vbTab & vbTab & vbTab & vbTab & vbTab & "@CODLOJA, " & vbCrLf &
                " " & vbTab & vbTab & vbTab & vbTab & vbTab & "'S') " & vbCrLf &
                " END " & vbCrLf

        ' RE block. Its lines are indented differently from the earlier blocks, but the text
        ' produced has the same structure.
        StrScript += " IF EXISTS(SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_DADOS_SANGRIA') AND " & vbCrLf &
                "    NOT EXISTS(SELECT COD_PLANO_CONTAS FROM TB_DADOS_SANGRIA  " & vbCrLf &
                                " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "  WHERE  " & vbCrLf &
                                " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "  COD_RELACIONADO = '' AND " & vbCrLf &
                                " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "  FLG_RELACIONADO = 'RE' AND " & vbCrLf &
                                "                              COD_LOJA = @CODLOJA) " & vbCrLf &
                " BEGIN " & vbCrLf &
                " " & vbTab & vbTab & "INSERT INTO TB_DADOS_SANGRIA( " & vbCrLf &
                " " & vbTab & vbTab & vbTab & vbTab & vbTab & "COD_PLANO_CONTAS, " & vbCrLf &
                " " & vbTab & vbTab & vbTab & vbTab & vbTab & "COD_RELACIONADO, " & vbCrLf &
                " " & vbTab & vbTab & vbTab & vbTab & vbTab & "FLG_RELACIONADO, " & vbCrLf &
                " " & vbTab & vbTab & vbTab & vbTab & vbTab & "COD_LOJA, " & vbCrLf &
                " " & vbTab & vbTab & vbTab & vbTab & vbTab & "FLG_PRINCIPAL) " & vbCrLf &
                " " & vbTab & vbTab & vbTab & vbTab & vbTab & "VALUES( " & vbCrLf &
                " " & vbTab & vbTab & vbTab & vbTab & vbTab & "'RE', " & vbCrLf &
                " " & vbTab & vbTab & vbTab & vbTab & vbTab & "'', " & vbCrLf &
                " " & vbTab & vbTab & vbTab & vbTab & vbTab & "'RE', " & vbCrLf &
                " " & vbTab & vbTab & vbTab & vbTab & vbTab & "@CODLOJA, " & vbCrLf &
                " " & vbTab & vbTab & vbTab & vbTab & vbTab & "'S') " & vbCrLf &
                " END " & vbCrLf

        ' CR block, same guard and the same five columns as the others.
        StrScript += " IF EXISTS(SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_DADOS_SANGRIA') AND " & vbCrLf &
                "    NOT EXISTS(SELECT COD_PLANO_CONTAS FROM TB_DADOS_SANGRIA  " & vbCrLf &
                                " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "  WHERE  " & vbCrLf &
                                " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "  COD_RELACIONADO = '' AND " & vbCrLf &
                                " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "  FLG_RELACIONADO = 'CR' AND " & vbCrLf &
                                "                              COD_LOJA = @CODLOJA) " & vbCrLf &
                " BEGIN " & vbCrLf &
                " " & vbTab & vbTab & "INSERT INTO TB_DADOS_SANGRIA( " & vbCrLf &
                " " & vbTab & vbTab & vbTab & vbTab & vbTab & "COD_PLANO_CONTAS, " & vbCrLf &
                " " & vbTab & vbTab & vbTab & vbTab & vbTab & "COD_RELACIONADO, " & vbCrLf &
                " " & vbTab & vbTab & vbTab & vbTab & vbTab & "FLG_RELACIONADO, " & vbCrLf &
                " " & vbTab & vbTab & vbTab & vbTab & vbTab & "COD_LOJA, " & vbCrLf &
                " " & vbTab & vbTab & vbTab & vbTab & vbTab & "FLG_PRINCIPAL) " & vbCrLf &
                " " & vbTab & vbTab & vbTab & vbTab & vbTab & "VALUES( " & vbCrLf &
                " " & vbTab & vbTab & vbTab & vbTab & vbTab & "'CR', " & vbCrLf &
                " " & vbTab & vbTab & vbTab & vbTab & vbTab & "'', " & vbCrLf &
                " " & vbTab & vbTab & vbTab & vbTab & vbTab & "'CR', " & vbCrLf &
                " " & vbTab & vbTab & vbTab & vbTab & vbTab & "@CODLOJA, " & vbCrLf &
                " " & vbTab & vbTab & vbTab & vbTab & vbTab & "'S') " & vbCrLf &
                " END " & vbCrLf

        ' PX is the last block appended, so it is the last to run when the whole string is
        ' executed as one batch.
        StrScript += " IF EXISTS(SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_DADOS_SANGRIA') AND " & vbCrLf &
                "    NOT EXISTS(SELECT COD_PLANO_CONTAS FROM TB_DADOS_SANGRIA  " & vbCrLf &
                                " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "  WHERE  " & vbCrLf &
                                " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "  COD_RELACIONADO = '' AND " & vbCrLf &
                                " " & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "  FLG_RELACIONADO = 'PX' AND " & vbCrLf &
                                "                              COD_LOJA = @CODLOJA) " & vbCrLf &
                " BEGIN " & vbCrLf &
                " " & vbTab & vbTab & "INSERT INTO TB_DADOS_SANGRIA( " & vbCrLf &
                " " & vbTab & vbTab & vbTab & vbTab & vbTab & "COD_PLANO_CONTAS, " & vbCrLf &
                " " & vbTab & vbTab & vbTab & vbTab & vbTab & "COD_RELACIONADO, " & vbCrLf &
                " " & vbTab & vbTab & vbTab & vbTab & vbTab & "FLG_RELACIONADO, " & vbCrLf &
                " " & vbTab & vbTab & vbTab & vbTab & vbTab & "COD_LOJA, " & vbCrLf &
                " " & vbTab & vbTab & vbTab & vbTab & vbTab & "FLG_PRINCIPAL) " & vbCrLf &
                " " & vbTab & vbTab & vbTab & vbTab & vbTab & "VALUES( " & vbCrLf &
                " " & vbTab & vbTab & vbTab & vbTab & vbTab & "'PX', " & vbCrLf &
                " " & vbTab & vbTab & vbTab & vbTab & vbTab & "'', " & vbCrLf &
                " " & vbTab & vbTab & vbTab & vbTab & vbTab & "'PX', " & vbCrLf &
                " " & vbTab & vbTab & vbTab & vbTab & vbTab & "@CODLOJA, " & vbCrLf &
                " " & vbTab & vbTab & vbTab & vbTab & vbTab & "'S') " & vbCrLf &
                " END " & vbCrLf

        ' The returned text holds no value for @CODLOJA. Executing it without declaring or binding
        ' that parameter makes the server reject the batch.
        Return StrScript


    End Function
#Region " - Down - "
    Public Shared Function Alimenta_Down() As String
        Try

            Dim StrScript As String = "" &
                    " IF NOT EXISTS(SELECT COD_LOJA FROM TB_DOWN WHERE COD_LOJA = @CODLOJA) AND @CODLOJA <> '' " & vbCrLf &
                    " BEGIN " & vbCrLf &
                    "       INSERT INTO TB_DOWN(COD_LOJA) VALUES (@CODLOJA) " & vbCrLf &
                    " END " & vbCrLf

            Return StrScript

        Catch ex As Exception
            ' On any exception the caller receives String.Empty instead of a script, so the result
            ' can be empty text rather than an error.
            Return String.Empty
        End Try

    End Function
#End Region
#Region " - Ecommerce - "
    ''' <summary>
    ''' Builds the TB_ECOMMERCE_CONFIG seed from the enumeCommerce enum rather than from literal
    ''' SQL. Adding a member to the enum adds one more UpdateInsertDefault entry to the list without
    ''' any change to this function. Each member becomes one entry holding five column/value pairs,
    ''' and UpdateInsertDefault.StringInsert turns the whole list into the returned text.
    ''' </summary>
    Public Shared Function Alimenta_eCommerce_Config() As String

        Dim lUpdates As New List(Of UpdateInsertDefault)
        ' Enum.GetValues returns the members ordered by their underlying values, so entries are
        ' added in that order, not alphabetically by name.
        For Each stp As enumeCommerce In [System].Enum.GetValues(GetType(enumeCommerce))
            ' The new entry is always the last item, so lUpdates(lUpdates.Count - 1) in the lines
            ' below addresses it.
            lUpdates.Add(New UpdateInsertDefault)
            ' COD_ECOMMERCE takes the member's EnumDescription text passed through
            ' objSTR.QuotedStr with True. It is the only pair given a third argument: a SQL
            ' condition pairing the store with this member's code, which ties the entry to that
            ' store and that code.
            lUpdates(lUpdates.Count - 1).AddRegistro("COD_ECOMMERCE", objSTR.QuotedStr(EnumDescription(stp), True), "COD_LOJA = @CODLOJA AND COD_ECOMMERCE = " & objSTR.QuotedStr(EnumDescription(stp), True))
            ' The description is the member's identifier, upper-cased and wrapped in single
            ' quotes, and does not depend on EnumDescription. For example, a member named Abc is
            ' stored as 'ABC'.
            lUpdates(lUpdates.Count - 1).AddRegistro("DSC_ECOMMERCE", "'" & stp.ToString.ToUpper & "'")
            ' Every entry starts with STATUS_ECOMMERCE set to 'I'.
            lUpdates(lUpdates.Count - 1).AddRegistro("STATUS_ECOMMERCE", "'I'")
            ' @CODLOJA here and GETDATE() below are passed unquoted, so they stay as SQL
            ' expressions resolved by the server. The quoted values above are literals.
            lUpdates(lUpdates.Count - 1).AddRegistro("COD_LOJA", "@CODLOJA")
            lUpdates(lUpdates.Count - 1).AddRegistro("DTA_ULT_ALTERACAO", "GETDATE()")
        Next

        ' The table name, the store condition COD_LOJA = @CODLOJA, the flag True and the whole
        ' list go to UpdateInsertDefault.StringInsert, whose text is returned unchanged.
        Dim strPoduto As String = UpdateInsertDefault.StringInsert("TB_ECOMMERCE_CONFIG", "COD_LOJA = @CODLOJA", True, lUpdates)

        Return strPoduto

    End Function

#End Region
    Public Shared Function Alimenta_Estado_Titulo() As String
        Try

            ' The three INSERT statements sit inside one BEGIN...END under a single COUNT(*) = 0
            ' test. The count is checked once before all three run, not before each one.
            Dim StrScript As String = "" &
                    " IF ((SELECT COUNT(*) FROM TB_ESTADO_TITULO) = 0 ) " & vbCrLf &
                    " BEGIN " & vbCrLf &
                        vbTab & "         insert into TB_ESTADO_TITULO( " & vbCrLf &
                        vbTab & "         COD_ESTADO_TITULO, " & vbCrLf &
                        vbTab & "         DSC_ESTADO_TITULO) " & vbCrLf &
                        "            VALUES " & vbCrLf &
                        vbTab & "         ('E',  " & vbCrLf &
                        "          'Encargo') " & vbCrLf &
                        " " & vbCrLf &
                        vbTab & "         insert into TB_ESTADO_TITULO( " & vbCrLf &
                        vbTab & "         COD_ESTADO_TITULO, " & vbCrLf &
                        vbTab & "         DSC_ESTADO_TITULO) " & vbCrLf &
                        "                VALUES " & vbCrLf &
                        vbTab & "         ('S',  " & vbCrLf &
                        "          'Saldo') " & vbCrLf &
                        " " & vbCrLf &
                        vbTab & "         insert into TB_ESTADO_TITULO( " & vbCrLf &
                        vbTab & "         COD_ESTADO_TITULO, " & vbCrLf &
                        vbTab & "         DSC_ESTADO_TITULO) " & vbCrLf &
                        vbTab & "               VALUES( " & vbCrLf &
                        "         'T',  " & vbCrLf &
                        "         'Titulo') " & vbCrLf &
                        " END " & vbCrLf

            Return StrScript

        Catch ex As Exception
            ' As in Alimenta_Down, any exception yields String.Empty instead of the script.
            Return String.Empty
        End Try

    End Function
End Class
