' Builds SQL Server command text as strings: a set of SELECTs that count matching rows, and
' batches that insert a row or update it if it already exists. No method here opens a connection
' or runs anything, so callers execute the returned text themselves. Every method doubles single
' quotes in its string inputs and then concatenates them straight into the SQL, so dates and codes
' must already be in a form the server can parse. The methods share no state and can be called in
' any order.
Partial Public Class CommandSql
    ''' <summary>
    ''' Counts rows of TB_CLIENTE left-joined to TB_CONSUMIDOR_PRINC where either DTA_NASCIMENTO or
    ''' DTA_GENERICA is on or after the given date. The comparison is done by the server on the
    ''' quoted text, so sDtaAtual must be in a date format the server accepts.
    ''' </summary>
    Public Shared Function Aniversario(ByVal sDtaAtual As String) As String
        ' Doubling each quote keeps a value such as O'Neil as one literal: it becomes 'O''Neil'
        ' inside the WHERE clause.
        sDtaAtual = Replace(sDtaAtual, "'", "''")

        Dim sCmd As String = " SELECT " & vbNewLine
        sCmd += " COUNT(*) " & vbNewLine
        sCmd += " FROM TB_CLIENTE C " & vbNewLine
        ' Because the join is LEFT OUTER, clients with no TB_CONSUMIDOR_PRINC row still take part,
        ' and their joined columns are NULL. A client with several matching consumer rows is
        ' counted once per joined row, because COUNT(*) counts rows and not clients.
        sCmd += " LEFT OUTER JOIN TB_CONSUMIDOR_PRINC CP ON " & vbNewLine
        sCmd += " C.COD_CLIENTE = CP.COD_CLIENTE " & vbNewLine
        sCmd += " WHERE " & vbNewLine
        ' A NULL date on either side makes that comparison unknown, so such a row is counted only
        ' if the other condition holds.
        sCmd += " DTA_NASCIMENTO >= '" + sDtaAtual + "' OR " & vbNewLine
        sCmd += " DTA_GENERICA >= '" + sDtaAtual + "' " & vbNewLine

        Return sCmd
    End Function

    ''' <summary>
    ''' Counts financial titles of one store that are due on or before sDtaAtual. Titles flagged 'C'
    ''' are left out, and only those with status 'A' are kept. The result is a single COUNT(*)
    ''' column, which is 0 when nothing matches.
    ''' </summary>
    Public Shared Function Pagar(ByVal sLoja As String, ByVal sDtaAtual As String) As String
        sLoja = Replace(sLoja, "'", "''")
        sDtaAtual = Replace(sDtaAtual, "'", "''")

        Dim sCmd As String = " SELECT  " & vbNewLine
        sCmd += " COUNT(*) " & vbNewLine
        sCmd += " FROM TB_TITULO_FINANCEIRO  " & vbNewLine
        sCmd += " WHERE COD_LOJA = '" + sLoja + "' AND  " & vbNewLine
        ' Rows whose FLG_TITULO_FINANCEIRO is NULL are also excluded here, because NULL <> 'C' is
        ' not true in SQL.
        sCmd += " FLG_TITULO_FINANCEIRO <> 'C' AND  " & vbNewLine
        sCmd += " DTA_VENCIMENTO <= '" + sDtaAtual + "' AND " & vbNewLine
        sCmd += " STS_TITULO_FINANCEIRO = 'A' " & vbNewLine

        Return sCmd
    End Function

    ''' <summary>
    ''' Counts TB_PRECO rows of one store whose validity date falls on the given day and whose
    ''' DTA_ATUALIZACAO is still NULL.
    ''' </summary>
    Public Shared Function Preco(ByVal sLoja As String, ByVal sDtaVal As String) As String
        sLoja = Replace(sLoja, "'", "''")
        sDtaVal = Replace(sDtaVal, "'", "''")

        Dim sCmd As String = " SELECT " & vbNewLine
        sCmd += " COUNT(*) " & vbNewLine
        sCmd += " FROM TB_PRECO " & vbNewLine
        sCmd += " WHERE " & vbNewLine
        sCmd += " COD_LOJA = '" + sLoja + "' AND " & vbNewLine
        ' Style 112 renders DTA_VALIDADE as yyyymmdd with no separators and no time. sDtaVal must
        ' therefore be eight digits in that order, or nothing matches. The time part of
        ' DTA_VALIDADE is ignored, so any time on that day matches.
        sCmd += " CONVERT(VARCHAR,DTA_VALIDADE,112) = '" + sDtaVal + "' AND " & vbNewLine
        sCmd += " DTA_ATUALIZACAO IS NULL " & vbNewLine

        Return sCmd
    End Function
    ''' <summary>
    ''' Returns two columns for one store: how many TB_PRODUTO_ESTOQUE rows changed value on or
    ''' after sDtaAtual, and the latest such change as DTA_MAXIMO. When no row matches, the count is
    ''' 0 and DTA_MAXIMO is NULL, so readers of the second column must allow for DBNull.
    ''' </summary>
    Public Shared Function PrecoEst(ByVal sLoja As String, ByVal sDtaAtual As String) As String
        sLoja = Replace(sLoja, "'", "''")
        sDtaAtual = Replace(sDtaAtual, "'", "''")

        ' The pieces are joined with line continuations into one expression, so the text has only
        ' one trailing newline. The clauses are separated by the spaces inside each literal.
        Dim sCmd As String = " SELECT " & _
                " COUNT(*), " & _
                " MAX(DTA_ALTERACAO_VALOR) AS DTA_MAXIMO " & _
                " FROM TB_PRODUTO_ESTOQUE " & _
                " WHERE " & _
                " COD_LOJA = '" + sLoja + "' AND " & _
                " DTA_ALTERACAO_VALOR >= '" + sDtaAtual + "'" & _
                vbNewLine
        Return sCmd
    End Function


    ''' <summary>
    ''' Counts clients that are past due by either of two rules, each extended by the client's grace
    ''' days, with DIAS_CARENCIA treated as 0 when NULL. The first rule uses the client's own
    ''' DTA_VENCIMENTO. The second uses the client's earliest sale with status 'A'.
    ''' </summary>
    Public Shared Function Vencimento(ByVal sDtaAtual As String)
        sDtaAtual = Replace(sDtaAtual, "'", "''")

        Dim sCmd As String = " SELECT  " & vbNewLine
        sCmd += " COUNT(*)  " & vbNewLine
        sCmd += " FROM TB_CLIENTE  " & vbNewLine
        sCmd += " WHERE " & vbNewLine
        ' Example: with DTA_VENCIMENTO on day 10 and DIAS_CARENCIA 5, the shifted date is day 15.
        ' The client is counted when sDtaAtual is day 15 or later. A NULL DTA_VENCIMENTO makes
        ' this side unknown, so only the second rule can count the client.
        sCmd += " DATEADD(DAY,ISNULL(DIAS_CARENCIA,0),DTA_VENCIMENTO) <= '" + sDtaAtual + "' OR " & vbNewLine
        sCmd += " DATEADD(DAY,  " & vbNewLine
        sCmd += " 		ISNULL(DIAS_CARENCIA,0), " & vbNewLine
        ' The correlated subquery takes the oldest DTA_HRA_VENDA among this client's sales whose
        ' STS_VENDA is 'A'. The outer TB_CLIENTE.COD_CLIENTE ties each subquery to the row being
        ' tested.
        sCmd += " 		ISNULL((SELECT MIN(DTA_HRA_VENDA)  " & vbNewLine
        sCmd += " 						FROM TB_DADOS_VENDAS  " & vbNewLine
        sCmd += " 						WHERE  " & vbNewLine
        sCmd += " 						STS_VENDA ='A' AND  " & vbNewLine
        ' When the client has no such sale, ISNULL falls back to GETDATE(). The test then becomes
        ' whether now plus the grace days is on or before sDtaAtual, which depends on the server
        ' clock at run time.
        sCmd += " 						COD_CLIENTE = TB_CLIENTE.COD_CLIENTE),GETDATE())) <= '" + sDtaAtual + "' " & vbNewLine
        Return sCmd

    End Function

    'OBJETIVO:  Comando INSERT/UPDATE para o Cadastro da Tabela TB_IMPOSTO
    Public Shared Function CadastraImposto(ByVal strImp As ClassEstrutura.TB_IMPOSTO)

        ' Turns each text field of strImp into a ready SQL literal: Nothing or empty becomes the
        ' bare word NULL, and anything else is quote-doubled and wrapped in single quotes. If
        ' TB_IMPOSTO is a reference type, the caller's object keeps these rewritten values after
        ' the call. The command then inserts a tax row, or updates the existing one, identified by
        ' DSC_CLASSIFICACAO together with UF.
        If strImp.sDSC_CHAVE Is Nothing Or strImp.sDSC_CHAVE = String.Empty Then
            strImp.sDSC_CHAVE = "NULL"
        Else
            strImp.sDSC_CHAVE = "'" & strImp.sDSC_CHAVE.Replace("'", "''") & "'"
        End If


        If strImp.sDSC_CLASSIFICACAO Is Nothing Or strImp.sDSC_CLASSIFICACAO = String.Empty Then
            strImp.sDSC_CLASSIFICACAO = "NULL"
        Else
            strImp.sDSC_CLASSIFICACAO = "'" & strImp.sDSC_CLASSIFICACAO.Replace("'", "''") & "'"
        End If


        If strImp.sDSC_FONTE Is Nothing Or strImp.sDSC_FONTE = String.Empty Then
            strImp.sDSC_FONTE = "NULL"
        Else
            strImp.sDSC_FONTE = "'" & strImp.sDSC_FONTE.Replace("'", "''") & "'"
        End If


        If strImp.sDSC_IMPOSTO Is Nothing Or strImp.sDSC_IMPOSTO = String.Empty Then
            strImp.sDSC_IMPOSTO = "NULL"
        Else
            strImp.sDSC_IMPOSTO = "'" & strImp.sDSC_IMPOSTO.Replace("'", "''") & "'"
        End If


        ' Dates are passed through as text, so the server parses them; an empty date stores NULL
        ' rather than a default date.
        If strImp.sDTA_FINAL Is Nothing Or strImp.sDTA_FINAL = String.Empty Then
            strImp.sDTA_FINAL = "NULL"
        Else
            strImp.sDTA_FINAL = "'" & strImp.sDTA_FINAL.Replace("'", "''") & "'"
        End If


        If strImp.sDTA_INICIO Is Nothing Or strImp.sDTA_INICIO = String.Empty Then
            strImp.sDTA_INICIO = "NULL"
        Else
            strImp.sDTA_INICIO = "'" & strImp.sDTA_INICIO.Replace("'", "''") & "'"
        End If


        If strImp.sIDE_EXCECAO Is Nothing Or strImp.sIDE_EXCECAO = String.Empty Then
            strImp.sIDE_EXCECAO = "NULL"
        Else
            strImp.sIDE_EXCECAO = "'" & strImp.sIDE_EXCECAO.Replace("'", "''") & "'"
        End If


        If strImp.sIDE_TABELA Is Nothing Or strImp.sIDE_TABELA = String.Empty Then
            strImp.sIDE_TABELA = "NULL"
        Else
            strImp.sIDE_TABELA = "'" & strImp.sIDE_TABELA.Replace("'", "''") & "'"
        End If


        If strImp.sIDE_VERSAO Is Nothing Or strImp.sIDE_VERSAO = String.Empty Then
            strImp.sIDE_VERSAO = "NULL"
        Else
            strImp.sIDE_VERSAO = "'" & strImp.sIDE_VERSAO.Replace("'", "''") & "'"
        End If


        If strImp.sUF Is Nothing Or strImp.sUF = String.Empty Then
            strImp.sUF = "NULL"
        Else
            strImp.sUF = "'" & strImp.sUF.Replace("'", "''") & "'"
        End If

        ' The existence check and the UPDATE's WHERE use the same pair, DSC_CLASSIFICACAO and UF,
        ' so exactly one branch touches the row for that pair. If either field was empty, it is
        ' now NULL, and "= NULL" matches no row under standard ANSI null handling. That makes the
        ' INSERT branch run every time for such input. NOLOCK lets the check read without waiting
        ' on other transactions' locks.
        Dim sCmd As String = " IF NOT EXISTS(SELECT DSC_CLASSIFICACAO FROM TB_IMPOSTO (NOLOCK) WHERE DSC_CLASSIFICACAO = " & strImp.sDSC_CLASSIFICACAO & " AND UF = " & strImp.sUF & ") " & vbNewLine
        sCmd += " BEGIN " & vbNewLine
        sCmd += " 			INSERT INTO TB_IMPOSTO( " & vbNewLine
        sCmd += " 						IDE_EXCECAO, " & vbNewLine
        sCmd += " 						IDE_TABELA, " & vbNewLine
        sCmd += " 						PER_NACIONAL, " & vbNewLine
        sCmd += " 						PER_IMPORTADO, " & vbNewLine
        sCmd += " 						PER_ESTADUAL, " & vbNewLine
        sCmd += " 						PER_MUNICIPAL, " & vbNewLine
        sCmd += " 						DTA_INICIO, " & vbNewLine
        sCmd += " 						DTA_FINAL, " & vbNewLine
        sCmd += " 						IDE_VERSAO, " & vbNewLine
        sCmd += " 						DSC_FONTE, " & vbNewLine
        sCmd += " 						DSC_IMPOSTO, " & vbNewLine
        sCmd += " 						UF, " & vbNewLine
        sCmd += " 						DTA_ULT_ALTERACAO, " & vbNewLine
        sCmd += " 						DSC_CHAVE, " & vbNewLine
        sCmd += " 						DSC_CLASSIFICACAO) " & vbNewLine
        sCmd += " 						VALUES( " & vbNewLine
        sCmd += " 						" & strImp.sIDE_EXCECAO & ", " & vbNewLine
        sCmd += " 						" & strImp.sIDE_TABELA & ", " & vbNewLine
        ' Decimal.ToString follows the current culture, so under a comma-decimal culture 12,5 is
        ' written as 12,5. Swapping the comma for a dot yields 12.5, the form SQL expects in a
        ' numeric literal, and a dot culture is left unchanged.
        sCmd += " 						" & strImp.dPER_NACIONAL.ToString.Replace(",", ".") & ", " & vbNewLine
        sCmd += " 						" & strImp.dPER_IMPORTADO.ToString.Replace(",", ".") & ", " & vbNewLine
        sCmd += " 						" & strImp.dPER_ESTADUAL.ToString.Replace(",", ".") & ", " & vbNewLine
        sCmd += " 						" & strImp.dPER_MUNICIPAL.ToString.Replace(",", ".") & ", " & vbNewLine
        sCmd += " 						" & strImp.sDTA_INICIO & ", " & vbNewLine
        sCmd += " 						" & strImp.sDTA_FINAL & ", " & vbNewLine
        sCmd += " 						" & strImp.sIDE_VERSAO & ", " & vbNewLine
        sCmd += " 						" & strImp.sDSC_FONTE & ", " & vbNewLine
        sCmd += " 						" & strImp.sDSC_IMPOSTO & ", " & vbNewLine
        sCmd += " 						" & strImp.sUF & ", " & vbNewLine
        ' The server clock, not the client's, stamps DTA_ULT_ALTERACAO on insert and on update.
        sCmd += " 						GETDATE(), " & vbNewLine
        sCmd += " 						" & strImp.sDSC_CHAVE & ", " & vbNewLine
        sCmd += " 						" & strImp.sDSC_CLASSIFICACAO & ") " & vbNewLine
        sCmd += " END " & vbNewLine
        sCmd += " ELSE " & vbNewLine
        sCmd += " BEGIN " & vbNewLine
        ' The key columns DSC_CLASSIFICACAO and UF are not reassigned, so an update can change
        ' every other column but never moves the row to another key.
        sCmd += " 			UPDATE TB_IMPOSTO SET " & vbNewLine
        sCmd += " 				IDE_EXCECAO =" & strImp.sIDE_EXCECAO & ", " & vbNewLine
        sCmd += " 				IDE_TABELA = " & strImp.sIDE_TABELA & ", " & vbNewLine
        sCmd += " 				PER_NACIONAL =" & strImp.dPER_NACIONAL.ToString.Replace(",", ".") & ", " & vbNewLine
        sCmd += " 				PER_IMPORTADO =" & strImp.dPER_IMPORTADO.ToString.Replace(",", ".") & ", " & vbNewLine
        sCmd += " 				PER_ESTADUAL =" & strImp.dPER_ESTADUAL.ToString.Replace(",", ".") & ", " & vbNewLine
        sCmd += " 				PER_MUNICIPAL =" & strImp.dPER_MUNICIPAL.ToString.Replace(",", ".") & ", " & vbNewLine
        sCmd += " 				DTA_INICIO =" & strImp.sDTA_INICIO & ", " & vbNewLine
        sCmd += " 				DTA_FINAL =" & strImp.sDTA_FINAL & ", " & vbNewLine
        sCmd += " 				IDE_VERSAO =" & strImp.sIDE_VERSAO & ", " & vbNewLine
        sCmd += " 				DSC_FONTE =" & strImp.sDSC_FONTE & ", " & vbNewLine
        sCmd += " 				DSC_IMPOSTO =" & strImp.sDSC_IMPOSTO & ", " & vbNewLine
        sCmd += " 				DTA_ULT_ALTERACAO = GETDATE(), " & vbNewLine
        sCmd += " 				DSC_CHAVE = " & strImp.sDSC_CHAVE & " " & vbNewLine
        sCmd += " 			WHERE " & vbNewLine
        sCmd += " 			DSC_CLASSIFICACAO = " & strImp.sDSC_CLASSIFICACAO & " AND " & vbNewLine
        sCmd += " 			UF = " & strImp.sUF & " " & vbNewLine
        sCmd += " END " & vbNewLine

        Return sCmd

    End Function


    'Cadastro Codigo Alternativo
    Public Shared Function Codigo_Alternativo(ByVal sCodProd As String, ByVal sCodAlt As String, ByVal sDscAlt As String, ByVal sCodFab As String, _
                                               ByVal sCodAltAnt As String, ByVal sCodFabAnt As String, ByVal sCodLoja As String) As String

        ' Saves an alternative code of a product for a store. The old code and manufacturer
        ' (sCodAltAnt, sCodFabAnt) locate the existing row, and sCodAlt and sCodFab are its new
        ' values. To create a new entry, callers pass old values that match no row. To rename one,
        ' callers pass the current values as the old ones.
        Try

            ' Replace returns Nothing for an empty input, and Nothing concatenates as an empty
            ' string, so an empty argument ends up as the literal ''. It is not turned into SQL
            ' NULL the way the structure-based methods do it.
            sCodProd = Replace(sCodProd, "'", "''")
            sCodAlt = Replace(sCodAlt, "'", "''")
            sDscAlt = Replace(sDscAlt, "'", "''")
            sCodFab = Replace(sCodFab, "'", "''")
            sCodAltAnt = Replace(sCodAltAnt, "'", "''")
            sCodFabAnt = Replace(sCodFabAnt, "'", "''")
            sCodLoja = Replace(sCodLoja, "'", "''")

            ' The existence test uses the old code and manufacturer, not the new ones. If the old
            ' pair is not found, a row with the new pair is inserted, even if a row with that new
            ' pair already exists.
            Dim sCmd As String = " IF NOT EXISTS(SELECT COD_ALTERNATIVO FROM TB_CODIGO_ALTERNATIVO " & _
             " WHERE " & _
             " COD_PRODUTO = '" & sCodProd & "' AND " & _
             " COD_ALTERNATIVO = '" & sCodAltAnt & "' AND " & _
             " COD_FABRICANTE = '" & sCodFabAnt & "' AND " & _
             " COD_LOJA = '" & sCodLoja & "' " & _
             ") " & vbNewLine & _
             " BEGIN " & vbNewLine

            sCmd += " INSERT INTO TB_CODIGO_ALTERNATIVO( " & _
                                      " COD_PRODUTO, " & _
                                      " COD_ALTERNATIVO, " & _
                                      " DSC_ALTERNATIVO, " & _
                                      " COD_FABRICANTE, " & _
                                      " COD_LOJA, " & _
                                      " DTA_ULT_ALTERACAO) " & _
                                " VALUES ( " & _
                                        "'" & sCodProd & "', " & _
                                        "'" & sCodAlt & "', " & _
                                        "'" & sDscAlt & "', " & _
                                        "'" & sCodFab & "', " & _
                                        "'" & sCodLoja & "', " & _
                                        "GETDATE())" & vbNewLine
            sCmd += " END " & vbNewLine
            sCmd += " ELSE " & vbNewLine
            sCmd += " BEGIN " & vbNewLine

            ' COD_PRODUTO is set to the same value it is matched on, and COD_LOJA is left out of
            ' SET. The row therefore stays with its product and store, and only the code,
            ' description, manufacturer and timestamp change.
            sCmd += " UPDATE TB_CODIGO_ALTERNATIVO SET " & _
                              " COD_PRODUTO = '" & sCodProd & "', " & _
                              " COD_ALTERNATIVO = '" & sCodAlt & "', " & _
                              " DSC_ALTERNATIVO = '" & sDscAlt & "', " & _
                              " COD_FABRICANTE = '" & sCodFab & "', " & _
                              " DTA_ULT_ALTERACAO = getdate() " & _
                              " WHERE " & _
                              " COD_PRODUTO = '" & sCodProd & "' AND " & _
                              " COD_ALTERNATIVO = '" & sCodAltAnt & "' AND " & _
                              " COD_FABRICANTE = '" & sCodFabAnt & "' AND " & _
                              " COD_LOJA = '" & sCodLoja & "' " & vbNewLine

            sCmd += " END " & vbNewLine

            Return sCmd

        Catch ex As Exception
            ' Any exception while building the text yields an empty string instead of propagating,
            ' so callers must check for String.Empty before running the command.
            Return String.Empty
        End Try

    End Function

