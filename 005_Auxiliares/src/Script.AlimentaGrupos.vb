' Builds T-SQL seed scripts as strings for four reference tables: commission groups, product
' groups, yearly ICMS percentages, and fiscal printers per store. Each shared function
' concatenates one guarded block per row and returns the text without touching the database, so
' the caller must execute it. The functions share no state, so they can be called in any order.
' Most blocks follow the IF NOT EXISTS … BEGIN INSERT … END shape, which makes a script rerunnable
' because a second run adds nothing. The ICMS script alone adds an ELSE branch that rewrites
' existing rows, and the printer script depends on a @CODLOJA value supplied when the text is
' executed.
Partial Public Class Script

#Region "Grupo Comissão"
    ''' <summary>
    ''' Returns one batch that seeds five commission groups, codes G1 to G5, in TB_GRUPO_COMISSAO.
    ''' Each code gets its own existence check, so running the script against a table that already
    ''' holds G1 and G3 inserts only G2, G4 and G5. Existing rows are not updated, so changing a
    ''' description here has no effect on a database where that code is already present.
    ''' </summary>
    Public Shared Function Alimenta_Grupo_Comissao() As String
        ' Accumulates the script; the first block assigns with = and later ones append with +=, so
        ' this empty starting value is simply replaced.
        Dim strRet As String = ""

        ' >> Vendedor Nível 1
        strRet = " If Not EXISTS (Select COD_GRUPO_COMISSAO FROM TB_GRUPO_COMISSAO WHERE COD_GRUPO_COMISSAO = 'G1') " & vbCrLf
        ' BEGIN/END wraps the INSERT so the IF governs it as one block. Every fragment ends in a
        ' space and vbCrLf so that END and the next IF never run together when the blocks are
        ' concatenated.
        strRet += " BEGIN " & vbCrLf
        ' The column list names three columns, so any other column in TB_GRUPO_COMISSAO must allow
        ' nulls or have a default for this insert to succeed.
        strRet += " " & vbTab & vbTab & "INSERT INTO TB_GRUPO_COMISSAO( " & vbCrLf
        strRet += " " & vbTab & vbTab & vbTab & vbTab & vbTab & "COD_GRUPO_COMISSAO, " & vbCrLf
        strRet += " " & vbTab & vbTab & vbTab & vbTab & vbTab & "DSC_GRUPO_COMISSAO, " & vbCrLf
        ' DTA_ULT_ALTERACAO is filled from the server clock through GETDATE() when the script
        ' runs, not when this string is built.
        strRet += " " & vbTab & vbTab & vbTab & vbTab & vbTab & "DTA_ULT_ALTERACAO) " & vbCrLf
        ' The VALUES list must keep the same order as the column list above: code, description,
        ' date.
        strRet += " " & vbTab & vbTab & vbTab & vbTab & vbTab & "VALUES( " & vbCrLf
        strRet += " " & vbTab & vbTab & vbTab & vbTab & vbTab & "'G1', " & vbCrLf
        ' Descriptions are literal text embedded in the SQL, so any description added here that
        ' contains a single quote must have it doubled, or the generated batch will not parse.
        strRet += " " & vbTab & vbTab & vbTab & vbTab & vbTab & "'VENDEDOR NÍVEL 1', " & vbCrLf
        strRet += " " & vbTab & vbTab & vbTab & vbTab & vbTab & "GETDATE()) " & vbCrLf
        ' END closes the G1 block; each following group repeats the whole IF/BEGIN/INSERT/END
        ' unit, changing only the code and the description.
        strRet += " END " & vbCrLf

        ' >> Vendedor Nível 2
        strRet += " IF NOT EXISTS (SELECT COD_GRUPO_COMISSAO FROM TB_GRUPO_COMISSAO WHERE COD_GRUPO_COMISSAO = 'G2') " & vbCrLf
        strRet += " BEGIN " & vbCrLf
        strRet += " " & vbTab & vbTab & "INSERT INTO TB_GRUPO_COMISSAO( " & vbCrLf
        strRet += " " & vbTab & vbTab & vbTab & vbTab & vbTab & "COD_GRUPO_COMISSAO, " & vbCrLf
        strRet += " " & vbTab & vbTab & vbTab & vbTab & vbTab & "DSC_GRUPO_COMISSAO, " & vbCrLf
        strRet += " " & vbTab & vbTab & vbTab & vbTab & vbTab & "DTA_ULT_ALTERACAO) " & vbCrLf
        strRet += " " & vbTab & vbTab & vbTab & vbTab & vbTab & "VALUES( " & vbCrLf
        strRet += " " & vbTab & vbTab & vbTab & vbTab & vbTab & "'G2', " & vbCrLf
        ' G2 differs from G1 only in its code and in the level number in its description.
        strRet += " " & vbTab & vbTab & vbTab & vbTab & vbTab & "'VENDEDOR NÍVEL 2', " & vbCrLf
        strRet += " " & vbTab & vbTab & vbTab & vbTab & vbTab & "GETDATE()) " & vbCrLf
        strRet += " END " & vbCrLf

        ' >> Caixas
        strRet += " IF NOT EXISTS (SELECT COD_GRUPO_COMISSAO FROM TB_GRUPO_COMISSAO WHERE COD_GRUPO_COMISSAO = 'G3') " & vbCrLf
        strRet += " BEGIN " & vbCrLf
        strRet += " " & vbTab & vbTab & "INSERT INTO TB_GRUPO_COMISSAO( " & vbCrLf
        strRet += " " & vbTab & vbTab & vbTab & vbTab & vbTab & "COD_GRUPO_COMISSAO, " & vbCrLf
        strRet += " " & vbTab & vbTab & vbTab & vbTab & vbTab & "DSC_GRUPO_COMISSAO, " & vbCrLf
        strRet += " " & vbTab & vbTab & vbTab & vbTab & vbTab & "DTA_ULT_ALTERACAO) " & vbCrLf
        strRet += " " & vbTab & vbTab & vbTab & vbTab & vbTab & "VALUES( " & vbCrLf
        strRet += " " & vbTab & vbTab & vbTab & vbTab & vbTab & "'G3', " & vbCrLf
        strRet += " " & vbTab & vbTab & vbTab & vbTab & vbTab & "'CAIXAS', " & vbCrLf
        strRet += " " & vbTab & vbTab & vbTab & vbTab & vbTab & "GETDATE()) " & vbCrLf
        strRet += " END " & vbCrLf

        ' >> Chefia
        strRet += " IF NOT EXISTS (SELECT COD_GRUPO_COMISSAO FROM TB_GRUPO_COMISSAO WHERE COD_GRUPO_COMISSAO = 'G4') " & vbCrLf
        strRet += " BEGIN " & vbCrLf
        strRet += " " & vbTab & vbTab & "INSERT INTO TB_GRUPO_COMISSAO( " & vbCrLf
        strRet += " " & vbTab & vbTab & vbTab & vbTab & vbTab & "COD_GRUPO_COMISSAO, " & vbCrLf
        strRet += " " & vbTab & vbTab & vbTab & vbTab & vbTab & "DSC_GRUPO_COMISSAO, " & vbCrLf
        strRet += " " & vbTab & vbTab & vbTab & vbTab & vbTab & "DTA_ULT_ALTERACAO) " & vbCrLf
        strRet += " " & vbTab & vbTab & vbTab & vbTab & vbTab & "VALUES( " & vbCrLf
        strRet += " " & vbTab & vbTab & vbTab & vbTab & vbTab & "'G4', " & vbCrLf
        strRet += " " & vbTab & vbTab & vbTab & vbTab & vbTab & "'CHEFIA', " & vbCrLf
        strRet += " " & vbTab & vbTab & vbTab & vbTab & vbTab & "GETDATE()) " & vbCrLf
        strRet += " END " & vbCrLf

        ' >> Apoio
        strRet += " IF NOT EXISTS (SELECT COD_GRUPO_COMISSAO FROM TB_GRUPO_COMISSAO WHERE COD_GRUPO_COMISSAO = 'G5') " & vbCrLf
        strRet += " BEGIN " & vbCrLf
        strRet += " " & vbTab & vbTab & "INSERT INTO TB_GRUPO_COMISSAO( " & vbCrLf
        strRet += " " & vbTab & vbTab & vbTab & vbTab & vbTab & "COD_GRUPO_COMISSAO, " & vbCrLf
        strRet += " " & vbTab & vbTab & vbTab & vbTab & vbTab & "DSC_GRUPO_COMISSAO, " & vbCrLf
        strRet += " " & vbTab & vbTab & vbTab & vbTab & vbTab & "DTA_ULT_ALTERACAO) " & vbCrLf
        strRet += " " & vbTab & vbTab & vbTab & vbTab & vbTab & "VALUES( " & vbCrLf
        strRet += " " & vbTab & vbTab & vbTab & vbTab & vbTab & "'G5', " & vbCrLf
        strRet += " " & vbTab & vbTab & vbTab & vbTab & vbTab & "'APOIO', " & vbCrLf
        strRet += " " & vbTab & vbTab & vbTab & vbTab & vbTab & "GETDATE()) " & vbCrLf
        ' Last group block; the trailing vbCrLf leaves the text ready for more SQL to be appended
        ' after it.
        strRet += " END " & vbCrLf

        ' The result holds five independent IF blocks. If it is split into separate batches, the
        ' split may fall only after an END, because each IF must stay in the same batch as its
        ' BEGIN…END.
        Return strRet

    End Function
