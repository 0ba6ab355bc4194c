' Builds parameterized T-SQL statements as strings for a caller to execute. None of these Shared
' functions opens a connection or runs anything, and they share no state, so they can be called in
' any order. Three of them return SELECT statements over the product-detail, product-relation and
' lot tables, filtered by a supplied DTA_ULT_ALTERACAO cutoff; the lot query is also limited to
' one store. The fourth packs per-module access flags for one store and one user into a single
' character string. Each function returns an empty string if building the text throws, so a caller
' gets either SQL text or "".
Partial Public Class CommandSql

#Region "Atualização"
    Public Shared Function AtuaPrdDet() As String
        ' Holds the text being built. The Catch sets it to String.Empty if the assignment throws,
        ' so it always has a value at the Return.
        Dim sSQL As String

        ' The Try wraps only the concatenation of string literals. Any exception raised there is
        ' swallowed and becomes an empty result instead of reaching the caller.
        Try

            ' Each fragment starts with a space so joined pieces never fuse into one token:
            ' DSC_OBS1 followed by FROM becomes "DSC_OBS1  FROM", not "DSC_OBS1FROM". A new column
            ' or condition must keep a leading or trailing space. There is no ORDER BY, so the row
            ' order is whatever the database returns.
            sSQL = " SELECT " & _
                    " COD_DETALHE, " & _
                    " DSC_DETALHE, " & _
                    " STATUS_DETALHE, " & _
                    " DSC_OBS1 " & _
                    " FROM TB_PRODUTO_DETALHE " & _
                    " WHERE " & _
                    " DTA_ULT_ALTERACAO >= @DTAULTALTERACAO "

        Catch ex As Exception
            ' On failure the caller gets String.Empty. Code that executes the result should check
            ' for an empty string first; otherwise the failure shows up at the database call
            ' rather than here.
            sSQL = String.Empty
        End Try

        ' Single exit: either the text built in the Try or the empty fallback set in the Catch.
        Return sSQL

    End Function

    Public Shared Function AtuaPrdRel() As String
        ' Result text; the Catch below replaces it with String.Empty.
        Dim sSQL As String

        ' Same guard as AtuaPrdDet: an exception while building the text yields an empty string
        ' rather than an error.
        Try

            ' ISNULL(QTA_DETALHE,0) turns a missing quantity into 0. The AS alias keeps the column
            ' named QTA_DETALHE, so a caller reading by name sees the same name whether or not the
            ' stored value was null. For example, a relation row stored with QTA_DETALHE NULL
            ' comes back with QTA_DETALHE = 0. FLAG_DETALHE is passed through unchanged and can
            ' still be null.
            sSQL = " SELECT " & _
                    " COD_PRODUTO, " & _
                    " COD_DETALHE, " & _
                    " FLAG_DETALHE, " & _
                    " ISNULL(QTA_DETALHE,0) AS QTA_DETALHE " & _
                    " FROM TB_PRODUTO_RELACIONA " & _
                    " WHERE " & _
                    " DTA_ULT_ALTERACAO >= @DTAULTALTERACAO "

        Catch ex As Exception
            ' An empty string signals that no query text could be built.
            sSQL = String.Empty
        End Try

        ' Returns the query or the empty fallback.
        Return sSQL

    End Function

    Public Shared Function AtuaLote(ByVal bData As Boolean) As String
        ' Built in up to three steps: the base SELECT with the store filter, the optional date
        ' filter, then the ORDER BY.
        Dim sSQL As String

        ' Covers all three concatenation steps. If any of them throws, the partly built text is
        ' discarded and an empty string is returned.
        Try

            ' Both quantities are wrapped in ISNULL, with aliases that match the column names.
            ' QTA_LOTE and QTA_ENTRADA are therefore never null in the result and can still be
            ' read by those names; a lot stored with QTA_ENTRADA NULL returns 0. The WHERE already
            ' holds one condition at this point, so any condition appended later must start with
            ' AND. The trailing vbCrLf keeps this piece on its own line, apart from what follows.
            sSQL = " SELECT " & _
                    " COD_PRODUTO, " & _
                    " NRO_LOTE, " & _
                    " NRO_MOVIMENTACAO, " & _
                    " DTA_VENCIMENTO, " & _
                    " DTA_FABRICACAO, " & _
                    " DTA_MOVIMENTACAO, " & _
                    " STATUS_LOTE, " & _
                    " COD_LOJA, " & _
                    " ISNULL(QTA_LOTE,0) AS QTA_LOTE, " & _
                    " ISNULL(QTA_ENTRADA,0) AS QTA_ENTRADA " & _
                    " FROM TB_LOTE " & _
                    " WHERE " & _
                    " COD_LOJA = @CODLOJA  " & vbCrLf
            ' This flag alone decides whether the date condition is present; no other input
            ' changes the shape of the query.
            If bData = True Then
                ' Appended before the ORDER BY step because SQL requires WHERE conditions to come
                ' before the sort clause. Moving this after the ORDER BY step would produce
                ' invalid SQL. The leading AND joins it to the store filter already in the WHERE.
                sSQL = sSQL & _
                    " AND DTA_ULT_ALTERACAO >= @DTAULTALTERACAO " & vbCrLf
            End If
            ' Always appended last, whichever branch ran. Descending order puts lots with the
            ' highest STATUS_LOTE value first. There is no second sort key, so rows with equal
            ' STATUS_LOTE have no fixed order among themselves.
            sSQL = sSQL & _
                    " ORDER BY STATUS_LOTE DESC " & vbCrLf

        Catch ex As Exception
            ' Any failure returns String.Empty instead of partial text, even if the base SELECT
            ' was already built.
            sSQL = String.Empty
        End Try

        ' Returns the full lot query or the empty fallback.
        Return sSQL

    End Function

    Public Shared Function Autori1() As String
        ' Slot order does not follow numeric module order. Module 600 sits at position 45, between
        ' 402 and 404, and module 487 is checked at positions 28, 37 and 88. One grant row for 487
        ' therefore sets all three of those characters to 'S'.
        Dim sSQL As String

        ' Same fallback as the other builders: an exception during concatenation yields an empty
        ' string.
        Try

            ' The outer SELECT has no FROM, so it always returns exactly one row. Each CASE runs a
            ' scalar subquery that yields 'S' when a matching TB_ACESSOS row exists. When no row
            ' matches, the subquery is NULL, the comparison with 'S' is not true, and ELSE
            ' supplies 'N'. At most one row may match per store, user and module, because SQL
            ' Server raises an error when a scalar subquery returns more than one value. Here + is
            ' T-SQL string concatenation, and the final term is a constant 'N'.
            sSQL = " SELECT (" & vbCrLf & _
                    " CASE WHEN (SELECT 'S' FROM" &
                            " TB_ACESSOS " &
                            " WHERE " &
                            " COD_LOJA = @CODLOJA AND " &
                            " ID_MODULO = 320 AND " &
                            " COD_USUARIO_SISTEMA = @CODUSUARIOSISTEMA) = 'S' THEN 'S' ELSE 'N' END  + " & vbCrLf & _
                    " CASE WHEN (SELECT 'S' FROM" &
                            " TB_ACESSOS " &
                            " WHERE " &
                            " COD_LOJA = @CODLOJA AND " &
                            " ID_MODULO = 321 AND " &
                            " COD_USUARIO_SISTEMA = @CODUSUARIOSISTEMA) = 'S' THEN 'S' ELSE 'N' END  +" & vbCrLf & _
                    " CASE WHEN (SELECT 'S' FROM" &
                            " TB_ACESSOS " &
                            " WHERE " &
                            " COD_LOJA = @CODLOJA AND " &
                            " ID_MODULO = 322 AND " &
                            " COD_USUARIO_SISTEMA = @CODUSUARIOSISTEMA) = 'S' THEN 'S' ELSE 'N' END  +" & vbCrLf & _
                    " CASE WHEN (SELECT 'S' FROM" &
                            " TB_ACESSOS " &
                            " WHERE " &
                            " COD_LOJA = @CODLOJA AND " &
                            " ID_MODULO = 323 AND " &
                            " COD_USUARIO_SISTEMA = @CODUSUARIOSISTEMA) = 'S' THEN 'S' ELSE 'N' END  +" & vbCrLf & _
                    " CASE WHEN (SELECT 'S' FROM" &
                            " TB_ACESSOS " &
                            " WHERE " &
                            " COD_LOJA = @CODLOJA AND " &
                            " ID_MODULO = 324 AND " &
                            " COD_USUARIO_SISTEMA = @CODUSUARIOSISTEMA) = 'S' THEN 'S' ELSE 'N' END  +" & vbCrLf & _
                    " CASE WHEN (SELECT 'S' FROM" &
                            " TB_ACESSOS " &
                            " WHERE " &
                            " COD_LOJA = @CODLOJA AND " &
                            " ID_MODULO = 325 AND " &
                            " COD_USUARIO_SISTEMA = @CODUSUARIOSISTEMA) = 'S' THEN 'S' ELSE 'N' END  +" & vbCrLf & _
                    " CASE WHEN (SELECT 'S' FROM" &
                            " TB_ACESSOS " &
                            " WHERE " &
                            " COD_LOJA = @CODLOJA AND " &
                            " ID_MODULO = 326 AND " &
                            " COD_USUARIO_SISTEMA = @CODUSUARIOSISTEMA) = 'S' THEN 'S' ELSE 'N' END  +" & vbCrLf & _
                    " CASE WHEN (SELECT 'S' FROM" &
                            " TB_ACESSOS " &
                            " WHERE " &
                            " COD_LOJA = @CODLOJA AND " &
                            " ID_MODULO = 327 AND " &
                            " COD_USUARIO_SISTEMA = @CODUSUARIOSISTEMA) = 'S' THEN 'S' ELSE 'N' END  +" & vbCrLf & _
                    " 'N' + " & vbCrLf & _
                    " 'N' +" & vbCrLf & _
                    " CASE WHEN (SELECT 'S' FROM" &
                            " TB_ACESSOS " &
                            " WHERE " &
                            " COD_LOJA = @CODLOJA AND " &
                            " ID_MODULO = 340 AND " &
                            " COD_USUARIO_SISTEMA = @CODUSUARIOSISTEMA) = 'S' THEN 'S' ELSE 'N' END  +" & vbCrLf & _
                    " CASE WHEN (SELECT 'S' FROM" &
                            " TB_ACESSOS " &
                            " WHERE " &
                            " COD_LOJA = @CODLOJA AND " &
                            " ID_MODULO = 341 AND " &
                            " COD_USUARIO_SISTEMA = @CODUSUARIOSISTEMA) = 'S' THEN 'S' ELSE 'N' END  +" & vbCrLf & _
                    " CASE WHEN (SELECT 'S' FROM" &
                            " TB_ACESSOS " &
                            " WHERE " &
                            " COD_LOJA = @CODLOJA AND " &
                            " ID_MODULO = 342 AND " &
                            " COD_USUARIO_SISTEMA = @CODUSUARIOSISTEMA) = 'S' THEN 'S' ELSE 'N' END  +" & vbCrLf & _
                    " CASE WHEN (SELECT 'S' FROM" &
                            " TB_ACESSOS " &
                            " WHERE " &
                            " COD_LOJA = @CODLOJA AND " &
                            " ID_MODULO = 343 AND " &
                            " COD_USUARIO_SISTEMA = @CODUSUARIOSISTEMA) = 'S' THEN 'S' ELSE 'N' END  +" & vbCrLf & _
                    " CASE WHEN (SELECT 'S' FROM" &
                            " TB_ACESSOS " &
                            " WHERE " &
                            " COD_LOJA = @CODLOJA AND " &
                            " ID_MODULO = 344 AND " &
                            " COD_USUARIO_SISTEMA = @CODUSUARIOSISTEMA) = 'S' THEN 'S' ELSE 'N' END  +" & vbCrLf & _
                    " CASE WHEN (SELECT 'S' FROM" &
                            " TB_ACESSOS " &
                            " WHERE " &
                            " COD_LOJA = @CODLOJA AND " &
                            " ID_MODULO = 345 AND " &
                            " COD_USUARIO_SISTEMA = @CODUSUARIOSISTEMA) = 'S' THEN 'S' ELSE 'N' END  +" & vbCrLf & _
                    " CASE WHEN (SELECT 'S' FROM" &
                            " TB_ACESSOS " &
                            " WHERE " &
                            " COD_LOJA = @CODLOJA AND " &
                            " ID_MODULO = 346 AND " &
                            " COD_USUARIO_SISTEMA = @CODUSUARIOSISTEMA) = 'S' THEN 'S' ELSE 'N' END  +" & vbCrLf & _
                    " CASE WHEN (SELECT 'S' FROM" &
                            " TB_ACESSOS " &
                            " WHERE " &
                            " COD_LOJA = @CODLOJA AND " &
                            " ID_MODULO = 347 AND " &
                            " COD_USUARIO_SISTEMA = @CODUSUARIOSISTEMA) = 'S' THEN 'S' ELSE 'N' END  +" & vbCrLf & _
                    " CASE WHEN (SELECT 'S' FROM" &
                            " TB_ACESSOS " &
                            " WHERE " &
                            " COD_LOJA = @CODLOJA AND " &
                            " ID_MODULO = 348 AND " &
                            " COD_USUARIO_SISTEMA = @CODUSUARIOSISTEMA) = 'S' THEN 'S' ELSE 'N' END  +" & vbCrLf & _
                    " CASE WHEN (SELECT 'S' FROM" &
                            " TB_ACESSOS " &
                            " WHERE " &
                            " COD_LOJA = @CODLOJA AND " &
                            " ID_MODULO = 349 AND " &
                            " COD_USUARIO_SISTEMA = @CODUSUARIOSISTEMA) = 'S' THEN 'S' ELSE 'N' END  +" & vbCrLf & _
                    " CASE WHEN (SELECT 'S' FROM" &
                            " TB_ACESSOS " &
                            " WHERE " &
                            " COD_LOJA = @CODLOJA AND " &
                            " ID_MODULO = 360 AND " &
                            " COD_USUARIO_SISTEMA = @CODUSUARIOSISTEMA) = 'S' THEN 'S' ELSE 'N' END  +" & vbCrLf & _
                    " CASE WHEN (SELECT 'S' FROM" &
                            " TB_ACESSOS " &
                            " WHERE " &
                            " COD_LOJA = @CODLOJA AND " &
                            " ID_MODULO = 361 AND " &
                            " COD_USUARIO_SISTEMA = @CODUSUARIOSISTEMA) = 'S' THEN 'S' ELSE 'N' END  +" & vbCrLf & _
                    " CASE WHEN (SELECT 'S' FROM" &
                            " TB_ACESSOS " &
                            " WHERE " &
                            " COD_LOJA = @CODLOJA AND " &
                            " ID_MODULO = 362 AND " &
                            " COD_USUARIO_SISTEMA = @CODUSUARIOSISTEMA) = 'S' THEN 'S' ELSE 'N' END  +" & vbCrLf & _
                    " CASE WHEN (SELECT 'S' FROM" &
                            " TB_ACESSOS " &
                            " WHERE " &
                            " COD_LOJA = @CODLOJA AND " &
                            " ID_MODULO = 363 AND " &
                            " COD_USUARIO_SISTEMA = @CODUSUARIOSISTEMA) = 'S' THEN 'S' ELSE 'N' END  +" & vbCrLf & _
                    " CASE WHEN (SELECT 'S' FROM" &
                            " TB_ACESSOS " &
                            " WHERE " &
                            " COD_LOJA = @CODLOJA AND " &
                            " ID_MODULO = 364 AND " &
                            " COD_USUARIO_SISTEMA = @CODUSUARIOSISTEMA) = 'S' THEN 'S' ELSE 'N' END  +" & vbCrLf & _
                    " CASE WHEN (SELECT 'S' FROM" &
                            " TB_ACESSOS " &
                            " WHERE " &
                            " COD_LOJA = @CODLOJA AND " &
                            " ID_MODULO = 365 AND " &
                            " COD_USUARIO_SISTEMA = @CODUSUARIOSISTEMA) = 'S' THEN 'S' ELSE 'N' END  +" & vbCrLf & _
                    " CASE WHEN (SELECT 'S' FROM" &
                            " TB_ACESSOS " &
                            " WHERE " &
                            "COD_LOJA = @CODLOJA AND " &
                            " ID_MODULO = 366 AND " &
                            " COD_USUARIO_SISTEMA = @CODUSUARIOSISTEMA) = 'S' THEN 'S' ELSE 'N' END  +" & vbCrLf & _
                    " CASE WHEN (SELECT 'S' FROM" &
                            " TB_ACESSOS " &
                            " WHERE " &
                            "COD_LOJA = @CODLOJA AND " &
                            " ID_MODULO = 487 AND " &
                            " COD_USUARIO_SISTEMA = @CODUSUARIOSISTEMA) = 'S' THEN 'S' ELSE 'N' END  +" & vbCrLf & _
                    " CASE WHEN (SELECT 'S' FROM" &
                            " TB_ACESSOS " &
                            " WHERE " &
                            " COD_LOJA = @CODLOJA AND " &
                            " ID_MODULO = 367 AND " &
                            " COD_USUARIO_SISTEMA = @CODUSUARIOSISTEMA) = 'S' THEN 'S' ELSE 'N' END  +" & vbCrLf & _
                    " CASE WHEN (SELECT 'S' FROM" &
                            " TB_ACESSOS " &
                            " WHERE " &
                            " COD_LOJA = @CODLOJA AND " &
                            " ID_MODULO = 368 AND " &
                            " COD_USUARIO_SISTEMA = @CODUSUARIOSISTEMA) = 'S' THEN 'S' ELSE 'N' END  +" & vbCrLf & _
                    " CASE WHEN (SELECT 'S' FROM" &
                            " TB_ACESSOS " &
                            " WHERE " &
                            " COD_LOJA = @CODLOJA AND " &
                            " ID_MODULO = 380 AND " &
                            " COD_USUARIO_SISTEMA = @CODUSUARIOSISTEMA) = 'S' THEN 'S' ELSE 'N' END  +" & vbCrLf & _
                    " CASE WHEN (SELECT 'S' FROM" &
                            " TB_ACESSOS " &
                            " WHERE " &
                            " COD_LOJA = @CODLOJA AND " &
                            " ID_MODULO = 381 AND " &
                            " COD_USUARIO_SISTEMA = @CODUSUARIOSISTEMA) = 'S' THEN 'S' ELSE 'N' END  +" & vbCrLf & _
                    " CASE WHEN (SELECT 'S' FROM" &
                            " TB_ACESSOS" &
                            " WHERE" &
                            " COD_LOJA = @CODLOJA AND" &
                            " ID_MODULO = 382 AND" &
                            " COD_USUARIO_SISTEMA = @CODUSUARIOSISTEMA) = 'S' THEN 'S' ELSE 'N' END  +" & vbCrLf & _
                    " CASE WHEN (SELECT 'S' FROM" &
                            " TB_ACESSOS" &
                            " WHERE" &
                            " COD_LOJA = @CODLOJA AND" &
                            " ID_MODULO = 383 AND" &
                            " COD_USUARIO_SISTEMA = @CODUSUARIOSISTEMA) = 'S' THEN 'S' ELSE 'N' END  +" & vbCrLf & _
                    " CASE WHEN (SELECT 'S' FROM" &
                            " TB_ACESSOS" &
                            " WHERE" &
                            " COD_LOJA = @CODLOJA AND" &
                            " ID_MODULO = 384 AND" &
                            " COD_USUARIO_SISTEMA = @CODUSUARIOSISTEMA) = 'S' THEN 'S' ELSE 'N' END  +" & vbCrLf & _
                    " CASE WHEN (SELECT 'S' FROM" &
                            " TB_ACESSOS" &
                            " WHERE" &
                            " COD_LOJA = @CODLOJA AND" &
                            " ID_MODULO = 385 AND" &
                            " COD_USUARIO_SISTEMA = @CODUSUARIOSISTEMA) = 'S' THEN 'S' ELSE 'N' END  +" & vbCrLf & _
                    " CASE WHEN (SELECT 'S' FROM" &
                            " TB_ACESSOS" &
                            " WHERE" &
                            " COD_LOJA = @CODLOJA AND" &
                            " ID_MODULO = 487 AND" &
                            " COD_USUARIO_SISTEMA = @CODUSUARIOSISTEMA) = 'S' THEN 'S' ELSE 'N' END  +" & vbCrLf & _
                    " CASE WHEN (SELECT 'S' FROM" &
                            " TB_ACESSOS" &
                            " WHERE" &
                            " COD_LOJA = @CODLOJA AND" &
                            " ID_MODULO = 386 AND" &
                            " COD_USUARIO_SISTEMA = @CODUSUARIOSISTEMA) = 'S' THEN 'S' ELSE 'N' END  +" & vbCrLf & _
                    " CASE WHEN (SELECT 'S' FROM" &
                            " TB_ACESSOS" &
                            " WHERE" &
                            " COD_LOJA = @CODLOJA AND" &
                            " ID_MODULO = 387 AND" &
                            " COD_USUARIO_SISTEMA = @CODUSUARIOSISTEMA) = 'S' THEN 'S' ELSE 'N' END  +" & vbCrLf & _
                    " 'N' + " & vbCrLf & _
                    " CASE WHEN (SELECT 'S' FROM" &
                            " TB_ACESSOS" &
                            " WHERE" &
                            " COD_LOJA = @CODLOJA AND" &
                            " ID_MODULO = 400 AND" &
                            " COD_USUARIO_SISTEMA = @CODUSUARIOSISTEMA) = 'S' THEN 'S' ELSE 'N' END  +" & vbCrLf & _
                    " CASE WHEN (SELECT 'S' FROM" &
                            " TB_ACESSOS" &
                            " WHERE" &
                            " COD_LOJA = @CODLOJA AND" &
                            " ID_MODULO = 401 AND" &
                            " COD_USUARIO_SISTEMA = @CODUSUARIOSISTEMA) = 'S' THEN 'S' ELSE 'N' END  +" & vbCrLf & _
                    " CASE WHEN (SELECT 'S' FROM" &
                            " TB_ACESSOS" &
                            " WHERE" &
                            " COD_LOJA = @CODLOJA AND" &
                            " ID_MODULO = 402 AND" &
                            " COD_USUARIO_SISTEMA = @CODUSUARIOSISTEMA) = 'S' THEN 'S' ELSE 'N' END  +" & vbCrLf & _
                    " 'N' + " & vbCrLf & _
                    " CASE WHEN (SELECT 'S' FROM" &
                            " TB_ACESSOS" &
                            " WHERE" &
                            " COD_LOJA = @CODLOJA AND" &
                            " ID_MODULO = 600 AND" &
                            " COD_USUARIO_SISTEMA = @CODUSUARIOSISTEMA) = 'S' THEN 'S' ELSE 'N' END  +" & vbCrLf & _
                    " CASE WHEN (SELECT 'S' FROM" &
                            " TB_ACESSOS" &
                            " WHERE" &
                            " COD_LOJA = @CODLOJA AND" &
                            " ID_MODULO = 404 AND" &
                            " COD_USUARIO_SISTEMA = @CODUSUARIOSISTEMA) = 'S' THEN 'S' ELSE 'N' END  +" & vbCrLf & _
                    " CASE WHEN (SELECT 'S' FROM" &
                            " TB_ACESSOS" &
                            " WHERE" &
                            " COD_LOJA = @CODLOJA AND" &
                            " ID_MODULO = 405 AND" &
                            " COD_USUARIO_SISTEMA = @CODUSUARIOSISTEMA) = 'S' THEN 'S' ELSE 'N' END  +" & vbCrLf & _
                    " CASE WHEN (SELECT 'S' FROM" &
                            " TB_ACESSOS" &
                            " WHERE" &
                            " COD_LOJA = @CODLOJA AND" &
                            " ID_MODULO = 406 AND" &
                            " COD_USUARIO_SISTEMA = @CODUSUARIOSISTEMA) = 'S' THEN 'S' ELSE 'N' END  +" & vbCrLf & _
                    " CASE WHEN (SELECT 'S' FROM" &
                            " TB_ACESSOS" &
                            " WHERE" &
                            " COD_LOJA = @CODLOJA AND" &
                            " ID_MODULO = 407 AND" &
                            " COD_USUARIO_SISTEMA = @CODUSUARIOSISTEMA) = 'S' THEN 'S' ELSE 'N' END  +" & vbCrLf & _
                    " CASE WHEN (SELECT 'S' FROM" &
                            " TB_ACESSOS" &
                            " WHERE" &
                            " COD_LOJA = @CODLOJA AND" &
                            " ID_MODULO = 408 AND" &
                            " COD_USUARIO_SISTEMA = @CODUSUARIOSISTEMA) = 'S' THEN 'S' ELSE 'N' END  +" & vbCrLf & _
                    " CASE WHEN (SELECT 'S' FROM" &
                            " TB_ACESSOS" &
                            " WHERE" &
                            " COD_LOJA = @CODLOJA AND" &
                            " ID_MODULO = 420 AND" &
                            " COD_USUARIO_SISTEMA = @CODUSUARIOSISTEMA) = 'S' THEN 'S' ELSE 'N' END  +" & vbCrLf & _
                    " CASE WHEN (SELECT 'S' FROM" &
                            " TB_ACESSOS" &
                            " WHERE" &
                            " COD_LOJA = @CODLOJA AND" &
                            " ID_MODULO = 421 AND" &
                            " COD_USUARIO_SISTEMA = @CODUSUARIOSISTEMA) = 'S' THEN 'S' ELSE 'N' END  +" & vbCrLf & _
                    " CASE WHEN (SELECT 'S' FROM" &
                            " TB_ACESSOS" &
                            " WHERE" &
                            " COD_LOJA = @CODLOJA AND" &
                            " ID_MODULO = 422 AND" &
                            " COD_USUARIO_SISTEMA = @CODUSUARIOSISTEMA) = 'S' THEN 'S' ELSE 'N' END  +" & vbCrLf & _
                    " CASE WHEN (SELECT 'S' FROM" &
                            " TB_ACESSOS" &
                            " WHERE" &
                            " COD_LOJA = @CODLOJA AND" &
                            " ID_MODULO = 423 AND" &
                            " COD_USUARIO_SISTEMA = @CODUSUARIOSISTEMA) = 'S' THEN 'S' ELSE 'N' END  +" & vbCrLf & _
                    " CASE WHEN (SELECT 'S' FROM" &
                            " TB_ACESSOS" &
                            " WHERE" &
                            " COD_LOJA = @CODLOJA AND" &
                            " ID_MODULO = 424 AND" &
                            " COD_USUARIO_SISTEMA = @CODUSUARIOSISTEMA) = 'S' THEN 'S' ELSE 'N' END  +" & vbCrLf & _
                    " CASE WHEN (SELECT 'S' FROM" &
                            " TB_ACESSOS" &
                            " WHERE" &
                            " COD_LOJA = @CODLOJA AND" &
                            " ID_MODULO = 425 AND" &
                            " COD_USUARIO_SISTEMA = @CODUSUARIOSISTEMA) = 'S' THEN 'S' ELSE 'N' END  +" & vbCrLf & _
                    " CASE WHEN (SELECT 'S' FROM" &
                            " TB_ACESSOS" &
                            " WHERE" &
                            " COD_LOJA = @CODLOJA AND" &
                            " ID_MODULO = 426 AND" &
                            " COD_USUARIO_SISTEMA = @CODUSUARIOSISTEMA) = 'S' THEN 'S' ELSE 'N' END  +" & vbCrLf & _
                    " 'N' + " & vbCrLf & _
                    " 'N' + " & vbCrLf & _
                    " 'N' + " & vbCrLf & _
                    " CASE WHEN (SELECT 'S' FROM" &
                            " TB_ACESSOS" &
                            " WHERE" &
                            " COD_LOJA = @CODLOJA AND" &
                            " ID_MODULO = 440 AND" &
                            " COD_USUARIO_SISTEMA = @CODUSUARIOSISTEMA) = 'S' THEN 'S' ELSE 'N' END  +" & vbCrLf & _
                    " 'N' + " & vbCrLf & _
                    " 'N' + " & vbCrLf & _
                    " 'N' + " & vbCrLf & _
                    " 'N' + " & vbCrLf & _
                    " 'N' + " & vbCrLf & _
                    " 'N' + " & vbCrLf & _
                    " 'N' + " & vbCrLf & _
                    " 'N' + " & vbCrLf & _
                    " 'N' +" & vbCrLf & _
                    " CASE WHEN (SELECT 'S' FROM" &
                            " TB_ACESSOS" &
                            " WHERE" &
                            " COD_LOJA = @CODLOJA AND" &
                            " ID_MODULO = 460 AND" &
                            " COD_USUARIO_SISTEMA = @CODUSUARIOSISTEMA) = 'S' THEN 'S' ELSE 'N' END  +" & vbCrLf & _
                    " CASE WHEN (SELECT 'S' FROM" &
                            " TB_ACESSOS" &
                            " WHERE" &
                            " COD_LOJA = @CODLOJA AND" &
                            " ID_MODULO = 461 AND" &
                            " COD_USUARIO_SISTEMA = @CODUSUARIOSISTEMA) = 'S' THEN 'S' ELSE 'N' END  +" & vbCrLf & _
                    " CASE WHEN (SELECT 'S' FROM" &
                            " TB_ACESSOS" &
                            " WHERE" &
                            " COD_LOJA = @CODLOJA AND" &
                            " ID_MODULO = 462 AND" &
                            " COD_USUARIO_SISTEMA = @CODUSUARIOSISTEMA) = 'S' THEN 'S' ELSE 'N' END  +" & vbCrLf & _
                    " CASE WHEN (SELECT 'S' FROM" &
                            " TB_ACESSOS" &
                            " WHERE" &
                            " COD_LOJA = @CODLOJA AND" &
                            " ID_MODULO = 463 AND" &
                            " COD_USUARIO_SISTEMA = @CODUSUARIOSISTEMA) = 'S' THEN 'S' ELSE 'N' END  +" & vbCrLf & _
                    " CASE WHEN (SELECT 'S' FROM" &
                            " TB_ACESSOS" &
                            " WHERE" &
                            " COD_LOJA = @CODLOJA AND" &
                            " ID_MODULO = 464 AND" &
                            " COD_USUARIO_SISTEMA = @CODUSUARIOSISTEMA) = 'S' THEN 'S' ELSE 'N' END  +" & vbCrLf & _
                    " CASE WHEN (SELECT 'S' FROM" &
                            " TB_ACESSOS" &
                            " WHERE" &
                            " COD_LOJA = @CODLOJA AND" &
                            " ID_MODULO = 465 AND" &
                            " COD_USUARIO_SISTEMA = @CODUSUARIOSISTEMA) = 'S' THEN 'S' ELSE 'N' END  +" & vbCrLf & _
                    " CASE WHEN (SELECT 'S' FROM" &
                            " TB_ACESSOS" &
                            " WHERE" &
                            " COD_LOJA = @CODLOJA AND" &
                            " ID_MODULO = 466 AND" &
                            " COD_USUARIO_SISTEMA = @CODUSUARIOSISTEMA) = 'S' THEN 'S' ELSE 'N' END  +" & vbCrLf & _
                    " 'N' + " & vbCrLf & _
                    " 'N' + " & vbCrLf & _
                    " 'N' + " & vbCrLf & _
                    " CASE WHEN (SELECT 'S' FROM" &
                            " TB_ACESSOS" &
                            " WHERE" &
                            " COD_LOJA = @CODLOJA AND" &
                            " ID_MODULO = 480 AND" &
                            " COD_USUARIO_SISTEMA = @CODUSUARIOSISTEMA) = 'S' THEN 'S' ELSE 'N' END  +" & vbCrLf & _
                    " CASE WHEN (SELECT 'S' FROM" &
                            " TB_ACESSOS" &
                            " WHERE" &
                            " COD_LOJA = @CODLOJA AND" &
                            " ID_MODULO = 481 AND" &
                            " COD_USUARIO_SISTEMA = @CODUSUARIOSISTEMA) = 'S' THEN 'S' ELSE 'N' END  +" & vbCrLf & _
                    " CASE WHEN (SELECT 'S' FROM" &
                            " TB_ACESSOS" &
                            " WHERE" &
                            " COD_LOJA = @CODLOJA AND" &
                            " ID_MODULO = 482 AND" &
                            " COD_USUARIO_SISTEMA = @CODUSUARIOSISTEMA) = 'S' THEN 'S' ELSE 'N' END  +" & vbCrLf & _
                    " CASE WHEN (SELECT 'S' FROM" &
                            " TB_ACESSOS" &
                            " WHERE" &
                            " COD_LOJA = @CODLOJA AND" &
                            " ID_MODULO = 483 AND" &
                            " COD_USUARIO_SISTEMA = @CODUSUARIOSISTEMA) = 'S' THEN 'S' ELSE 'N' END  +" & vbCrLf & _
                    " CASE WHEN (SELECT 'S' FROM" &
                            " TB_ACESSOS" &
                            " WHERE" &
                            " COD_LOJA = @CODLOJA AND" &
                            " ID_MODULO = 484 AND" &
                            " COD_USUARIO_SISTEMA = @CODUSUARIOSISTEMA) = 'S' THEN 'S' ELSE 'N' END  +" & vbCrLf & _
                    " CASE WHEN (SELECT 'S' FROM" &
                            " TB_ACESSOS" &
                            " WHERE" &
                            " COD_LOJA = @CODLOJA AND" &
                            " ID_MODULO = 485 AND" &
                            " COD_USUARIO_SISTEMA = @CODUSUARIOSISTEMA) = 'S' THEN 'S' ELSE 'N' END  +" & vbCrLf & _
                    " CASE WHEN (SELECT 'S' FROM" &
                            " TB_ACESSOS" &
                            " WHERE" &
                            " COD_LOJA = @CODLOJA AND" &
                            " ID_MODULO = 486 AND" &
                            " COD_USUARIO_SISTEMA = @CODUSUARIOSISTEMA) = 'S' THEN 'S' ELSE 'N' END  +" & vbCrLf & _
                    " CASE WHEN (SELECT 'S' FROM" &
                            " TB_ACESSOS" &
                            " WHERE" &
                            " COD_LOJA = @CODLOJA AND" &
                            " ID_MODULO = 487 AND" &
                            " COD_USUARIO_SISTEMA = @CODUSUARIOSISTEMA) = 'S' THEN 'S' ELSE 'N' END  +" & vbCrLf & _
                    " 'N' + " & vbCrLf & _
                    " 'N' +" & vbCrLf & _
                    " CASE WHEN (SELECT 'S' FROM" &
                            " TB_ACESSOS" &
                            " WHERE" &
                            " COD_LOJA = @CODLOJA AND" &
                            " ID_MODULO = 500 AND" &
                            " COD_USUARIO_SISTEMA = @CODUSUARIOSISTEMA) = 'S' THEN 'S' ELSE 'N' END  +" & vbCrLf & _
                    " CASE WHEN (SELECT 'S' FROM" &
                            " TB_ACESSOS" &
                            " WHERE" &
                            " COD_LOJA = @CODLOJA AND" &
                            " ID_MODULO = 501 AND" &
                            " COD_USUARIO_SISTEMA = @CODUSUARIOSISTEMA) = 'S' THEN 'S' ELSE 'N' END  +" & vbCrLf & _
                    " CASE WHEN (SELECT 'S' FROM" &
                            " TB_ACESSOS" &
                            " WHERE" &
                            " COD_LOJA = @CODLOJA AND" &
                            " ID_MODULO = 502 AND" &
                            " COD_USUARIO_SISTEMA = @CODUSUARIOSISTEMA) = 'S' THEN 'S' ELSE 'N' END  +" & vbCrLf & _
                    " CASE WHEN (SELECT 'S' FROM" &
                            " TB_ACESSOS" &
                            " WHERE" &
                            " COD_LOJA = @CODLOJA AND" &
                            " ID_MODULO = 503 AND" &
                            " COD_USUARIO_SISTEMA = @CODUSUARIOSISTEMA) = 'S' THEN 'S' ELSE 'N' END  +" & vbCrLf & _
                    " CASE WHEN (SELECT 'S' FROM" &
                            " TB_ACESSOS" &
                            " WHERE" &
                            " COD_LOJA = @CODLOJA AND" &
                            " ID_MODULO = 504 AND" &
                            " COD_USUARIO_SISTEMA = @CODUSUARIOSISTEMA) = 'S' THEN 'S' ELSE 'N' END  +" & vbCrLf & _
                    " CASE WHEN (SELECT 'S' FROM" &
                            " TB_ACESSOS" &
                            " WHERE" &
                            " COD_LOJA = @CODLOJA AND" &
                            " ID_MODULO = 505 AND" &
                            " COD_USUARIO_SISTEMA = @CODUSUARIOSISTEMA) = 'S' THEN 'S' ELSE 'N' END  +" & vbCrLf & _
                    " CASE WHEN (SELECT 'S' FROM" &
                            " TB_ACESSOS" &
                            " WHERE" &
                            " COD_LOJA = @CODLOJA AND" &
                            " ID_MODULO = 506 AND" &
                            " COD_USUARIO_SISTEMA = @CODUSUARIOSISTEMA) = 'S' THEN 'S' ELSE 'N' END  +" & vbCrLf & _
                    " CASE WHEN (SELECT 'S' FROM" &
                            " TB_ACESSOS" &
                            " WHERE" &
                            " COD_LOJA = @CODLOJA AND" &
                            " ID_MODULO = 507 AND" &
                            " COD_USUARIO_SISTEMA = @CODUSUARIOSISTEMA) = 'S' THEN 'S' ELSE 'N' END  +" & vbCrLf & _
                    " CASE WHEN (SELECT 'S' FROM" &
                            " TB_ACESSOS" &
                            " WHERE" &
                            " COD_LOJA = @CODLOJA AND" &
                            " ID_MODULO = 508 AND" &
                            " COD_USUARIO_SISTEMA = @CODUSUARIOSISTEMA) = 'S' THEN 'S' ELSE 'N' END  +" & vbCrLf & _
                    " CASE WHEN (SELECT 'S' FROM" &
                            " TB_ACESSOS" &
                            " WHERE" &
                            " COD_LOJA = @CODLOJA AND" &
                            " ID_MODULO = 509 AND" &
                            " COD_USUARIO_SISTEMA = @CODUSUARIOSISTEMA) = 'S' THEN 'S' ELSE 'N' END  +" & vbCrLf & _
                    " CASE WHEN (SELECT 'S' FROM" &
                            " TB_ACESSOS" &
                            " WHERE" &
                            " COD_LOJA = @CODLOJA AND" &
                            " ID_MODULO = 520 AND" &
                            " COD_USUARIO_SISTEMA = @CODUSUARIOSISTEMA) = 'S' THEN 'S' ELSE 'N' END  +" & vbCrLf & _
                    " 'N' + " & vbCrLf & _
                    " 'N' + " & vbCrLf & _
                    " 'N' +" & vbCrLf & _
                    " 'N' + " & vbCrLf & _
                    " 'N' + " & vbCrLf & _
                    " 'N' + " & vbCrLf & _
                    " 'N' + " & vbCrLf & _
                    " 'N' + " & vbCrLf & _
                    " 'N' + " & vbCrLf & _
                    " 'N' + " & vbCrLf & _
                    " 'N' + " & vbCrLf & _
                    " 'N' + " & vbCrLf & _
                    " 'N' + " & vbCrLf & _
                    " 'N' + " & vbCrLf & _
                    " 'N' + " & vbCrLf & _
                    " 'N' + " & vbCrLf & _
                    " 'N' + " & vbCrLf & _
                    " 'N' + " & vbCrLf & _
                    " 'N' + " & vbCrLf & _
                    " 'N' + " & vbCrLf & _
                    " 'N' + " & vbCrLf & _
                    " 'N' + " & vbCrLf & _
                    " 'N' + " & vbCrLf & _
                    " 'N' + " & vbCrLf & _
                    " 'N' + " & vbCrLf & _
                    " 'N' + " & vbCrLf & _
                    " 'N' + " & vbCrLf & _
                    " 'N' + " & vbCrLf & _
                    " 'N' + " & vbCrLf & _
                    " 'N' + " & vbCrLf & _
                    " 'N' + " & vbCrLf & _
                    " 'N' + " & vbCrLf & _
                    " 'N' + " & vbCrLf & _
                    " 'N' + " & vbCrLf & _
                    " 'N' + " & vbCrLf & _
                    " 'N' + " & vbCrLf & _
                    " 'N' + " & vbCrLf & _
                    " 'N' + " & vbCrLf & _
                    " 'N' + " & vbCrLf & _
                    " CASE WHEN (SELECT 'S' FROM" &
                    " TB_ACESSOS" &
                    " WHERE" &
                    " COD_LOJA = @CODLOJA AND" &
                    " ID_MODULO = 560 AND" &
                    " COD_USUARIO_SISTEMA = @CODUSUARIOSISTEMA) = 'S' THEN 'S' ELSE 'N' END  +" & vbCrLf & _
                    " CASE WHEN (SELECT 'S' FROM" &
                    " TB_ACESSOS" &
                    " WHERE" &
                    " COD_LOJA = @CODLOJA AND" &
                    " ID_MODULO = 561 AND" &
                    " COD_USUARIO_SISTEMA = @CODUSUARIOSISTEMA) = 'S' THEN 'S' ELSE 'N' END  +" & vbCrLf & _
                    " CASE WHEN (SELECT 'S' FROM" &
                    " TB_ACESSOS" &
                    " WHERE" &
                    " COD_LOJA = @CODLOJA AND" &
                    " ID_MODULO = 562 AND" &
                    " COD_USUARIO_SISTEMA = @CODUSUARIOSISTEMA) = 'S' THEN 'S' ELSE 'N' END  +" & vbCrLf & _
                    " CASE WHEN (SELECT 'S' FROM" &
                    " TB_ACESSOS" &
                    " WHERE" &
                    " COD_LOJA = @CODLOJA AND" &
                    " ID_MODULO = 563 AND" &
                    " COD_USUARIO_SISTEMA = @CODUSUARIOSISTEMA) = 'S' THEN 'S' ELSE 'N' END  +" & vbCrLf & _
                    " CASE WHEN (SELECT 'S' FROM" &
                    " TB_ACESSOS" &
                    " WHERE" &
                    " COD_LOJA = @CODLOJA AND" &
                    " ID_MODULO = 564 AND" &
                    " COD_USUARIO_SISTEMA = @CODUSUARIOSISTEMA) = 'S' THEN 'S' ELSE 'N' END  +" & vbCrLf & _
                    " CASE WHEN (SELECT 'S' FROM" &
                    " TB_ACESSOS" &
                    " WHERE" &
                    " COD_LOJA = @CODLOJA AND" &
                    " ID_MODULO = 565 AND" &
                    " COD_USUARIO_SISTEMA = @CODUSUARIOSISTEMA) = 'S' THEN 'S' ELSE 'N' END  +" & vbCrLf & _
                    " CASE WHEN (SELECT 'S' FROM" &
                    " TB_ACESSOS" &
                    " WHERE" &
                    " COD_LOJA = @CODLOJA AND" &
                    " ID_MODULO = 566 AND" &
                    " COD_USUARIO_SISTEMA = @CODUSUARIOSISTEMA) = 'S' THEN 'S' ELSE 'N' END  +" & vbCrLf & _
                    " CASE WHEN (SELECT 'S' FROM" &
                    " TB_ACESSOS" &
                    " WHERE" &
                    " COD_LOJA = @CODLOJA AND" &
                    " ID_MODULO = 567 AND" &
                    " COD_USUARIO_SISTEMA = @CODUSUARIOSISTEMA) = 'S' THEN 'S' ELSE 'N' END  +" & vbCrLf & _
                    " CASE WHEN (SELECT 'S' FROM" &
                    " TB_ACESSOS" &
                    " WHERE" &
                    " COD_LOJA = @CODLOJA AND" &
                    " ID_MODULO = 568 AND" &
                    " COD_USUARIO_SISTEMA = @CODUSUARIOSISTEMA) = 'S' THEN 'S' ELSE 'N' END  +" & vbCrLf & _
                    " 'N') AS ACESSO " & vbCrLf

        Catch ex As Exception
            ' If concatenation fails, the caller gets an empty string instead of the ACESSO query.
            ' Check for that before executing, since there is then no row and no flag string to
            ' index into.
            sSQL = String.Empty
        End Try

        ' Returns the single-statement access query or the empty fallback.
        Return sSQL

    End Function
#End Region

End Class
