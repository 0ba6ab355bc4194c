' Builds T-SQL batch text that seeds fixed lookup rows into three areas: PIS codes, the account
' plan and a default promotion with its store link. Nothing here opens a connection or runs SQL.
' Each shared function returns a string for a caller to execute as one batch. Almost every insert
' sits inside an IF NOT EXISTS guard, so running a returned script a second time adds no duplicate
' rows for the keys it checks. The functions share no state and can be called in any order. Inside
' each script, though, the order of statements matters, as the later comments show.
Option Strict Off
Imports System.ServiceProcess
Imports System.Security.Cryptography
Imports System.Runtime.InteropServices
Imports System.Net.Mail
Imports System.Data.OleDb
Imports System.Xml.XPath

Partial Public Class Script

    ''' <summary>
    ''' Returns eighteen guarded inserts into TB_PIS. Nine codes ('01', '04', '06', '49', '50',
    ''' '51', '70', '71', '99') are written first with FLAG_PIS 'S', then the same nine with
    ''' FLAG_PIS 'E'. PER_PIS is always 0 and DTA_ULT_ALTERACAO takes the server time. Every value
    ''' is a literal, so the function takes no input and always returns the same non-empty text.
    ''' </summary>
    Public Shared Function Alimenta_Pis() As String
        ' The batch is built by repeated concatenation onto an empty string. Every fragment ends
        ' in vbCrLf, so each IF, BEGIN, INSERT and END starts on its own line of the resulting
        ' script.
        Dim _Str As String = ""

        ' The existence test keys on both COD_PIS and FLAG_PIS. If '01' already exists only with
        ' flag 'S', this block is skipped, but the matching 'E' block further down still inserts
        ' '01' with flag 'E'.
        _Str &= "IF NOT EXISTS(SELECT COD_PIS FROM TB_PIS WHERE COD_PIS = '01' AND FLAG_PIS = 'S')" & vbCrLf
        _Str &= "BEGIN" & vbCrLf
        ' The column list names four columns, and the VALUES line below supplies them in the same
        ' order: code, rate, flag, timestamp. Adding a column means changing both strings in every
        ' block.
        _Str &= vbTab & vbTab & "INSERT INTO TB_PIS(COD_PIS, PER_PIS,FLAG_PIS,DTA_ULT_ALTERACAO) VALUES (" & vbCrLf
        ' The tabs and spaces before the values only indent the generated text. T-SQL ignores
        ' them, just as it ignores the tab after each END.
        _Str &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "   '01',0,'S',GETDATE())" & vbCrLf
        ' Each block is closed by its own END with no semicolon. The next IF follows on a new
        ' line, so the whole result is one batch of consecutive IF statements.
        _Str &= "END" & vbTab & vbCrLf

        _Str &= "IF NOT EXISTS(SELECT COD_PIS FROM TB_PIS WHERE COD_PIS = '04' AND FLAG_PIS = 'S')" & vbCrLf
        _Str &= "BEGIN" & vbCrLf
        _Str &= vbTab & vbTab & "INSERT INTO TB_PIS(COD_PIS, PER_PIS,FLAG_PIS,DTA_ULT_ALTERACAO) VALUES (" & vbCrLf
        _Str &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "   '04',0,'S',GETDATE())" & vbCrLf
        _Str &= "END" & vbTab & vbCrLf

        _Str &= "IF NOT EXISTS(SELECT COD_PIS FROM TB_PIS WHERE COD_PIS = '06' AND FLAG_PIS = 'S')" & vbCrLf
        _Str &= "BEGIN" & vbCrLf
        _Str &= vbTab & vbTab & "INSERT INTO TB_PIS(COD_PIS, PER_PIS,FLAG_PIS,DTA_ULT_ALTERACAO) VALUES (" & vbCrLf
        _Str &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "   '06',0,'S',GETDATE())" & vbCrLf
        _Str &= "END" & vbTab & vbCrLf

        _Str &= "IF NOT EXISTS(SELECT COD_PIS FROM TB_PIS WHERE COD_PIS = '49' AND FLAG_PIS = 'S')" & vbCrLf
        _Str &= "BEGIN" & vbCrLf
        _Str &= vbTab & vbTab & "INSERT INTO TB_PIS(COD_PIS, PER_PIS,FLAG_PIS,DTA_ULT_ALTERACAO) VALUES (" & vbCrLf
        _Str &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "   '49',0,'S',GETDATE())" & vbCrLf
        _Str &= "END" & vbTab & vbCrLf

        _Str &= "IF NOT EXISTS(SELECT COD_PIS FROM TB_PIS WHERE COD_PIS = '50' AND FLAG_PIS = 'S')" & vbCrLf
        _Str &= "BEGIN" & vbCrLf
        _Str &= vbTab & vbTab & "INSERT INTO TB_PIS(COD_PIS, PER_PIS,FLAG_PIS,DTA_ULT_ALTERACAO) VALUES (" & vbCrLf
        _Str &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "   '50',0,'S',GETDATE())" & vbCrLf
        _Str &= "END" & vbTab & vbCrLf

        _Str &= "IF NOT EXISTS(SELECT COD_PIS FROM TB_PIS WHERE COD_PIS = '51' AND FLAG_PIS = 'S')" & vbCrLf
        _Str &= "BEGIN" & vbCrLf
        _Str &= vbTab & vbTab & "INSERT INTO TB_PIS(COD_PIS, PER_PIS,FLAG_PIS,DTA_ULT_ALTERACAO) VALUES (" & vbCrLf
        _Str &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "   '51',0,'S',GETDATE())" & vbCrLf
        _Str &= "END" & vbTab & vbCrLf

        _Str &= "IF NOT EXISTS(SELECT COD_PIS FROM TB_PIS WHERE COD_PIS = '70' AND FLAG_PIS = 'S')" & vbCrLf
        _Str &= "BEGIN" & vbCrLf
        _Str &= vbTab & vbTab & "INSERT INTO TB_PIS(COD_PIS, PER_PIS,FLAG_PIS,DTA_ULT_ALTERACAO) VALUES (" & vbCrLf
        _Str &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "   '70',0,'S',GETDATE())" & vbCrLf
        _Str &= "END" & vbTab & vbCrLf

        _Str &= "IF NOT EXISTS(SELECT COD_PIS FROM TB_PIS WHERE COD_PIS = '71' AND FLAG_PIS = 'S')" & vbCrLf
        _Str &= "BEGIN" & vbCrLf
        _Str &= vbTab & vbTab & "INSERT INTO TB_PIS(COD_PIS, PER_PIS,FLAG_PIS,DTA_ULT_ALTERACAO) VALUES (" & vbCrLf
        _Str &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "   '71',0,'S',GETDATE())" & vbCrLf
        _Str &= "END" & vbTab & vbCrLf

        ' '99' is the last code of the 'S' group. Adding a new 'S' code means copying this
        ' five-line pattern and changing the code in both the WHERE clause and the VALUES line.
        _Str &= "IF NOT EXISTS(SELECT COD_PIS FROM TB_PIS WHERE COD_PIS = '99' AND FLAG_PIS = 'S')" & vbCrLf
        _Str &= "BEGIN" & vbCrLf
        _Str &= vbTab & vbTab & "INSERT INTO TB_PIS(COD_PIS, PER_PIS,FLAG_PIS,DTA_ULT_ALTERACAO) VALUES (" & vbCrLf
        _Str &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "   '99',0,'S',GETDATE())" & vbCrLf
        _Str &= "END" & vbTab & vbCrLf

        ' The 'E' group repeats the nine codes. Because FLAG_PIS is part of the test, rows created
        ' by the 'S' group never satisfy these checks, so each code ends up present once per flag.
        _Str &= "IF NOT EXISTS(SELECT COD_PIS FROM TB_PIS WHERE COD_PIS = '01' AND FLAG_PIS = 'E')" & vbCrLf
        _Str &= "BEGIN" & vbCrLf
        _Str &= vbTab & vbTab & "INSERT INTO TB_PIS(COD_PIS, PER_PIS,FLAG_PIS,DTA_ULT_ALTERACAO) VALUES (" & vbCrLf
        _Str &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "   '01',0,'E',GETDATE())" & vbCrLf
        _Str &= "END" & vbTab & vbCrLf

        _Str &= "IF NOT EXISTS(SELECT COD_PIS FROM TB_PIS WHERE COD_PIS = '04' AND FLAG_PIS = 'E')" & vbCrLf
        _Str &= "BEGIN" & vbCrLf
        _Str &= vbTab & vbTab & "INSERT INTO TB_PIS(COD_PIS, PER_PIS,FLAG_PIS,DTA_ULT_ALTERACAO) VALUES (" & vbCrLf
        _Str &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "   '04',0,'E',GETDATE())" & vbCrLf
        _Str &= "END" & vbTab & vbCrLf

        _Str &= "IF NOT EXISTS(SELECT COD_PIS FROM TB_PIS WHERE COD_PIS = '06' AND FLAG_PIS = 'E')" & vbCrLf
        _Str &= "BEGIN" & vbCrLf
        _Str &= vbTab & vbTab & "INSERT INTO TB_PIS(COD_PIS, PER_PIS,FLAG_PIS,DTA_ULT_ALTERACAO) VALUES (" & vbCrLf
        _Str &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "   '06',0,'E',GETDATE())" & vbCrLf
        _Str &= "END" & vbTab & vbCrLf

        _Str &= "IF NOT EXISTS(SELECT COD_PIS FROM TB_PIS WHERE COD_PIS = '49' AND FLAG_PIS = 'E')" & vbCrLf
        _Str &= "BEGIN" & vbCrLf
        _Str &= vbTab & vbTab & "INSERT INTO TB_PIS(COD_PIS, PER_PIS,FLAG_PIS,DTA_ULT_ALTERACAO) VALUES (" & vbCrLf
        _Str &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "   '49',0,'E',GETDATE())" & vbCrLf
        _Str &= "END" & vbTab & vbCrLf

        _Str &= "IF NOT EXISTS(SELECT COD_PIS FROM TB_PIS WHERE COD_PIS = '50' AND FLAG_PIS = 'E')" & vbCrLf
        _Str &= "BEGIN" & vbCrLf
        _Str &= vbTab & vbTab & "INSERT INTO TB_PIS(COD_PIS, PER_PIS,FLAG_PIS,DTA_ULT_ALTERACAO) VALUES (" & vbCrLf
        _Str &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "   '50',0,'E',GETDATE())" & vbCrLf
        _Str &= "END" & vbTab & vbCrLf

        _Str &= "IF NOT EXISTS(SELECT COD_PIS FROM TB_PIS WHERE COD_PIS = '51' AND FLAG_PIS = 'E')" & vbCrLf
        _Str &= "BEGIN" & vbCrLf
        _Str &= vbTab & vbTab & "INSERT INTO TB_PIS(COD_PIS, PER_PIS,FLAG_PIS,DTA_ULT_ALTERACAO) VALUES (" & vbCrLf
        _Str &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "   '51',0,'E',GETDATE())" & vbCrLf
        _Str &= "END" & vbTab & vbCrLf

        _Str &= "IF NOT EXISTS(SELECT COD_PIS FROM TB_PIS WHERE COD_PIS = '70' AND FLAG_PIS = 'E')" & vbCrLf
        _Str &= "BEGIN" & vbCrLf
        _Str &= vbTab & vbTab & "INSERT INTO TB_PIS(COD_PIS, PER_PIS,FLAG_PIS,DTA_ULT_ALTERACAO) VALUES (" & vbCrLf
        _Str &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "   '70',0,'E',GETDATE())" & vbCrLf
        _Str &= "END" & vbTab & vbCrLf

        _Str &= "IF NOT EXISTS(SELECT COD_PIS FROM TB_PIS WHERE COD_PIS = '71' AND FLAG_PIS = 'E')" & vbCrLf
        _Str &= "BEGIN" & vbCrLf
        _Str &= vbTab & vbTab & "INSERT INTO TB_PIS(COD_PIS, PER_PIS,FLAG_PIS,DTA_ULT_ALTERACAO) VALUES (" & vbCrLf
        _Str &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "   '71',0,'E',GETDATE())" & vbCrLf
        _Str &= "END" & vbTab & vbCrLf

        ' '99' with flag 'E' closes the list. On a database that already holds all eighteen pairs,
        ' the script runs every check and performs no inserts.
        _Str &= "IF NOT EXISTS(SELECT COD_PIS FROM TB_PIS WHERE COD_PIS = '99' AND FLAG_PIS = 'E')" & vbCrLf
        _Str &= "BEGIN" & vbCrLf
        _Str &= vbTab & vbTab & "INSERT INTO TB_PIS(COD_PIS, PER_PIS,FLAG_PIS,DTA_ULT_ALTERACAO) VALUES (" & vbCrLf
        _Str &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "   '99',0,'E',GETDATE())" & vbCrLf
        _Str &= "END" & vbTab & vbCrLf

        ' No Try block surrounds this function, unlike the promotion builder below. The caller
        ' always gets the full script text.
        Return _Str
    End Function

    ''' <summary>
    ''' Returns guarded inserts for fourteen account-plan entries: PD, IN, IV, IP, CM, DN, CA, CC,
    ''' CH, CN, CR, RE, TK and PX. It ends with a backfill of COD_TIPO_PLANO_CONTAS for three of
    ''' them. Each inserted row gets COD_TIPO_PLANO_CONTAS equal to its own code, FLG_OPERACAO 'S',
    ''' a fixed description and the server time.
    ''' </summary>
    Public Shared Function Alimenta_Plano_Contas() As String

        ' The entries and the backfill are accumulated into one string, so the backfill statements
        ' always run after every insert in the same batch.
        Dim _Str As String = ""

        ' Unlike the PIS script, existence is tested on COD_PLANO_CONTAS alone. A row that already
        ' has code 'PD' but a different description, type or operation flag is left exactly as it
        ' is.
        _Str &= "IF NOT EXISTS(SELECT COD_PLANO_CONTAS FROM TB_PLANO_CONTAS WHERE COD_PLANO_CONTAS = 'PD') " & vbCrLf
        _Str &= "BEGIN " & vbCrLf
        _Str &= vbTab & vbTab & "INSERT INTO TB_PLANO_CONTAS ( " & vbCrLf
        _Str &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "COD_PLANO_CONTAS, " & vbCrLf
        _Str &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "DSC_PLANO_CONTAS, " & vbCrLf
        _Str &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "DTA_ULT_ALTERACAO, " & vbCrLf
        ' These column names are indented with spaces instead of tabs. The mix only changes how
        ' the generated text looks; the column list and the VALUES list still line up one to one.
        _Str &= "                 COD_TIPO_PLANO_CONTAS, " & vbCrLf
        _Str &= "                 FLG_OPERACAO) " & vbCrLf
        _Str &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "VALUES( " & vbCrLf
        _Str &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "'PD', " & vbCrLf
        _Str &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "'FORNECEDORES', " & vbCrLf
        _Str &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "GETDATE(), " & vbCrLf
        ' The type code is set to the same two letters as the account code. The backfill at the
        ' end relies on that pairing for IN, IV and PD.
        _Str &= "                 'PD', " & vbCrLf
        _Str &= "                 'S') " & vbCrLf
        _Str &= "END " & vbCrLf
        _Str &= "IF NOT EXISTS(SELECT COD_PLANO_CONTAS FROM TB_PLANO_CONTAS WHERE COD_PLANO_CONTAS = 'IN') " & vbCrLf
        _Str &= "BEGIN " & vbCrLf
        _Str &= vbTab & vbTab & "INSERT INTO TB_PLANO_CONTAS ( " & vbCrLf
        _Str &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "COD_PLANO_CONTAS, " & vbCrLf
        _Str &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "DSC_PLANO_CONTAS, " & vbCrLf
        _Str &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "DTA_ULT_ALTERACAO, " & vbCrLf
        _Str &= "                 COD_TIPO_PLANO_CONTAS, " & vbCrLf
        _Str &= "                 FLG_OPERACAO) " & vbCrLf
        _Str &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "VALUES( " & vbCrLf
        _Str &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "'IN', " & vbCrLf
        _Str &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "'DESPESAS FIXAS', " & vbCrLf
        _Str &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "GETDATE(), " & vbCrLf
        _Str &= "                 'IN', " & vbCrLf
        _Str &= "                 'S') " & vbCrLf
        _Str &= "END " & vbCrLf
        _Str &= "IF NOT EXISTS(SELECT COD_PLANO_CONTAS FROM TB_PLANO_CONTAS WHERE COD_PLANO_CONTAS = 'IV') " & vbCrLf
        _Str &= "BEGIN " & vbCrLf
        _Str &= vbTab & vbTab & "INSERT INTO TB_PLANO_CONTAS ( " & vbCrLf
        _Str &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "COD_PLANO_CONTAS, " & vbCrLf
        _Str &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "DSC_PLANO_CONTAS, " & vbCrLf
        _Str &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "DTA_ULT_ALTERACAO, " & vbCrLf
        _Str &= "                 COD_TIPO_PLANO_CONTAS, " & vbCrLf
        _Str &= "                 FLG_OPERACAO) " & vbCrLf
        _Str &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "VALUES( " & vbCrLf
        _Str &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "'IV', " & vbCrLf
        _Str &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "'DESPESAS DIVERSAS', " & vbCrLf
        _Str &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "GETDATE(), " & vbCrLf
        _Str &= "                 'IV', " & vbCrLf
        _Str &= "                 'S') " & vbCrLf
        _Str &= "END " & vbCrLf
        _Str &= "IF NOT EXISTS(SELECT COD_PLANO_CONTAS FROM TB_PLANO_CONTAS WHERE COD_PLANO_CONTAS = 'IP') " & vbCrLf
        _Str &= "BEGIN " & vbCrLf
        _Str &= vbTab & vbTab & "INSERT INTO TB_PLANO_CONTAS ( " & vbCrLf
        _Str &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "COD_PLANO_CONTAS, " & vbCrLf
        _Str &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "DSC_PLANO_CONTAS, " & vbCrLf
        _Str &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "DTA_ULT_ALTERACAO, " & vbCrLf
        _Str &= "                 COD_TIPO_PLANO_CONTAS, " & vbCrLf
        _Str &= "                 FLG_OPERACAO) " & vbCrLf
        _Str &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "VALUES( " & vbCrLf
        _Str &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "'IP', " & vbCrLf
        _Str &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "'IMPOSTO', " & vbCrLf
        _Str &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "GETDATE(), " & vbCrLf
        _Str &= "                 'IP', " & vbCrLf
        _Str &= "                 'S') " & vbCrLf
        _Str &= "END " & vbCrLf
        _Str &= "IF NOT EXISTS(SELECT COD_PLANO_CONTAS FROM TB_PLANO_CONTAS WHERE COD_PLANO_CONTAS = 'CM') " & vbCrLf
        _Str &= "BEGIN " & vbCrLf
        _Str &= vbTab & vbTab & "INSERT INTO TB_PLANO_CONTAS ( " & vbCrLf
        _Str &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "COD_PLANO_CONTAS, " & vbCrLf
        _Str &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "DSC_PLANO_CONTAS, " & vbCrLf
        _Str &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "DTA_ULT_ALTERACAO, " & vbCrLf
        _Str &= "                 COD_TIPO_PLANO_CONTAS, " & vbCrLf
        _Str &= "                 FLG_OPERACAO) " & vbCrLf
        _Str &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "VALUES( " & vbCrLf
        _Str &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "'CM', " & vbCrLf
        ' The description literals are plain quoted strings with no N prefix. They are stored
        ' through whatever text type and collation the DSC_PLANO_CONTAS column has.
        _Str &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "'COMISSÃO', " & vbCrLf
        _Str &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "GETDATE(), " & vbCrLf
        _Str &= "                 'CM', " & vbCrLf
        _Str &= "                 'S') " & vbCrLf
        _Str &= "END " & vbCrLf
        ' From this block on, IF, BEGIN and END carry a leading space. T-SQL treats that
        ' whitespace like a line break, so the blocks behave the same as the ones above.
        _Str &= " IF NOT EXISTS(SELECT COD_PLANO_CONTAS FROM TB_PLANO_CONTAS WHERE COD_PLANO_CONTAS = 'DN') " & vbCrLf
        _Str &= " BEGIN " & vbCrLf
        _Str &= vbTab & vbTab & "INSERT INTO TB_PLANO_CONTAS ( " & vbCrLf
        _Str &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "COD_PLANO_CONTAS, " & vbCrLf
        _Str &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "DSC_PLANO_CONTAS, " & vbCrLf
        _Str &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "DTA_ULT_ALTERACAO, " & vbCrLf
        _Str &= "                COD_TIPO_PLANO_CONTAS, " & vbCrLf
        _Str &= "                FLG_OPERACAO) " & vbCrLf
        _Str &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "VALUES( " & vbCrLf
        _Str &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "'DN', " & vbCrLf
        _Str &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "'DINHEIRO', " & vbCrLf
        _Str &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "GETDATE(), " & vbCrLf
        _Str &= "                'DN', " & vbCrLf
        _Str &= "                'S') " & vbCrLf
        _Str &= " END " & vbCrLf
        _Str &= " IF NOT EXISTS(SELECT COD_PLANO_CONTAS FROM TB_PLANO_CONTAS WHERE COD_PLANO_CONTAS = 'CA') " & vbCrLf
        _Str &= " BEGIN " & vbCrLf
        _Str &= vbTab & vbTab & "INSERT INTO TB_PLANO_CONTAS ( " & vbCrLf
        _Str &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "COD_PLANO_CONTAS, " & vbCrLf
        _Str &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "DSC_PLANO_CONTAS, " & vbCrLf
        _Str &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "DTA_ULT_ALTERACAO, " & vbCrLf
        _Str &= "                 COD_TIPO_PLANO_CONTAS, " & vbCrLf
        _Str &= "                 FLG_OPERACAO) " & vbCrLf
        _Str &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "VALUES( " & vbCrLf
        _Str &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "'CA', " & vbCrLf
        _Str &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "'CARTÃO', " & vbCrLf
        _Str &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "GETDATE(), " & vbCrLf
        _Str &= "                 'CA', " & vbCrLf
        _Str &= "                 'S') " & vbCrLf
        _Str &= " END " & vbCrLf
        _Str &= " IF NOT EXISTS(SELECT COD_PLANO_CONTAS FROM TB_PLANO_CONTAS WHERE COD_PLANO_CONTAS = 'CC') " & vbCrLf
        _Str &= " BEGIN " & vbCrLf
        _Str &= vbTab & vbTab & "INSERT INTO TB_PLANO_CONTAS ( " & vbCrLf
        _Str &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "COD_PLANO_CONTAS, " & vbCrLf
        _Str &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "DSC_PLANO_CONTAS, " & vbCrLf
        _Str &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "DTA_ULT_ALTERACAO, " & vbCrLf
        _Str &= "                 COD_TIPO_PLANO_CONTAS, " & vbCrLf
        _Str &= "                 FLG_OPERACAO) " & vbCrLf
        _Str &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "VALUES( " & vbCrLf
        _Str &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "'CC', " & vbCrLf
        _Str &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "'CONTA CORRENTE', " & vbCrLf
        ' The extra space before GETDATE() is only whitespace inside the VALUES list and has no
        ' effect.
        _Str &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & " GETDATE(), " & vbCrLf
        _Str &= "                 'CC', " & vbCrLf
        _Str &= "                 'S') " & vbCrLf
        _Str &= " END " & vbCrLf
        _Str &= " IF NOT EXISTS(SELECT COD_PLANO_CONTAS FROM TB_PLANO_CONTAS WHERE COD_PLANO_CONTAS = 'CH') " & vbCrLf
        _Str &= " BEGIN " & vbCrLf
        _Str &= vbTab & vbTab & "INSERT INTO TB_PLANO_CONTAS ( " & vbCrLf
        _Str &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "COD_PLANO_CONTAS, " & vbCrLf
        _Str &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "DSC_PLANO_CONTAS, " & vbCrLf
        _Str &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "DTA_ULT_ALTERACAO, " & vbCrLf
        _Str &= "                 COD_TIPO_PLANO_CONTAS, " & vbCrLf
        _Str &= "                 FLG_OPERACAO) " & vbCrLf
        _Str &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "VALUES( " & vbCrLf
        _Str &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "'CH', " & vbCrLf
        _Str &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "'CHEQUE', " & vbCrLf
        _Str &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "GETDATE(), " & vbCrLf
        _Str &= "                 'CH', " & vbCrLf
        _Str &= "                 'S') " & vbCrLf
        _Str &= " END " & vbCrLf
        _Str &= " IF NOT EXISTS(SELECT COD_PLANO_CONTAS FROM TB_PLANO_CONTAS WHERE COD_PLANO_CONTAS = 'CN') " & vbCrLf
        _Str &= " BEGIN " & vbCrLf
        _Str &= vbTab & vbTab & "INSERT INTO TB_PLANO_CONTAS ( " & vbCrLf
        _Str &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "COD_PLANO_CONTAS, " & vbCrLf
        _Str &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "DSC_PLANO_CONTAS, " & vbCrLf
        _Str &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "DTA_ULT_ALTERACAO, " & vbCrLf
        _Str &= "                 COD_TIPO_PLANO_CONTAS, " & vbCrLf
        _Str &= "                 FLG_OPERACAO) " & vbCrLf
        _Str &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "VALUES( " & vbCrLf
        _Str &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "'CN', " & vbCrLf
        _Str &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "'CONVENIO', " & vbCrLf
        _Str &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "GETDATE(), " & vbCrLf
        _Str &= "                'CN', " & vbCrLf
        _Str &= "                'S') " & vbCrLf
        _Str &= " END " & vbCrLf
        _Str &= " IF NOT EXISTS(SELECT COD_PLANO_CONTAS FROM TB_PLANO_CONTAS WHERE COD_PLANO_CONTAS = 'CR') " & vbCrLf
        _Str &= " BEGIN " & vbCrLf
        _Str &= vbTab & vbTab & "INSERT INTO TB_PLANO_CONTAS ( " & vbCrLf
        _Str &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "COD_PLANO_CONTAS, " & vbCrLf
        _Str &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "DSC_PLANO_CONTAS, " & vbCrLf
        _Str &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "DTA_ULT_ALTERACAO, " & vbCrLf
        _Str &= "                 COD_TIPO_PLANO_CONTAS, " & vbCrLf
        _Str &= "                 FLG_OPERACAO) " & vbCrLf
        _Str &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "VALUES( " & vbCrLf
        _Str &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "'CR', " & vbCrLf
        _Str &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "'CARTÃO TEF', " & vbCrLf
        _Str &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "GETDATE(), " & vbCrLf
        _Str &= "                 'CR', " & vbCrLf
        _Str &= "                 'S') " & vbCrLf
        _Str &= " END " & vbCrLf
        _Str &= " IF NOT EXISTS(SELECT COD_PLANO_CONTAS FROM TB_PLANO_CONTAS WHERE COD_PLANO_CONTAS = 'RE') " & vbCrLf
        _Str &= " BEGIN " & vbCrLf
        _Str &= vbTab & vbTab & "INSERT INTO TB_PLANO_CONTAS ( " & vbCrLf
        _Str &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "COD_PLANO_CONTAS, " & vbCrLf
        _Str &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "DSC_PLANO_CONTAS, " & vbCrLf
        _Str &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "DTA_ULT_ALTERACAO, " & vbCrLf
        _Str &= "                 COD_TIPO_PLANO_CONTAS, " & vbCrLf
        _Str &= "                 FLG_OPERACAO) " & vbCrLf
        _Str &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "VALUES( " & vbCrLf
        _Str &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "'RE', " & vbCrLf
        _Str &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "'CREDIARIO', " & vbCrLf
        _Str &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "GETDATE(), " & vbCrLf
        _Str &= "                 'RE', " & vbCrLf
        _Str &= "                 'S') " & vbCrLf
        _Str &= " END " & vbCrLf
        _Str &= " IF NOT EXISTS(SELECT COD_PLANO_CONTAS FROM TB_PLANO_CONTAS WHERE COD_PLANO_CONTAS = 'TK') " & vbCrLf
        _Str &= " BEGIN " & vbCrLf
        _Str &= vbTab & vbTab & "INSERT INTO TB_PLANO_CONTAS ( " & vbCrLf
        _Str &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "COD_PLANO_CONTAS, " & vbCrLf
        _Str &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "DSC_PLANO_CONTAS, " & vbCrLf
        _Str &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "DTA_ULT_ALTERACAO, " & vbCrLf
        _Str &= "                 COD_TIPO_PLANO_CONTAS, " & vbCrLf
        _Str &= "                 FLG_OPERACAO) " & vbCrLf
        _Str &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "VALUES( " & vbCrLf
        _Str &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "'TK', " & vbCrLf
        _Str &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "'OUTROS', " & vbCrLf
        _Str &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "GETDATE(), " & vbCrLf
        _Str &= "                 'TK', " & vbCrLf
        _Str &= "                 'S') " & vbCrLf
        _Str &= " END " & vbCrLf
        ' PX is the last seeded entry. A new account would follow this same block shape, with its
        ' code repeated in the WHERE clause, the code value and the type value.
        _Str &= " IF NOT EXISTS(SELECT COD_PLANO_CONTAS FROM TB_PLANO_CONTAS WHERE COD_PLANO_CONTAS = 'PX') " & vbCrLf
        _Str &= " BEGIN " & vbCrLf
        _Str &= vbTab & vbTab & "INSERT INTO TB_PLANO_CONTAS ( " & vbCrLf
        _Str &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "COD_PLANO_CONTAS, " & vbCrLf
        _Str &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "DSC_PLANO_CONTAS, " & vbCrLf
        _Str &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "DTA_ULT_ALTERACAO, " & vbCrLf
        _Str &= "                COD_TIPO_PLANO_CONTAS, " & vbCrLf
        _Str &= "                FLG_OPERACAO) " & vbCrLf
        _Str &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "VALUES( " & vbCrLf
        _Str &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "'PX', " & vbCrLf
        _Str &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "'PIX', " & vbCrLf
        _Str &= vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & "GETDATE(), " & vbCrLf
        _Str &= "                'PX', " & vbCrLf
        _Str &= "                'S') " & vbCrLf
        _Str &= " END " & vbCrLf
        ' The backfill covers rows that existed before this script ran but have a NULL type. For
        ' example, an older 'IN' row with a NULL COD_TIPO_PLANO_CONTAS gets 'IN'. A row inserted
        ' above already carries its type, so the test is false and no update happens. Because the
        ' inserts come first in the same batch, the code row is guaranteed to exist by the time
        ' this scalar subquery runs.
        _Str &= " IF (SELECT COD_TIPO_PLANO_CONTAS FROM TB_PLANO_CONTAS WHERE COD_PLANO_CONTAS = 'IN') IS NULL" & vbCrLf
        _Str &= " BEGIN" & vbCrLf
        _Str &= " " & vbTab & vbTab & "UPDATE TB_PLANO_CONTAS SET" & vbCrLf
        _Str &= " " & vbTab & vbTab & "COD_TIPO_PLANO_CONTAS = 'IN'" & vbCrLf
        _Str &= " " & vbTab & vbTab & "WHERE" & vbCrLf
        _Str &= " " & vbTab & vbTab & "COD_PLANO_CONTAS = 'IN'" & vbCrLf
        _Str &= " END" & vbCrLf
        ' The line holding only a space separates the update blocks in the generated text and has
        ' no effect in T-SQL.
        _Str &= " " & vbCrLf
        ' This is the same backfill for 'IV'. Only IN, IV and PD are backfilled. A pre-existing
        ' row for any other code keeps whatever type it already had.
        _Str &= " IF (SELECT COD_TIPO_PLANO_CONTAS FROM TB_PLANO_CONTAS WHERE COD_PLANO_CONTAS = 'IV') IS NULL" & vbCrLf
        _Str &= " BEGIN" & vbCrLf
        _Str &= " " & vbTab & vbTab & "UPDATE TB_PLANO_CONTAS SET" & vbCrLf
        _Str &= " " & vbTab & vbTab & "COD_TIPO_PLANO_CONTAS = 'IV'" & vbCrLf
        _Str &= " " & vbTab & vbTab & "WHERE" & vbCrLf
        _Str &= " " & vbTab & vbTab & "COD_PLANO_CONTAS = 'IV'" & vbCrLf
        _Str &= " END" & vbCrLf
        _Str &= " " & vbCrLf
        ' The 'PD' backfill is the last statement of the batch. Whether it fires or not, the
        ' script ends here.
        _Str &= " IF (SELECT COD_TIPO_PLANO_CONTAS FROM TB_PLANO_CONTAS WHERE COD_PLANO_CONTAS = 'PD') IS NULL" & vbCrLf
        _Str &= " BEGIN" & vbCrLf
        _Str &= " " & vbTab & vbTab & "UPDATE TB_PLANO_CONTAS SET" & vbCrLf
        _Str &= " " & vbTab & vbTab & "COD_TIPO_PLANO_CONTAS = 'PD'" & vbCrLf
        _Str &= " " & vbTab & vbTab & "WHERE" & vbCrLf
        _Str &= " " & vbTab & vbTab & "COD_PLANO_CONTAS = 'PD'" & vbCrLf
        _Str &= " END" & vbCrLf


        ' The function returns the accumulated text directly, with no error handling around it.
        Return _Str

    End Function

    ''' <summary>
    ''' Returns a script with three steps: seed promotion '0', link it to one store, then fill
    ''' COD_ECOMMERCE where it is empty. The body is wrapped in Try. Any exception while building
    ''' the string makes the function return an empty string instead of a partial script.
    ''' </summary>
    Public Shared Function Alimenta_Promocao_Basico() As String

        Try

            Dim _Str As String = ""

            ' Promotion '0' is inserted only when no row with that code exists. An existing
            ' promotion '0' is never updated here, even if its dates or flags differ.
            _Str &= " IF NOT EXISTS(SELECT COD_PROMOCAO FROM TB_PROMOCAO WHERE COD_PROMOCAO = '0') " & vbCrLf
            _Str &= " BEGIN " & vbCrLf
            _Str &= "  INSERT INTO TB_PROMOCAO" & vbCrLf
            _Str &= "    (COD_PROMOCAO," & vbCrLf
            _Str &= "     DSC_PROMOCAO," & vbCrLf
            _Str &= "     DTA_INIVAL," & vbCrLf
            _Str &= "     DTA_FIMVAL,  " & vbCrLf
            _Str &= "     STATUS_PROMOCAO," & vbCrLf
            _Str &= "     FLAG_TABELA," & vbCrLf
            _Str &= "     FLAG_IDENTIFICA," & vbCrLf
            _Str &= "     FLAG_CRM," & vbCrLf
            _Str &= "     FLAG_CLI," & vbCrLf
            _Str &= "     DTA_ULT_ALTERACAO," & vbCrLf
            _Str &= "     FLAG_PROMOCAO," & vbCrLf
            _Str &= "     FLAG_SHARE," & vbCrLf
            _Str &= "     PER_INDICE," & vbCrLf
            _Str &= "     FLAG_ECOMMERCE) " & vbCrLf
            _Str &= "   VALUES" & vbCrLf
            _Str &= "    ('0'," & vbCrLf
            _Str &= "     'Preço Básico'," & vbCrLf
            ' CONVERT with style 112 produces an eight-character yyyymmdd string. The start of
            ' validity is therefore the date on which the script runs, with no time part.
            ' DTA_FIMVAL below uses a literal in the same format.
            _Str &= "      CONVERT(VARCHAR,GETDATE(),112)," & vbCrLf
            _Str &= "     '99990101'," & vbCrLf
            _Str &= "     'A'," & vbCrLf
            _Str &= "     'T'," & vbCrLf
            _Str &= "     'N'," & vbCrLf
            _Str &= "     'T'," & vbCrLf
            ' The values follow the column list one to one: the fourteen columns from COD_PROMOCAO
            ' to FLAG_ECOMMERCE match the fourteen values, ending with PER_INDICE 0 and
            ' FLAG_ECOMMERCE 'N'.
            _Str &= "     '1'," & vbCrLf
            _Str &= "    GETDATE()," & vbCrLf
            _Str &= "    'D'," & vbCrLf
            _Str &= "    'L'," & vbCrLf
            _Str &= "    0," & vbCrLf
            _Str &= "    'N') " & vbCrLf
            _Str &= " END " & vbCrLf

            ' @CODLOJA is not declared anywhere in this text. The caller must bind it as a
            ' parameter or declare it ahead of the script, or SQL Server rejects the batch. The
            ' check keys on both promotion and store, so each store gets at most one link row for
            ' promotion '0'.
            _Str &= "IF NOT EXISTS(SELECT COD_PROMOCAO FROM TB_PROMO_LOJA WHERE COD_PROMOCAO = '0' AND COD_LOJA=@CODLOJA) " & vbCrLf
            _Str &= " BEGIN " & vbCrLf
            ' This insert comes after the promotion insert in the same batch. When the link row is
            ' created, promotion '0' has either just been added or already existed.
            _Str &= "    INSERT INTO TB_PROMO_LOJA" & vbCrLf
            _Str &= "       (COD_LOJA," & vbCrLf
            _Str &= "        COD_PROMOCAO," & vbCrLf
            _Str &= "        DTA_ULT_ALTERACAO)" & vbCrLf
            _Str &= "    VALUES" & vbCrLf
            _Str &= "       (@CODLOJA," & vbCrLf
            _Str &= "       '0'," & vbCrLf
            _Str &= "       GETDATE()) " & vbCrLf
            _Str &= " END " & vbCrLf


            ' This step is not limited to promotion '0'. It touches every promotion with
            ' FLAG_ECOMMERCE 'S' whose COD_ECOMMERCE is NULL or empty, because ISNULL maps NULL to
            ' '' before the comparison. Promotion '0' is inserted with FLAG_ECOMMERCE 'N', so this
            ' step never changes it.
            _Str &= " IF EXISTS(SELECT COD_PROMOCAO FROM TB_PROMOCAO WHERE FLAG_ECOMMERCE = 'S' AND ISNULL(COD_ECOMMERCE, '') = '') " & vbCrLf
            _Str &= " BEGIN " & vbCrLf
            _Str &= "    UPDATE TB_PROMOCAO SET " & vbCrLf
            ' Every matching promotion receives the same code '99999', and its DTA_ULT_ALTERACAO
            ' is refreshed. On a second run, those rows no longer have an empty code, so they are
            ' not touched again.
            _Str &= "          COD_ECOMMERCE = '99999', " & vbCrLf
            _Str &= "          DTA_ULT_ALTERACAO = GETDATE() " & vbCrLf
            _Str &= "       WHERE " & vbCrLf
            ' The UPDATE repeats the condition from the IF EXISTS test. Without the guard, the
            ' statement would simply affect zero rows when nothing matches.
            _Str &= "          FLAG_ECOMMERCE = 'S' AND " & vbCrLf
            _Str &= "          ISNULL(COD_ECOMMERCE, '') = '' " & vbCrLf
            _Str &= " END " & vbCrLf

            ' On success, the text with all three steps is returned. It still needs @CODLOJA to be
            ' supplied before it can run.
            Return _Str

        Catch

            ' The bare Catch swallows the exception, so the caller only sees an empty string and
            ' gets no error details.
            Return ""

        End Try

    End Function

End Class