#End Region

#Region "Cadastro de Grupo de Produto"
    ''' <summary>
    ''' Seeds TB_GRUPO_PRODUTO with three codes, NE, OU and PO, using the same insert-if-absent
    ''' pattern as the commission groups. Here each block is a single statement built with line
    ''' continuations instead of repeated +=, but the resulting text has the same shape. It guards
    ''' on COD_GRUPO_PRODUTO, inserts code, description and GETDATE(), and changes nothing when the
    ''' code already exists.
    ''' </summary>
    Public Shared Function Alimenta_Grupo_Produto() As String
        ' Overwritten by the NE block; OU and PO are appended after it. The order carries no
        ' dependency because each block checks only its own code.
        Dim strRet As String = ""

        ' >> Grupo de Produto: NE
        strRet = " IF NOT EXISTS(SELECT COD_GRUPO_PRODUTO FROM TB_GRUPO_PRODUTO WHERE COD_GRUPO_PRODUTO = 'NE') " & vbCrLf & _
                 " BEGIN " & vbCrLf & _
                 " INSERT INTO TB_GRUPO_PRODUTO ( " & vbCrLf & _
                 " " & vbTab & vbTab & vbTab & "COD_GRUPO_PRODUTO,  " & vbCrLf & _
                 " " & vbTab & vbTab & vbTab & "DSC_GRUPO_PRODUTO, " & vbCrLf & _
                 " " & vbTab & vbTab & vbTab & "DTA_ULT_ALTERACAO)  " & vbCrLf & _
                 " " & vbTab & vbTab & vbTab & "VALUES (  " & vbCrLf & _
                 " " & vbTab & vbTab & vbTab & "'NE', " & vbCrLf & _
                 " " & vbTab & vbTab & vbTab & "'LISTA NEGATIVA', " & vbCrLf & _
                 " " & vbTab & vbTab & vbTab & "GETDATE()) " & vbCrLf & _
                 " END " & vbCrLf

        ' >> Grupo de Produto: OU
        strRet += " IF NOT EXISTS(SELECT COD_GRUPO_PRODUTO FROM TB_GRUPO_PRODUTO WHERE COD_GRUPO_PRODUTO = 'OU') " & vbCrLf & _
                 " BEGIN " & vbCrLf & _
                 " INSERT INTO TB_GRUPO_PRODUTO ( " & vbCrLf & _
                 " " & vbTab & vbTab & vbTab & "COD_GRUPO_PRODUTO,  " & vbCrLf & _
                 " " & vbTab & vbTab & vbTab & "DSC_GRUPO_PRODUTO, " & vbCrLf & _
                 " " & vbTab & vbTab & vbTab & "DTA_ULT_ALTERACAO)  " & vbCrLf & _
                 " " & vbTab & vbTab & vbTab & "VALUES ( " & vbCrLf & _
                 " " & vbTab & vbTab & vbTab & "'OU', " & vbCrLf & _
                 " " & vbTab & vbTab & vbTab & "'LISTA NEUTRA', " & vbCrLf & _
                 " " & vbTab & vbTab & vbTab & "GETDATE()) " & vbCrLf & _
                 " END " & vbCrLf

        ' >> Grupo de Produto: PO
        strRet += " IF NOT EXISTS(SELECT COD_GRUPO_PRODUTO FROM TB_GRUPO_PRODUTO WHERE COD_GRUPO_PRODUTO = 'PO') " & vbCrLf & _
                 " BEGIN " & vbCrLf & _
                 " INSERT INTO TB_GRUPO_PRODUTO ( " & vbCrLf & _
                 " " & vbTab & vbTab & vbTab & "COD_GRUPO_PRODUTO,  " & vbCrLf & _
                 " " & vbTab & vbTab & vbTab & "DSC_GRUPO_PRODUTO, " & vbCrLf & _
                 " " & vbTab & vbTab & vbTab & "DTA_ULT_ALTERACAO)  " & vbCrLf & _
                 " " & vbTab & vbTab & vbTab & "VALUES ( " & vbCrLf & _
                 " " & vbTab & vbTab & vbTab & "'PO', " & vbCrLf & _
                 " " & vbTab & vbTab & vbTab & "'LISTA POSITIVA', " & vbCrLf & _
                 " " & vbTab & vbTab & vbTab & "GETDATE()) " & vbCrLf & _
                 " END " & vbCrLf


        ' Returns three guarded blocks; an existing NE, OU or PO row keeps whatever description it
        ' already had.
        Return strRet

    End Function
#End Region

#Region "Aliquotas do ICMS (2015 - 2019)"
    ''' <summary>
    ''' Aliquotas do ICMS (2015 - 2019)
    ''' </summary>
    ''' <returns>String com script para inserção/atualização dos valores das aliquotas</returns>
    Public Shared Function Alimenta_ICMS() As String
        ' Unlike the group scripts, each year block is an upsert: it inserts when NRO_ANO is
        ' missing and otherwise updates the two percentages, so rerunning the script resets edited
        ' rows to the values here. PER_DESTINO/PER_ORIGEM move in steps of 20 and each pair adds
        ' to 100: 2015 is 20/80, 2016 is 40/60, 2017 is 60/40, 2018 is 80/20 and 2019 is 100/0.
        ' The INSERT and UPDATE branches repeat the same numbers, so a change to a year must be
        ' made in both places, or the two paths will disagree. Years outside 2015–2019 are neither
        ' inserted nor touched.
        Dim strRet As String = ""

        ' >> 2015
        strRet = " IF NOT EXISTS(SELECT NRO_ANO FROM TB_ICMS WHERE NRO_ANO = '2015') " & vbCrLf & _
                 " BEGIN " & vbCrLf & _
                 " " & vbTab & vbTab & "INSERT INTO TB_ICMS( " & vbCrLf & _
                 " " & vbTab & vbTab & vbTab & vbTab & vbTab & "NRO_ANO,  " & vbCrLf & _
                 " " & vbTab & vbTab & vbTab & vbTab & vbTab & "PER_DESTINO, " & vbCrLf & _
                 " " & vbTab & vbTab & vbTab & vbTab & vbTab & "PER_ORIGEM) " & vbCrLf & _
                 " " & vbTab & vbTab & vbTab & vbTab & vbTab & "VALUES( " & vbCrLf & _
                 " " & vbTab & vbTab & vbTab & vbTab & vbTab & "2015, " & vbCrLf & _
                 " " & vbTab & vbTab & vbTab & vbTab & vbTab & "20, " & vbCrLf & _
                 " " & vbTab & vbTab & vbTab & vbTab & vbTab & "80) " & vbCrLf & _
                 " END " & vbCrLf & _
                 " ELSE " & vbCrLf & _
                 " BEGIN " & vbCrLf & _
                 " " & vbTab & vbTab & "UPDATE TB_ICMS SET  " & vbCrLf & _
                 " " & vbTab & vbTab & vbTab & vbTab & "PER_DESTINO = 20, " & vbCrLf & _
                 " " & vbTab & vbTab & vbTab & vbTab & "PER_ORIGEM = 80 " & vbCrLf & _
                 " " & vbTab & vbTab & vbTab & vbTab & "WHERE " & vbCrLf & _
                 " " & vbTab & vbTab & vbTab & vbTab & "NRO_ANO = 2015 " & vbCrLf & _
                 " END " & vbCrLf

        ' >> 2016
        strRet += " IF NOT EXISTS(SELECT NRO_ANO FROM TB_ICMS WHERE NRO_ANO = '2016') " & vbCrLf & _
                 " BEGIN " & vbCrLf & _
                 " " & vbTab & vbTab & "INSERT INTO TB_ICMS( " & vbCrLf & _
                 " " & vbTab & vbTab & vbTab & vbTab & vbTab & "NRO_ANO,  " & vbCrLf & _
                 " " & vbTab & vbTab & vbTab & vbTab & vbTab & "PER_DESTINO, " & vbCrLf & _
                 " " & vbTab & vbTab & vbTab & vbTab & vbTab & "PER_ORIGEM) " & vbCrLf & _
                 " " & vbTab & vbTab & vbTab & vbTab & vbTab & "VALUES( " & vbCrLf & _
                 " " & vbTab & vbTab & vbTab & vbTab & vbTab & "2016, " & vbCrLf & _
                 " " & vbTab & vbTab & vbTab & vbTab & vbTab & "40, " & vbCrLf & _
                 " " & vbTab & vbTab & vbTab & vbTab & vbTab & "60) " & vbCrLf & _
                 " END " & vbCrLf & _
                 " ELSE " & vbCrLf & _
                 " BEGIN " & vbCrLf & _
                 " " & vbTab & vbTab & "UPDATE TB_ICMS SET  " & vbCrLf & _
                 " " & vbTab & vbTab & vbTab & vbTab & "PER_DESTINO = 40, " & vbCrLf & _
                 " " & vbTab & vbTab & vbTab & vbTab & "PER_ORIGEM = 60 " & vbCrLf & _
                 " " & vbTab & vbTab & vbTab & vbTab & "WHERE " & vbCrLf & _
                 " " & vbTab & vbTab & vbTab & vbTab & "NRO_ANO = 2016 " & vbCrLf & _
                 " END " & vbCrLf

        ' >> 2017
        strRet += " IF NOT EXISTS(SELECT NRO_ANO FROM TB_ICMS WHERE NRO_ANO = '2017') " & vbCrLf & _
                 " BEGIN " & vbCrLf & _
                 " " & vbTab & vbTab & "INSERT INTO TB_ICMS( " & vbCrLf & _
                 " " & vbTab & vbTab & vbTab & vbTab & vbTab & "NRO_ANO,  " & vbCrLf & _
                 " " & vbTab & vbTab & vbTab & vbTab & vbTab & "PER_DESTINO, " & vbCrLf & _
                 " " & vbTab & vbTab & vbTab & vbTab & vbTab & "PER_ORIGEM) " & vbCrLf & _
                 " " & vbTab & vbTab & vbTab & vbTab & vbTab & "VALUES( " & vbCrLf & _
                 " " & vbTab & vbTab & vbTab & vbTab & vbTab & "2017, " & vbCrLf & _
                 " " & vbTab & vbTab & vbTab & vbTab & vbTab & "60, " & vbCrLf & _
                 " " & vbTab & vbTab & vbTab & vbTab & vbTab & "40) " & vbCrLf & _
                 " END " & vbCrLf & _
                 " ELSE " & vbCrLf & _
                 " BEGIN " & vbCrLf & _
                 " " & vbTab & vbTab & "UPDATE TB_ICMS SET  " & vbCrLf & _
                 " " & vbTab & vbTab & vbTab & vbTab & "PER_DESTINO = 60, " & vbCrLf & _
                 " " & vbTab & vbTab & vbTab & vbTab & "PER_ORIGEM = 40 " & vbCrLf & _
                 " " & vbTab & vbTab & vbTab & vbTab & "WHERE " & vbCrLf & _
                 " " & vbTab & vbTab & vbTab & vbTab & "NRO_ANO = 2017 " & vbCrLf & _
                 " END " & vbCrLf

        ' >> 2018
        strRet += " IF NOT EXISTS(SELECT NRO_ANO FROM TB_ICMS WHERE NRO_ANO = '2018') " & vbCrLf & _
                 " BEGIN " & vbCrLf & _
                 " " & vbTab & vbTab & "INSERT INTO TB_ICMS( " & vbCrLf & _
                 " " & vbTab & vbTab & vbTab & vbTab & vbTab & "NRO_ANO,  " & vbCrLf & _
                 " " & vbTab & vbTab & vbTab & vbTab & vbTab & "PER_DESTINO, " & vbCrLf & _
                 " " & vbTab & vbTab & vbTab & vbTab & vbTab & "PER_ORIGEM) " & vbCrLf & _
                 " " & vbTab & vbTab & vbTab & vbTab & vbTab & "VALUES( " & vbCrLf & _
                 " " & vbTab & vbTab & vbTab & vbTab & vbTab & "2018, " & vbCrLf & _
                 " " & vbTab & vbTab & vbTab & vbTab & vbTab & "80, " & vbCrLf & _
                 " " & vbTab & vbTab & vbTab & vbTab & vbTab & "20) " & vbCrLf & _
                 " END " & vbCrLf & _
                 " ELSE " & vbCrLf & _
                 " BEGIN " & vbCrLf & _
                 " " & vbTab & vbTab & "UPDATE TB_ICMS SET  " & vbCrLf & _
                 " " & vbTab & vbTab & vbTab & vbTab & "PER_DESTINO = 80, " & vbCrLf & _
                 " " & vbTab & vbTab & vbTab & vbTab & "PER_ORIGEM = 20 " & vbCrLf & _
                 " " & vbTab & vbTab & vbTab & vbTab & "WHERE " & vbCrLf & _
                 " " & vbTab & vbTab & vbTab & vbTab & "NRO_ANO = 2018 " & vbCrLf & _
                 " END " & vbCrLf

        ' >> 2019
        strRet += " IF NOT EXISTS(SELECT NRO_ANO FROM TB_ICMS WHERE NRO_ANO = '2019') " & vbCrLf & _
                 " BEGIN " & vbCrLf & _
                 " " & vbTab & vbTab & "INSERT INTO TB_ICMS( " & vbCrLf & _
                 " " & vbTab & vbTab & vbTab & vbTab & vbTab & "NRO_ANO,  " & vbCrLf & _
                 " " & vbTab & vbTab & vbTab & vbTab & vbTab & "PER_DESTINO, " & vbCrLf & _
                 " " & vbTab & vbTab & vbTab & vbTab & vbTab & "PER_ORIGEM) " & vbCrLf & _
                 " " & vbTab & vbTab & vbTab & vbTab & vbTab & "VALUES( " & vbCrLf & _
                 " " & vbTab & vbTab & vbTab & vbTab & vbTab & "2019, " & vbCrLf & _
                 " " & vbTab & vbTab & vbTab & vbTab & vbTab & "100, " & vbCrLf & _
                 " " & vbTab & vbTab & vbTab & vbTab & vbTab & "0) " & vbCrLf & _
                 " END " & vbCrLf & _
                 " ELSE " & vbCrLf & _
                 " BEGIN " & vbCrLf & _
                 " " & vbTab & vbTab & "UPDATE TB_ICMS SET  " & vbCrLf & _
                 " " & vbTab & vbTab & vbTab & vbTab & "PER_DESTINO = 100, " & vbCrLf & _
                 " " & vbTab & vbTab & vbTab & vbTab & "PER_ORIGEM = 0 " & vbCrLf & _
                 " " & vbTab & vbTab & vbTab & vbTab & "WHERE " & vbCrLf & _
                 " " & vbTab & vbTab & vbTab & vbTab & "NRO_ANO = 2019 " & vbCrLf & _
                 " END " & vbCrLf

        ' Five IF…ELSE blocks, one per year, in ascending order. Each block keys on its own year,
        ' so the order does not affect the outcome.
        Return strRet

    End Function
#End Region

#Region "Cadastro de Impressora"
    ''' <summary>
    ''' Seeds TB_IMPRESSORAS_FISCAL with five printer entries, codes '6', '7', 'N', 'T' and '0',
    ''' scoped to a store. The existence check uses both COD_IMPRESSORAS_FISCAL and COD_LOJA, so the
    ''' same code can exist once per store, and running the script for one store leaves the rows of
    ''' other stores untouched. Rows already present for that store are not updated.
    ''' </summary>
    Public Shared Function Alimenta_Impressora() As String
        ' Any exception raised while building the text is caught and turned into an empty string.
        ' Callers therefore see failure only as an empty result, never as an exception from this
        ' function.
        Try

            ' Every block references @CODLOJA but the text never declares it. The caller must
            ' execute it as a parameterized command or prepend a declaration; otherwise SQL Server
            ' rejects the batch for an undeclared variable.
            Dim strRet As String = ""

            '>> 6-MP2000
            strRet = " IF NOT EXISTS(SELECT COD_IMPRESSORAS_FISCAL FROM TB_IMPRESSORAS_FISCAL WHERE COD_IMPRESSORAS_FISCAL = '6' AND COD_LOJA = @CODLOJA) " & vbCrLf & _
                     " BEGIN " & vbCrLf & _
                     vbTab & "INSERT INTO TB_IMPRESSORAS_FISCAL( " & vbCrLf & _
                     vbTab & "COD_IMPRESSORAS_FISCAL, " & vbCrLf & _
                     vbTab & "DSC_IMPRESSORAS_FISCAL, " & vbCrLf & _
                     vbTab & "DSC_COMPLEMENTO, " & vbCrLf & _
                     vbTab & "DSC_AUXILIAR, " & vbCrLf & _
                     vbTab & "COD_LOJA, " & vbCrLf & _
                     vbTab & "DTA_ULT_ALTERACAO) " & vbCrLf & _
                     vbTab & "VALUES( " & vbCrLf & _
                     vbTab & "'6',  " & vbCrLf & _
                     vbTab & "'Bematech MP2000',  " & vbCrLf & _
                     vbTab & "'S',  " & vbCrLf & _
                     vbTab & "'9600;8;0;0;16393',  " & vbCrLf & _
                     vbTab & "@CODLOJA,  " & vbCrLf & _
                     vbTab & "GETDATE()) " & vbCrLf & _
                     " END " & vbCrLf

            '>> 7-Daruma FS600
            strRet += "IF NOT EXISTS(SELECT COD_IMPRESSORAS_FISCAL FROM TB_IMPRESSORAS_FISCAL WHERE COD_IMPRESSORAS_FISCAL = '7' AND COD_LOJA = @CODLOJA) " & vbCrLf & _
                     "BEGIN " & vbCrLf & _
                     vbTab & "INSERT INTO TB_IMPRESSORAS_FISCAL( " & vbCrLf & _
                     vbTab & "COD_IMPRESSORAS_FISCAL, " & vbCrLf & _
                     vbTab & "DSC_IMPRESSORAS_FISCAL, " & vbCrLf & _
                     vbTab & "DSC_COMPLEMENTO, " & vbCrLf & _
                     vbTab & "DSC_AUXILIAR, " & vbCrLf & _
                     vbTab & "COD_LOJA, " & vbCrLf & _
                     vbTab & "DTA_ULT_ALTERACAO) " & vbCrLf & _
                     vbTab & "VALUES( " & vbCrLf & _
                     vbTab & "'7',  " & vbCrLf & _
                     vbTab & "'Daruma FS600',  " & vbCrLf & _
                     vbTab & "'S',  " & vbCrLf & _
                     vbTab & "'9600;8;0;0;16393',  " & vbCrLf & _
                     vbTab & "@CODLOJA,  " & vbCrLf & _
                     vbTab & "GETDATE()) " & vbCrLf & _
                     "END " & vbCrLf

            '>> N-Nota Fiscal
            strRet += "IF NOT EXISTS(SELECT COD_IMPRESSORAS_FISCAL FROM TB_IMPRESSORAS_FISCAL WHERE COD_IMPRESSORAS_FISCAL = 'N' AND COD_LOJA = @CODLOJA) " & vbCrLf & _
                     "BEGIN " & vbCrLf & _
                     vbTab & "INSERT INTO TB_IMPRESSORAS_FISCAL( " & vbCrLf & _
                     vbTab & "COD_IMPRESSORAS_FISCAL, " & vbCrLf & _
                     vbTab & "DSC_IMPRESSORAS_FISCAL, " & vbCrLf & _
                     vbTab & "DSC_COMPLEMENTO, " & vbCrLf & _
                     vbTab & "DSC_AUXILIAR, " & vbCrLf & _
                     vbTab & "COD_LOJA, " & vbCrLf & _
                     vbTab & "DTA_ULT_ALTERACAO) " & vbCrLf & _
                     vbTab & "VALUES( " & vbCrLf & _
                     vbTab & "'N',  " & vbCrLf & _
                     vbTab & "'Nota Fiscal',  " & vbCrLf & _
                     vbTab & "'',  " & vbCrLf & _
                     vbTab & "'',  " & vbCrLf & _
                     vbTab & "@CODLOJA,  " & vbCrLf & _
                     vbTab & "GETDATE()) " & vbCrLf & _
                     "END " & vbCrLf

            '>> T-Sweda 99
            strRet += "IF NOT EXISTS(SELECT COD_IMPRESSORAS_FISCAL FROM TB_IMPRESSORAS_FISCAL WHERE COD_IMPRESSORAS_FISCAL = 'T' AND COD_LOJA = @CODLOJA) " & vbCrLf & _
                     "BEGIN " & vbCrLf & _
                     vbTab & "INSERT INTO TB_IMPRESSORAS_FISCAL( " & vbCrLf & _
                     vbTab & "COD_IMPRESSORAS_FISCAL, " & vbCrLf & _
                     vbTab & "DSC_IMPRESSORAS_FISCAL, " & vbCrLf & _
                     vbTab & "DSC_COMPLEMENTO, " & vbCrLf & _
                     vbTab & "DSC_AUXILIAR, " & vbCrLf & _
                     vbTab & "COD_LOJA, " & vbCrLf & _
                     vbTab & "DTA_ULT_ALTERACAO) " & vbCrLf & _
                     vbTab & "VALUES( " & vbCrLf & _
                     vbTab & "'T',  " & vbCrLf & _
                     vbTab & "'Sweda 99',  " & vbCrLf & _
                     vbTab & "'S',  " & vbCrLf & _
                     vbTab & "'9600;8;0;0;8209',  " & vbCrLf & _
                     vbTab & "@CODLOJA,  " & vbCrLf & _
                     vbTab & "GETDATE()) " & vbCrLf & _
                     "END " & vbCrLf

            '>> 0-NFCE \ SAT
            strRet += "IF NOT EXISTS(SELECT COD_IMPRESSORAS_FISCAL FROM TB_IMPRESSORAS_FISCAL WHERE COD_IMPRESSORAS_FISCAL = '0' AND COD_LOJA = @CODLOJA) " & vbCrLf & _
                     "BEGIN " & vbCrLf & _
                     vbTab & "INSERT INTO TB_IMPRESSORAS_FISCAL( " & vbCrLf & _
                     vbTab & "COD_IMPRESSORAS_FISCAL, " & vbCrLf & _
                     vbTab & "DSC_IMPRESSORAS_FISCAL, " & vbCrLf & _
                     vbTab & "DSC_COMPLEMENTO, " & vbCrLf & _
                     vbTab & "DSC_AUXILIAR, " & vbCrLf & _
                     vbTab & "COD_LOJA, " & vbCrLf & _
                     vbTab & "DTA_ULT_ALTERACAO) " & vbCrLf & _
                     vbTab & "VALUES( " & vbCrLf & _
                     vbTab & "'0',  " & vbCrLf & _
                     vbTab & "'NFCE \ SAT',  " & vbCrLf & _
                     vbTab & "'S',  " & vbCrLf & _
                     vbTab & "'9600;8;0;0;1',  " & vbCrLf & _
                     vbTab & "@CODLOJA,  " & vbCrLf & _
                     vbTab & "GETDATE()) " & vbCrLf & _
                     "END " & vbCrLf

            ' Returns five guarded inserts. Codes '6', '7', 'T' and '0' carry 'S' in
            ' DSC_COMPLEMENTO and a semicolon-separated value in DSC_AUXILIAR that differs between
            ' entries only in its last field. Code 'N' stores empty strings in both columns. These
            ' values are written verbatim and are not parsed or checked here.
            Return strRet

        Catch ex As Exception
            ' Reached only if building the string throws; the empty string is the sole failure
            ' signal the caller receives.
            Return String.Empty
        End Try


    End Function
#End Region

End Class
