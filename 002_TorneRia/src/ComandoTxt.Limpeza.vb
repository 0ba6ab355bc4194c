' Builds SQL Server command text for cleaning out a client, its dependants and its sale titles,
' chosen by a one-letter type code passed to each of three shared functions. Each function
' upper-cases the code, picks a Select Case branch and returns the SQL as a string, or
' String.Empty for an unknown code or when building throws. Nothing here runs the SQL or binds
' values, so callers must supply every @ parameter the chosen branch names. SELECT branches list
' candidate rows along with a linked sale or title number, and DELETE branches clear dependent
' tables before the table they point at (TB_CLIENTE last, TB_VENDAS last).
Partial Public Class ComandoTxt
   ''' <summary>
   ''' Returns client cleanup SQL for sTipo: "A" checks one client, "B" checks every client with a
   ''' status, "C" deletes one client everywhere. Any other code gives String.Empty. The lookup is
   ''' case-insensitive, so "a" and "A" give the same text.
   ''' </summary>
   Public Shared Function Limpeza_Cliente(ByVal sTipo As String) As String
      Dim sRetorno As String
      ' If sTipo is Nothing, ToUpper throws and the Catch returns String.Empty, the same result as
      ' an unknown code. Callers can't tell the two cases apart.
      Try
         ' Parameters differ by branch: A needs @STATUS and @CODCLI, B only @STATUS, and C only
         ' @CODCLIENTE.
         Select Case sTipo.ToUpper
            Case "A"
               ' NRO_VENDA is one sale number whose TB_DADOS_VENDAS row has flag 'I' and this
               ' client's code, and NRO_TITULO is one financial title whose COD_RELACIONADO is the
               ' client. Either is NULL when no such row exists. The WHERE on a TB_DADOS_VENDAS
               ' column drops sales that have no data row, so the outer join only returns matched
               ' sales.
               sRetorno = " SELECT " & vbNewLine &
                          " COD_CLIENTE, " & vbNewLine &
                          " (SELECT " & vbNewLine &
                          " TOP 1 TB_VENDAS.NRO_VENDA " & vbNewLine &
                          " FROM TB_VENDAS " & vbNewLine &
                          " LEFT OUTER JOIN TB_DADOS_VENDAS ON " & vbNewLine &
                          " TB_DADOS_VENDAS.NRO_VENDA = TB_VENDAS.NRO_VENDA AND " & vbNewLine &
                          " TB_DADOS_VENDAS.DTA_HRA_VENDA = TB_VENDAS.DTA_HRA_VENDA AND " & vbNewLine &
                          " TB_DADOS_VENDAS.COD_LOJA = TB_VENDAS.COD_LOJA AND " & vbNewLine &
                          " TB_DADOS_VENDAS.STS_VENDA = TB_VENDAS.STS_VENDA AND " & vbNewLine &
                          " TB_DADOS_VENDAS.FLG_DADOS_VENDAs = 'I' " & vbNewLine &
                          " WHERE " & vbNewLine &
                          " TB_DADOS_VENDAS.COD_CLIENTE = TB_CLIENTE.COD_CLIENTE) AS NRO_VENDA, " & vbNewLine &
                          " (SELECT " & vbNewLine &
                          " TOP 1 NRO_TITULO_FINANCEIRO " & vbNewLine &
                          " FROM TB_TITULO_FINANCEIRO " & vbNewLine &
                          " WHERE " & vbNewLine &
                          " COD_RELACIONADO = TB_CLIENTE.COD_CLIENTE) AS NRO_TITULO " & vbNewLine &
                          " FROM TB_CLIENTE " & vbNewLine &
                          " WHERE " & vbNewLine &
                          " STATUS_CLIENTE = @STATUS AND " & vbNewLine &
                          " COD_CLIENTE = @CODCLI " & vbNewLine &
                          " ORDER BY 'NRO_VENDA' "
            ' Same columns and subqueries as "A", but filtered only by STATUS_CLIENTE, so it
            ' yields one row per client with that status.
            Case "B"
               sRetorno = " SELECT " & vbNewLine &
                          " COD_CLIENTE, " & vbNewLine &
                          " (SELECT " & vbNewLine &
                          " TOP 1 TB_VENDAS.NRO_VENDA " & vbNewLine &
                          " FROM TB_VENDAS " & vbNewLine &
                          " LEFT OUTER JOIN TB_DADOS_VENDAS ON " & vbNewLine &
                          " TB_DADOS_VENDAS.NRO_VENDA = TB_VENDAS.NRO_VENDA AND " & vbNewLine &
                          " TB_DADOS_VENDAS.DTA_HRA_VENDA = TB_VENDAS.DTA_HRA_VENDA AND " & vbNewLine &
                          " TB_DADOS_VENDAS.COD_LOJA = TB_VENDAS.COD_LOJA AND " & vbNewLine &
                          " TB_DADOS_VENDAS.STS_VENDA = TB_VENDAS.STS_VENDA AND " & vbNewLine &
                          " TB_DADOS_VENDAS.FLG_DADOS_VENDAS = 'I' " & vbNewLine &
                          " WHERE " & vbNewLine &
                          " TB_DADOS_VENDAS.COD_CLIENTE = TB_CLIENTE.COD_CLIENTE) AS NRO_VENDA, " & vbNewLine &
                          " (SELECT " & vbNewLine &
                          " TOP 1 NRO_TITULO_FINANCEIRO " & vbNewLine &
                          " FROM TB_TITULO_FINANCEIRO " & vbNewLine &
                          " WHERE " & vbNewLine &
                          " COD_RELACIONADO = TB_CLIENTE.COD_CLIENTE) AS NRO_TITULO " & vbNewLine &
                          " FROM TB_CLIENTE " & vbNewLine &
                          " WHERE " & vbNewLine &
                          " STATUS_CLIENTE = @STATUS " & vbNewLine &
                          " ORDER BY 'NRO_VENDA' "
            ' Builds one batch of guarded statements with &=. Each IF EXISTS checks sysobjects for
            ' the table name and guards only the single DELETE or UPDATE after it, so a database
            ' missing one table still runs the rest. Starting from an unassigned string works
            ' because VB's & treats Nothing as an empty string.
            Case "C"
               sRetorno &= "IF EXISTS (SELECT NAME FROM SYSOBJECTS  WHERE NAME = 'TB_ACOMPANHAMENTO') " & vbNewLine &
                           " DELETE  " & vbNewLine &
                           " FROM TB_ACOMPANHAMENTO  " & vbNewLine &
                           " WHERE  " & vbNewLine &
                           " COD_CLIENTE = @CODCLIENTE " & vbNewLine
               sRetorno &= "IF EXISTS (SELECT NAME FROM SYSOBJECTS  WHERE NAME = 'TB_CAIXA') " & vbNewLine &
                           " DELETE  " & vbNewLine &
                           " FROM TB_CAIXA  " & vbNewLine &
                           " WHERE  " & vbNewLine &
                           " COD_CLIENTE = @CODCLIENTE " & vbNewLine
               sRetorno &= "IF EXISTS (SELECT NAME FROM SYSOBJECTS  WHERE NAME = 'TB_CLI_OBS') " & vbNewLine &
                           " DELETE  " & vbNewLine &
                           " FROM TB_CLI_OBS  " & vbNewLine &
                           " WHERE  " & vbNewLine &
                           " COD_CLIENTE = @CODCLIENTE" & vbNewLine
               sRetorno &= "IF EXISTS (SELECT NAME FROM SYSOBJECTS  WHERE NAME = 'TB_CONSUMIDOR_SEC') " & vbNewLine &
                           " DELETE  " & vbNewLine &
                           " FROM TB_CONSUMIDOR_SEC  " & vbNewLine &
                           " WHERE  " & vbNewLine &
                           " COD_CLIENTE = @CODCLIENTE " & vbNewLine
               sRetorno &= "IF EXISTS (SELECT NAME FROM SYSOBJECTS  WHERE NAME = 'TB_CONSUMIDOR_PRINC') " & vbNewLine &
                           " DELETE  " & vbNewLine &
                           " FROM TB_CONSUMIDOR_PRINC  " & vbNewLine &
                           " WHERE  " & vbNewLine &
                           " COD_CLIENTE = @CODCLIENTE " & vbNewLine
               sRetorno &= "IF EXISTS (SELECT NAME FROM SYSOBJECTS  WHERE NAME = 'TB_CONTATO') " & vbNewLine &
                           " DELETE  " & vbNewLine &
                           " FROM TB_CONTATO  " & vbNewLine &
                           " WHERE  " & vbNewLine &
                           " COD_CLIENTE = @CODCLIENTE " & vbNewLine
               sRetorno &= "IF EXISTS (SELECT NAME FROM SYSOBJECTS  WHERE NAME = 'TB_DADOS_VENDAS') " & vbNewLine &
                           " DELETE  " & vbNewLine &
                           " FROM TB_DADOS_VENDAS  " & vbNewLine &
                           " WHERE  " & vbNewLine &
                           " COD_CLIENTE = @CODCLIENTE " & vbNewLine
               sRetorno &= "IF EXISTS (SELECT NAME FROM SYSOBJECTS  WHERE NAME = 'TB_ENCOMENDAS') " & vbNewLine &
                           " DELETE  " & vbNewLine &
                           " FROM TB_ENCOMENDAS  " & vbNewLine &
                           " WHERE  " & vbNewLine &
                           " COD_CLIENTE = @CODCLIENTE " & vbNewLine
               sRetorno &= "IF EXISTS (SELECT NAME FROM SYSOBJECTS  WHERE NAME = 'TB_ENDERECOS') " & vbNewLine &
                           " DELETE  " & vbNewLine &
                           " FROM TB_ENDERECOS  " & vbNewLine &
                           " WHERE  " & vbNewLine &
                           " COD_CLIENTE = @CODCLIENTE " & vbNewLine
               sRetorno &= "IF EXISTS (SELECT NAME FROM SYSOBJECTS  WHERE NAME = 'TB_LINHA_BLOQUEADA') " & vbNewLine &
                           " DELETE  " & vbNewLine &
                           " FROM TB_LINHA_BLOQUEADA  " & vbNewLine &
                           " WHERE  " & vbNewLine &
                           " COD_CLIENTE = @CODCLIENTE " & vbNewLine
               sRetorno &= "IF EXISTS (SELECT NAME FROM SYSOBJECTS  WHERE NAME = 'TB_LINHA_PROD_BLOQ') " & vbNewLine &
                           " DELETE  " & vbNewLine &
                           " FROM TB_LINHA_PROD_BLOQ  " & vbNewLine &
                           " WHERE  " & vbNewLine &
                           " COD_CLIENTE = @CODCLIENTE " & vbNewLine
               ' TB_ORCAMENTOS rows are kept and only detached from the client by setting
               ' COD_CLIENTE to NULL; every other table in this batch loses its rows for the
               ' client.
               sRetorno &= "IF EXISTS (SELECT NAME FROM SYSOBJECTS  WHERE NAME = 'TB_ORCAMENTOS') " & vbNewLine &
                           " UPDATE TB_ORCAMENTOS SET COD_CLIENTE = NULL " & vbNewLine &
                           " WHERE  " & vbNewLine &
                           " COD_CLIENTE = @CODCLIENTE " & vbNewLine
               sRetorno &= "IF EXISTS (SELECT NAME FROM SYSOBJECTS  WHERE NAME = 'TB_PAGAMENTOS') " & vbNewLine &
                           " DELETE  " & vbNewLine &
                           " FROM TB_PAGAMENTOS  " & vbNewLine &
                           " WHERE  " & vbNewLine &
                           " COD_CLIENTE = @CODCLIENTE " & vbNewLine
               sRetorno &= "IF EXISTS (SELECT NAME FROM SYSOBJECTS  WHERE NAME = 'TB_PAGTO_ORCAMENTO') " & vbNewLine &
                           " DELETE  " & vbNewLine &
                           " FROM TB_PAGTO_ORCAMENTO  " & vbNewLine &
                           " WHERE  " & vbNewLine &
                           " COD_CLIENTE = @CODCLIENTE " & vbNewLine
               sRetorno &= "IF EXISTS (SELECT NAME FROM SYSOBJECTS  WHERE NAME = 'TB_QUITACAO') " & vbNewLine &
                           " DELETE  " & vbNewLine &
                           " FROM TB_QUITACAO  " & vbNewLine &
                           " WHERE  " & vbNewLine &
                           " COD_CLIENTE = @CODCLIENTE " & vbNewLine
               sRetorno &= "IF EXISTS (SELECT NAME FROM SYSOBJECTS  WHERE NAME = 'TB_TITULO_VENDA') " & vbNewLine &
                           " DELETE  " & vbNewLine &
                           " FROM TB_TITULO_VENDA  " & vbNewLine &
                           " WHERE  " & vbNewLine &
                           " COD_CLIENTE = @CODCLIENTE " & vbNewLine
               sRetorno &= "IF EXISTS (SELECT NAME FROM SYSOBJECTS  WHERE NAME = 'TB_USUARIO_SISTEMA') " & vbNewLine &
                           " DELETE  " & vbNewLine &
                           " FROM TB_USUARIO_SISTEMA  " & vbNewLine &
                           " WHERE  " & vbNewLine &
                           " COD_CLIENTE = @CODCLIENTE " & vbNewLine
               sRetorno &= "IF EXISTS (SELECT NAME FROM SYSOBJECTS  WHERE NAME = 'TB_VDA_MOVCAIXA') " & vbNewLine &
                           " DELETE  " & vbNewLine &
                           " FROM TB_VDA_MOVCAIXA  " & vbNewLine &
                           " WHERE  " & vbNewLine &
                           " COD_CLIENTE = @CODCLIENTE  " & vbNewLine

               ' This must run before the TB_BRINDE delete: it finds prize rows through
               ' TB_BRINDE's IDE_BRINDE for the client. Once TB_BRINDE is emptied for the client,
               ' the subquery matches nothing and these rows would stay.
               sRetorno &= " IF EXISTS (SELECT NAME FROM SYSOBJECTS  WHERE NAME = 'TB_BRINDE_PREMIO')  " & vbNewLine &
                           " DELETE " & vbNewLine &
                           " FROM TB_BRINDE_PREMIO " & vbNewLine &
                           " WHERE " & vbNewLine &
                           " IDE_BRINDE IN (SELECT IDE_BRINDE FROM TB_BRINDE WHERE COD_CLIENTE = @CODCLIENTE)   " & vbNewLine & vbNewLine

               sRetorno &= " IF EXISTS (SELECT NAME FROM SYSOBJECTS  WHERE NAME = 'TB_BRINDE')  " & vbNewLine &
                           " DELETE " & vbNewLine &
                           " FROM TB_BRINDE " & vbNewLine &
                           " WHERE " & vbNewLine &
                           " COD_CLIENTE = @CODCLIENTE  " & vbNewLine

               ' TB_CLIENTE is deleted last, after every table above that carries this client's
               ' COD_CLIENTE has been cleared.
               sRetorno &= " IF EXISTS (SELECT NAME FROM SYSOBJECTS  WHERE NAME = 'TB_CLIENTE') " & vbNewLine &
                           " DELETE " & vbNewLine &
                           " FROM TB_CLIENTE " & vbNewLine &
                           " WHERE " & vbNewLine &
                           " COD_CLIENTE = @CODCLIENTE  " & vbNewLine
            ' An unknown code returns String.Empty instead of throwing. Callers should treat an
            ' empty result as "nothing to run".
            Case Else
               sRetorno = String.Empty
         End Select
      Catch ex As Exception
         ' Any exception while building the text becomes String.Empty. In practice this is a
         ' Nothing sTipo, since the branches only join constants.
         sRetorno = String.Empty
      End Try
      Return sRetorno
   End Function
   ''' <summary>
   ''' Returns SQL for dependants (TB_CONSUMIDOR_SEC rows): "A", "B" and "C" list them with one
   ''' linked sale number, and "D" and "E" delete one dependant from the secondary and principal
   ''' tables. Any other code, or a Nothing sTipo, gives String.Empty.
   ''' </summary>
   Public Shared Function Limpeza_Dependente(ByVal sTipo As String) As String
      Dim sRetorno As String
      Try
         Select Case sTipo.ToUpper
            ' Lists every secondary consumer whose FLAG_BLOQUEIO equals @STATUS, across all
            ' clients. The principal row is joined on client and consumer code. NRO_VENDA is one
            ' sale whose data row has flag 'I' and matches both the client and the consumer, or
            ' NULL if there is none.
            Case "A"
               sRetorno = " SELECT " & vbNewLine &
                          " TB_CONSUMIDOR_SEC.COD_CLIENTE, " & vbNewLine &
                          " TB_CONSUMIDOR_SEC.COD_CONSUMIDOR, " & vbNewLine &
                          " TB_CONSUMIDOR_SEC.COD_CONSUMIDOR_RELAC ," & vbNewLine &
                          " (SELECT " & vbNewLine &
                          " TOP 1 TB_VENDAS.NRO_VENDA " & vbNewLine &
                          " FROM TB_VENDAS " & vbNewLine &
                          " LEFT OUTER JOIN TB_DADOS_VENDAS ON " & vbNewLine &
                          " TB_DADOS_VENDAS.NRO_VENDA = TB_VENDAS.NRO_VENDA AND " & vbNewLine &
                          " TB_DADOS_VENDAS.DTA_HRA_VENDA = TB_VENDAS.DTA_HRA_VENDA AND " & vbNewLine &
                          " TB_DADOS_VENDAS.COD_LOJA = TB_VENDAS.COD_LOJA AND " & vbNewLine &
                          " TB_DADOS_VENDAS.STS_VENDA = TB_VENDAS.STS_VENDA AND " & vbNewLine &
                          " TB_DADOS_VENDAS.FLG_DADOS_VENDAS = 'I' " & vbNewLine &
                          " WHERE " & vbNewLine &
                          " TB_DADOS_VENDAS.COD_CLIENTE = TB_CONSUMIDOR_SEC.COD_CLIENTE AND " & vbNewLine &
                          " TB_DADOS_VENDAS.COD_CONSUMIDOR = TB_CONSUMIDOR_SEC.COD_CONSUMIDOR) AS NRO_VENDA " & vbNewLine &
                          " FROM TB_CONSUMIDOR_SEC " & vbNewLine &
                          " LEFT OUTER JOIN  " & vbNewLine &
                          " TB_CONSUMIDOR_PRINC ON  " & vbNewLine &
                          " TB_CONSUMIDOR_SEC.COD_CLIENTE = TB_CONSUMIDOR_PRINC.COD_CLIENTE AND " & vbNewLine &
                          " TB_CONSUMIDOR_SEC.COD_CONSUMIDOR = TB_CONSUMIDOR_PRINC.COD_CONSUMIDOR " & vbNewLine &
                          " WHERE " & vbNewLine &
                          " FLAG_BLOQUEIO = @STATUS " & vbNewLine &
                          " ORDER BY 'NRO_VENDA' "
            ' Narrows "A" to a single dependant: @STATUS, @CONSUMIDOR and @CODCLI must all be
            ' bound.
            Case "B"
               sRetorno = " SELECT " & vbNewLine &
                          " TB_CONSUMIDOR_SEC.COD_CLIENTE, " & vbNewLine &
                          " TB_CONSUMIDOR_SEC.COD_CONSUMIDOR, " & vbNewLine &
                          " TB_CONSUMIDOR_SEC.COD_CONSUMIDOR_RELAC ," & vbNewLine &
                          " (SELECT " & vbNewLine &
                          " TOP 1 TB_VENDAS.NRO_VENDA " & vbNewLine &
                          " FROM TB_VENDAS " & vbNewLine &
                          " LEFT OUTER JOIN TB_DADOS_VENDAS ON " & vbNewLine &
                          " TB_DADOS_VENDAS.NRO_VENDA = TB_VENDAS.NRO_VENDA AND " & vbNewLine &
                          " TB_DADOS_VENDAS.DTA_HRA_VENDA = TB_VENDAS.DTA_HRA_VENDA AND " & vbNewLine &
                          " TB_DADOS_VENDAS.COD_LOJA = TB_VENDAS.COD_LOJA AND " & vbNewLine &
                          " TB_DADOS_VENDAS.STS_VENDA = TB_VENDAS.STS_VENDA AND " & vbNewLine &
                          " TB_DADOS_VENDAS.FLG_DADOS_VENDAS = 'I' " & vbNewLine &
                          " WHERE " & vbNewLine &
                          " TB_DADOS_VENDAS.COD_CLIENTE = TB_CONSUMIDOR_SEC.COD_CLIENTE AND " & vbNewLine &
                          " TB_DADOS_VENDAS.COD_CONSUMIDOR = TB_CONSUMIDOR_SEC.COD_CONSUMIDOR) AS NRO_VENDA " & vbNewLine &
                          " FROM TB_CONSUMIDOR_SEC " & vbNewLine &
                          " LEFT OUTER JOIN  " & vbNewLine &
                          " TB_CONSUMIDOR_PRINC ON  " & vbNewLine &
                          " TB_CONSUMIDOR_SEC.COD_CLIENTE = TB_CONSUMIDOR_PRINC.COD_CLIENTE AND " & vbNewLine &
                          " TB_CONSUMIDOR_SEC.COD_CONSUMIDOR = TB_CONSUMIDOR_PRINC.COD_CONSUMIDOR " & vbNewLine &
                          " WHERE " & vbNewLine &
                          " FLAG_BLOQUEIO = @STATUS AND " & vbNewLine &
                          " TB_CONSUMIDOR_SEC.COD_CONSUMIDOR=@CONSUMIDOR AND " & vbNewLine &
                          " TB_CONSUMIDOR_SEC.COD_CLIENTE = @CODCLI " & vbNewLine &
                          " ORDER BY 'NRO_VENDA' "
            ' Narrows "A" to all dependants of one client: needs @STATUS and @CODCLI, but not
            ' @CONSUMIDOR.
            Case "C"
               sRetorno = " SELECT " & vbNewLine &
                          " TB_CONSUMIDOR_SEC.COD_CLIENTE, " & vbNewLine &
                          " TB_CONSUMIDOR_SEC.COD_CONSUMIDOR, " & vbNewLine &
                          " TB_CONSUMIDOR_SEC.COD_CONSUMIDOR_RELAC ," & vbNewLine &
                          " (SELECT " & vbNewLine &
                          " TOP 1 TB_VENDAS.NRO_VENDA " & vbNewLine &
                          " FROM TB_VENDAS " & vbNewLine &
                          " LEFT OUTER JOIN TB_DADOS_VENDAS ON " & vbNewLine &
                          " TB_DADOS_VENDAS.NRO_VENDA = TB_VENDAS.NRO_VENDA AND " & vbNewLine &
                          " TB_DADOS_VENDAS.DTA_HRA_VENDA = TB_VENDAS.DTA_HRA_VENDA AND " & vbNewLine &
                          " TB_DADOS_VENDAS.COD_LOJA = TB_VENDAS.COD_LOJA AND " & vbNewLine &
                          " TB_DADOS_VENDAS.STS_VENDA = TB_VENDAS.STS_VENDA AND " & vbNewLine &
                          " TB_DADOS_VENDAS.FLG_DADOS_VENDAS = 'I' " & vbNewLine &
                          " WHERE " & vbNewLine &
                          " TB_DADOS_VENDAS.COD_CLIENTE = TB_CONSUMIDOR_SEC.COD_CLIENTE AND " & vbNewLine &
                          " TB_DADOS_VENDAS.COD_CONSUMIDOR = TB_CONSUMIDOR_SEC.COD_CONSUMIDOR) AS NRO_VENDA " & vbNewLine &
                          " FROM TB_CONSUMIDOR_SEC " & vbNewLine &
                          " LEFT OUTER JOIN  " & vbNewLine &
                          " TB_CONSUMIDOR_PRINC ON  " & vbNewLine &
                          " TB_CONSUMIDOR_SEC.COD_CLIENTE = TB_CONSUMIDOR_PRINC.COD_CLIENTE AND " & vbNewLine &
                          " TB_CONSUMIDOR_SEC.COD_CONSUMIDOR = TB_CONSUMIDOR_PRINC.COD_CONSUMIDOR " & vbNewLine &
                          " WHERE " & vbNewLine &
                          " FLAG_BLOQUEIO = @STATUS AND " & vbNewLine &
                          " TB_CONSUMIDOR_SEC.COD_CLIENTE = @CODCLI " & vbNewLine &
                          " ORDER BY 'NRO_VENDA' "
            ' The delete branches use @CLIENTE and @CONSUMIDOR, not the @CODCLI name the select
            ' branches use, so the caller must bind under these names. Both key columns must
            ' match, so only the one dependant row is removed.
            Case "D"
               sRetorno = " DELETE " & vbNewLine &
                          " FROM TB_CONSUMIDOR_SEC " & vbNewLine &
                          " WHERE " & vbNewLine &
                          " COD_CLIENTE = @CLIENTE AND " & vbNewLine &
                          " COD_CONSUMIDOR = @CONSUMIDOR "
            ' Removes the matching TB_CONSUMIDOR_PRINC row with the same two keys as "D". The two
            ' deletes come as separate codes, so the caller decides their order.
            Case "E"
               sRetorno = " DELETE " & vbNewLine &
                           " FROM TB_CONSUMIDOR_PRINC " & vbNewLine &
                           " WHERE " & vbNewLine &
                           " COD_CLIENTE = @CLIENTE AND  " & vbNewLine &
                           " COD_CONSUMIDOR = @CONSUMIDOR"
            Case Else
               sRetorno = String.Empty
         End Select
      Catch ex As Exception
         sRetorno = String.Empty
      End Try
      Return sRetorno
   End Function
   ''' <summary>
   ''' Returns SQL for sale-title cleanup. "A" lists open financial titles, "B" walks a chain of
   ''' generated titles, and "C" deletes one title with its sale. "D" lists sales by status, and "E"
   ''' deletes one sale without touching titles. Unknown codes and a Nothing sTipo give
   ''' String.Empty.
   ''' </summary>
   Public Shared Function Limpeza_Titulo_Venda(ByVal sTipo As String) As String
      Dim sRetorno As String
      Try
         Select Case sTipo.ToUpper
            ' Selects financial titles with FLG_TITULO_FINANCEIRO 'C' and a status equal to
            ' @STATUS or @STATUS2. Client data comes from an outer join, so DIAS_BACKUP is 0 for a
            ' title without a client row. COD_RELACIONADO is returned twice, once under the alias
            ' COD_CLIENTE.
            Case "A"
               ' FLG_CONTROLE looks at items sold under the title's sale titles. For example, an
               ' item flag 'S' gives 'S', and an item flag 'N' with product stock flag 'S' gives
               ' 'S'. With no item or stock flag 'S', the subquery finds no row and the column is
               ' NULL.
               sRetorno = " SELECT " & vbNewLine &
                          " NRO_TITULO_FINANCEIRO, " & vbNewLine &
                          " DTA_PAGAMENTO, " & vbNewLine &
                          " DTA_TITULO_FINANCEIRO, " & vbNewLine &
                          " TB_TITULO_FINANCEIRO.COD_RELACIONADO AS COD_CLIENTE, " & vbNewLine &
                          " STS_TITULO_FINANCEIRO, " & vbNewLine &
                          " ISNULL(DIAS_BACKUP,0) AS DIAS_BACKUP, " & vbNewLine &
                          " COD_RELACIONADO, " & vbNewLine &
                          " (SELECT TOP 1 CASE WHEN I.FLG_CONTROLE = 'N' THEN PE.FLAG_CONTROLE ELSE I.FLG_CONTROLE END " & vbNewLine &
                          " FROM TB_TITULO_VENDA TV " & vbNewLine &
                          " LEFT OUTER JOIN TB_ITENS_MOVIMENTACAO I ON " & vbNewLine &
                          " I.NRO_MOVIMENTACAO = TV.NRO_VENDA AND " & vbNewLine &
                          " I.DTA_MOVIMENTACAO = TV.DTA_HRA_VENDA AND " & vbNewLine &
                          " I.FLG_MOVIMENTACAO = 'V' AND " & vbNewLine &
                          " I.COD_LOJA = TV.COD_LOJA " & vbNewLine &
                          " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE PE ON  " & vbNewLine &
                          " PE.COD_PRODUTO = I.COD_PRODUTO AND " & vbNewLine &
                          " PE.COD_LOJA = I.COD_LOJA " & vbNewLine &
                          " WHERE  " & vbNewLine &
                          " NRO_TITULO = TB_TITULO_FINANCEIRO.NRO_TITULO_FINANCEIRO AND  " & vbNewLine &
                          " DTA_GERACAO_TITULO = TB_TITULO_FINANCEIRO.DTA_TITULO_FINANCEIRO AND " & vbNewLine &
                          " (I.FLG_CONTROLE = 'S' OR PE.FLAG_CONTROLE = 'S')) AS FLG_CONTROLE " & vbNewLine &
                          " FROM TB_TITULO_FINANCEIRO " & vbNewLine &
                          " LEFT OUTER JOIN TB_CLIENTE ON " & vbNewLine &
                          " TB_TITULO_FINANCEIRO.COD_RELACIONADO = TB_CLIENTE.COD_CLIENTE " & vbNewLine &
                          " WHERE " & vbNewLine &
                          " (STS_TITULO_FINANCEIRO IN( @STATUS, @STATUS2) AND " & vbNewLine &
                          " FLG_TITULO_FINANCEIRO = 'C' "
            ' A T-SQL batch that returns several result sets, so the reader must step through all
            ' of them. It needs @TITULO, @CODCLI, @DTA and @DTAGERACAO. @DTA and @DTAGERACAO are
            ' only echoed back as columns.
            Case "B"
               ' Seeds @NRO with one title generated from @TITULO for this client. Only titles
               ' with a non-empty DSC_OBSERVACAO count here; the loop's later lookups drop that
               ' condition. If none matches, @NRO stays 0 and the loop below never starts.
               sRetorno = " DECLARE @NRO VARCHAR(MAX), @AUX VARCHAR(MAX) " & vbNewLine &
                          " SELECT @NRO = 0  " & vbNewLine &
                          " SELECT TOP 1  " & vbNewLine &
                          " @NRO = NRO_TITULO_FINANCEIRO " & vbNewLine &
                          " FROM TB_TITULO_FINANCEIRO " & vbNewLine &
                          " WHERE " & vbNewLine &
                          " NRO_TITULO_GERADO = @TITULO AND " & vbNewLine &
                          " COD_RELACIONADO = @CODCLI AND " & vbNewLine &
                          " (DSC_OBSERVACAO IS NOT NULL AND DSC_OBSERVACAO <> '') " & vbNewLine
               ' First result set: the sale-title rows of the starting title @TITULO for the
               ' client. This set names the payment date column PAGAMENTO, while the loop's sets
               ' call it DTA_PAGAMENTO and order COD_LOJA and DTA_GERACAO_TITULO differently. Read
               ' these columns by position with care.
               sRetorno &= " SELECT  " & vbNewLine &
                           " @DTA AS PAGAMENTO , " & vbNewLine &
                           " @CODCLI AS COD_CLIENTE, " & vbNewLine &
                           " @TITULO AS NRO_TITULO_INICIAL, " & vbNewLine &
                           " NRO_TITULO, " & vbNewLine &
                           " (TB_TITULO_VENDA.COD_LOJA) AS COD_LOJA,  " & vbNewLine &
                           " NRO_VENDA, DTA_HRA_VENDA,  " & vbNewLine &
                           " @DTAGERACAO AS DTA_GERACAO_TITULO, " & vbNewLine &
                           " ISNULL((SELECT " & vbNewLine &
                           " DIAS_BACKUP " & vbNewLine &
                           " FROM TB_CLIENTE " & vbNewLine &
                           " WHERE " & vbNewLine &
                           " COD_CLIENTE = @CODCLI),0) AS DIAS_BACKUP " & vbNewLine &
                           " FROM TB_TITULO_VENDA " & vbNewLine &
                           " WHERE " & vbNewLine &
                           " TB_TITULO_VENDA.NRO_TITULO = @TITULO  AND " & vbNewLine &
                           " TB_TITULO_VENDA.COD_CLIENTE = @CODCLI " & vbNewLine
               ' Follows the chain one link per pass, returning the sale-title rows of @NRO, then
               ' looking up a title generated from it. A SELECT TOP 1 assignment that finds no row
               ' leaves @NRO unchanged, so @NRO = @AUX marks the end. Example: start 100, seed
               ' finds 101, next finds 102, and 102 has no successor, giving sets for 100, 101 and
               ' 102.
               sRetorno &= " WHILE @NRO > 0 " & vbNewLine &
                           " BEGIN " & vbNewLine &
                           "        SELECT " & vbNewLine &
                           "        @DTA AS DTA_PAGAMENTO, " & vbNewLine &
                           "        @CODCLI AS COD_CLIENTE,  " & vbNewLine &
                           "        @TITULO AS NRO_TITULO_INICIAL , " & vbNewLine &
                           "        NRO_TITULO, " & vbNewLine &
                           "        @DTAGERACAO AS DTA_GERACAO_TITULO, " & vbNewLine &
                           vbTab & "         (TB_TITULO_VENDA.COD_LOJA) AS COD_LOJA, " & vbNewLine &
                           "        NRO_VENDA, DTA_HRA_VENDA, " & vbNewLine &
                           "        ISNULL((SELECT " & vbNewLine &
                           "              DIAS_BACKUP " & vbNewLine &
                           "              FROM TB_CLIENTE " & vbNewLine &
                           "                 WHERE " & vbNewLine &
                           "                 COD_CLIENTE = @CODCLI),0) AS DIAS_BACKUP " & vbNewLine &
                           "        FROM  TB_TITULO_VENDA " & vbNewLine &
                           "           WHERE " & vbNewLine &
                           "        TB_TITULO_VENDA.NRO_TITULO = @NRO  AND " & vbNewLine &
                           "        TB_TITULO_VENDA.COD_CLIENTE = @CODCLI " & vbNewLine &
                           "        SELECT " & vbNewLine &
                           "        @AUX = @NRO " & vbNewLine &
                           "        SELECT " & vbNewLine &
                           "           TOP 1 @NRO = NRO_TITULO_FINANCEIRO  " & vbNewLine &
                           "           FROM TB_TITULO_FINANCEIRO " & vbNewLine &
                           "              WHERE " & vbNewLine &
                           "           NRO_TITULO_GERADO = @AUX AND " & vbNewLine &
                           "           COD_RELACIONADO = @CODCLI " & vbNewLine &
                           "        IF @NRO = @AUX  " & vbNewLine &
                           "        BEGIN " & vbNewLine &
                           "              SELECT @NRO = 0 " & vbNewLine &
                           "              BREAK " & vbNewLine &
                           "        END " & vbNewLine &
                           " END "
            ' Deletes one title and the sale behind it in one batch. Title rows go first, then
            ' payments, controlled items, movement items and sale data, and the TB_VENDAS header
            ' last. It needs @CODCLI, @TITULO, @DTAGERACAO, @NROVENDA, @DTAVENDA and @CODLOJA.
            Case "C"
               ' The first two deletes clear TB_TITULO_VENDA twice: by title key with its
               ' generation date, and by the sale's number and time. This also removes links
               ' between the sale and other titles.
               sRetorno = " DELETE " & vbNewLine &
                          " FROM TB_TITULO_VENDA " & vbNewLine &
                          " WHERE " & vbNewLine &
                          " COD_CLIENTE = @CODCLI AND " & vbNewLine &
                          " NRO_TITULO = @TITULO AND " & vbNewLine &
                          " DTA_GERACAO_TITULO = @DTAGERACAO" & vbNewLine

               sRetorno &= " DELETE " & vbNewLine &
                           " FROM TB_TITULO_VENDA " & vbNewLine &
                           " WHERE " & vbNewLine &
                           " COD_CLIENTE = @CODCLI AND " & vbNewLine &
                           " NRO_VENDA = @NROVENDA AND " & vbNewLine &
                           " DTA_HRA_VENDA = @DTAVENDA " & vbNewLine

               sRetorno &= " DELETE " & vbNewLine &
                           " FROM TB_TITULO_FINANCEIRO " & vbNewLine &
                           " WHERE " & vbNewLine &
                           " COD_RELACIONADO = @CODCLI AND " & vbNewLine &
                           " NRO_TITULO_FINANCEIRO = @TITULO AND " & vbNewLine &
                           " DTA_TITULO_FINANCEIRO = @DTAGERACAO" & vbNewLine

               ' Payments are matched on the sale number in NRO_PAGAMENTO and the sale time in
               ' DTA_HRA_MOVIMENTACAO. Unlike code "E", this does not filter by store.
               sRetorno &= " DELETE " & vbNewLine &
                           " FROM TB_PAGAMENTOS " & vbNewLine &
                           " WHERE " & vbNewLine &
                           " COD_CLIENTE = @CODCLI AND " & vbNewLine &
                           " NRO_PAGAMENTO = @NROVENDA AND " & vbNewLine &
                           " DTA_HRA_MOVIMENTACAO = @DTAVENDA" & vbNewLine

               ' Controlled items go before movement items, and both only for sale movements (flag
               ' 'V') of this store, number and time.
               sRetorno &= " DELETE " & vbNewLine &
                           " FROM TB_ITENS_CONTROLADO " & vbNewLine &
                           " WHERE " & vbNewLine &
                           " FLG_MOVIMENTACAO = 'V' AND " & vbNewLine &
                           " COD_LOJA = @CODLOJA AND " & vbNewLine &
                           " NRO_MOVIMENTACAO = @NROVENDA AND " & vbNewLine &
                           " DTA_MOVIMENTACAO = @DTAVENDA" & vbNewLine

               sRetorno &= " DELETE " & vbNewLine &
                           " FROM TB_ITENS_MOVIMENTACAO " & vbNewLine &
                           " WHERE " & vbNewLine &
                           " FLG_MOVIMENTACAO = 'V' AND " & vbNewLine &
                           " COD_LOJA = @CODLOJA AND " & vbNewLine &
                           " NRO_MOVIMENTACAO = @NROVENDA AND " & vbNewLine &
                           " DTA_MOVIMENTACAO = @DTAVENDA" & vbNewLine

               ' This fragment and the next have no vbNewLine; the trailing and leading spaces are
               ' what keep the two DELETE statements apart in the text.
               sRetorno &= " DELETE " & vbNewLine &
                           " FROM TB_DADOS_VENDAS " & vbNewLine &
                           " WHERE " & vbNewLine &
                           " COD_LOJA = @CODLOJA AND " & vbNewLine &
                           " NRO_VENDA = @NROVENDA AND " & vbNewLine &
                           " DTA_HRA_VENDA = @DTAVENDA "

               sRetorno &= " DELETE " & vbNewLine &
                           " FROM TB_VENDAS " & vbNewLine &
                           " WHERE " & vbNewLine &
                           " COD_LOJA = @CODLOJA AND " & vbNewLine &
                           " NRO_VENDA = @NROVENDA AND " & vbNewLine &
                           " DTA_HRA_VENDA = @DTAVENDA "
            ' Lists sales whose TB_VENDAS status is @STATUS or @STATUSC. Sales without a data row
            ' flagged 'I' still appear, since the join is outer, but their NRO_VENDA, COD_CLIENTE
            ' and COD_LOJA columns are NULL and DIAS_BACKUP falls back to 0.
            Case "D"
               ' FLG_CONTROLE checks the sale's 'V' items. For example, an item with a
               ' TB_ITENS_CONTROLADO row gives 'S'. Otherwise an item flag 'N' defers to the
               ' product stock flag, and another item flag is returned as is. The column is NULL
               ' when no item passes the final filter.
               sRetorno = "  SELECT  " & vbNewLine &
                  "  TB_DADOS_VENDAS.NRO_VENDA,  " & vbNewLine &
                  "  TB_DADOS_VENDAS.DTA_HRA_VENDA ,  " & vbNewLine &
                  "  TB_DADOS_VENDAS.COD_CLIENTE ,  " & vbNewLine &
                  "  TB_DADOS_VENDAS.COD_LOJA ,  " & vbNewLine &
                  "  ISNULL((SELECT  " & vbNewLine &
                  "  DIAS_BACKUP  " & vbNewLine &
                  "  FROM TB_CLIENTE  " & vbNewLine &
                  "  WHERE  " & vbNewLine &
                  "  COD_CLIENTE =  TB_DADOS_VENDAS.COD_CLIENTE),0) AS DIAS_BACKUP, " & vbNewLine &
                  "  (SELECT TOP 1 CASE WHEN ISNULL(C.COD_PRODUTO,'') = '' THEN  " & vbNewLine &
                  " " & vbTab & vbTab & vbTab & vbTab & vbTab & "(CASE WHEN I.FLG_CONTROLE = 'N' THEN PE.FLAG_CONTROLE ELSE I.FLG_CONTROLE END)  " & vbNewLine &
                  " " & vbTab & vbTab & vbTab & vbTab & "ELSE 'S' END  " & vbNewLine &
                  " " & vbTab & vbTab & vbTab & vbTab & vbTab & " FROM TB_ITENS_MOVIMENTACAO I   " & vbNewLine &
                  " " & vbTab & vbTab & vbTab & vbTab & vbTab & " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE PE ON   " & vbNewLine &
                  " " & vbTab & vbTab & vbTab & vbTab & vbTab & " PE.COD_PRODUTO = I.COD_PRODUTO AND  " & vbNewLine &
                  " " & vbTab & vbTab & vbTab & vbTab & vbTab & " PE.COD_LOJA = I.COD_LOJA  " & vbNewLine &
                  " " & vbTab & vbTab & vbTab & vbTab & vbTab & " LEFT OUTER JOIN TB_ITENS_CONTROLADO C ON " & vbNewLine &
                  " " & vbTab & vbTab & vbTab & vbTab & vbTab & " C.COD_PRODUTO = PE.COD_PRODUTO AND " & vbNewLine &
                  " " & vbTab & vbTab & vbTab & vbTab & vbTab & " C.COD_LOJA = PE.COD_LOJA AND " & vbNewLine &
                  " " & vbTab & vbTab & vbTab & vbTab & vbTab & " C.NRO_MOVIMENTACAO = I.NRO_MOVIMENTACAO AND " & vbNewLine &
                  " " & vbTab & vbTab & vbTab & vbTab & vbTab & " C.DTA_MOVIMENTACAO = I.DTA_MOVIMENTACAO AND " & vbNewLine &
                  " " & vbTab & vbTab & vbTab & vbTab & vbTab & " C.IDE_SEQFIS = I.IDE_SEQFIS " & vbNewLine &
                  " " & vbTab & vbTab & vbTab & vbTab & vbTab & " WHERE   " & vbNewLine &
                  " " & vbTab & vbTab & vbTab & vbTab & vbTab & " I.NRO_MOVIMENTACAO = TB_VENDAS.NRO_VENDA AND  " & vbNewLine &
                  " " & vbTab & vbTab & vbTab & vbTab & vbTab & " I.DTA_MOVIMENTACAO = TB_VENDAS.DTA_HRA_VENDA AND  " & vbNewLine &
                  " " & vbTab & vbTab & vbTab & vbTab & vbTab & " I.FLG_MOVIMENTACAO = 'V' AND  " & vbNewLine &
                  " " & vbTab & vbTab & vbTab & vbTab & vbTab & " I.COD_LOJA = TB_VENDAS.COD_LOJA AND " & vbNewLine &
                  " " & vbTab & vbTab & vbTab & vbTab & vbTab & " (I.FLG_CONTROLE = 'S' OR PE.FLAG_CONTROLE = 'S' OR ISNULL(C.COD_PRODUTO,'') <> '')) AS FLG_CONTROLE " & vbNewLine &
                  "  FROM TB_VENDAS " & vbNewLine &
                  "  LEFT OUTER JOIN TB_DADOS_VENDAS  ON  " & vbNewLine &
                  "  TB_DADOS_VENDAS.NRO_VENDA = TB_VENDAS.NRO_VENDA AND  " & vbNewLine &
                  "  TB_DADOS_VENDAS.DTA_HRA_VENDA = TB_VENDAS.DTA_HRA_VENDA AND  " & vbNewLine &
                  "  TB_DADOS_VENDAS.COD_LOJA = TB_VENDAS.COD_LOJA AND  " & vbNewLine &
                  "  TB_DADOS_VENDAS.STS_VENDA = TB_VENDAS.STS_VENDA AND  " & vbNewLine &
                  "  TB_DADOS_VENDAS.FLG_DADOS_VENDAS = 'I'  " & vbNewLine &
                  " WHERE " & vbNewLine &
                  " TB_VENDAS.STS_VENDA IN (@STATUS,@STATUSC) "
            ' Deletes one sale with its payments, movement items and data row, but leaves titles
            ' and controlled items in place; code "C" removes those too. Here payments must also
            ' match @CODLOJA. It needs @CODCLI, @NROVENDA, @DTAVENDA and @CODLOJA.
            Case "E"
               sRetorno = " DELETE " & vbNewLine &
                          " FROM TB_PAGAMENTOS" & vbNewLine &
                          " WHERE " & vbNewLine &
                          " COD_CLIENTE = @CODCLI AND " & vbNewLine &
                          " NRO_PAGAMENTO = @NROVENDA AND " & vbNewLine &
                          " DTA_HRA_MOVIMENTACAO = @DTAVENDA AND " & vbNewLine &
                          " COD_LOJA = @CODLOJA " & vbNewLine
               sRetorno &= " DELETE " & vbNewLine &
                           " FROM TB_ITENS_MOVIMENTACAO " & vbNewLine &
                           " WHERE " & vbNewLine &
                           " TB_ITENS_MOVIMENTACAO.FLG_MOVIMENTACAO = 'V' AND " & vbNewLine &
                           " COD_LOJA = @CODLOJA AND " & vbNewLine &
                           " NRO_MOVIMENTACAO = @NROVENDA AND " & vbNewLine &
                           " DTA_MOVIMENTACAO = @DTAVENDA" & vbNewLine
               sRetorno &= " DELETE " & vbNewLine &
                           " FROM TB_DADOS_VENDAS " & vbNewLine &
                           " WHERE " & vbNewLine &
                           " COD_LOJA = @CODLOJA AND " & vbNewLine &
                           " NRO_VENDA = @NROVENDA AND " & vbNewLine &
                           " DTA_HRA_VENDA = @DTAVENDA "
               ' TB_VENDAS goes last, after the three tables whose rows are keyed by this sale's
               ' store, number and time.
               sRetorno &= " DELETE " & vbNewLine &
                           " FROM TB_VENDAS " & vbNewLine &
                           " WHERE " & vbNewLine &
                           " COD_LOJA = @CODLOJA AND " & vbNewLine &
                           " NRO_VENDA = @NROVENDA AND " & vbNewLine &
                           " DTA_HRA_VENDA = @DTAVENDA "
            ' Unknown codes return String.Empty, as in the other two functions.
            Case Else
               sRetorno = String.Empty
         End Select
      Catch ex As Exception
         ' A Nothing sTipo ends up here through the ToUpper call and also returns String.Empty.
         sRetorno = String.Empty
      End Try
      Return sRetorno
   End Function
End Class
