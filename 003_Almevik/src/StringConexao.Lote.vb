' Builds SQL text for lots, invoices, interstate rates and kits on a SQL Server database. No
' function here opens a connection or runs a command; each only returns a string for a caller to
' execute. InsertLote and Lote embed caller values directly as quoted literals after doubling
' single quotes, while InserirNota, Inter_Estadual, Kit and Lote1 return text with @-named
' placeholders that the caller's command must bind by those names. InsertLote is the only builder
' with branching logic: its batch reads the store's stock row, then inserts or updates TB_LOTE
' rows depending on the stock balance and on whether an active lot already exists. The functions
' share no state, so they can be called in any order, and each returns String.Empty when building
' the string throws.
Imports Conexao.Conexao
Imports System.Security.Cryptography
Imports Auxiliares
Imports System.Data.Odbc
Imports Almevik.MSG

Partial Public Class StringConexao

    ''' <summary>
    ''' Returns one T-SQL batch that records dQtaLote units of lot sNroLote for a product in a
    ''' store, or String.Empty if sCount fails validation or building fails. sCount is appended to
    ''' the batch's variable names, so giving each call a different sCount lets several returned
    ''' batches be joined and run together, since T-SQL rejects a second DECLARE of the same name in
    ''' one batch. The batch compares the incoming quantity with the current QTA_ESTOQUE, then
    ''' either creates an active lot row or adds to the existing one.
    ''' </summary>
    Public Shared Function InsertLote(ByVal sNroLote As String, _
                                      ByVal sCodProduto As String, _
                                      ByVal sStatus As String, _
                                      ByVal dQtaLote As Decimal, _
                                      ByVal dtVencimento As DateTime, _
                                      ByVal dtFabricacao As DateTime, _
                                      ByVal sCodLoja As String, _
                                      ByVal sNroMov As String, _
                                      ByVal sDtMov As String, _
                                      ByVal sCount As String, _
                                      Optional ByVal bEmbalagem As Boolean = True) As String

        Dim sSql As String
        'variavel para poder converter a data
        Dim data As New Auxiliares.Data

        ' Each text argument is later placed between single quotes in the SQL, so doubling
        ' embedded quotes keeps a value such as A'1 as one literal ('A''1') instead of ending it
        ' early. The decimal and date arguments are not escaped here because they are formatted by
        ' code before being embedded.
        sNroLote = Replace(sNroLote, "'", "''")
        sCodProduto = Replace(sCodProduto, "'", "''")
        sStatus = Replace(sStatus, "'", "''")
        sCodLoja = Replace(sCodLoja, "'", "''")
        sNroMov = Replace(sNroMov, "'", "''")
        sDtMov = Replace(sDtMov, "'", "''")

        Try
            ' sCount is concatenated into variable names without quotes, so it must pass
            ' SufixoIdentificador first; the ArgumentException is caught below and turns the whole
            ' result into String.Empty, so callers must treat an empty string as failure rather
            ' than as a batch to run.
            If Not SufixoIdentificador(sCount) Then
                Throw New ArgumentException("sCount")
            End If

            ' Both variables are FLOAT: @QTDLOTE holds the incoming quantity after any package
            ' conversion, and @AUX holds the negative stock balance used to offset it. With sCount
            ' "3" the names become @AUX3 and @QTDLOTE3.
            sSql = " DECLARE @AUX" & sCount & " FLOAT " & vbCrLf
            sSql &= " DECLARE @QTDLOTE" & sCount & " FLOAT " & vbCrLf

            ' When bEmbalagem is True the quantity is treated as packages and multiplied by the
            ' product's QTA_EMBALAGEM in this store, with NULL taken as 1; otherwise it is used
            ' unchanged. In both forms the value is selected through the product's
            ' TB_PRODUTO_ESTOQUE row, so if the store has no such row @QTDLOTE stays NULL and
            ' every quantity computed from it is NULL.
            If bEmbalagem Then

                ' Decimal.ToString follows the current culture, so under a culture with a decimal
                ' comma the text 2,5 becomes the SQL number 2.5 after the Replace; with
                ' QTA_EMBALAGEM 12 the batch then stores 2.5 * 12 = 30 in @QTDLOTE.
                sSql &= " SELECT @QTDLOTE" & sCount & " = (SELECT (" & dQtaLote.ToString.Replace(",", ".") & " * ISNULL(QTA_EMBALAGEM,1)) AS QTDLOTE " & vbCrLf & _
                         " FROM TB_PRODUTO_ESTOQUE " & vbCrLf & _
                         " WHERE " & vbCrLf & _
                         " COD_LOJA = '" & sCodLoja & "' AND " & vbCrLf & _
                         " COD_PRODUTO = '" & sCodProduto & "')" & vbCrLf
            Else

                sSql &= " SELECT @QTDLOTE" & sCount & " = (SELECT (" & dQtaLote.ToString.Replace(",", ".") & ") AS QTDLOTE " & vbCrLf & _
                            " FROM TB_PRODUTO_ESTOQUE " & vbCrLf & _
                            " WHERE " & vbCrLf & _
                            " COD_LOJA = '" & sCodLoja & "' AND " & vbCrLf & _
                            " COD_PRODUTO = '" & sCodProduto & "')" & vbCrLf

            End If
            ' Outer test: a QTA_ESTOQUE below zero means the incoming lot must first cover that
            ' deficit. If QTA_ESTOQUE is NULL or the row is missing, the comparison is unknown,
            ' which T-SQL treats as false, so control goes to the ELSE branch built further down.
            sSql &= " IF (SELECT QTA_ESTOQUE FROM TB_PRODUTO_ESTOQUE " & vbCrLf & _
                    " WHERE " & vbCrLf & _
                    " COD_LOJA = '" & sCodLoja & "' AND " & vbCrLf & _
                    " COD_PRODUTO = '" & sCodProduto & "') < 0  " & vbCrLf & _
                    " BEGIN " & vbCrLf

            ' Inner test: runs only when the deficit is smaller than the incoming quantity. For
            ' stock -3 and @QTDLOTE 10, 3 < 10 holds and the lot ends with 10 + (-3) = 7; for
            ' stock -10 and @QTDLOTE 4 the test fails, and since this IF has no ELSE the batch
            ' writes nothing to TB_LOTE.
            sSql &= " IF ((SELECT QTA_ESTOQUE FROM TB_PRODUTO_ESTOQUE " & vbCrLf & _
                    " WHERE " & vbCrLf & _
                    " COD_LOJA = '" & sCodLoja & "' AND " & vbCrLf & _
                    " COD_PRODUTO = '" & sCodProduto & "')* -1) < @QTDLOTE" & sCount & vbCrLf & _
                    " BEGIN " & vbCrLf

            ' @AUX receives the negative balance (NULL read as 0), so the insert and update below
            ' add it to @QTDLOTE and the lot is reduced by the deficit.
            sSql &= " SELECT @AUX" & sCount & " = (SELECT ISNULL(QTA_ESTOQUE,0) AS QTA_ESTOQUE " & vbCrLf & _
                    " FROM TB_PRODUTO_ESTOQUE " & vbCrLf & _
                    " WHERE " & vbCrLf & _
                    " COD_LOJA = '" & sCodLoja & "' AND " & vbCrLf & _
                    " COD_PRODUTO = '" & sCodProduto & "')"

            ' A lot counts as active only when STATUS_LOTE is 'A'; NULL is read as 'E', so
            ' NULL-status rows are ignored. With no active row for this lot, product and store, a
            ' new row is inserted with QTA_LOTE = @AUX + @QTDLOTE and QTA_ENTRADA = the full
            ' @QTDLOTE, so QTA_ENTRADA keeps the gross entry while QTA_LOTE is net of the deficit.
            ' A default DateTime in dtFabricacao is written as NULL; dtVencimento is always
            ' written as a quoted date from DToST.
            sSql &= "IF NOT EXISTS (SELECT NRO_LOTE FROM TB_LOTE " & vbCrLf & _
                                           "							   WHERE " & vbCrLf & _
                                           "							   NRO_LOTE = '" & sNroLote & "' AND " & vbCrLf & _
                                           "							   COD_PRODUTO = '" & sCodProduto & "' AND " & vbCrLf & _
                                           "							   COD_LOJA = '" & sCodLoja & "' AND " & vbCrLf & _
                                           "                       ISNULL(STATUS_LOTE,'E') = 'A')" & vbCrLf & _
                            "BEGIN" & vbCrLf & _
                                    (" INSERT INTO TB_LOTE( " & vbCrLf & _
                                        " NRO_LOTE, " & vbCrLf & _
                                        " COD_PRODUTO, " & vbCrLf & _
                                        " STATUS_LOTE, " & vbCrLf & _
                                        " QTA_LOTE, " & vbCrLf & _
                                        " DTA_VENCIMENTO, " & vbCrLf & _
                                        " DTA_FABRICACAO, " & vbCrLf & _
                                        " COD_LOJA, " & vbCrLf & _
                                        " NRO_MOVIMENTACAO, " & vbCrLf & _
                                        " DTA_MOVIMENTACAO, " & vbCrLf & _
                                        " DTA_ULT_ALTERACAO, " & vbCrLf & _
                                        " QTA_ENTRADA )" & vbCrLf & _
                                        " VALUES ( " & vbCrLf & _
                                        "'" & sNroLote & "', " & vbCrLf & _
                                        "'" & sCodProduto & "', " & vbCrLf & _
                                        "'" & sStatus & "', " & vbCrLf & _
                                        " @AUX" & sCount & " +  @QTDLOTE" & sCount & ", " & vbCrLf & _
                                        "'" & data.DToST(dtVencimento, False) & "', " & vbCrLf & _
                                        IIf(dtFabricacao = New Date, "NULL", "'" & data.DToST(dtFabricacao, False) & "'") & ", " & vbCrLf & _
                                        "'" & sCodLoja & "', " & vbCrLf & _
                                        "'" & sNroMov & "', " & vbCrLf & _
                                        "'" & sDtMov & "', " & vbCrLf & _
                                        " GETDATE(), " & vbCrLf & _
                                        " @QTDLOTE" & sCount & " ) " & vbCrLf)
            ' When an active row exists it is increased by @AUX + @QTDLOTE and kept at 'A';
            ' QTA_ENTRADA is assigned to itself, so the update leaves it unchanged. The WHERE
            ' limits the update to active rows whose NRO_MOVIMENTACAO equals the one returned by a
            ' TOP 1 subquery over the same active rows.
            sSql &= " END" & vbCrLf & _
                    " ELSE" & vbCrLf & _
                    " BEGIN" & vbCrLf & _
                    "		UPDATE TB_LOTE SET " & vbCrLf & _
                    "		QTA_LOTE = QTA_LOTE + @AUX" & sCount & " + @QTDLOTE" & sCount & "," & vbCrLf & _
                    "		STATUS_LOTE = 'A'," & vbCrLf & _
                    "		DTA_ULT_ALTERACAO = GETDATE()," & vbCrLf & _
                    "		QTA_ENTRADA = QTA_ENTRADA " & vbCrLf & _
                        "		WHERE " & vbCrLf & _
                        "		NRO_LOTE = '" & sNroLote & "' AND " & vbCrLf & _
                        "		COD_PRODUTO = '" & sCodProduto & "' AND " & vbCrLf & _
                        "		COD_LOJA = '" & sCodLoja & "' AND " & vbCrLf & _
                    "      ISNULL(STATUS_LOTE,'E') = 'A' AND " & vbCrLf & _
                    "      NRO_MOVIMENTACAO = (SELECT TOP 1 NRO_MOVIMENTACAO FROM TB_LOTE  WHERE " & vbCrLf & _
                    "	NRO_LOTE = '" & sNroLote & "' AND " & vbCrLf & _
                    "	COD_PRODUTO = '" & sCodProduto & "' AND " & vbCrLf & _
                    "	COD_LOJA = '" & sCodLoja & "' AND " & vbCrLf & _
                    " ISNULL(STATUS_LOTE,'E') = 'A')"

            ' Only on the update path, a second row records this movement with status 'E',
            ' QTA_LOTE 0 and QTA_ENTRADA @QTDLOTE; since 'E' fails the 'A' test used above and in
            ' Lote, this row never counts as stock. It is skipped when a row for the same lot,
            ' movement number and movement date already exists, so a repeated movement does not
            ' add a second record row.
            sSql &= "IF NOT EXISTS (SELECT NRO_LOTE FROM TB_LOTE " & vbCrLf & _
                                           "							   WHERE " & vbCrLf & _
                                           "							   NRO_LOTE = '" & sNroLote & "' AND " & vbCrLf & _
                                           "							   COD_PRODUTO = '" & sCodProduto & "' AND " & vbCrLf & _
                                           "							   COD_LOJA = '" & sCodLoja & "' AND " & vbCrLf & _
                                           "							   NRO_MOVIMENTACAO = '" & sNroMov & "' AND " & vbCrLf & _
                                           "							   DTA_MOVIMENTACAO = '" & sDtMov & "')" & vbCrLf & _
                           "BEGIN" & vbCrLf & _
                                   (" INSERT INTO TB_LOTE( " & vbCrLf & _
                                       " NRO_LOTE, " & vbCrLf & _
                                       " COD_PRODUTO, " & vbCrLf & _
                                       " STATUS_LOTE, " & vbCrLf & _
                                       " QTA_LOTE, " & vbCrLf & _
                                       " DTA_VENCIMENTO, " & vbCrLf & _
                                       " DTA_FABRICACAO, " & vbCrLf & _
                                       " COD_LOJA, " & vbCrLf & _
                                       " NRO_MOVIMENTACAO, " & vbCrLf & _
                                       " DTA_MOVIMENTACAO, " & vbCrLf & _
                                       " DTA_ULT_ALTERACAO, " & vbCrLf & _
                                       " QTA_ENTRADA )" & vbCrLf & _
                                       " VALUES ( " & vbCrLf & _
                                       "'" & sNroLote & "', " & vbCrLf & _
                                       "'" & sCodProduto & "', " & vbCrLf & _
                                       "'" & "E" & "', " & vbCrLf & _
                                       " 0, " & vbCrLf & _
                                       "'" & data.DToST(dtVencimento, False) & "', " & vbCrLf & _
                                       IIf(dtFabricacao = New Date, "NULL", "'" & data.DToST(dtFabricacao, False) & "'") & ", " & vbCrLf & _
                                       "'" & sCodLoja & "', " & vbCrLf & _
                                       "'" & sNroMov & "', " & vbCrLf & _
                                       "'" & sDtMov & "', " & vbCrLf & _
                                       " GETDATE(), " & vbCrLf & _
                                       " @QTDLOTE" & sCount & " ) " & vbCrLf)
            ' These three ENDs close, in order, the movement-row IF, the ELSE of the active-lot
            ' test and the deficit test; the next END closes the negative-stock block so that its
            ' ELSE can follow.
            sSql &= " END" & vbCrLf & _
                    " END" & vbCrLf & _
                    " END " & vbCrLf

            sSql &= " END " & vbCrLf & _
                    " ELSE " & vbCrLf
            ' ELSE branch: stock is zero, positive or NULL, so the whole @QTDLOTE goes into the
            ' lot with no deficit offset and @AUX is never set.
            sSql &= " BEGIN " & vbCrLf
            ' Same active-lot test as the negative-stock path, but a new row gets QTA_LOTE =
            ' @QTDLOTE; with stock 5 and @QTDLOTE 10 the new lot holds 10, because the existing
            ' stock is only compared, not added.
            sSql &= " IF NOT EXISTS (SELECT NRO_LOTE FROM TB_LOTE " & vbCrLf & _
                                           "							   WHERE " & vbCrLf & _
                                           "							   NRO_LOTE = '" & sNroLote & "' AND " & vbCrLf & _
                                           "							   COD_PRODUTO = '" & sCodProduto & "' AND " & vbCrLf & _
                                           "							   COD_LOJA = '" & sCodLoja & "' AND " & vbCrLf & _
                                            "                        ISNULL(STATUS_LOTE,'E') = 'A' )" & vbCrLf & _
                            " BEGIN" & vbCrLf & _
                                    (" INSERT INTO TB_LOTE( " & vbCrLf & _
                                        " NRO_LOTE, " & vbCrLf & _
                                        " COD_PRODUTO, " & vbCrLf & _
                                        " STATUS_LOTE, " & vbCrLf & _
                                        " QTA_LOTE, " & vbCrLf & _
                                        " DTA_VENCIMENTO, " & vbCrLf & _
                                        " DTA_FABRICACAO, " & vbCrLf & _
                                        " COD_LOJA, " & vbCrLf & _
                                        " NRO_MOVIMENTACAO, " & vbCrLf & _
                                        " DTA_MOVIMENTACAO, " & vbCrLf & _
                                        " DTA_ULT_ALTERACAO, " & vbCrLf & _
                                        " QTA_ENTRADA)" & vbCrLf & _
                                        " VALUES ( " & vbCrLf & _
                                        "'" & sNroLote & "', " & vbCrLf & _
                                        "'" & sCodProduto & "', " & vbCrLf & _
                                        "'" & sStatus & "', " & vbCrLf & _
                                        " @QTDLOTE" & sCount & ", " & vbCrLf & _
                                        "'" & data.DToST(dtVencimento, False) & "', " & vbCrLf & _
                                        IIf(dtFabricacao = New Date, "NULL", "'" & data.DToST(dtFabricacao, False) & "'") & ", " & vbCrLf & _
                                        "'" & sCodLoja & "', " & vbCrLf & _
                                        "'" & sNroMov & "', " & vbCrLf & _
                                        "'" & sDtMov & "', " & vbCrLf & _
                                        " GETDATE(), " & vbCrLf & _
                                        " @QTDLOTE" & sCount & ") " & vbCrLf)
            ' An existing active lot is increased by @QTDLOTE alone, set to 'A' with QTA_ENTRADA
            ' unchanged, and restricted to the NRO_MOVIMENTACAO picked by the TOP 1 subquery.
            sSql &= " END" & vbCrLf & _
                    " ELSE" & vbCrLf & _
                    " BEGIN" & vbCrLf & _
                    "		UPDATE TB_LOTE SET " & vbCrLf & _
                    "		QTA_LOTE = QTA_LOTE + @QTDLOTE" & sCount & "," & vbCrLf & _
                    "		STATUS_LOTE = 'A'," & vbCrLf & _
                    "		DTA_ULT_ALTERACAO = GETDATE()," & vbCrLf & _
                    "		QTA_ENTRADA = QTA_ENTRADA" & vbCrLf & _
                        "		WHERE " & vbCrLf & _
                        "		NRO_LOTE = '" & sNroLote & "' AND " & vbCrLf & _
                        "		COD_PRODUTO = '" & sCodProduto & "' AND " & vbCrLf & _
                        "		COD_LOJA = '" & sCodLoja & "' AND " & vbCrLf & _
                    "      ISNULL(STATUS_LOTE,'E') = 'A' AND " & vbCrLf & _
                    "      NRO_MOVIMENTACAO = (SELECT TOP 1 NRO_MOVIMENTACAO FROM TB_LOTE  WHERE " & vbCrLf & _
                    "	NRO_LOTE = '" & sNroLote & "' AND " & vbCrLf & _
                    "	COD_PRODUTO = '" & sCodProduto & "' AND " & vbCrLf & _
                    "	COD_LOJA = '" & sCodLoja & "' AND " & vbCrLf & _
                    " ISNULL(STATUS_LOTE,'E') = 'A')"

            ' Movement row for this update path, identical to the one in the negative-stock branch
            ' and guarded by the same lot, movement number and date check.
            sSql &= "IF NOT EXISTS (SELECT NRO_LOTE FROM TB_LOTE " & vbCrLf & _
                                           "							   WHERE " & vbCrLf & _
                                           "							   NRO_LOTE = '" & sNroLote & "' AND " & vbCrLf & _
                                           "							   COD_PRODUTO = '" & sCodProduto & "' AND " & vbCrLf & _
                                           "							   COD_LOJA = '" & sCodLoja & "' AND " & vbCrLf & _
                                           "							   NRO_MOVIMENTACAO = '" & sNroMov & "' AND " & vbCrLf & _
                                           "							   DTA_MOVIMENTACAO = '" & sDtMov & "')" & vbCrLf & _
                           "BEGIN" & vbCrLf & _
                                   (" INSERT INTO TB_LOTE( " & vbCrLf & _
                                       " NRO_LOTE, " & vbCrLf & _
                                       " COD_PRODUTO, " & vbCrLf & _
                                       " STATUS_LOTE, " & vbCrLf & _
                                       " QTA_LOTE, " & vbCrLf & _
                                       " DTA_VENCIMENTO, " & vbCrLf & _
                                       " DTA_FABRICACAO, " & vbCrLf & _
                                       " COD_LOJA, " & vbCrLf & _
                                       " NRO_MOVIMENTACAO, " & vbCrLf & _
                                       " DTA_MOVIMENTACAO, " & vbCrLf & _
                                       " DTA_ULT_ALTERACAO, " & vbCrLf & _
                                       " QTA_ENTRADA )" & vbCrLf & _
                                       " VALUES ( " & vbCrLf & _
                                       "'" & sNroLote & "', " & vbCrLf & _
                                       "'" & sCodProduto & "', " & vbCrLf & _
                                       "'" & "E" & "', " & vbCrLf & _
                                       " 0, " & vbCrLf & _
                                       "'" & data.DToST(dtVencimento, False) & "', " & vbCrLf & _
                                       IIf(dtFabricacao = New Date, "NULL", "'" & data.DToST(dtFabricacao, False) & "'") & ", " & vbCrLf & _
                                       "'" & sCodLoja & "', " & vbCrLf & _
                                       "'" & sNroMov & "', " & vbCrLf & _
                                       "'" & sDtMov & "', " & vbCrLf & _
                                       " GETDATE(), " & vbCrLf & _
                                       " @QTDLOTE" & sCount & " ) " & vbCrLf)
            ' Closes the movement-row IF, the ELSE of the active-lot test and the outer ELSE
            ' block; the BEGIN and END counts across both branches must stay balanced or the whole
            ' batch fails to parse.
            sSql &= " END" & vbCrLf & _
                    " END" & vbCrLf & _
                    " END " & vbCrLf


        Catch ex As Exception
            ' Any exception, including the ArgumentException for an invalid sCount, discards the
            ' partial text so a caller never receives half a batch.
            sSql = String.Empty
        End Try

        Return sSql

    End Function

    ''' <summary>
    ''' Returns True when every character of sValor is a letter, digit, _, #, $ or @, the characters
    ''' T-SQL accepts inside a regular identifier, so the suffix cannot end a variable name and
    ''' start other SQL. For example "12" and "a_1" pass, while "1;" or "1 x" fail.
    ''' </summary>
    Private Shared Function SufixoIdentificador(ByVal sValor As String) As Boolean
        ' Nothing passes, and so does the empty string because the loop below does not run;
        ' concatenating either yields the plain names @AUX and @QTDLOTE.
        If sValor Is Nothing Then Return True
        For Each c As Char In sValor
            If Not (Char.IsLetterOrDigit(c) OrElse c = "_"c OrElse c = "#"c OrElse c = "$"c OrElse c = "@"c) Then
                Return False
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Returns a fixed INSERT into TB_NOTA whose values all come from @-named parameters except
    ''' DTA_ULT_ALTERACAO, which the server fills with GETDATE(). Columns and values are matched by
    ''' position, so adding a column means adding its placeholder at the same place in both lists,
    ''' and the caller must bind every placeholder name used here.
    ''' </summary>
    Public Shared Function InserirNota() As String

        Dim sSql As String

        Try
            sSql = " INSERT INTO TB_NOTA (" & vbCrLf & _
                    " COD_LOJA, " & vbCrLf & _
                    " COD_RELACIONA, " & vbCrLf & _
                    " COD_FRETE, " & vbCrLf & _
                    " COD_MAQ, " & vbCrLf & _
                    " DSC_ADICIONAL, " & vbCrLf & _
                    " DSC_BAIRRO, " & vbCrLf & _
                    " DSC_COMPLEMENTO_TRANS, " & vbCrLf & _
                    " DSC_ENDERECO_TRANS, " & vbCrLf & _
                    " DSC_FANTASIA_TRANS, " & vbCrLf & _
                    " DSC_INSCRICAO_TRANS, " & vbCrLf & _
                    " DSC_MARCA_TRANS, " & vbCrLf & _
                    " DSC_MUNICIPIO_TRANS, " & vbCrLf & _
                    " DTA_EMISSAO, " & vbCrLf & _
                    " DTA_HRA_NOTA, " & vbCrLf & _
                    " DTA_VENCIMENTO, " & vbCrLf & _
                    " FLAG_SITUACAO, " & vbCrLf & _
                    " FLAG_OPERACAO, " & vbCrLf & _
                    " IDE_PEDIDO, " & vbCrLf & _
                    " KEY_ELETRONICA, " & vbCrLf & _
                    " KEY_VALIDACAO, " & vbCrLf & _
                    " NRO_CEP, " & vbCrLf & _
                    " NRO_CFOP, " & vbCrLf & _
                    " NRO_CNPJ, " & vbCrLf & _
                    " NRO_CNPJ_TRANS, " & vbCrLf & _
                    " NRO_FONE_TRANS, " & vbCrLf & _
                    " NRO_MODELO, " & vbCrLf & _
                    " NRO_NOTA, " & vbCrLf & _
                    " NRO_PERIODO, " & vbCrLf & _
                    " NRO_SERIE, " & vbCrLf & _
                    " NRO_SSERIE, " & vbCrLf & _
                    " NRO_TRANS, " & vbCrLf & _
                    " PLC_VEICULO, " & vbCrLf & _
                    " QTA_PRODUTO, " & vbCrLf & _
                    " QTA_ITENS, " & vbCrLf & _
                    " QTA_PARCELA, " & vbCrLf & _
                    " QTA_TRANS, " & vbCrLf & _
                    " QTA_PESO_LIQUIDO, " & vbCrLf & _
                    " QTA_PESO_BRUTO, " & vbCrLf & _
                    " UF_NOTA, " & vbCrLf & _
                    " UF_TRANS, " & vbCrLf & _
                    " UF_ENDERECO, " & vbCrLf & _
                    " VLR_BASE, " & vbCrLf & _
                    " VLR_BASE_RETIDA, " & vbCrLf & _
                    " VLR_BRUTO, " & vbCrLf & _
                    " VLR_DESCONTO, " & vbCrLf & _
                    " VLR_DESPESAS, " & vbCrLf & _
                    " VLR_FRETE, " & vbCrLf & _
                    " VLR_FRETE_TRANS, " & vbCrLf & _
                    " VLR_LIQUIDO, " & vbCrLf & _
                    " VLR_ICMS, " & vbCrLf & _
                    " VLR_ISENTO, " & vbCrLf & _
                    " VLR_NOTA, " & vbCrLf & _
                    " VLR_OUTROS, " & vbCrLf & _
                    " VLR_PARCELA, " & vbCrLf & _
                    " VLR_REPASSE, " & vbCrLf & _
                    " VLR_SUBSTITUICAO, " & vbCrLf & _
                    " VLR_SUBSTITUIDO, " & vbCrLf & _
                    " FLAG_RELACIONA, " & vbCrLf & _
                    " VLR_SEGU, " & vbCrLf & _
                    " COD_USUARIO_SISTEMA, " & vbCrLf & _
                    " DTA_ULT_ALTERACAO) " & vbCrLf & _
                    " Values ( " & vbCrLf & _
                    " @CODLOJA, " & vbCrLf & _
                    " @CODRELACIONA, " & vbCrLf & _
                    " @CODFRETE, " & vbCrLf & _
                    " @CODMAQ, " & vbCrLf & _
                    " @DSCADICIONAL, " & vbCrLf & _
                    " @DSCBAIRRO, " & vbCrLf & _
                    " @DSCCOMPLEMENTOTRANS, " & vbCrLf & _
                    " @DSCENDERECOTRANS, " & vbCrLf & _
                    " @DSCFANTASIATRANS, " & vbCrLf & _
                    " @DSCINSCRICAOTRANS, " & vbCrLf & _
                    " @DSCMARCATRANS, " & vbCrLf & _
                    " @DSCMUNICIPIOTRANS, " & vbCrLf & _
                    " @DTAEMISSAO, " & vbCrLf & _
                    " @DTAHRANOTA, " & vbCrLf & _
                    " @DTAVENCIMENTO, " & vbCrLf & _
                    " @FLAGSITUACAO, " & vbCrLf & _
                    " @FLAGOPERACAO, " & vbCrLf & _
                    " @IDEPEDIDO, " & vbCrLf & _
                    " @KEYELETRONICA, " & vbCrLf & _
                    " @KEYVALIDACAO, " & vbCrLf & _
                    " @NROCEP, " & vbCrLf & _
                    " @NROCFOP, " & vbCrLf & _
                    " @NROCNPJ, " & vbCrLf & _
                    " @NROCNPJTRANS, " & vbCrLf & _
                    " @NROFONETRANS, " & vbCrLf & _
                    " @NROMODELO, " & vbCrLf & _
                    " @NRONOTA, " & vbCrLf & _
                    " @NROPERIODO, " & vbCrLf & _
                    " @NROSERIE, " & vbCrLf & _
                    " @NROSSERIE, " & vbCrLf & _
                    " @NROTRANS, " & vbCrLf & _
                    " @PLCVEICULO, " & vbCrLf & _
                    " @QTAPRODUTO, " & vbCrLf & _
                    " @QTAITENS, " & vbCrLf & _
                    " @QTAPARCELA, " & vbCrLf & _
                    " @QTATRANS, " & vbCrLf & _
                    " @QTAPESOLIQUIDO, " & vbCrLf & _
                    " @QTAPESOBRUTO, " & vbCrLf & _
                    " @UFNOTA, " & vbCrLf & _
                    " @UFTRANS, " & vbCrLf & _
                    " @UFENDERECO, " & vbCrLf & _
                    " @VLRBASE, " & vbCrLf & _
                    " @VLRBASERETIDA, " & vbCrLf & _
                    " @VLRBRUTO, " & vbCrLf & _
                    " @VLRDESCONTO, " & vbCrLf & _
                    " @VLRDESPESAS, " & vbCrLf & _
                    " @VLRFRETE, " & vbCrLf & _
                    " @VLRFRETETRANS, " & vbCrLf & _
                    " @VLRLIQUIDO, " & vbCrLf & _
                    " @VLRICMS, " & vbCrLf & _
                    " @VLRISENTO, " & vbCrLf & _
                    " @VLRNOTA, " & vbCrLf & _
                    " @VLROUTROS, " & vbCrLf & _
                    " @VLRPARCELA, " & vbCrLf & _
                    " @VLRREPASSE, " & vbCrLf & _
                    " @VLRSUBSTITUICAO, " & vbCrLf & _
                    " @VLRSUBSTITUIDO, " & vbCrLf & _
                    " @FLAGRELACIONA, " & vbCrLf & _
                    " @VLRSEGU, " & vbCrLf & _
                    " @CODUSUARIOSISTEMA, " & vbCrLf & _
                    " GETDATE()) "
        Catch ex As Exception
            ' As in every builder here, a failure returns String.Empty instead of partial text.
            sSql = String.Empty
        End Try

        Return sSql

    End Function

    Public Shared Function Inter_Estadual() As String

        Dim sSql As String

        Try
            sSql = " SELECT  " & vbCrLf & _
                    " IDE_INTER_ESTADUAL, " & vbCrLf & _
                    " COD_INTER_ESTADUAL, " & vbCrLf & _
                    " DSC_INTER_ESTADUAL, " & vbCrLf & _
                    " ISNULL(PER_ALIQUOTA, 0) AS PER_ALIQUOTA, " & vbCrLf & _
                    " FLAG_INTER_ESTADUAL, " & vbCrLf & _
                    " FLAG_INTER_ESTADUAL, " & vbCrLf & _
                    " COD_LOJA  " & vbCrLf & _
                    " FROM TB_INTER_ESTADUAL " & vbCrLf & _
                    " WHERE  " & vbCrLf & _
                    " COD_INTER_ESTADUAL = @CODINTERESTADUAL AND " & vbCrLf & _
                    " FLAG_INTER_ESTADUAL = @FLAGINTERESTADUAL AND " & vbCrLf & _
                    " COD_LOJA = @CODLOJA " & vbCrLf
        Catch ex As Exception
            sSql = String.Empty
        End Try

        Return sSql

    End Function

    Public Shared Function Kit() As String

        Dim sSql As String

        Try
            ' Both joins are LEFT OUTER, so a component with no TB_PRODUTO_BASICO row or no
            ' TB_PRODUTO_ESTOQUE row for the store is still returned, with NULL in the joined
            ' columns. The stock join matches on COD_LOJA as well, so prices come from the kit's
            ' own store. Rows are ordered by description, and SQL Server sorts NULL descriptions
            ' first.
            sSql = " SELECT TB_KIT.*, " & vbCrLf & _
                    " TB_PRODUTO_BASICO.DSC_PRODUTO, " & vbCrLf & _
                    " TB_PRODUTO_BASICO.COD_UNIDADE, " & vbCrLf & _
                    " TB_PRODUTO_ESTOQUE.VALOR_COMPRA, " & vbCrLf & _
                    " TB_PRODUTO_ESTOQUE.VALOR_VENDA " & vbCrLf & _
                    " FROM TB_KIT " & vbCrLf & _
                    " LEFT OUTER JOIN TB_PRODUTO_BASICO ON " & vbCrLf & _
                    " TB_KIT.COD_PRODUTO = TB_PRODUTO_BASICO.COD_PRODUTO " & vbCrLf & _
                    " LEFT OUTER JOIN TB_PRODUTO_ESTOQUE ON " & vbCrLf & _
                    " TB_KIT.COD_PRODUTO = TB_PRODUTO_ESTOQUE.COD_PRODUTO AND " & vbCrLf & _
                    " TB_KIT.COD_LOJA = TB_PRODUTO_ESTOQUE.COD_LOJA " & vbCrLf & _
                    " WHERE " & vbCrLf & _
                    " COD_KIT = @CODPRODUTO AND " & vbCrLf & _
                    " TB_KIT.COD_LOJA = @CODLOJA " & vbCrLf & _
                    " ORDER BY DSC_PRODUTO "
        Catch ex As Exception
            sSql = String.Empty
        End Try

        Return sSql

    End Function


    Public Shared Function Lote1() As String

        Dim sSql As String

        Try
            sSql = " SELECT " & vbCrLf & _
                  " NRO_LOTE, " & vbCrLf & _
                  " COD_PRODUTO, " & vbCrLf & _
                  " STATUS_LOTE, " & vbCrLf & _
                  " QTA_LOTE, " & vbCrLf & _
                  " DTA_VENCIMENTO, " & vbCrLf & _
                  " DTA_FABRICACAO, " & vbCrLf & _
                  " COD_LOJA, " & vbCrLf & _
                  " NRO_MOVIMENTACAO, " & vbCrLf & _
                  " DTA_MOVIMENTACAO, " & vbCrLf & _
                  " QTA_ENTRADA " & vbCrLf & _
                   " FROM TB_LOTE " & vbCrLf & _
                  " WHERE " & vbCrLf & _
                  " COD_PRODUTO = @CODPRODUTO AND " & vbCrLf & _
                  " COD_LOJA = @CODLOJA AND " & vbCrLf & _
                  " DTA_FABRICACAO = @DTAFABRICACAO AND " & vbCrLf & _
                  " DTA_VENCIMENTO = @DTAVENCIMENTO " & vbCrLf
        Catch ex As Exception
            sSql = String.Empty
        End Try

        Return sSql

    End Function
    ''' <summary>
    ''' Returns the usable lots of a product in a store, with both codes embedded as quoted literals
    ''' after doubling their single quotes. Only rows with STATUS_LOTE 'A' and QTA_LOTE above zero
    ''' are listed, so the zero-quantity 'E' movement rows that InsertLote writes, rows with NULL
    ''' status and emptied lots are all left out.
    ''' </summary>
    Public Shared Function Lote(sCodProd As String, sCodLOja As String) As String

        Dim sSql As String

        sCodProd = Replace(sCodProd, "'", "''")
        sCodLOja = Replace(sCodLOja, "'", "''")

        Try
            sSql = " SELECT " & vbCrLf & _
               " NRO_LOTE, " & vbCrLf & _
               " COD_PRODUTO, " & vbCrLf & _
               " STATUS_LOTE, " & vbCrLf & _
               " QTA_LOTE, " & vbCrLf & _
               " DTA_VENCIMENTO, " & vbCrLf & _
               " DTA_FABRICACAO, " & vbCrLf & _
               " COD_LOJA, " & vbCrLf & _
               " NRO_MOVIMENTACAO, " & vbCrLf & _
               " DTA_MOVIMENTACAO, " & vbCrLf & _
               " QTA_ENTRADA " & vbCrLf & _
                " FROM TB_LOTE " & vbCrLf & _
               " WHERE " & vbCrLf & _
                 " COD_PRODUTO = '" & sCodProd & "' AND " & vbCrLf & _
                " COD_LOJA = '" & sCodLOja & "' AND " & vbCrLf & _
                 " ISNULL(STATUS_LOTE,'') = 'A' AND " & vbCrLf & _
                 " QTA_LOTE > 0 " & vbCrLf
        Catch ex As Exception
            ' As in the other builders, a failure yields String.Empty, which the caller must not
            ' run as a query.
            sSql = String.Empty
        End Try

        Return sSql

    End Function

End Class
