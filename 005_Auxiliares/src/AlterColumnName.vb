''' <summary>
''' One column change of a table script: its name, its definition or the key column list, the key
''' constraint name, its type (key entries pass "I"), its size and its decimals. StringSQLNull makes each column present and NOT NULL, StringSQLKey rebuilds the key
''' when a listed column is not in it, AlterarTamanhoColuna changes the size of a column that still
''' has its old size. Every block checks the catalog first, so a second run changes nothing.
''' </summary>
Public Class AlterColumnName

    Public Property Coluna As String
    Public Property Definicao As String
    Public Property Constraint As String
    Public Property Tipo As String
    Public Property Tamanho As Integer
    Public Property Decimais As Integer

    Public Sub New(ByVal sColuna As String, ByVal sDefinicao As String, ByVal sConstraint As String, ByVal sTipo As String, ByVal iTamanho As Integer, ByVal iDecimais As Integer)
        Coluna = sColuna
        Definicao = sDefinicao
        Constraint = sConstraint
        Tipo = sTipo
        Tamanho = iTamanho
        Decimais = iDecimais
    End Sub

    Private Shared Function Existe(ByVal sTab As String, ByVal sColuna As String) As String
        Return "SELECT NAME FROM SYS.COLUMNS WHERE NAME = '" & sColuna & "' AND " & vbCrLf &
               "                  OBJECT_ID = (SELECT OBJECT_ID FROM SYS.TABLES WHERE NAME = '" & sTab & "')"
    End Function

    Private Function TipoSQL() As String
        If Tamanho > 0 AndAlso Decimais > 0 Then Return Tipo & "(" & Tamanho & ", " & Decimais & ")"
        If Tamanho > 0 Then Return Tipo & "(" & Tamanho & ")"
        Return Tipo
    End Function

    ''' <summary>
    ''' Adds each missing column as NOT NULL DEFAULT '' and turns an existing nullable one into NOT
    ''' NULL after filling its nulls with '', so the column can join a primary key.
    ''' </summary>
    Public Shared Function StringSQLNull(ByVal sTabela As String, ByVal lColunas As List(Of AlterColumnName)) As String
        Dim sTab As String = sTabela.ToUpper
        Dim sRet As String = String.Empty

        For Each c As AlterColumnName In lColunas
            sRet &= " IF EXISTS (SELECT NAME FROM SYS.TABLES WHERE NAME = '" & sTab & "') " & vbCrLf &
                    " BEGIN " & vbCrLf &
                    "     IF NOT EXISTS (" & Existe(sTab, c.Coluna) & ") " & vbCrLf &
                    "         ALTER TABLE " & sTab & " ADD " & c.Coluna & " " & c.TipoSQL() & " NOT NULL DEFAULT '' " & vbCrLf &
                    "     ELSE IF EXISTS (" & Existe(sTab, c.Coluna) & " AND IS_NULLABLE = 1) " & vbCrLf &
                    "     BEGIN " & vbCrLf &
                    "         EXEC ('UPDATE " & sTab & " SET " & c.Coluna & " = '''' WHERE " & c.Coluna & " IS NULL') " & vbCrLf &
                    "         ALTER TABLE " & sTab & " ALTER COLUMN " & c.Coluna & " " & c.TipoSQL() & " NOT NULL " & vbCrLf &
                    "     END " & vbCrLf &
                    " END " & vbCrLf
        Next

        Return sRet
    End Function

    ''' <summary>
    ''' For each entry, drops the key named in it when the key lacks the entry's column, then adds the
    ''' key with the entry's column list when the table has no key of that name.
    ''' </summary>
    Public Shared Function StringSQLKey(ByVal sTabela As String, ByVal lColunas As List(Of AlterColumnName)) As String
        Dim sTab As String = sTabela.ToUpper
        Dim sRet As String = String.Empty

        For Each c As AlterColumnName In lColunas
            sRet &= " IF EXISTS (SELECT NAME FROM SYS.TABLES WHERE NAME = '" & sTab & "') " & vbCrLf &
                    " BEGIN " & vbCrLf &
                    "     IF EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = '" & c.Constraint & "') AND " & vbCrLf &
                    "        NOT EXISTS (SELECT COLUMN_NAME FROM INFORMATION_SCHEMA.KEY_COLUMN_USAGE WHERE CONSTRAINT_NAME = '" & c.Constraint & "' AND COLUMN_NAME = '" & c.Coluna & "') " & vbCrLf &
                    "         ALTER TABLE " & sTab & " DROP CONSTRAINT " & c.Constraint & vbCrLf &
                    "     IF NOT EXISTS (SELECT NAME FROM SYS.OBJECTS WHERE NAME = '" & c.Constraint & "') " & vbCrLf &
                    "         ALTER TABLE " & sTab & " ADD CONSTRAINT " & c.Constraint & " PRIMARY KEY (" & c.Definicao & ") " & vbCrLf &
                    " END " & vbCrLf
        Next

        Return sRet
    End Function

    ''' <summary>
    ''' Gives each column its new definition while its size is still Tamanho, keeping it NOT NULL
    ''' when it is so.
    ''' </summary>
    Public Shared Function AlterarTamanhoColuna(ByVal sTabela As String, ByVal lColunas As List(Of AlterColumnName)) As String
        Dim sTab As String = sTabela.ToUpper
        Dim sRet As String = String.Empty

        For Each c As AlterColumnName In lColunas
            sRet &= " IF EXISTS (" & Existe(sTab, c.Coluna) & " AND MAX_LENGTH = " & c.Tamanho & ") " & vbCrLf &
                    " BEGIN " & vbCrLf &
                    "     IF EXISTS (" & Existe(sTab, c.Coluna) & " AND IS_NULLABLE = 0) " & vbCrLf &
                    "         ALTER TABLE " & sTab & " ALTER COLUMN " & c.Coluna & " " & c.Definicao & " NOT NULL " & vbCrLf &
                    "     ELSE " & vbCrLf &
                    "         ALTER TABLE " & sTab & " ALTER COLUMN " & c.Coluna & " " & c.Definicao & " NULL " & vbCrLf &
                    " END " & vbCrLf
        Next

        Return sRet
    End Function

End Class
