' Copies sales from the VENDAS staging table into TB_VENDAS and TB_DADOS_VENDAS, using the shared
' oComando and _sqlAdapter for every read and batch. Before any sale is written, it adds store
' codes that TB_EMPRESAS lacks and creates consumer rows for client/dependent pairs that are not
' yet in TB_CONSUMIDOR_SEC, so the later joins can find them. Sales whose store, number and
' timestamp key occurs once in VENDAS go in by two set-based INSERT…SELECT statements. Keys that
' occur more than once are read back and sent as one row-by-row batch of IF NOT EXISTS
' insert-or-update blocks. BuscaPisCofins is a separate shared helper that finds a fiscal
' classification row in an in-memory table and splits its cd_aux2 text into a movement type and
' two-character PIS and COFINS codes.
#Region " Option "

Option Explicit On
Option Infer On

#End Region

#Region " Imports "

Imports Auxiliares.Constantes
Imports Auxiliares.Publicas
Imports Conexao
Imports Conexao.ADOSeven

#End Region

Partial Public Class frmEnviar
    Inherits Form

#Region " Declarações Privadas "

#End Region

#Region " Metodos "

    ''' <summary>
    ''' Returns True only when the set-based batch succeeds and, if the row-by-row batch is built,
    ''' that batch succeeds too. Any exception sets False and shows a message box. The store and
    ''' consumer steps run first, and their results do not enter the return value.
    ''' </summary>
    Private Function Vendas() As Boolean
        ' Both tables are replaced with New DataTable before each read, so rows from one query are
        ' never mixed into the next.
        Dim dt As DataTable = New DataTable
        Dim dtAux As DataTable = New DataTable

        Try

            'Looping para incluir Lojas Que não Existe
            '--------------------------------------------------
            oComando.CommandText = " SELECT  DISTINCT RTRIM(LTRIM(COD_LOJA)) AS COD_LOJA " & _
                                   " FROM VENDAS " & _
                                   " WHERE " & _
                                   " (SELECT  COD_LOJA " & _
                                   " FROM TB_EMPRESAS " & _
                                   " WHERE " & _
                                   " COD_LOJA = RTRIM(LTRIM(VENDAS.COD_LOJA))) IS NULL"

            ' The batch is built only when the read succeeds and finds at least one missing store.
            ' Each INSERT is appended with no separator, so two missing stores '01' and '02'
            ' become one command text run by a single call.
            If _sqlAdapter.GenericReadSql(dt, oComando, "Itens") AndAlso dt.Rows.Count > 0 Then

                'Carregando as Lojas que
                'não tem no Ms Sql Server
                oComando.CommandText = String.Empty

                'Percorrendo a Tabela das Empresas
                '--------------------------------------------------------------
                For iX = 0 To dt.Rows.Count - 1

                    ' COD_LOJA arrives already trimmed by the SELECT, so the inserted code matches
                    ' the trimmed comparison the query used.
                    oComando.CommandText &= "INSERT INTO TB_EMPRESAS (  COD_LOJA  ) VALUES ( '" & TextoSql(dt.Rows(iX)("COD_LOJA")) & "' )"

                Next

                'Executando o Insert na Tabela de Empresas
                '-----------------------------------------------
                _sqlAdapter.GenericExecSqlNonQuery(oComando, True, False, True, True)

            End If

            'Looping para incluir o ID_CLIENTE Que não Existe na Tabela TB_CLIENTE
            '-----------------------------------------------------------------------
            oComando.CommandText = " SELECT  DISTINCT RTRIM(LTRIM(ID_CLIENTE)) AS ID_CLIENTE, " & _
                                     " RTRIM(LTRIM(ID_DEPENDENTE)) AS ID_DEPENDENTE " & _
                                   "FROM VENDAS " & _
                                   "LEFT OUTER JOIN TB_CLIENTE ON  " & _
                                   "TB_CLIENTE.COD_CLIENTE = RTRIM(LTRIM(VENDAS.ID_CLIENTE)) " & _
                                   " LEFT OUTER JOIN TB_CONSUMIDOR_SEC ON " & _
                                   " TB_CONSUMIDOR_SEC.COD_CLIENTE = RTRIM(LTRIM(VENDAS.ID_CLIENTE)) AND  " & _
                                   "TB_CONSUMIDOR_SEC.COD_DEPENDENTE = RTRIM(LTRIM(VENDAS.ID_DEPENDENTE))  " & _
                                   " WHERE  RTRIM(LTRIM(ID_CLIENTE)) <>'' AND  " & _
                                   "TB_CLIENTE.COD_CLIENTE IS NOT NULL AND  " & _
                                   "TB_CONSUMIDOR_SEC.COD_CONSUMIDOR IS NULL "

            ' A fresh table keeps the store codes from the previous read out of this result.
            dt = New DataTable

            ' The rows are distinct client/dependent pairs where ID_CLIENTE is not blank, the
            ' client exists in TB_CLIENTE, and no TB_CONSUMIDOR_SEC row has that client and
            ' dependent.
            If _sqlAdapter.GenericReadSql(dt, oComando, "Itens") AndAlso dt.Rows.Count > 0 Then

                For iX = 0 To dt.Rows.Count - 1

                    ' The next consumer code is per client: if the client already has codes 1 and
                    ' 2 this returns 3, and ISNULL makes it 1 when the client has none.
                    oComando.CommandText = " SELECT  ISNULL(MAX(COD_CONSUMIDOR),0) + 1 AS COD_CONSUMIDOR " & _
                                           " FROM TB_CONSUMIDOR_SEC  WHERE  COD_CLIENTE = '" & TextoSql(dt.Rows(iX)("ID_CLIENTE")) & "'"

                    ' The previous result is discarded so that Rows(0) below is always this
                    ' client's new code.
                    dtAux = New DataTable
                    If _sqlAdapter.GenericReadSql(dtAux, oComando, "Dep", , True) AndAlso dtAux.Rows.Count > 0 Then

                        ' The principal and secondary rows get the same code, and
                        ' COD_CONSUMIDOR_RELAC is set equal to COD_CONSUMIDOR. The sales queries
                        ' below join only on secondary rows where those two match.
                        oComando.CommandText = " INSERT INTO TB_CONSUMIDOR_PRINC ( " & _
                                                " COD_CLIENTE, " & _
                                                " COD_CONSUMIDOR " & _
                                                " ) VALUES (  " & _
                                                "'" & TextoSql(dt.Rows(iX)("ID_CLIENTE")) & "', " & _
                                                " '" & TextoSql(dtAux.Rows(0)("COD_CONSUMIDOR")) & "' )"

                        ' The name is the text 'DEPENDENTE ' followed by the dependent id, e.g.
                        ' dependent 5 gives "DEPENDENTE 5". The type is fixed to 'X', the limit to
                        ' 0 and the flag to 'A'.
                        oComando.CommandText &=
                                            " INSERT INTO TB_CONSUMIDOR_SEC ( " & _
                                            " COD_CLIENTE, " & _
                                            " COD_CONSUMIDOR, " & _
                                            " COD_CONSUMIDOR_RELAC, " & _
                                            " NOME_CONSUMIDOR, " & _
                                            " COD_DEPENDENTE, " & _
                                            " COD_TIPO_CONSUMIDOR, " & _
                                            " VLR_LIMITE, " & _
                                            " FLAG_BLOQUEIO " & _
                                            " ) VALUES (  " & _
                                            "'" & TextoSql(dt.Rows(iX)("ID_CLIENTE")) & "', " & _
                                            " '" & TextoSql(dtAux.Rows(0)("COD_CONSUMIDOR")) & "', " & _
                                            " '" & TextoSql(dtAux.Rows(0)("COD_CONSUMIDOR")) & "', " & _
                                            " 'DEPENDENTE ' + '" & TextoSql(dt.Rows(iX)("ID_DEPENDENTE")) & "', " & _
                                            " '" & TextoSql(dt.Rows(iX)("ID_DEPENDENTE")) & "', " & _
                                            " 'X', " & _
                                            " 0, " & _
                                            " 'A' )"

                        ' Each pair is executed before the next MAX+1 read. A client with two new
                        ' dependents therefore gets 3 and then 4 instead of 3 twice.
                        _sqlAdapter.GenericExecSqlNonQuery(oComando, True, False, True, True)

                    End If

                Next

            End If

            'Inserindo os dados
            'na tabela de VENDAS
            '------------------------------------------------------------------------------------
            oComando.CommandText = " INSERT INTO TB_VENDAS( " & _
                                       " COD_LOJA, " & _
                                       " NRO_VENDA, " & _
                                       " DTA_HRA_VENDA, " & _
                                       " COD_CAIXA, " & _
                                       " COO, " & _
                                       " STS_VENDA, " & _
                                       " PER_FATURA, " & _
                                       " FLG_COMISSAO, " & _
                                       " VLR_VENDA) " & _
                                   " ((SELECT   RTRIM(LTRIM(COD_LOJA)), " & _
                                        " RTRIM(LTRIM(NRO_VENDA)), " & _
                                        " HR_VENDA, " & _
                                        " RTRIM(LTRIM(ID_CAIXA)), " & _
                                        " (CASE WHEN ISNUMERIC(NR_CUPOM)=1 THEN RTRIM(LTRIM(NR_CUPOM)) ELSE 0 END) AS NR_CUPOM, " & _
                                        " ST_VENDAS, " & _
                                        " 100, " & _
                                        " 'N', " & _
                                        " 0 " & _
                                   " FROM VENDAS V " & _
                                  " WHERE " & _
                                       " (SELECT NRO_VENDA FROM TB_VENDAS  " & _
                                        " WHERE " & _
                                        " NRO_VENDA = RTRIM(LTRIM(V.NRO_VENDA)) AND " & _
                                        " DTA_HRA_VENDA = V.HR_VENDA AND " & _
                                        " COD_LOJA = RTRIM(LTRIM(V.COD_LOJA)) AND " & _
                                        " STS_VENDA = RTRIM(LTRIM(V.ST_VENDAS))) IS NULL AND " & _
                                        " (SELECT COUNT(*) FROM Vendas " & _
                                             " WHERE " & _
                                            " COD_LOJA = V.COD_LOJA AND  " & _
                                            " NRO_VENDA = V.NRO_VENDA AND  " & _
                                            " DTA_HRA_VENDA = V.DTA_HRA_VENDA GROUP BY NRO_VENDA) = 1)) " & vbCrLf

            ' Appended after a line break to the TB_VENDAS statement so both run in one call. It
            ' writes an 'I' data row only for single-occurrence sales that match a secondary
            ' consumer row whose code equals its related code and that have no 'I' row with the
            ' same key, status and client yet. The NOT NULL tests drop sales with no matching
            ' consumer.
            oComando.CommandText &= " INSERT INTO TB_DADOS_VENDAS( " & _
                                       " NRO_VENDA, " & _
                                       " DTA_HRA_VENDA, " & _
                                       " COD_LOJA, " & _
                                       " STS_VENDA, " & _
                                       " FLG_DADOS_VENDAS, " & _
                                       " COD_CLIENTE, " & _
                                       " COD_CONSUMIDOR) " & _
                                   " ((SELECT   RTRIM(LTRIM(v.NRO_VENDA)), " & _
                                           " v.HR_VENDA, " & _
                                           " RTRIM(LTRIM(v.COD_LOJA)), " & _
                                           " RTRIM(LTRIM(v.ST_VENDAS)), " & _
                                           " 'I', " & _
                                           " TB_CONSUMIDOR_SEC.COD_CLIENTE, " & _
                                           " TB_CONSUMIDOR_SEC.COD_CONSUMIDOR " & _
                                   " FROM VENDAS V " & _
                                   " LEFT OUTER JOIN TB_CONSUMIDOR_SEC ON " & _
                                       " TB_CONSUMIDOR_SEC.COD_CLIENTE = RTRIM(LTRIM(V.ID_CLIENTE)) AND " & _
                                       " TB_CONSUMIDOR_SEC.COD_DEPENDENTE = RTRIM(LTRIM(V.ID_DEPENDENTE)) AND " & _
                                       " TB_CONSUMIDOR_SEC.COD_CONSUMIDOR = TB_CONSUMIDOR_SEC.COD_CONSUMIDOR_RELAC " & _
                                       " WHERE " & _
                                       " (SELECT NRO_VENDA FROM TB_DADOS_VENDAS " & _
                                        " WHERE  " & _
                                        " NRO_VENDA = RTRIM(LTRIM(V.NRO_VENDA)) AND " & _
                                        " DTA_HRA_VENDA = V.HR_VENDA AND " & _
                                        " COD_LOJA = RTRIM(LTRIM(V.COD_LOJA)) AND " & _
                                        " FLG_DADOS_VENDAS = 'I' AND " & _
                                        " STS_VENDA = RTRIM(LTRIM(V.ST_VENDAS)) AND " & _
                                        " COD_CLIENTE = RTRIM(LTRIM(V.ID_CLIENTE))) IS NULL AND " & _
                                        " COD_CLIENTE IS NOT NULL AND " & _
                                        " COD_CONSUMIDOR IS NOT NULL AND " & _
                                        " (SELECT COUNT(*) FROM Vendas " & _
                                             " WHERE " & _
                                            " COD_LOJA = V.COD_LOJA AND  " & _
                                            " NRO_VENDA = V.NRO_VENDA AND  " & _
                                            " DTA_HRA_VENDA = V.DTA_HRA_VENDA GROUP BY NRO_VENDA) = 1)) " & vbCrLf

            ' Both set-based inserts run in one call. If the row-by-row batch below runs, its
            ' result is combined with this one in the return value.
            Vendas = _sqlAdapter.GenericExecSqlNonQuery(oComando, True, False, False, True)

            ' This is the complement of the set-based step. It reads sales whose key occurs more
            ' than once in VENDAS and that still lack an 'I' data row. Unmatched consumers are
            ' kept and come back with empty COD_CLIENTE. VLR_VENDA is always 0 here.
            oComando.CommandText = " SELECT   RTRIM(LTRIM(V.NRO_VENDA)) AS NRO_VENDA, " & _
                                       " V.HR_VENDA, " & _
                                       " RTRIM(LTRIM(V.COD_LOJA)) AS COD_LOJA, " & _
                                       " RTRIM(LTRIM(V.ST_VENDAS)) AS ST_VENDA, " & _
                                       " RTRIM(LTRIM(V.ID_CAIXA)) AS ID_CAIXA, " & _
                                       " 0 AS VLR_VENDA , " & _
                                       " (CASE WHEN ISNUMERIC(NR_CUPOM)=1 THEN RTRIM(LTRIM(NR_CUPOM)) ELSE 0 END) AS NR_CUPOM, " & _
                                       " TB_CONSUMIDOR_SEC.COD_CLIENTE, " & _
                                       " TB_CONSUMIDOR_SEC.COD_CONSUMIDOR " & _
                                   " FROM VENDAS V " & _
                                   " LEFT OUTER JOIN TB_CONSUMIDOR_SEC ON " & _
                                       " TB_CONSUMIDOR_SEC.COD_CLIENTE = RTRIM(LTRIM(V.ID_CLIENTE)) AND " & _
                                       " TB_CONSUMIDOR_SEC.COD_DEPENDENTE = RTRIM(LTRIM(V.ID_DEPENDENTE)) AND " & _
                                       " TB_CONSUMIDOR_SEC.COD_CONSUMIDOR = TB_CONSUMIDOR_SEC.COD_CONSUMIDOR_RELAC " & _
                                       " WHERE " & _
                                       " (SELECT NRO_VENDA FROM TB_DADOS_VENDAS " & _
                                        " WHERE  " & _
                                        " NRO_VENDA = RTRIM(LTRIM(V.NRO_VENDA)) AND " & _
                                        " DTA_HRA_VENDA = V.HR_VENDA AND " & _
                                        " COD_LOJA = RTRIM(LTRIM(V.COD_LOJA)) AND " & _
                                        " FLG_DADOS_VENDAS = 'I' AND " & _
                                        " STS_VENDA = RTRIM(LTRIM(V.ST_VENDAS)) AND " & _
                                        " COD_CLIENTE = RTRIM(LTRIM(V.ID_CLIENTE))) IS NULL AND " & _
                                        " (SELECT COUNT(*) FROM Vendas " & _
                                             " WHERE " & _
                                            " COD_LOJA = V.COD_LOJA AND  " & _
                                            " NRO_VENDA = V.NRO_VENDA AND  " & _
                                            " DTA_HRA_VENDA = V.DTA_HRA_VENDA GROUP BY NRO_VENDA) > 1"

            ' A fresh table replaces the last consumer-code read before the duplicate-sales rows
            ' are loaded.
            dtAux = New DataTable

            ' When this read fails or returns nothing, the return value stays the result of the
            ' set-based batch.
            If _sqlAdapter.GenericReadSql(dtAux, oComando, "Venda", , True) AndAlso dtAux.Rows.Count > 0 Then

                ' Clears the set-based statements so the batch holds only the blocks built in this
                ' loop.
                oComando.CommandText = String.Empty

                For iX = 0 To dtAux.Rows.Count - 1

                    ' The text counts from zero against Count - 1, while the bar gets iX + 1 of
                    ' Count. For three rows the text reads "0 De 2" to "2 De 2" and the bar goes 1
                    ' to 3.
                    MostrarNatela("Verificando Venda " & iX & " De " & dtAux.Rows.Count - 1, dtAux.Rows.Count, iX + 1)

                    With dtAux.Rows(iX)

                        ' The existence test uses store, number and timestamp only, without
                        ' status. The timestamp text comes from oData.DToST with False, and the
                        ' same call is used in every WHERE below so the keys compare alike.
                        oComando.CommandText &= " IF NOT EXISTS (SELECT NRO_VENDA FROM TB_VENDAS " & _
                                            " WHERE " & _
                                            " NRO_VENDA = '" & TextoSql(.Item("NRO_VENDA")) & "' AND " & _
                                            " COD_LOJA = '" & TextoSql(.Item("COD_LOJA")) & "' AND " & _
                                            " DTA_HRA_VENDA = '" & oData.DToST(.Item("HR_VENDA"), False) & "') " & vbCrLf & _
                                            " BEGIN " & vbCrLf &
                                            " INSERT INTO TB_VENDAS( " & _
                                           " COD_LOJA, " & _
                                           " NRO_VENDA, " & _
                                           " DTA_HRA_VENDA, " & _
                                           " COD_CAIXA, " & _
                                           " COO, " & _
                                           " STS_VENDA, " & _
                                           " PER_FATURA, " & _
                                           " FLG_COMISSAO, " & _
                                           " VLR_VENDA) " & _
                                       " VALUES ( '" & TextoSql(.Item("COD_LOJA")) & "', " & _
                                       "'" & TextoSql(.Item("NRO_VENDA")) & "', " & _
                                       "'" & oData.DToST(.Item("HR_VENDA"), False) & "', " & _
                                       "'" & TextoSql(.Item("ID_CAIXA")) & "', " & _
                                       "'" & TextoSql(.Item("NR_CUPOM")) & "', " & _
                                       "'" & TextoSql(.Item("ST_VENDA")) & "', " & _
                                       "100, " & _
                                       "'N', " & _
                                       "" & .Item("VLR_VENDA").ToString.Replace(",", ".") & ") " & vbCrLf

                        ' A DBNull client gives an empty string from ToString, so a data row is
                        ' inserted only when a consumer was matched. Trim is applied again because
                        ' the values go into a separate table's key.
                        If Not Trim(.Item("COD_CLIENTE").ToString) = String.Empty Then

                            oComando.CommandText &= " INSERT INTO TB_DADOS_VENDAS( " & _
                                               " NRO_VENDA, " & _
                                               " DTA_HRA_VENDA, " & _
                                               " COD_LOJA, " & _
                                               " STS_VENDA, " & _
                                               " FLG_DADOS_VENDAS, " & _
                                               " COD_CLIENTE, " & _
                                               " COD_CONSUMIDOR) " & _
                                               " VALUES ( '" & TextoSql(Trim(.Item("NRO_VENDA"))) & "', " & _
                                               "'" & oData.DToST(.Item("HR_VENDA"), False) & "', " & _
                                               "'" & TextoSql(Trim(.Item("COD_LOJA"))) & "'," & _
                                               "'" & TextoSql(Trim(.Item("ST_VENDA"))) & "'," & _
                                               "'I', " & _
                                               "'" & TextoSql(Trim(.Item("COD_CLIENTE").ToString)) & "', " & _
                                               "'" & TextoSql(Trim(.Item("COD_CONSUMIDOR").ToString)) & "' ) " & vbCrLf

                        End If

                        ' Closes the insert branch and opens the ELSE branch, which runs when the
                        ' sale already exists.
                        oComando.CommandText &= " END " & vbCrLf & " ELSE " & vbCrLf & " BEGIN " & vbCrLf

                        ' Rows of a duplicated key share the same key, so within the one batch the
                        ' first row inserts and each later row updates the same sale. The query
                        ' has no ORDER BY, so the read order decides which row's box, coupon and
                        ' status remain.
                        oComando.CommandText &= " UPDATE TB_VENDAS SET " & _
                                                " COD_CAIXA = '" & TextoSql(.Item("ID_CAIXA")) & "', " & _
                                                " COO = '" & TextoSql(.Item("NR_CUPOM")) & "', " & _
                                                " STS_VENDA = '" & TextoSql(.Item("ST_VENDA")) & "', " & _
                                                " VLR_VENDA = " & .Item("VLR_VENDA").ToString.Replace(",", ".") & " " & _
                                                " WHERE " & _
                                                " NRO_VENDA = '" & TextoSql(.Item("NRO_VENDA")) & "' AND " & _
                                                " COD_LOJA = '" & TextoSql(.Item("COD_LOJA")) & "' AND " & _
                                                " DTA_HRA_VENDA = '" & oData.DToST(.Item("HR_VENDA"), False) & "'"

                        ' Only the status is updated in TB_DADOS_VENDAS, and every data row with
                        ' that store, number and timestamp is changed whatever its client.
                        oComando.CommandText &= " UPDATE TB_DADOS_VENDAS SET " & _
                                                " STS_VENDA = '" & TextoSql(.Item("ST_VENDA")) & "' " & _
                                                " WHERE " & _
                                                " NRO_VENDA = '" & TextoSql(.Item("NRO_VENDA")) & "' AND " & _
                                                " COD_LOJA = '" & TextoSql(.Item("COD_LOJA")) & "' AND " & _
                                                " DTA_HRA_VENDA = '" & oData.DToST(.Item("HR_VENDA"), False) & "'"

                        ' Each row's block ends here. The blocks are separated only by line breaks
                        ' and all run in the single call below.
                        oComando.CommandText &= " END " & vbCrLf

                    End With

                Next

                ' And, unlike AndAlso, evaluates both sides, so this batch runs even after the
                ' set-based batch returned False. The result is True only if both succeed.
                Vendas = Vendas And _sqlAdapter.GenericExecSqlNonQuery(oComando, True, False, False, True)

            End If

        Catch ex As Exception
            ' Any exception from a read, the string building or an execution ends here. No further
            ' statements are sent, and the caller sees False.
            Vendas = False
            ' The dialog is owned by this form, with the exception text and the caption "Erro
            ' Vendas".
            MessageBox.Show(Me, ex.Message, "Erro Vendas", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Function

    ''' <summary>
    ''' Results come back through the ByRef arguments. drTabdiv is Nothing when sCodClasfis is empty
    ''' and an empty array when no row matches. In both cases the caller's string arguments are left
    ''' as they were.
    ''' </summary>
    Public Shared Sub BuscaPisCofins(ByVal dtTabDiv As DataTable, ByRef drTabdiv() As DataRow, ByRef sMovTipo As String, ByRef sAux As String, ByRef sCofins As String,
                                      ByRef sPis As String, sCodClasfis As String)
        Try

            drTabdiv = Nothing
            ' Single quotes in the code are doubled so the value stays one literal inside the
            ' DataTable.Select filter expression.
            If Not sCodClasfis = String.Empty Then
                'Classificacao Fiscal
                drTabdiv = dtTabDiv.Select("cd_tab = 'cd_clasfis' and tp_tab = '" & sCodClasfis.Replace("'", "''") & "'")

                ' With no matching classification row, it exits here, before sMovTipo, sAux,
                ' sCofins or sPis are assigned.
                If drTabdiv.Length = 0 Then Exit Sub

                ' Only the first matching row is used. Replace removes every occurrence of the
                ' movement type plus ";" from the whole text, not only the leading one; for
                ' example, if sMovTipo is "E", "E;50;70" becomes "50;70".
                sMovTipo = objSTR.RetString(drTabdiv(0).Item("cd_aux2"), ";", 1)
                sAux = drTabdiv(0).Item("cd_aux2").ToString.Replace(sMovTipo & ";", "")

                ' After the movement type is removed, COFINS is read as field 2 of the remaining
                ' text and PIS as field 1 just below.
                sCofins = objSTR.RetString(sAux, ";", 2)
                ' The value is cut only when its trimmed length exceeds 2. A value such as " 01 "
                ' trims to length 2, so it is kept with its spaces.
                If sCofins.Trim.Length > 2 Then sCofins = sCofins.Trim.Substring(0, 2)

                sPis = objSTR.RetString(sAux, ";", 1)
                ' Same rule as COFINS: "123" becomes "12", while a value of two or fewer trimmed
                ' characters stays untrimmed.
                If sPis.Trim.Length > 2 Then sPis = sPis.Trim.Substring(0, 2)

            End If

        Catch ex As Exception
            ' The caller gets a plain Exception whose message is "BuscaPisCofins", a line break
            ' and the original message. The original exception is not attached as the inner
            ' exception.
            Throw New Exception("BuscaPisCofins" & vbCrLf & ex.Message)
        End Try
    End Sub

#End Region

End Class
