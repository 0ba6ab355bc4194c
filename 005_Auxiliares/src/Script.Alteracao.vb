' Builds T-SQL script text for SQL Server as plain strings and never runs it; whoever calls these
' functions receives the text and executes it. The Alimenta_* functions return seeding blocks that
' fill lookup tables (tax codes, states, units, a master user and placeholder rows), each guarded
' by an IF so that running the text again does not duplicate rows. Alteracao assembles one large
' schema-change script. It first declares shared T-SQL variables and then appends the output of a
' fixed sequence of Alt* fragment builders, so the order of those calls is the order in which the
' statements run. AltAcessos, AltBanco and AltBrindePremio each test the sys catalog views before
' dropping or altering anything, so the script can be applied repeatedly to databases at different
' stages.
Partial Public Class Script

    ''' <summary>
    ''' Returns one IF block that inserts the five COD_TRIBUTACAO codes F, I, N, S and T with their
    ''' descriptions. The guard is all-or-nothing: if TB_TRIBUTACAO holds even one row, none of the
    ''' five inserts run. A table that already contains only 'I' will therefore not receive 'F',
    ''' 'N', 'S' or 'T' from this script.
    ''' </summary>
    Public Shared Function Alimenta_Tributacao() As String

        ' Holds the generated script; on an exception it becomes String.Empty, so the caller gets
        ' no SQL for this part rather than an error text.
        Dim _retStr As String

        Try

            ' The vbTab and vbCrLf pieces only lay out the generated script for reading, and SQL
            ' Server ignores this whitespace, so they can be edited freely as long as a space or
            ' line break still separates adjacent tokens. The five INSERTs sit between BEGIN and
            ' END so that all of them depend on the single COUNT(*) = 0 test. Each INSERT names
            ' only COD_TRIBUTACAO and DSC_TRIBUTACAO, so any other column of TB_TRIBUTACAO must
            ' accept NULL or have a default for these rows to go in.
            _retStr = "IF ((SELECT COUNT(*) FROM TB_TRIBUTACAO) = 0) " & vbCrLf &
                      "BEGIN " & vbCrLf &
                      vbTab & vbTab & "INSERT INTO TB_TRIBUTACAO( " & vbCrLf &
                      vbTab & vbTab & "COD_TRIBUTACAO, " &
                      " " & vbCrLf &
                      vbTab & vbTab & "DSC_TRIBUTACAO)" & vbCrLf &
                      vbTab & vbTab & "VALUES( " & vbCrLf &
                      vbTab & vbTab & "'F', " &
                      " " & vbCrLf &
                      vbTab & vbTab & "'SUBSTITUIÇÃO - FONTE') " & vbCrLf &
                      " " & vbCrLf &
                      vbTab & vbTab & "INSERT INTO TB_TRIBUTACAO( " & vbCrLf &
                      vbTab & vbTab & "COD_TRIBUTACAO, " &
                      " " & vbCrLf &
                      vbTab & vbTab & "DSC_TRIBUTACAO)" & vbCrLf &
                      vbTab & vbTab & "VALUES( " & vbCrLf &
                      vbTab & vbTab & "'I', " &
                      " " & vbCrLf &
                      vbTab & vbTab & "'ISENTO') " & vbCrLf &
                      " " & vbCrLf &
                      vbTab & vbTab & "INSERT INTO TB_TRIBUTACAO( " & vbCrLf &
                      vbTab & vbTab & "COD_TRIBUTACAO, " &
                      " " & vbCrLf &
                      vbTab & vbTab & "DSC_TRIBUTACAO)" & vbCrLf &
                      vbTab & vbTab & "VALUES( " & vbCrLf &
                      vbTab & vbTab & "'N', " &
                      " " & vbCrLf &
                      vbTab & vbTab & "'NÃO TRIBUTADO') " & vbCrLf &
                      " " & vbCrLf &
                      vbTab & vbTab & "INSERT INTO TB_TRIBUTACAO( " & vbCrLf &
                      vbTab & vbTab & "COD_TRIBUTACAO, " &
                      " " & vbCrLf &
                      vbTab & vbTab & "DSC_TRIBUTACAO)" & vbCrLf &
                      vbTab & vbTab & "VALUES( " & vbCrLf &
                     vbTab & vbTab & "'S', " &
                     " " & vbCrLf &
                     vbTab & vbTab & "'ISS') " & vbCrLf &
                     " " & vbCrLf &
                      vbTab & vbTab & "INSERT INTO TB_TRIBUTACAO( " & vbCrLf &
                      vbTab & vbTab & "COD_TRIBUTACAO, " &
                      " " & vbCrLf &
                      vbTab & vbTab & "DSC_TRIBUTACAO)" & vbCrLf &
                      vbTab & vbTab & "VALUES( " & vbCrLf &
                     vbTab & vbTab & "'T', " &
                     " " & vbCrLf &
                     vbTab & vbTab & "'TRIBUTADO') " & vbCrLf &
                      "END " & vbCrLf
        Catch ex As Exception

            ' The method returns String.Empty on failure instead of rethrowing, so a caller that
            ' concatenates several Alimenta_* results simply gets no text for this table.
            _retStr = String.Empty

        End Try

        Return _retStr

    End Function

    ''' <summary>
    ''' Returns 27 IF/ELSE blocks, one per state abbreviation, each keyed on the UF column. Unlike
    ''' the count-guarded seeds, each block is independent. A missing state is inserted with UF,
    ''' DSC_UF and COD_UF, while an existing one only has COD_UF overwritten. The script thus fills
    ''' gaps and corrects codes without touching DSC_UF.
    ''' </summary>
    Public Shared Function Alimenta_Uf() As String

        Dim _retStr As String

        Try

            ' Example: if TB_UF already contains 'AC' with some other COD_UF, NOT EXISTS is false,
            ' the ELSE branch runs and COD_UF becomes '12', while DSC_UF keeps whatever text the
            ' row had. If 'AC' is absent, the row ('AC', 'ACRE', '12') is inserted instead. The
            ' UPDATE's WHERE matches on UF, so it touches every row with that abbreviation.
            _retStr = " IF NOT EXISTS (SELECT UF FROM TB_UF WHERE UF = 'AC') " & vbCrLf &
                      " BEGIN " & vbCrLf &
                      " " & vbTab & " INSERT INTO TB_UF  " & vbCrLf &
                      " " & vbTab & vbTab & "     (UF,  DSC_UF, COD_UF) VALUES  " & vbCrLf &
                      " " & vbTab & vbTab & "     ('AC',  'ACRE', '12') " & vbCrLf &
                      " END " & vbCrLf &
                      " ELSE " & vbCrLf &
                      " BEGIN " & vbCrLf &
                      " " & vbTab & vbTab & "UPDATE TB_UF SET " & vbCrLf &
                      " " & vbTab & vbTab & "COD_UF = '12' " & vbCrLf &
                      " " & vbTab & vbTab & "WHERE  " & vbCrLf &
                      " " & vbTab & vbTab & "UF = 'AC' " & vbCrLf &
                      " END " & vbCrLf

            ' Each following block is appended with _retStr & ..., so the blocks run one after
            ' another in the order written here. Every block ends with vbCrLf, which keeps the
            ' next " IF" on its own line.
            _retStr = _retStr & " IF NOT EXISTS (SELECT UF FROM TB_UF WHERE UF = 'AL') " & vbCrLf &
                      " BEGIN " & vbCrLf &
                      " " & vbTab & vbTab & "INSERT INTO TB_UF  " & vbCrLf &
                      " " & vbTab & vbTab & vbTab & "    (UF,  DSC_UF, COD_UF) VALUES  " & vbCrLf &
                      " " & vbTab & vbTab & vbTab & "    ('AL',  'ALAGOAS', '27') " & vbCrLf &
                      " END " & vbCrLf &
                      " ELSE " & vbCrLf &
                      " BEGIN " & vbCrLf &
                      " " & vbTab & vbTab & "UPDATE TB_UF SET " & vbCrLf &
                      " " & vbTab & vbTab & "COD_UF = '27' " & vbCrLf &
                      " " & vbTab & vbTab & "WHERE  " & vbCrLf &
                      " " & vbTab & vbTab & "UF = 'AL' " & vbCrLf &
                      " END " & vbCrLf

            _retStr = _retStr & " IF NOT EXISTS (SELECT UF FROM TB_UF WHERE UF = 'AM') " & vbCrLf &
                      " BEGIN " & vbCrLf &
                      " " & vbTab & vbTab & "INSERT INTO TB_UF  " & vbCrLf &
                      " " & vbTab & vbTab & vbTab & "    (UF,  DSC_UF, COD_UF) VALUES  " & vbCrLf &
                      " " & vbTab & vbTab & vbTab & "    ('AM',  'AMAZONAS', '13') " & vbCrLf &
                      " END " & vbCrLf &
                      " ELSE " & vbCrLf &
                      " BEGIN " & vbCrLf &
                      " " & vbTab & vbTab & "UPDATE TB_UF SET " & vbCrLf &
                      " " & vbTab & vbTab & "COD_UF = '13' " & vbCrLf &
                      " " & vbTab & vbTab & "WHERE  " & vbCrLf &
                      " " & vbTab & vbTab & "UF = 'AM' " & vbCrLf &
                      " END " & vbCrLf

            ' The state names are ordinary (non-N) string literals, so accented characters such as
            ' the one in 'AMAPÁ' are stored through the database's code page for VARCHAR columns
            ' rather than as Unicode.
            _retStr = _retStr & " IF NOT EXISTS (SELECT UF FROM TB_UF WHERE UF = 'AP') " & vbCrLf &
                      " BEGIN " & vbCrLf &
                      " " & vbTab & " INSERT INTO TB_UF  " & vbCrLf &
                      " " & vbTab & vbTab & "     (UF,  DSC_UF, COD_UF ) VALUES  " & vbCrLf &
                      " " & vbTab & vbTab & "     ('AP',  'AMAPÁ', '16') " & vbCrLf &
                      " END " & vbCrLf &
                      " ELSE " & vbCrLf &
                      " BEGIN " & vbCrLf &
                      " " & vbTab & vbTab & "UPDATE TB_UF SET " & vbCrLf &
                      " " & vbTab & vbTab & "COD_UF = '16' " & vbCrLf &
                      " " & vbTab & vbTab & "WHERE  " & vbCrLf &
                      " " & vbTab & vbTab & "UF = 'AP' " & vbCrLf &
                      " END " & vbCrLf

            _retStr = _retStr & " IF NOT EXISTS (SELECT UF FROM TB_UF WHERE UF = 'BA') " & vbCrLf &
                      " BEGIN " & vbCrLf &
                      " " & vbTab & vbTab & "INSERT INTO TB_UF  " & vbCrLf &
                      " " & vbTab & vbTab & vbTab & "    (UF,  DSC_UF, COD_UF) VALUES  " & vbCrLf &
                      " " & vbTab & vbTab & vbTab & "    ('BA',  'BAHIA', '29')  " & vbCrLf &
                      " END " & vbCrLf &
                      " ELSE " & vbCrLf &
                      " BEGIN " & vbCrLf &
                      " " & vbTab & vbTab & "UPDATE TB_UF SET " & vbCrLf &
                      " " & vbTab & vbTab & "COD_UF = '29' " & vbCrLf &
                      " " & vbTab & vbTab & "WHERE  " & vbCrLf &
                      " " & vbTab & vbTab & "UF = 'BA' " & vbCrLf &
                      " END " & vbCrLf

            _retStr = _retStr & " IF NOT EXISTS (SELECT UF FROM TB_UF WHERE UF = 'CE') " & vbCrLf &
                      " BEGIN " & vbCrLf &
                      " " & vbTab & vbTab & "INSERT INTO TB_UF  " & vbCrLf &
                      " " & vbTab & vbTab & vbTab & "    (UF,  DSC_UF, COD_UF) VALUES  " & vbCrLf &
                      " " & vbTab & vbTab & vbTab & "    ('CE',  'CEARÁ','23') " & vbCrLf &
                      " END " & vbCrLf &
                      " ELSE " & vbCrLf &
                      " BEGIN " & vbCrLf &
                      " " & vbTab & vbTab & "UPDATE TB_UF SET " & vbCrLf &
                      " " & vbTab & vbTab & "COD_UF = '23' " & vbCrLf &
                      " " & vbTab & vbTab & "WHERE  " & vbCrLf &
                      " " & vbTab & vbTab & "UF = 'CE' " & vbCrLf &
                      " END " & vbCrLf

            _retStr = _retStr & " IF NOT EXISTS (SELECT UF FROM TB_UF WHERE UF = 'DF') " & vbCrLf &
                      " BEGIN " & vbCrLf &
                      " " & vbTab & vbTab & "INSERT INTO TB_UF  " & vbCrLf &
                      " " & vbTab & vbTab & vbTab & "    (UF,  DSC_UF, COD_UF) VALUES  " & vbCrLf &
                      " " & vbTab & vbTab & vbTab & "    ('DF',  'DISTRITO FEDERAL','53')  " & vbCrLf &
                      " END " & vbCrLf &
                      " ELSE " & vbCrLf &
                      " BEGIN " & vbCrLf &
                      " " & vbTab & vbTab & "UPDATE TB_UF SET " & vbCrLf &
                      " " & vbTab & vbTab & "COD_UF = '53' " & vbCrLf &
                      " " & vbTab & vbTab & "WHERE  " & vbCrLf &
                      " " & vbTab & vbTab & "UF = 'DF' " & vbCrLf &
                      " END " & vbCrLf

            _retStr = _retStr & " IF NOT EXISTS (SELECT UF FROM TB_UF WHERE UF = 'ES') " & vbCrLf &
                      " BEGIN " & vbCrLf &
                      " " & vbTab & vbTab & "INSERT INTO TB_UF  " & vbCrLf &
                      " " & vbTab & vbTab & vbTab & "    (UF,  DSC_UF, COD_UF) VALUES  " & vbCrLf &
                      " " & vbTab & vbTab & vbTab & "    ('ES',  'ESPIRITO SANTO','32') " & vbCrLf &
                      " END " & vbCrLf &
                      " ELSE " & vbCrLf &
                      " BEGIN " & vbCrLf &
                      " " & vbTab & vbTab & "UPDATE TB_UF SET " & vbCrLf &
                      " " & vbTab & vbTab & "COD_UF = '32' " & vbCrLf &
                      " " & vbTab & vbTab & "WHERE  " & vbCrLf &
                      " " & vbTab & vbTab & "UF = 'ES' " & vbCrLf &
                      " END " & vbCrLf

            _retStr = _retStr & " IF NOT EXISTS (SELECT UF FROM TB_UF WHERE UF = 'GO') " & vbCrLf &
                      " BEGIN " & vbCrLf &
                      " " & vbTab & vbTab & "INSERT INTO TB_UF  " & vbCrLf &
                      " " & vbTab & vbTab & vbTab & "    (UF,  DSC_UF, COD_UF) VALUES  " & vbCrLf &
                      " " & vbTab & vbTab & vbTab & "    ('GO',  'GOIÁS','52') " & vbCrLf &
                      " END " & vbCrLf &
                      " ELSE " & vbCrLf &
                      " BEGIN " & vbCrLf &
                      " " & vbTab & vbTab & "UPDATE TB_UF SET " & vbCrLf &
                      " " & vbTab & vbTab & "COD_UF = '52' " & vbCrLf &
                      " " & vbTab & vbTab & "WHERE  " & vbCrLf &
                      " " & vbTab & vbTab & "UF = 'GO' " & vbCrLf &
                      " END " & vbCrLf

            _retStr = _retStr & " IF NOT EXISTS (SELECT UF FROM TB_UF WHERE UF = 'MA') " & vbCrLf &
                      " BEGIN " & vbCrLf &
                      " " & vbTab & vbTab & "INSERT INTO TB_UF  " & vbCrLf &
                      " " & vbTab & vbTab & vbTab & "    (UF,  DSC_UF, COD_UF) VALUES  " & vbCrLf &
                      " " & vbTab & vbTab & vbTab & "    ('MA',  'MARANHÃO', '21')  " & vbCrLf &
                      " END " & vbCrLf &
                      " ELSE " & vbCrLf &
                      " BEGIN " & vbCrLf &
                      " " & vbTab & vbTab & "UPDATE TB_UF SET " & vbCrLf &
                      " " & vbTab & vbTab & "COD_UF = '21' " & vbCrLf &
                      " " & vbTab & vbTab & "WHERE  " & vbCrLf &
                      " " & vbTab & vbTab & "UF = 'MA' " & vbCrLf &
                      " END " & vbCrLf


            _retStr = _retStr & " IF NOT EXISTS (SELECT UF FROM TB_UF WHERE UF = 'MG') " & vbCrLf &
                      " BEGIN " & vbCrLf &
                      " " & vbTab & vbTab & "INSERT INTO TB_UF  " & vbCrLf &
                      " " & vbTab & vbTab & vbTab & "    (UF,  DSC_UF, COD_UF) VALUES  " & vbCrLf &
                      " " & vbTab & vbTab & vbTab & "    ('MG',  'MINAS GERAIS', '31')  " & vbCrLf &
                      " END " & vbCrLf &
                      " ELSE " & vbCrLf &
                      " BEGIN " & vbCrLf &
                      " " & vbTab & vbTab & "UPDATE TB_UF SET " & vbCrLf &
                      " " & vbTab & vbTab & "COD_UF = '31' " & vbCrLf &
                      " " & vbTab & vbTab & "WHERE  " & vbCrLf &
                      " " & vbTab & vbTab & "UF = 'MG' " & vbCrLf &
                      " END " & vbCrLf


            _retStr = _retStr & " IF NOT EXISTS (SELECT UF FROM TB_UF WHERE UF = 'MS') " & vbCrLf &
                      " BEGIN " & vbCrLf &
                      " " & vbTab & vbTab & "INSERT INTO TB_UF  " & vbCrLf &
                      " " & vbTab & vbTab & vbTab & "    (UF,  DSC_UF, COD_UF) VALUES  " & vbCrLf &
                      " " & vbTab & vbTab & vbTab & "    ('MS',  'MATO GROSSO DO SUL', '50') " & vbCrLf &
                      " END " & vbCrLf &
                      " ELSE " & vbCrLf &
                      " BEGIN " & vbCrLf &
                      " " & vbTab & vbTab & "UPDATE TB_UF SET " & vbCrLf &
                      " " & vbTab & vbTab & "COD_UF = '50' " & vbCrLf &
                      " " & vbTab & vbTab & "WHERE  " & vbCrLf &
                      " " & vbTab & vbTab & "UF = 'MS' " & vbCrLf &
                      " END " & vbCrLf


            ' 'MT' here is a UF value in TB_UF; the same two letters are also a unit code in
            ' Alimenta_Unidade, but the two live in separate tables and do not interact.
            _retStr = _retStr & " IF NOT EXISTS (SELECT UF FROM TB_UF WHERE UF = 'MT') " & vbCrLf &
                      " BEGIN " & vbCrLf &
                      " " & vbTab & vbTab & "INSERT INTO TB_UF  " & vbCrLf &
                      " " & vbTab & vbTab & vbTab & "    (UF,  DSC_UF, COD_UF) VALUES  " & vbCrLf &
                      " " & vbTab & vbTab & vbTab & "    ('MT',  'MATO GROSSO', '51') " & vbCrLf &
                      " END " & vbCrLf &
                      " ELSE " & vbCrLf &
                      " BEGIN " & vbCrLf &
                      " " & vbTab & vbTab & "UPDATE TB_UF SET " & vbCrLf &
                      " " & vbTab & vbTab & "COD_UF = '51' " & vbCrLf &
                      " " & vbTab & vbTab & "WHERE  " & vbCrLf &
                      " " & vbTab & vbTab & "UF = 'MT' " & vbCrLf &
                     " END " & vbCrLf

            _retStr = _retStr & " IF NOT EXISTS (SELECT UF FROM TB_UF WHERE UF = 'PA') " & vbCrLf &
                      " BEGIN " & vbCrLf &
                      " " & vbTab & vbTab & "INSERT INTO TB_UF  " & vbCrLf &
                      " " & vbTab & vbTab & vbTab & "    (UF,  DSC_UF, COD_UF) VALUES  " & vbCrLf &
                      " " & vbTab & vbTab & vbTab & "    ('PA',  'PARÁ', '15') " & vbCrLf &
                      " END " & vbCrLf &
                      " ELSE " & vbCrLf &
                      " BEGIN " & vbCrLf &
                      " " & vbTab & vbTab & "UPDATE TB_UF SET " & vbCrLf &
                      " " & vbTab & vbTab & "COD_UF = '15' " & vbCrLf &
                      " " & vbTab & vbTab & "WHERE  " & vbCrLf &
                      " " & vbTab & vbTab & "UF = 'PA' " & vbCrLf &
                      " END " & vbCrLf

            _retStr = _retStr & " IF NOT EXISTS (SELECT UF FROM TB_UF WHERE UF = 'PB') " & vbCrLf &
                      " BEGIN " & vbCrLf &
                      " " & vbTab & vbTab & "INSERT INTO TB_UF  " & vbCrLf &
                      " " & vbTab & vbTab & vbTab & "    (UF,  DSC_UF, COD_UF) VALUES  " & vbCrLf &
                      " " & vbTab & vbTab & vbTab & "    ('PB',  'PARAÍBA', '25')  " & vbCrLf &
                      " END " & vbCrLf &
                      " ELSE " & vbCrLf &
                      " BEGIN " & vbCrLf &
                      " " & vbTab & vbTab & "UPDATE TB_UF SET " & vbCrLf &
                      " " & vbTab & vbTab & "COD_UF = '25' " & vbCrLf &
                      " " & vbTab & vbTab & "WHERE  " & vbCrLf &
                      " " & vbTab & vbTab & "UF = 'PB' " & vbCrLf &
                      " END " & vbCrLf

            _retStr = _retStr & " IF NOT EXISTS (SELECT UF FROM TB_UF WHERE UF = 'PE') " & vbCrLf &
                      " BEGIN " & vbCrLf &
                      " " & vbTab & vbTab & "INSERT INTO TB_UF  " & vbCrLf &
                      " " & vbTab & vbTab & vbTab & "    (UF,  DSC_UF, COD_UF) VALUES  " & vbCrLf &
                      " " & vbTab & vbTab & vbTab & "    ('PE',  'PERNAMBUCO', '26')  " & vbCrLf &
                      " END " & vbCrLf &
                      " ELSE " & vbCrLf &
                      " BEGIN " & vbCrLf &
                      " " & vbTab & vbTab & "UPDATE TB_UF SET " & vbCrLf &
                      " " & vbTab & vbTab & "COD_UF = '26' " & vbCrLf &
                      " " & vbTab & vbTab & "WHERE  " & vbCrLf &
                      " " & vbTab & vbTab & "UF = 'PE' " & vbCrLf &
                      " END " & vbCrLf

            _retStr = _retStr & " IF NOT EXISTS (SELECT UF FROM TB_UF WHERE UF = 'PI') " & vbCrLf &
                      " BEGIN " & vbCrLf &
                      " " & vbTab & vbTab & "INSERT INTO TB_UF  " & vbCrLf &
                      " " & vbTab & vbTab & vbTab & "    (UF,  DSC_UF, COD_UF) VALUES  " & vbCrLf &
                      " " & vbTab & vbTab & vbTab & "    ('PI',  'PIAUÍ', '22') " & vbCrLf &
                      " END " & vbCrLf &
                      " ELSE " & vbCrLf &
                      " BEGIN " & vbCrLf &
                      " " & vbTab & vbTab & "UPDATE TB_UF SET " & vbCrLf &
                      " " & vbTab & vbTab & "COD_UF = '22' " & vbCrLf &
                      " " & vbTab & vbTab & "WHERE  " & vbCrLf &
                      " " & vbTab & vbTab & "UF = 'PI' " & vbCrLf &
                      " END " & vbCrLf


            _retStr = _retStr & " IF NOT EXISTS (SELECT UF FROM TB_UF WHERE UF = 'PR') " & vbCrLf &
                      " BEGIN " & vbCrLf &
                      " " & vbTab & vbTab & "INSERT INTO TB_UF  " & vbCrLf &
                      " " & vbTab & vbTab & vbTab & "    (UF,  DSC_UF, COD_UF) VALUES  " & vbCrLf &
                      " " & vbTab & vbTab & vbTab & "    ('PR',  'PARANA', '41') " & vbCrLf &
                      " END " & vbCrLf &
                      " ELSE " & vbCrLf &
                      " BEGIN " & vbCrLf &
                      " " & vbTab & vbTab & "UPDATE TB_UF SET " & vbCrLf &
                      " " & vbTab & vbTab & "COD_UF = '41' " & vbCrLf &
                      " " & vbTab & vbTab & "WHERE  " & vbCrLf &
                      " " & vbTab & vbTab & "UF = 'PR' " & vbCrLf &
                      " END " & vbCrLf


            _retStr = _retStr & " IF NOT EXISTS (SELECT UF FROM TB_UF WHERE UF = 'RJ') " & vbCrLf &
                      " BEGIN " & vbCrLf &
                      " " & vbTab & vbTab & "INSERT INTO TB_UF  " & vbCrLf &
                      " " & vbTab & vbTab & vbTab & "    (UF,  DSC_UF, COD_UF) VALUES  " & vbCrLf &
                      " " & vbTab & vbTab & vbTab & "    ('RJ',  'RIO DE JANEIRO', '33') " & vbCrLf &
                      " END " & vbCrLf &
                      " ELSE " & vbCrLf &
                      " BEGIN " & vbCrLf &
                      " " & vbTab & vbTab & "UPDATE TB_UF SET " & vbCrLf &
                      " " & vbTab & vbTab & "COD_UF = '33' " & vbCrLf &
                      " " & vbTab & vbTab & "WHERE  " & vbCrLf &
                      " " & vbTab & vbTab & "UF = 'RJ' " & vbCrLf &
                      " END " & vbCrLf


            _retStr = _retStr & " IF NOT EXISTS (SELECT UF FROM TB_UF WHERE UF = 'RN') " & vbCrLf &
                      " BEGIN " & vbCrLf &
                      " " & vbTab & vbTab & "INSERT INTO TB_UF  " & vbCrLf &
                      " " & vbTab & vbTab & vbTab & "    (UF,  DSC_UF, COD_UF) VALUES  " & vbCrLf &
                      " " & vbTab & vbTab & vbTab & "    ('RN', 'RIO GRANDE DO NORTE', '24') " & vbCrLf &
                      " END " & vbCrLf &
                      " ELSE " & vbCrLf &
                      " BEGIN " & vbCrLf &
                      " " & vbTab & vbTab & "UPDATE TB_UF SET " & vbCrLf &
                      " " & vbTab & vbTab & "COD_UF = '24' " & vbCrLf &
                      " " & vbTab & vbTab & "WHERE  " & vbCrLf &
                      " " & vbTab & vbTab & "UF = 'RN' " & vbCrLf &
                      " END " & vbCrLf


            _retStr = _retStr & " IF NOT EXISTS (SELECT UF FROM TB_UF WHERE UF = 'RO') " & vbCrLf &
                      " BEGIN " & vbCrLf &
                      " " & vbTab & vbTab & "INSERT INTO TB_UF  " & vbCrLf &
                      " " & vbTab & vbTab & vbTab & "    (UF,  DSC_UF, COD_UF) VALUES  " & vbCrLf &
                      " " & vbTab & vbTab & vbTab & "    ('RO',  'RONDONIA', '11') " & vbCrLf &
                      " END " & vbCrLf &
                      " ELSE " & vbCrLf &
                      " BEGIN " & vbCrLf &
                      " " & vbTab & vbTab & "UPDATE TB_UF SET " & vbCrLf &
                      " " & vbTab & vbTab & "COD_UF = '11' " & vbCrLf &
                      " " & vbTab & vbTab & "WHERE  " & vbCrLf &
                      " " & vbTab & vbTab & "UF = 'RO' " & vbCrLf &
                      " END " & vbCrLf


            _retStr = _retStr & " IF NOT EXISTS (SELECT UF FROM TB_UF WHERE UF = 'RR') " & vbCrLf &
                      " BEGIN " & vbCrLf &
                      " " & vbTab & vbTab & "INSERT INTO TB_UF  " & vbCrLf &
                      " " & vbTab & vbTab & vbTab & "    (UF,  DSC_UF, COD_UF) VALUES  " & vbCrLf &
                      " " & vbTab & vbTab & vbTab & "    ('RR',  'RORAIMA', '14') " & vbCrLf &
                      " END " & vbCrLf &
                      " ELSE " & vbCrLf &
                      " BEGIN " & vbCrLf &
                      " " & vbTab & vbTab & "UPDATE TB_UF SET " & vbCrLf &
                      " " & vbTab & vbTab & "COD_UF = '14' " & vbCrLf &
                      " " & vbTab & vbTab & "WHERE  " & vbCrLf &
                      " " & vbTab & vbTab & "UF = 'RR' " & vbCrLf &
                      " END " & vbCrLf


            _retStr = _retStr & " IF NOT EXISTS (SELECT UF FROM TB_UF WHERE UF = 'RS') " & vbCrLf &
                      " BEGIN " & vbCrLf &
                      " " & vbTab & vbTab & "INSERT INTO TB_UF  " & vbCrLf &
                      " " & vbTab & vbTab & vbTab & "    (UF,  DSC_UF, COD_UF) VALUES  " & vbCrLf &
                      " " & vbTab & vbTab & vbTab & "    ('RS',  'RIO GRANDE DO SUL', '43') " & vbCrLf &
                      " END " & vbCrLf &
                      " ELSE " & vbCrLf &
                      " BEGIN " & vbCrLf &
                      " " & vbTab & vbTab & "UPDATE TB_UF SET " & vbCrLf &
                      " " & vbTab & vbTab & "COD_UF = '43' " & vbCrLf &
                      " " & vbTab & vbTab & "WHERE  " & vbCrLf &
                      " " & vbTab & vbTab & "UF = 'RS' " & vbCrLf &
                      " END " & vbCrLf


            _retStr = _retStr & " IF NOT EXISTS (SELECT UF FROM TB_UF WHERE UF = 'SC') " & vbCrLf &
                      " BEGIN " & vbCrLf &
                      " " & vbTab & vbTab & "INSERT INTO TB_UF  " & vbCrLf &
                      " " & vbTab & vbTab & vbTab & "    (UF,  DSC_UF, COD_UF) VALUES  " & vbCrLf &
                      " " & vbTab & vbTab & vbTab & "    ('SC','SANTA CATARINA', '42') " & vbCrLf &
                      " END " & vbCrLf &
                      " ELSE " & vbCrLf &
                      " BEGIN " & vbCrLf &
                      " " & vbTab & vbTab & "UPDATE TB_UF SET " & vbCrLf &
                      " " & vbTab & vbTab & "COD_UF = '42' " & vbCrLf &
                      " " & vbTab & vbTab & "WHERE  " & vbCrLf &
                      " " & vbTab & vbTab & "UF = 'SC' " & vbCrLf &
                      " END " & vbCrLf


            _retStr = _retStr & " IF NOT EXISTS (SELECT UF FROM TB_UF WHERE UF = 'SE') " & vbCrLf &
                      " BEGIN " & vbCrLf &
                      " " & vbTab & vbTab & "INSERT INTO TB_UF  " & vbCrLf &
                      " " & vbTab & vbTab & vbTab & "   (UF, DSC_UF, COD_UF) VALUES  " & vbCrLf &
                      " " & vbTab & vbTab & vbTab & "   ('SE', 'SERGIPE', '28')  " & vbCrLf &
                      " END " & vbCrLf &
                      " ELSE " & vbCrLf &
                      " BEGIN " & vbCrLf &
                      " " & vbTab & vbTab & "UPDATE TB_UF SET " & vbCrLf &
                      " " & vbTab & vbTab & "COD_UF = '28' " & vbCrLf &
                      " " & vbTab & vbTab & "WHERE  " & vbCrLf &
                      " " & vbTab & vbTab & "UF = 'SE' " & vbCrLf &
                      " END " & vbCrLf

            _retStr = _retStr & " IF NOT EXISTS (SELECT UF FROM TB_UF WHERE UF = 'SP') " & vbCrLf &
                      " BEGIN " & vbCrLf &
                      " " & vbTab & vbTab & "INSERT INTO TB_UF  " & vbCrLf &
                      " " & vbTab & vbTab & vbTab & "    (UF, DSC_UF, COD_UF) VALUES  " & vbCrLf &
                      " " & vbTab & vbTab & vbTab & "    ('SP', 'SÃO PAULO', '35') " & vbCrLf &
                      " END " & vbCrLf &
                      " ELSE " & vbCrLf &
                      " BEGIN " & vbCrLf &
                      " " & vbTab & vbTab & "UPDATE TB_UF SET " & vbCrLf &
                      " " & vbTab & vbTab & "COD_UF = '35' " & vbCrLf &
                      " " & vbTab & vbTab & "WHERE  " & vbCrLf &
                      " " & vbTab & vbTab & "UF = 'SP' " & vbCrLf &
                      " END " & vbCrLf

            ' This is the last block; its trailing vbCrLf ends the whole returned script with a
            ' line break.
            _retStr = _retStr & " IF NOT EXISTS (SELECT UF FROM TB_UF WHERE UF = 'TO') " & vbCrLf &
                      " BEGIN " & vbCrLf &
                      " " & vbTab & vbTab & "INSERT INTO TB_UF  " & vbCrLf &
                      " " & vbTab & vbTab & vbTab & "    (UF, DSC_UF, COD_UF) VALUES  " & vbCrLf &
                      " " & vbTab & vbTab & vbTab & "    ('TO', 'TOCANTINS', '17') " & vbCrLf &
                      " END " & vbCrLf &
                      " ELSE " & vbCrLf &
                      " BEGIN " & vbCrLf &
                      " " & vbTab & vbTab & "UPDATE TB_UF SET " & vbCrLf &
                      " " & vbTab & vbTab & "COD_UF = '17' " & vbCrLf &
                      " " & vbTab & vbTab & "WHERE  " & vbCrLf &
                      " " & vbTab & vbTab & "UF = 'TO' " & vbCrLf &
                      " END " & vbCrLf

        Catch ex As Exception

            ' On failure all 27 blocks are discarded together, so the caller never gets a script
            ' that covers only some states.
            _retStr = String.Empty

        End Try

        ' The result is either the full text of all 27 blocks or String.Empty.
        Return _retStr

    End Function

    ''' <summary>
    ''' Returns one COUNT(*)-guarded block that inserts seven COD_UNIDADE codes: BL, CX, LT, MT, PC,
    ''' KG and UN. As with Alimenta_Tributacao, the table must be completely empty for any of them
    ''' to be inserted. A table that already holds only 'UN' is left as it is.
    ''' </summary>
    Public Shared Function Alimenta_Unidade() As String

        Dim _retStr As String

        Try

            ' Each INSERT names only COD_UNIDADE and DSC_UNIDADE, so any other column of
            ' TB_UNIDADE must accept NULL or have a default for these rows to be accepted. The
            ' inserts run in the order listed, from 'BL' to 'UN'.
            _retStr = "IF ((SELECT COUNT(*) FROM TB_UNIDADE) = 0) " & vbCrLf &
                      "BEGIN " & vbCrLf &
                      vbTab & vbTab & "INSERT INTO TB_UNIDADE( " & vbCrLf &
                      vbTab & vbTab & "COD_UNIDADE, " &
                      " " & vbCrLf &
                      vbTab & vbTab & "DSC_UNIDADE) VALUES( " & vbCrLf &
                      vbTab & vbTab & "'BL', " &
                      " " & vbCrLf &
                      vbTab & vbTab & "'BLISTER') " & vbCrLf &
                      " " & vbCrLf &
                      vbTab & vbTab & "INSERT INTO TB_UNIDADE( " & vbCrLf &
                      vbTab & vbTab & "COD_UNIDADE, " &
                      " " & vbCrLf &
                      vbTab & vbTab & "DSC_UNIDADE) VALUES( " & vbCrLf &
                      vbTab & vbTab & "'CX', " &
                      " " & vbCrLf &
                      vbTab & vbTab & "'CAIXA') " & vbCrLf &
                      " " & vbCrLf &
                      vbTab & vbTab & "INSERT INTO TB_UNIDADE( " & vbCrLf &
                      vbTab & vbTab & "COD_UNIDADE, " &
                      " " & vbCrLf &
                      vbTab & vbTab & "DSC_UNIDADE) VALUES( " & vbCrLf &
                      vbTab & vbTab & "'LT', " &
                      " " & vbCrLf &
                      vbTab & vbTab & "'LITRO') " & vbCrLf &
                     " " & vbCrLf &
                     vbTab & vbTab & "INSERT INTO TB_UNIDADE( " & vbCrLf &
                      vbTab & vbTab & "COD_UNIDADE, " &
                      " " & vbCrLf &
                      vbTab & vbTab & "DSC_UNIDADE) VALUES( " & vbCrLf &
                      vbTab & vbTab & "'MT', " &
                      " " & vbCrLf &
                      vbTab & vbTab & "'METRO') " & vbCrLf &
                     " " & vbCrLf &
                     vbTab & vbTab & "INSERT INTO TB_UNIDADE( " & vbCrLf &
                      vbTab & vbTab & "COD_UNIDADE, " &
                      " " & vbCrLf &
                      vbTab & vbTab & "DSC_UNIDADE) VALUES( " & vbCrLf &
                      vbTab & vbTab & "'PC', " &
                      " " & vbCrLf &
                      vbTab & vbTab & "'PACOTE') " & vbCrLf &
                      " " & vbCrLf &
                     vbTab & vbTab & "INSERT INTO TB_UNIDADE( " & vbCrLf &
                      vbTab & vbTab & "COD_UNIDADE, " &
                      " " & vbCrLf &
                      vbTab & vbTab & "DSC_UNIDADE) VALUES( " & vbCrLf &
                      vbTab & vbTab & "'KG', " &
                      " " & vbCrLf &
                     vbTab & vbTab & "'QUILOGRAMA') " & vbCrLf &
                     " " & vbCrLf &
                     vbTab & vbTab & "INSERT INTO TB_UNIDADE( " & vbCrLf &
                      vbTab & vbTab & "COD_UNIDADE, " &
                      " " & vbCrLf &
                      vbTab & vbTab & "DSC_UNIDADE) VALUES( " & vbCrLf &
                      vbTab & vbTab & "'UN', " &
                      " " & vbCrLf &
                     vbTab & vbTab & "'UNIDADE') " & vbCrLf &
                      "END " & vbCrLf

        Catch ex As Exception

            ' An empty result tells the caller there is nothing to run for units.
            _retStr = String.Empty

        End Try

        Return _retStr

    End Function


    ''' <summary>
    ''' Returns a block that creates the ADMIN master user only when no row in TB_USUARIO_SISTEMA
    ''' has MASTER = 'S'. The guard looks at the flag, not at the user code. Once any master user
    ''' exists the block does nothing, and an existing row coded ADMIN does not stop the insert
    ''' unless its MASTER is 'S'.
    ''' </summary>
    Public Shared Function Alimenta_Usuario() As String

        Dim _retStr As String

        Try

            ' The new row is written active (ST_REG 'A'), flagged MASTER = 'S', and given a blank
            ' COD_FABRICANTE. DTA_ULT_ALTERACAO comes from GETDATE(), so it records the database
            ' server's clock when the script runs, not the client's. CD_SENHA receives the fixed
            ' literal exactly as it is written here.
            _retStr = " IF NOT EXISTS (SELECT COD_USUARIO_SISTEMA FROM TB_USUARIO_SISTEMA WHERE MASTER = 'S') " & vbCrLf &
                      " BEGIN " & vbCrLf &
                      vbTab & vbTab & "INSERT INTO TB_USUARIO_SISTEMA( " & vbCrLf &
                      vbTab & vbTab & vbTab & vbTab & vbTab & "COD_USUARIO_SISTEMA, " & vbCrLf &
                      vbTab & vbTab & vbTab & vbTab & vbTab & "DSC_USUARIO_SISTEMA, " & vbCrLf &
                      vbTab & vbTab & vbTab & vbTab & vbTab & "CD_SENHA, " & vbCrLf &
                      vbTab & vbTab & vbTab & vbTab & vbTab & "ST_REG, " & vbCrLf &
                      vbTab & vbTab & vbTab & vbTab & vbTab & "COD_FABRICANTE, " & vbCrLf &
                      vbTab & vbTab & vbTab & vbTab & vbTab & "MASTER, " & vbCrLf &
                      vbTab & vbTab & vbTab & vbTab & vbTab & "DTA_ULT_ALTERACAO) " & vbCrLf &
                      vbTab & vbTab & vbTab & vbTab & vbTab & "VALUES( " & vbCrLf &
                      vbTab & vbTab & vbTab & vbTab & vbTab & "'ADMIN', " & vbCrLf &
                      vbTab & vbTab & vbTab & vbTab & vbTab & "'MASTER', " & vbCrLf &
                      vbTab & vbTab & vbTab & vbTab & vbTab & "'VSZ^Y', " & vbCrLf &
                      vbTab & vbTab & vbTab & vbTab & vbTab & "'A', " & vbCrLf &
                      vbTab & vbTab & vbTab & vbTab & vbTab & "'', " & vbCrLf &
                      vbTab & vbTab & vbTab & vbTab & vbTab & "'S', " & vbCrLf &
                      vbTab & vbTab & vbTab & vbTab & vbTab & "GETDATE()) " & vbCrLf &
                      " END " & vbCrLf

        Catch ex As Exception

            ' On failure the caller receives String.Empty and no user block.
            _retStr = String.Empty

        End Try

        Return _retStr

    End Function


    ''' <summary>
    ''' Returns four independent blocks. They make sure a placeholder row with a blank code and the
    ''' description 'INDETERMINADO' exists in TB_ATRIBUTO_1, TB_ATRIBUTO_2, TB_LINHA_PRODUTO and
    ''' TB_FABRICANTE. Each block checks only its own table, so a rerun inserts just the
    ''' placeholders that are absent.
    ''' </summary>
    Public Shared Function Alimenta_Web() As String

        Dim _retStr As String

        Try

            ' ORDEM_REL is set explicitly to NULL, so that column must allow NULL.
            ' DTA_ULT_ALTERACAO is filled by GETDATE() when the script runs.
            _retStr = "IF NOT EXISTS (SELECT COD_ATRIBUTO_1 FROM TB_ATRIBUTO_1 WHERE COD_ATRIBUTO_1 = '') " & vbCrLf &
                      "BEGIN " & vbCrLf &
                      vbTab & "INSERT INTO TB_ATRIBUTO_1(" & vbCrLf &
                      vbTab & "COD_ATRIBUTO_1,  " & vbCrLf &
                      vbTab & "DSC_ATRIBUTO_1,  " & vbCrLf &
                      vbTab & "DTA_ULT_ALTERACAO,  " & vbCrLf &
                      vbTab & "ORDEM_REL) " & vbCrLf &
                      vbTab & "VALUES( " & vbCrLf &
                      vbTab & "'',  " & vbCrLf &
                      vbTab & "'INDETERMINADO',  " & vbCrLf &
                      vbTab & "GETDATE(),  " & vbCrLf &
                      vbTab & "NULL) " & vbCrLf &
                      "END " & vbCrLf

            ' Mirrors the TB_ATRIBUTO_1 block column for column; because the tests are separate,
            ' one attribute table can be seeded while the other already has its placeholder.
            _retStr = _retStr & "IF NOT EXISTS (SELECT COD_ATRIBUTO_2 FROM TB_ATRIBUTO_2 WHERE COD_ATRIBUTO_2 = '') " & vbCrLf &
                      "BEGIN " & vbCrLf &
                      vbTab & "INSERT INTO TB_ATRIBUTO_2( " & vbCrLf &
                      vbTab & "COD_ATRIBUTO_2,  " & vbCrLf &
                      vbTab & "DSC_ATRIBUTO_2,  " & vbCrLf &
                      vbTab & "DTA_ULT_ALTERACAO,  " & vbCrLf &
                      vbTab & "ORDEM_REL) " & vbCrLf &
                      vbTab & "VALUES( " & vbCrLf &
                      vbTab & "'',  " & vbCrLf &
                      vbTab & "'INDETERMINADO',  " & vbCrLf &
                      vbTab & "GETDATE(),  " & vbCrLf &
                      vbTab & "NULL) " & vbCrLf &
                      "END " & vbCrLf

            ' The TB_LINHA_PRODUTO insert names only three columns and sets no ORDEM_REL, unlike
            ' the two attribute tables.
            _retStr = _retStr & "IF NOT EXISTS (SELECT COD_LINHA_PRODUTO FROM TB_LINHA_PRODUTO WHERE COD_LINHA_PRODUTO = '') " & vbCrLf &
                      "BEGIN " & vbCrLf &
                     vbTab & "INSERT INTO TB_LINHA_PRODUTO( " & vbCrLf &
                      vbTab & "COD_LINHA_PRODUTO,  " & vbCrLf &
                      vbTab & "DSC_LINHA_PRODUTO,  " & vbCrLf &
                      vbTab & "DTA_ULT_ALTERACAO)" & vbCrLf &
                      vbTab & "VALUES( " & vbCrLf &
                      vbTab & "'',  " & vbCrLf &
                      vbTab & "'INDETERMINADO',  " & vbCrLf &
                      vbTab & "GETDATE()) " & vbCrLf &
                      "END " & vbCrLf


            ' TB_FABRICANTE is the only table here with an ELSE branch. If the blank-code row
            ' already exists, its DSC_FANTASIA and DSC_RAZAO are reset to 'INDETERMINADO', while
            ' STATUS_FABRICANTE and DTA_ULT_ALTERACAO stay unchanged. This fragment ends with "
            ' END " and no vbCrLf, so text a caller appends directly after it continues on the
            ' same line, separated only by that trailing space.
            _retStr = _retStr & "IF NOT EXISTS (SELECT COD_FABRICANTE FROM TB_FABRICANTE WHERE COD_FABRICANTE = '') " & vbCrLf &
                      "BEGIN " & vbCrLf &
                     vbTab & "INSERT INTO TB_FABRICANTE(" & vbCrLf &
                      vbTab & "COD_FABRICANTE,  " & vbCrLf &
                      vbTab & "DSC_FANTASIA,  " & vbCrLf &
                      vbTab & "DSC_RAZAO,  " & vbCrLf &
                      vbTab & "DTA_ULT_ALTERACAO, " & vbCrLf &
                      "   STATUS_FABRICANTE) " & vbCrLf &
                      vbTab & "VALUES( " & vbCrLf &
                      vbTab & "'',  " & vbCrLf &
                      vbTab & "'INDETERMINADO',  " & vbCrLf &
                      vbTab & "'INDETERMINADO',  " & vbCrLf &
                      vbTab & "GETDATE(), " & vbCrLf &
                      "   'A') " & vbCrLf &
                      "END " & vbCrLf &
                      " ELSE " & vbCrLf &
                     " BEGIN " & vbCrLf &
                     "      UPDATE TB_FABRICANTE SET " & vbCrLf &
                     "      DSC_FANTASIA = 'INDETERMINADO' , " & vbCrLf &
                     "      DSC_RAZAO = 'INDETERMINADO' " & vbCrLf &
                     "      WHERE " & vbCrLf &
                     "      COD_FABRICANTE = '' " & vbCrLf &
                     " END "

        Catch ex As Exception

            ' Any failure drops all four blocks, not just the one being built.
            _retStr = String.Empty

        End Try

        Return _retStr

    End Function


    ''' <summary>
    ''' Builds the complete schema-change script by concatenating, in a fixed order, the fragments
    ''' returned by the Alt* builders. Statement order in the output follows call order here, so a
    ''' fragment that relies on changes made by another must stay appended after it. If any builder
    ''' throws, the whole result is discarded and String.Empty is returned, so callers never receive
    ''' a partly assembled script.
    ''' </summary>
    Public Shared Function Alteracao() As String

        Dim _retStr As String

        Try

            _retStr = String.Empty
            ' The DECLARE comes first because a T-SQL variable is visible only after its DECLARE,
            ' and declaring the same name twice in one batch is an error. Fragments appended later
            ' in the same batch can use @ESTRANGEIRO, @SQL, @COMANDO and @COUNT, but must not
            ' declare them again.
            _retStr &= " DECLARE @ESTRANGEIRO AS VARCHAR(max), @SQL NVARCHAR(MAX), @COMANDO NVARCHAR(MAX), @COUNT INT " & vbCrLf

            'Tratamento de FK
            _retStr = _retStr & AltForeignKey()

            'Tratamento de PK
            _retStr = _retStr & AltPrimaryKey()

            _retStr = _retStr & AltCaixa()

            _retStr = _retStr & AltClassificacao()

            _retStr = _retStr & AltProdEstoque()

            _retStr = _retStr & AltLayout()
            _retStr = _retStr & AltTributacao()

            _retStr = _retStr & AltNotaProduto()
            _retStr = _retStr & AltLinhaProduto()

            _retStr = _retStr & AltPromocao()
            _retStr = _retStr & AltNota()

            _retStr = _retStr & AltCartao()


            _retStr = _retStr & AltTransLoja()


            ' From here the code appends with &= instead of _retStr = _retStr & ...; both perform
            ' the same concatenation, so the order of the lines is still the order of the
            ' generated statements.
            _retStr &= AltEndereco()
            _retStr &= AltConsumidorPrinc()
            _retStr &= AltOrigem()
            _retStr &= AltPagamento()
            _retStr &= AltCofins()
            _retStr &= AltPis()
            _retStr &= AltLinhaPadrao()
            _retStr &= AltInventario()
            _retStr &= AltMovimentacao()
            _retStr &= AltItensMovimentacao()
            _retStr &= AltInterEstadual()
            _retStr &= AltTituloFinanceiro()
            _retStr &= AltBanco()

            _retStr &= AltOcorrencia()

            _retStr &= AltLote()
            _retStr &= AltDadosVenda()

            _retStr &= AltAcessos()

            _retStr &= AltTituloVenda()

            _retStr &= AltFabricante()
            _retStr &= AltCep()
            _retStr &= Alt_CFEC()
            _retStr &= AltCfop()

            _retStr &= AltMetas()
            _retStr &= AltGrupoComissao()
            _retStr &= AltItensComissao()
            _retStr &= AltCliente()

            _retStr &= AltControlado()

            _retStr &= AltPlanoConta()
            _retStr &= AltImposto()
            _retStr &= AltUnidadeMedida()

            _retStr &= AltEntrega()

            _retStr &= AltOrcamento()


            _retStr &= AltPBM()
            _retStr &= AltEcf()
            _retStr &= Alt_ECOMC()
            _retStr &= Alt_ECOMD()

            _retStr &= AlteCommerce()
            _retStr &= AlteCommerce_Config()
            _retStr &= AlteCommerce_Venda()
            _retStr &= Alt_TEF()

            _retStr &= AltOperacao()
            _retStr &= AltDadosEcf()
            _retStr &= AltItensReceita()
            _retStr &= AltIcmsRelacionado()

            _retStr &= AltDeletado()
            _retStr &= AltNumeroSeq()
            _retStr &= AltConfiguracao()
            _retStr &= AltKit()
            _retStr &= AltBrindePremio()
            _retStr &= AltUsuario()
            _retStr &= AltReducao()


        Catch ex As Exception

            ' This catch covers exceptions from every builder called above, so one failing builder
            ' empties the entire script.
            _retStr = String.Empty

        End Try

        Return _retStr

    End Function

    ''' <summary>
    ''' Returns a fragment that removes the ID_USUARIO column from TB_ACESSOS only when both the
    ''' table and that column exist, so a second run finds no column and does nothing. The column is
    ''' matched in sys.columns by name and by the table's OBJECT_ID, which keeps a same-named column
    ''' on another table from satisfying the test. Being Private, it is reached only through
    ''' Alteracao.
    ''' </summary>
    Private Shared Function AltAcessos() As String

        Dim _retStr As String

        ' SQL Server refuses DROP COLUMN while a constraint, index or default still depends on the
        ' column. Any such object on ID_USUARIO therefore has to be gone before this statement
        ' runs, or the statement fails when the script executes.
        _retStr = " IF EXISTS(SELECT NAME FROM sys.tables WHERE name = 'TB_ACESSOS') AND " & vbCrLf &
                  "   EXISTS(SELECT NAME FROM sys.columns WHERE name = 'ID_USUARIO' AND  " & vbCrLf &
                  vbTab & vbTab & vbTab & vbTab & vbTab & "  OBJECT_ID = (SELECT OBJECT_ID FROM sys.tables WHERE name = 'TB_ACESSOS')) " & vbCrLf &
                  " BEGIN " & vbCrLf &
                 vbTab & vbTab & "ALTER TABLE TB_ACESSOS " & vbCrLf &
                  vbTab & vbTab & vbTab & "DROP COLUMN ID_USUARIO " & vbCrLf &
                  " END " & vbCrLf

        Return _retStr

    End Function

    ''' <summary>
    ''' Returns a fragment that removes the primary key constraint TB_BANCO_PK when it exists. The
    ''' foreign keys from TB_CARTOES and TB_DADOS_BANCO that point at TB_BANCO are dropped first,
    ''' each only if present. SQL Server will not drop a primary key while a foreign key still
    ''' references it.
    ''' </summary>
    Private Shared Function AltBanco() As String

        Dim _retStr As String

        ' Everything is nested under the TB_BANCO_PK test, so on a later run, with the key already
        ' gone, the whole fragment does nothing, including the two foreign-key checks. The objects
        ' are looked up by name in SYS.OBJECTS, where constraints are listed alongside tables.
        _retStr = " IF EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_BANCO_PK') " & vbCrLf &
                  " BEGIN " & vbCrLf &
                  " " & vbTab & " IF EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_CARTOES_TB_BANCO_FK') " & vbCrLf &
                  vbTab & "    BEGIN " & vbCrLf &
                  vbTab & vbTab & "      ALTER TABLE TB_CARTOES " & vbCrLf &
                  vbTab & vbTab & vbTab & vbTab & "      DROP CONSTRAINT TB_CARTOES_TB_BANCO_FK " & vbCrLf &
                  vbTab & "    END " & vbCrLf &
                  vbTab & "    IF EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_DADOS_BANCO_TB_BANCO_FK') " & vbCrLf &
                  vbTab & "    BEGIN " & vbCrLf &
                  vbTab & vbTab & "       ALTER TABLE TB_DADOS_BANCO " & vbCrLf &
                  vbTab & vbTab & vbTab & vbTab & "      DROP CONSTRAINT TB_DADOS_BANCO_TB_BANCO_FK " & vbCrLf &
                  vbTab & "    END " & vbCrLf &
                  vbTab & "    ALTER TABLE TB_BANCO " & vbCrLf &
                  vbTab & vbTab & "      DROP CONSTRAINT TB_BANCO_PK " & vbCrLf &
                  " END " & vbCrLf

        Return _retStr

    End Function

    ''' <summary>
    ''' Returns two fragments for TB_BRINDE_PREMIO. The first drops its foreign key
    ''' TB_BRINDE_PREMIO_TB_BRINDE_FK and its primary key TB_BRINDE_PREMIO_PK when present. The
    ''' second makes COD_BRINDE_PREMIO a NOT NULL VARCHAR(3). If that column belongs to either
    ''' constraint, SQL Server rejects the ALTER COLUMN while the constraint exists, which is why
    ''' the drops come first.
    ''' </summary>
    Private Shared Function AltBrindePremio() As String

        Dim _retStr As String

        ' The outer SYS.TABLES test stops the constraint lookups from running on a database
        ' without the table. Each constraint is checked on its own, so one that is already absent
        ' does not stop the other from being dropped, and the foreign key goes before the primary
        ' key.
        _retStr = " IF EXISTS(SELECT NAME FROM SYS.TABLES WHERE NAME = 'TB_BRINDE_PREMIO') " & vbCrLf &
                  " BEGIN " & vbCrLf &
                  " " & vbTab & vbTab & "IF EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_BRINDE_PREMIO_TB_BRINDE_FK') " & vbCrLf &
                  " " & vbTab & vbTab & "BEGIN " & vbCrLf &
                  " " & vbTab & vbTab & vbTab & " ALTER TABLE TB_BRINDE_PREMIO " & vbCrLf &
                  " " & vbTab & vbTab & vbTab & vbTab & "DROP CONSTRAINT TB_BRINDE_PREMIO_TB_BRINDE_FK " & vbCrLf &
                  " " & vbTab & vbTab & "END " & vbCrLf &
                  "  " & vbCrLf &
                  " " & vbTab & vbTab & "IF EXISTS(SELECT NAME FROM SYS.OBJECTS WHERE NAME = 'TB_BRINDE_PREMIO_PK') " & vbCrLf &
                  " " & vbTab & vbTab & "BEGIN " & vbCrLf &
                  " " & vbTab & vbTab & vbTab & " ALTER TABLE TB_BRINDE_PREMIO " & vbCrLf &
                  " " & vbTab & vbTab & vbTab & vbTab & "DROP CONSTRAINT TB_BRINDE_PREMIO_PK " & vbCrLf &
                  " " & vbTab & vbTab & "END " & vbCrLf &
                  " END " & vbCrLf

        ' The IS_NULLABLE = 1 test makes the change repeatable: a column that is already NOT NULL
        ' skips the ALTER. Example: while COD_BRINDE_PREMIO is nullable, the ALTER runs, and it
        ' fails if any row still holds NULL or a value longer than 3 characters. After a
        ' successful run, IS_NULLABLE is 0 and later runs do nothing.
        _retStr = _retStr & " IF EXISTS(SELECT NAME FROM SYS.COLUMNS WHERE NAME = 'COD_BRINDE_PREMIO' AND " & vbCrLf &
                  " " & vbTab & vbTab & vbTab & vbTab & "OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_BRINDE_PREMIO')) " & vbCrLf &
                  " BEGIN " & vbCrLf &
                  " " & vbTab & vbTab & "IF (SELECT IS_NULLABLE FROM SYS.COLUMNS WHERE NAME = 'COD_BRINDE_PREMIO' AND " & vbCrLf &
                  " " & vbTab & vbTab & vbTab & vbTab & "   OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = 'TB_BRINDE_PREMIO')) = 1 " & " " & vbCrLf &
                  " " & vbTab & vbTab & "BEGIN " & vbCrLf &
                  " " & vbTab & vbTab & vbTab & " ALTER TABLE TB_BRINDE_PREMIO " & vbCrLf &
                  " " & vbTab & vbTab & vbTab & vbTab & "ALTER COLUMN COD_BRINDE_PREMIO VARCHAR(3) NOT NULL " & vbCrLf &
                  " " & vbTab & vbTab & "END " & vbCrLf &
                  " END " & vbCrLf

        Return _retStr

    End Function

End Class