#Region "INSERT_FCP"

    ''' <summary>
    ''' Stores the FCP percentage of a product for one UF. It inserts the pair when no row has that
    ''' COD_PRODUTO and UF, and otherwise overwrites PER_FCP and the change time. The result is
    ''' built in an Object variable, and the function returns that text.
    ''' </summary>
    Public Shared Function Insert_FCP(ByVal sCodProd As String, ByVal sUF As String, ByVal dPerFcp As Decimal)
        Dim sCmd As Object

        sCodProd = Replace(sCodProd, "'", "''")
        sUF = Replace(sUF, "'", "''")

        ' The quote doubling keeps the product code and UF each inside one literal. The same two
        ' values form both the existence key and the UPDATE's WHERE, so the branches agree on
        ' which row is meant.
        sCmd = " IF NOT EXISTS(SELECT UF FROM TB_FCP_UF WHERE COD_PRODUTO = '" & sCodProd & "' AND UF = '" & sUF & "')" & vbNewLine & " BEGIN " & vbNewLine
        sCmd &= " INSERT INTO TB_FCP_UF(" & vbNewLine & _
                " COD_PRODUTO," & vbNewLine & _
                " UF, " & vbNewLine & _
                " PER_FCP, " & vbNewLine & _
                " DTA_ULT_ALTERACAO) " & vbNewLine & _
                " VALUES (" & vbNewLine & _
                "'" & sCodProd & "', " & vbNewLine & _
                "'" & sUF & "', " & vbNewLine & _
                "" & dPerFcp.ToString.Replace(",", ".") & ", " & vbNewLine & _
                " GETDATE())" & vbNewLine
        sCmd &= " END " & vbNewLine & _
                          " ELSE " & vbNewLine & _
                          " BEGIN " & vbNewLine
        ' Only PER_FCP and DTA_ULT_ALTERACAO change on update; the key columns stay as they were.
        sCmd &= " UPDATE TB_FCP_UF SET " & vbNewLine & _
                   " DTA_ULT_ALTERACAO = GETDATE(), " & vbNewLine & _
                " PER_FCP = " & dPerFcp.ToString.Replace(",", ".") & vbNewLine & _
                " WHERE " & vbNewLine & _
                " COD_PRODUTO = '" & sCodProd & "' AND " & vbNewLine & _
                " UF = '" & sUF & "' " & vbNewLine
        sCmd &= " END " & vbNewLine

        Return sCmd

    End Function

#End Region
#Region "INSERT_ITENS_PRE_ORCAMENTO"

    ''' <summary>
    ''' Saves one budget item row identified by store, product, budget number, budget date and
    ''' IDE_SEQFIS. It inserts the row when absent, and otherwise rewrites every non-key column.
    ''' Each text field of strItem is first turned into an SQL literal in place: Nothing or empty
    ''' becomes NULL, and anything else is quote-doubled and wrapped in quotes.
    ''' </summary>
    Public Shared Function InsertItensOrc(ByVal strItem As Almevik.ClassEstrutura.TB_ITENS_ORCAMENTO_REMOTA) As String
        ' OrElse skips the empty-string test when the field is Nothing. VB string equality already
        ' treats Nothing as empty, so either way a missing value becomes NULL.
        If strItem.sCOD_ADMINISTRADOR Is Nothing OrElse strItem.sCOD_ADMINISTRADOR = String.Empty Then
            strItem.sCOD_ADMINISTRADOR = "NULL"
        Else
            strItem.sCOD_ADMINISTRADOR = "'" & strItem.sCOD_ADMINISTRADOR.Replace("'", "''") & "'"
        End If
        If strItem.sCOD_LOJA Is Nothing OrElse strItem.sCOD_LOJA = String.Empty Then
            strItem.sCOD_LOJA = "NULL"
        Else
            strItem.sCOD_LOJA = "'" & strItem.sCOD_LOJA.Replace("'", "''") & "'"
        End If
        If strItem.sCOD_PRODUTO Is Nothing OrElse strItem.sCOD_PRODUTO = String.Empty Then
            strItem.sCOD_PRODUTO = "NULL"
        Else
            strItem.sCOD_PRODUTO = "'" & strItem.sCOD_PRODUTO.Replace("'", "''") & "'"
        End If
        If strItem.sCOD_PROMOCAO Is Nothing OrElse strItem.sCOD_PROMOCAO = String.Empty Then
            strItem.sCOD_PROMOCAO = "NULL"
        Else
            strItem.sCOD_PROMOCAO = "'" & strItem.sCOD_PROMOCAO.Replace("'", "''") & "'"
        End If
        If strItem.sCOD_VENDEDOR Is Nothing OrElse strItem.sCOD_VENDEDOR = String.Empty Then
            strItem.sCOD_VENDEDOR = "NULL"
        Else
            strItem.sCOD_VENDEDOR = "'" & strItem.sCOD_VENDEDOR.Replace("'", "''") & "'"
        End If
        If strItem.sDSC_PRODUTO Is Nothing OrElse strItem.sDSC_PRODUTO = String.Empty Then
            strItem.sDSC_PRODUTO = "NULL"
        Else
            strItem.sDSC_PRODUTO = "'" & strItem.sDSC_PRODUTO.Replace("'", "''") & "'"
        End If
        If strItem.sDTA_DURACAO Is Nothing OrElse strItem.sDTA_DURACAO = String.Empty Then
            strItem.sDTA_DURACAO = "NULL"
        Else
            strItem.sDTA_DURACAO = "'" & strItem.sDTA_DURACAO.Replace("'", "''") & "'"
        End If
        If strItem.sDTA_FABRICACAO Is Nothing OrElse strItem.sDTA_FABRICACAO = String.Empty Then
            strItem.sDTA_FABRICACAO = "NULL"
        Else
            strItem.sDTA_FABRICACAO = "'" & strItem.sDTA_FABRICACAO.Replace("'", "''") & "'"
        End If
        If strItem.sDTA_ORCAMENTO Is Nothing OrElse strItem.sDTA_ORCAMENTO = String.Empty Then
            strItem.sDTA_ORCAMENTO = "NULL"
        Else
            strItem.sDTA_ORCAMENTO = "'" & strItem.sDTA_ORCAMENTO.Replace("'", "''") & "'"
        End If
        If strItem.sDTA_VENCIMENTO Is Nothing OrElse strItem.sDTA_VENCIMENTO = String.Empty Then
            strItem.sDTA_VENCIMENTO = "NULL"
        Else
            strItem.sDTA_VENCIMENTO = "'" & strItem.sDTA_VENCIMENTO.Replace("'", "''") & "'"
        End If
        If strItem.sIDE_SEQFIS Is Nothing OrElse strItem.sIDE_SEQFIS = String.Empty Then
            strItem.sIDE_SEQFIS = "NULL"
        Else
            strItem.sIDE_SEQFIS = "'" & strItem.sIDE_SEQFIS.Replace("'", "''") & "'"
        End If
        If strItem.sNRO_LOTE Is Nothing OrElse strItem.sNRO_LOTE = String.Empty Then
            strItem.sNRO_LOTE = "NULL"
        Else
            strItem.sNRO_LOTE = "'" & strItem.sNRO_LOTE.Replace("'", "''") & "'"
        End If
        If strItem.sNRO_ORCAMENTO Is Nothing OrElse strItem.sNRO_ORCAMENTO = String.Empty Then
            strItem.sNRO_ORCAMENTO = "NULL"
        Else
            strItem.sNRO_ORCAMENTO = "'" & strItem.sNRO_ORCAMENTO.Replace("'", "''") & "'"
        End If
        If strItem.sSTS_ITEM_ORCAMENTO Is Nothing OrElse strItem.sSTS_ITEM_ORCAMENTO = String.Empty Then
            strItem.sSTS_ITEM_ORCAMENTO = "NULL"
        Else
            strItem.sSTS_ITEM_ORCAMENTO = "'" & strItem.sSTS_ITEM_ORCAMENTO.Replace("'", "''") & "'"
        End If

        ' The exchange fields (NRO_TROCA, DTA_TROCA, COD_LOJA_TROCA) and the card fields below
        ' follow the same rule, so an item with no exchange or card data stores NULL in all of
        ' them.
        If strItem.sNRO_TROCA Is Nothing OrElse strItem.sNRO_TROCA = String.Empty Then

            strItem.sNRO_TROCA = "NULL"

        Else

            strItem.sNRO_TROCA = "'" & strItem.sNRO_TROCA.Replace("'", "''") & "'"

        End If

        If strItem.sDTA_TROCA Is Nothing OrElse strItem.sDTA_TROCA = String.Empty Then

            strItem.sDTA_TROCA = "NULL"

        Else

            strItem.sDTA_TROCA = "'" & strItem.sDTA_TROCA.Replace("'", "''") & "'"

        End If

        If strItem.sCOD_LOJA_TROCA Is Nothing OrElse strItem.sCOD_LOJA_TROCA = String.Empty Then

            strItem.sCOD_LOJA_TROCA = "NULL"

        Else

            strItem.sCOD_LOJA_TROCA = "'" & strItem.sCOD_LOJA_TROCA.Replace("'", "''") & "'"

        End If

        If strItem.sDSC_OPERADORA Is Nothing OrElse strItem.sDSC_OPERADORA = String.Empty Then

            strItem.sDSC_OPERADORA = "NULL"

        Else

            strItem.sDSC_OPERADORA = "'" & strItem.sDSC_OPERADORA.Replace("'", "''") & "'"

        End If

        If strItem.sNRO_CARTAO Is Nothing OrElse strItem.sNRO_CARTAO = String.Empty Then

            strItem.sNRO_CARTAO = "NULL"

        Else

            strItem.sNRO_CARTAO = "'" & strItem.sNRO_CARTAO.Replace("'", "''") & "'"

        End If

        If strItem.sNRO_NSU Is Nothing OrElse strItem.sNRO_NSU = String.Empty Then

            strItem.sNRO_NSU = "NULL"

        Else

            strItem.sNRO_NSU = "'" & strItem.sNRO_NSU.Replace("'", "''") & "'"

        End If

        If strItem.sSTS_PBM Is Nothing OrElse strItem.sSTS_PBM = String.Empty Then

            strItem.sSTS_PBM = "NULL"

        Else

            strItem.sSTS_PBM = "'" & strItem.sSTS_PBM.Replace("'", "''") & "'"

        End If

        If strItem.sDTA_TRANSACAO Is Nothing OrElse strItem.sDTA_TRANSACAO = String.Empty Then

            strItem.sDTA_TRANSACAO = "NULL"

        Else

            strItem.sDTA_TRANSACAO = "'" & strItem.sDTA_TRANSACAO.Replace("'", "''") & "'"

        End If

        If strItem.sNRO_AUTORIZACAO Is Nothing OrElse strItem.sNRO_AUTORIZACAO = String.Empty Then

            strItem.sNRO_AUTORIZACAO = "NULL"

        Else

            strItem.sNRO_AUTORIZACAO = "'" & strItem.sNRO_AUTORIZACAO.Replace("'", "''") & "'"

        End If

        ' The five key fields in this check are repeated unchanged in the UPDATE's WHERE, so the
        ' two branches refer to the same row. If any key field was empty, it is now NULL, and the
        ' "=NULL" comparison finds no row under standard ANSI null handling, so the INSERT branch
        ' is taken.
        Dim sCmdIt As String = " IF NOT EXISTS (SELECT COD_PRODUTO FROM TB_ITENS_ORCAMENTO (NOLOCK) " & vbNewLine
        sCmdIt += "              WHERE COD_LOJA=" & strItem.sCOD_LOJA & " AND COD_PRODUTO=" & strItem.sCOD_PRODUTO & vbNewLine
        sCmdIt += "                 AND NRO_ORCAMENTO=" & strItem.sNRO_ORCAMENTO & " AND DTA_ORCAMENTO=" & strItem.sDTA_ORCAMENTO & vbNewLine
        sCmdIt += "                 AND IDE_SEQFIS=" & strItem.sIDE_SEQFIS & ") " & vbNewLine
        sCmdIt += "   BEGIN" & vbNewLine

        sCmdIt += "      INSERT INTO TB_ITENS_ORCAMENTO(" & vbNewLine
        sCmdIt += "         NRO_ORCAMENTO," & vbNewLine
        sCmdIt += "         DTA_ORCAMENTO, " & vbNewLine
        sCmdIt += "         COD_LOJA," & vbNewLine
        sCmdIt += "         COD_PRODUTO," & vbNewLine
        sCmdIt += "         IDE_SEQFIS," & vbNewLine
        sCmdIt += "         DSC_PRODUTO," & vbNewLine
        sCmdIt += "         PER_DESC_1," & vbNewLine
        sCmdIt += "         PER_DESC_2," & vbNewLine
        sCmdIt += "         PER_DESC_3," & vbNewLine
        sCmdIt += "         VLR_DESC_1," & vbNewLine
        sCmdIt += "         VLR_DESC_2," & vbNewLine
        sCmdIt += "         VLR_DESC_3," & vbNewLine
        sCmdIt += "         COD_VENDEDOR," & vbNewLine
        sCmdIt += "         VLR_LIQUIDO," & vbNewLine
        sCmdIt += "         VLR_ITEM," & vbNewLine
        sCmdIt += "         VLR_REEMBOLSO," & vbNewLine
        sCmdIt += "         STS_ITEM_ORCAMENTO," & vbNewLine
        sCmdIt += "         DIA_DURACAO," & vbNewLine
        sCmdIt += "         DTA_DURACAO," & vbNewLine
        sCmdIt += "         QTD_ATENDIDO," & vbNewLine
        sCmdIt += "         QTD_PEDIDO, " & vbNewLine
        sCmdIt += "         NRO_LOTE," & vbNewLine
        sCmdIt += "         DTA_FABRICACAO," & vbNewLine
        sCmdIt += "         DTA_VENCIMENTO," & vbNewLine
        sCmdIt += "         COD_ADMINISTRADOR," & vbNewLine
        sCmdIt += "         COD_PROMOCAO," & vbNewLine
        sCmdIt += "         NRO_TROCA," & vbNewLine
        sCmdIt += "         DTA_ULT_ALTERACAO, " & vbNewLine
        sCmdIt += "         DTA_TROCA, " & vbNewLine
        sCmdIt += "         COD_LOJA_TROCA, " & vbNewLine
        sCmdIt += "         DSC_OPERADORA, " & vbNewLine
        sCmdIt += "         NRO_CARTAO, " & vbNewLine
        sCmdIt += "         STS_PBM, " & vbNewLine
        sCmdIt += "         DTA_TRANSACAO,  " & vbNewLine
        sCmdIt += "         NRO_NSU, " & vbNewLine
        sCmdIt += "         NRO_AUTORIZACAO " & vbNewLine
        sCmdIt += "      ) VALUES (" & vbNewLine
        ' The VALUES list must stay in the same order as the column list above. Moving one entry
        ' shifts every later value into the wrong column, or into one of the wrong type.
        sCmdIt += "         " & strItem.sNRO_ORCAMENTO & ", " & vbNewLine
        sCmdIt += "         " & strItem.sDTA_ORCAMENTO & ", " & vbNewLine
        sCmdIt += "         " & strItem.sCOD_LOJA & ", " & vbNewLine
        sCmdIt += "         " & strItem.sCOD_PRODUTO & ", " & vbNewLine
        sCmdIt += "         " & strItem.sIDE_SEQFIS & "," & vbNewLine
        sCmdIt += "         " & strItem.sDSC_PRODUTO & ", " & vbNewLine
        ' Each decimal is written with a dot as separator whatever the current culture: 10,25
        ' becomes 10.25. Decimal.ToString writes no thousands separators, so the only comma
        ' replaced is the decimal one.
        sCmdIt += "         " & strItem.dPER_DESC_1.ToString.Replace(",", ".") & ", " & vbNewLine
        sCmdIt += "         " & strItem.dPER_DESC_2.ToString.Replace(",", ".") & ", " & vbNewLine
        sCmdIt += "         " & strItem.dPER_DESC_3.ToString.Replace(",", ".") & ", " & vbNewLine
        sCmdIt += "         " & strItem.dVLR_DESC_1.ToString.Replace(",", ".") & ", " & vbNewLine
        sCmdIt += "         " & strItem.dVLR_DESC_2.ToString.Replace(",", ".") & "," & vbNewLine
        sCmdIt += "         " & strItem.dVLR_DESC_3.ToString.Replace(",", ".") & ", " & vbNewLine
        sCmdIt += "         " & strItem.sCOD_VENDEDOR & ", " & vbNewLine
        sCmdIt += "         " & strItem.dVLR_LIQUIDO.ToString.Replace(",", ".") & ", " & vbNewLine
        sCmdIt += "         " & strItem.dVLR_ITEM.ToString.Replace(",", ".") & ", " & vbNewLine
        sCmdIt += "         " & strItem.dVLR_REEMBOLSO.ToString.Replace(",", ".") & ", " & vbNewLine
        sCmdIt += "         " & strItem.sSTS_ITEM_ORCAMENTO & ", " & vbNewLine
        ' iDIA_DURACAO is an integer written without quotes, so it needs no culture or quote
        ' handling.
        sCmdIt += "         " & strItem.iDIA_DURACAO & ", " & vbNewLine
        sCmdIt += "         " & strItem.sDTA_DURACAO & ", " & vbNewLine
        sCmdIt += "         " & strItem.dQTD_ATENDIDO.ToString.Replace(",", ".") & ", " & vbNewLine
        sCmdIt += "         " & strItem.dQTD_PEDIDO.ToString.Replace(",", ".") & ", " & vbNewLine
        sCmdIt += "         " & strItem.sNRO_LOTE & ", " & vbNewLine
        sCmdIt += "         " & strItem.sDTA_FABRICACAO & ", " & vbNewLine
        sCmdIt += "         " & strItem.sDTA_VENCIMENTO & ", " & vbNewLine
        sCmdIt += "         " & strItem.sCOD_ADMINISTRADOR & ", " & vbNewLine
        sCmdIt += "         " & strItem.sCOD_PROMOCAO & ", " & vbNewLine
        sCmdIt += "         " & strItem.sNRO_TROCA & ", " & vbNewLine
        ' DTA_ULT_ALTERACAO always takes the server time at execution, in both the insert and the
        ' update branch.
        sCmdIt += "         GETDATE(), " & vbNewLine
        sCmdIt += "         " & strItem.sDTA_TROCA & ", " & vbNewLine
        sCmdIt += "         " & strItem.sCOD_LOJA_TROCA & ", " & vbNewLine
        sCmdIt += "         " & strItem.sDSC_OPERADORA & ", " & vbNewLine
        sCmdIt += "         " & strItem.sNRO_CARTAO & ", " & vbNewLine
        sCmdIt += "         " & strItem.sSTS_PBM & ", " & vbNewLine
        sCmdIt += "         " & strItem.sDTA_TRANSACAO & ", " & vbNewLine
        sCmdIt += "         " & strItem.sNRO_NSU & "," & vbNewLine
        sCmdIt += "         " & strItem.sNRO_AUTORIZACAO & ") " & vbNewLine
        sCmdIt += "   END " & vbNewLine
        sCmdIt += "   ELSE " & vbNewLine
        sCmdIt += "   BEGIN" & vbNewLine

        ' The update rewrites every non-key column from strItem, including those that are now
        ' NULL. Saving an item with a blank field therefore clears that column in the stored row,
        ' rather than keeping its previous value.
        sCmdIt += "      UPDATE TB_ITENS_ORCAMENTO SET " & vbNewLine
        sCmdIt += "         DSC_PRODUTO=" & strItem.sDSC_PRODUTO & ", " & vbNewLine
        sCmdIt += "         PER_DESC_1=" & strItem.dPER_DESC_1.ToString.Replace(",", ".") & ", " & vbNewLine
        sCmdIt += "         PER_DESC_2=" & strItem.dPER_DESC_2.ToString.Replace(",", ".") & ", " & vbNewLine
        sCmdIt += "         PER_DESC_3=" & strItem.dPER_DESC_3.ToString.Replace(",", ".") & ", " & vbNewLine
        sCmdIt += "         VLR_DESC_1=" & strItem.dVLR_DESC_1.ToString.Replace(",", ".") & ", " & vbNewLine
        sCmdIt += "         VLR_DESC_2=" & strItem.dVLR_DESC_2.ToString.Replace(",", ".") & ", " & vbNewLine
        sCmdIt += "         VLR_DESC_3=" & strItem.dVLR_DESC_3.ToString.Replace(",", ".") & ", " & vbNewLine
        sCmdIt += "         COD_VENDEDOR=" & strItem.sCOD_VENDEDOR & ", " & vbNewLine
        sCmdIt += "         VLR_LIQUIDO=" & strItem.dVLR_LIQUIDO.ToString.Replace(",", ".") & ", " & vbNewLine
        sCmdIt += "         VLR_ITEM=" & strItem.dVLR_ITEM.ToString.Replace(",", ".") & ", " & vbNewLine
        sCmdIt += "         VLR_REEMBOLSO=" & strItem.dVLR_REEMBOLSO.ToString.Replace(",", ".") & ", " & vbNewLine
        sCmdIt += "         DIA_DURACAO=" & strItem.iDIA_DURACAO & ", " & vbNewLine
        sCmdIt += "         DTA_DURACAO=" & strItem.sDTA_DURACAO & ", " & vbNewLine
        sCmdIt += "         QTD_ATENDIDO=" & strItem.dQTD_ATENDIDO.ToString.Replace(",", ".") & ", " & vbNewLine
        sCmdIt += "         STS_ITEM_ORCAMENTO=" & strItem.sSTS_ITEM_ORCAMENTO & ", " & vbNewLine
        sCmdIt += "         QTD_PEDIDO=" & strItem.dQTD_PEDIDO.ToString.Replace(",", ".") & ", " & vbNewLine
        sCmdIt += "         NRO_LOTE=" & strItem.sNRO_LOTE & ", " & vbNewLine
        sCmdIt += "         DTA_FABRICACAO=" & strItem.sDTA_FABRICACAO & ", " & vbNewLine
        sCmdIt += "         DTA_VENCIMENTO=" & strItem.sDTA_VENCIMENTO & ", " & vbNewLine
        sCmdIt += "         COD_ADMINISTRADOR=" & strItem.sCOD_ADMINISTRADOR & ", " & vbNewLine
        sCmdIt += "         COD_PROMOCAO=" & strItem.sCOD_PROMOCAO & ", " & vbNewLine
        sCmdIt += "         NRO_TROCA= " & strItem.sNRO_TROCA & ", " & vbNewLine
        sCmdIt += "         DTA_TROCA= " & strItem.sDTA_TROCA & ", " & vbNewLine
        sCmdIt += "         COD_LOJA_TROCA= " & strItem.sCOD_LOJA_TROCA & ", " & vbNewLine
        sCmdIt += "         DTA_ULT_ALTERACAO=GETDATE(), " & vbNewLine
        sCmdIt += "         DSC_OPERADORA = " & strItem.sDSC_OPERADORA & ", " & vbNewLine
        sCmdIt += "         NRO_CARTAO = " & strItem.sNRO_CARTAO & ", " & vbNewLine
        sCmdIt += "         STS_PBM = " & strItem.sSTS_PBM & ", " & vbNewLine
        sCmdIt += "         DTA_TRANSACAO = " & strItem.sDTA_TRANSACAO & ", " & vbNewLine
        sCmdIt += "         NRO_NSU = " & strItem.sNRO_NSU & ", " & vbNewLine
        sCmdIt += "         NRO_AUTORIZACAO = " & strItem.sNRO_AUTORIZACAO & vbNewLine
        sCmdIt += "         WHERE " & vbNewLine
        ' The key columns appear only in this WHERE and not in SET, so an existing item never
        ' changes its store, product, budget number, date or IDE_SEQFIS through this command.
        sCmdIt += "         COD_LOJA=" & strItem.sCOD_LOJA & " AND COD_PRODUTO=" & strItem.sCOD_PRODUTO & vbNewLine
        sCmdIt += "         AND NRO_ORCAMENTO=" & strItem.sNRO_ORCAMENTO & " AND DTA_ORCAMENTO=" & strItem.sDTA_ORCAMENTO & vbNewLine
        sCmdIt += "         AND IDE_SEQFIS=" & strItem.sIDE_SEQFIS & vbNewLine
        sCmdIt += "  END" & vbNewLine

        Return sCmdIt

    End Function

#End Region

End Class
